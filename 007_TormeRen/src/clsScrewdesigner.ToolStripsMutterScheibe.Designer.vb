Partial Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonDraw As System.Windows.Forms.Button
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel2 As System.Windows.Forms.Panel

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonReset As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox

    Public WithEvents Ueberstand As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListView As System.Windows.Forms.ListView

    Friend WithEvents Einf_Unten As System.Windows.Forms.Button
    Friend WithEvents Einf_Oben As System.Windows.Forms.Button
    Public WithEvents Warnung As System.Windows.Forms.Label
    Public WithEvents Katalog As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Check_M_2 As System.Windows.Forms.CheckBox
    Public WithEvents Material_M_2 As System.Windows.Forms.ComboBox
    Public WithEvents oberfl_M_2 As System.Windows.Forms.ComboBox
    Public WithEvents nenncombo_M_2 As System.Windows.Forms.ComboBox
    Public WithEvents Check_M_1 As System.Windows.Forms.CheckBox
    Public WithEvents Material_M_1 As System.Windows.Forms.ComboBox
    Public WithEvents oberfl_M_1 As System.Windows.Forms.ComboBox
    Public WithEvents nenncombo_M_1 As System.Windows.Forms.ComboBox
    Public WithEvents nenncombo_S_u2 As System.Windows.Forms.ComboBox
    Public WithEvents oberfl_S_u2 As System.Windows.Forms.ComboBox
    Public WithEvents Material_S_u2 As System.Windows.Forms.ComboBox
    Public WithEvents Check_S_u2 As System.Windows.Forms.CheckBox
    Public WithEvents Check_S_u1 As System.Windows.Forms.CheckBox
    Public WithEvents Material_S_u1 As System.Windows.Forms.ComboBox
    Public WithEvents oberfl_S_u1 As System.Windows.Forms.ComboBox
    Public WithEvents nenncombo_S_u1 As System.Windows.Forms.ComboBox
    Public WithEvents nenncombo_S_o2 As System.Windows.Forms.ComboBox
    Public WithEvents nenncombo_S_o1 As System.Windows.Forms.ComboBox
    Public WithEvents oberfl_S_o2 As System.Windows.Forms.ComboBox
    Public WithEvents oberfl_S_o1 As System.Windows.Forms.ComboBox
    Public WithEvents Material_S_o2 As System.Windows.Forms.ComboBox
    Public WithEvents Material_S_o1 As System.Windows.Forms.ComboBox
    Public WithEvents Check_S_o2 As System.Windows.Forms.CheckBox
End Class
