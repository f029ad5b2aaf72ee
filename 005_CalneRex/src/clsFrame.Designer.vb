<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsFrame
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BtEscape As System.Windows.Forms.Button
    Friend WithEvents btDraw As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btPic1 As System.Windows.Forms.Button
    Friend WithEvents btPic4 As System.Windows.Forms.Button
    Friend WithEvents btPic7 As System.Windows.Forms.Button
    Friend WithEvents btPic2 As System.Windows.Forms.Button
    Friend WithEvents btPic5 As System.Windows.Forms.Button
    Friend WithEvents btPic8 As System.Windows.Forms.Button
    Friend WithEvents btPic3 As System.Windows.Forms.Button
    Friend WithEvents btPic6 As System.Windows.Forms.Button
    Friend WithEvents btPic9 As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtTeilungH As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtMassH As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtBreite As System.Windows.Forms.TextBox
    Friend WithEvents txtMassV As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtTeilungV As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtHoehe As System.Windows.Forms.TextBox
    Friend WithEvents txtOb1 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtLi1 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtRe1 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtUn1 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtHo1 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtVe1 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btOb As System.Windows.Forms.Button
    Friend WithEvents btLi As System.Windows.Forms.Button
    Friend WithEvents btRe As System.Windows.Forms.Button
    Friend WithEvents btUn As System.Windows.Forms.Button
    Friend WithEvents btHo As System.Windows.Forms.Button
    Friend WithEvents btVe As System.Windows.Forms.Button
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents btObS As System.Windows.Forms.Button
    Friend WithEvents btLiS As System.Windows.Forms.Button
    Friend WithEvents btReS As System.Windows.Forms.Button
    Friend WithEvents btUnS As System.Windows.Forms.Button
    Friend WithEvents btHoS As System.Windows.Forms.Button
    Friend WithEvents btVeS As System.Windows.Forms.Button
    Friend WithEvents txtTrans1 As System.Windows.Forms.TextBox
    Friend WithEvents txtTrans2 As System.Windows.Forms.TextBox
    Friend WithEvents txtOb2 As System.Windows.Forms.TextBox
    Friend WithEvents txtLi2 As System.Windows.Forms.TextBox
    Friend WithEvents txtRe2 As System.Windows.Forms.TextBox
    Friend WithEvents txtUn2 As System.Windows.Forms.TextBox
    Friend WithEvents txtHo2 As System.Windows.Forms.TextBox
    Friend WithEvents txtVe2 As System.Windows.Forms.TextBox
    Friend WithEvents chkMixed As System.Windows.Forms.CheckBox
    Friend WithEvents btnGetPoint As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtPoint1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents chkDimensions As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtDimStyle As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents txtScale As System.Windows.Forms.TextBox
    Friend WithEvents ChkClose As System.Windows.Forms.CheckBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtPoint2 As System.Windows.Forms.TextBox
    Friend WithEvents btnGetPoint2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnScriptSave As System.Windows.Forms.Button
    Friend WithEvents btnScriptGet As System.Windows.Forms.Button
    Friend WithEvents txtXmlFile As System.Windows.Forms.TextBox
    Friend WithEvents lblOffset As System.Windows.Forms.Label
    Friend WithEvents txtOffset As System.Windows.Forms.TextBox
    Friend WithEvents chkKlinkung As System.Windows.Forms.CheckBox
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents ButtonRefresh As System.Windows.Forms.Button
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ButtonCopyP As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPageFrame As System.Windows.Forms.TabPage
    Friend WithEvents TabPageLayer As System.Windows.Forms.TabPage
    Friend WithEvents GroupBoxLayers As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxLay6 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLay6 As System.Windows.Forms.Button
    Friend WithEvents TextBoxLay5 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLay5 As System.Windows.Forms.Button
    Friend WithEvents TextBoxLay4 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLay4 As System.Windows.Forms.Button
    Friend WithEvents TextBoxLay3 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLay3 As System.Windows.Forms.Button
    Friend WithEvents TextBoxLay2 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLay2 As System.Windows.Forms.Button
    Friend WithEvents TextBoxLay1 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLay1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents btS6 As System.Windows.Forms.Button
    Friend WithEvents btS5 As System.Windows.Forms.Button
    Friend WithEvents bt6 As System.Windows.Forms.Button
    Friend WithEvents btS4 As System.Windows.Forms.Button
    Friend WithEvents bt5 As System.Windows.Forms.Button
    Friend WithEvents btS3 As System.Windows.Forms.Button
    Friend WithEvents bt4 As System.Windows.Forms.Button
    Friend WithEvents btS2 As System.Windows.Forms.Button
    Friend WithEvents bt3 As System.Windows.Forms.Button
    Friend WithEvents btS1 As System.Windows.Forms.Button
    Friend WithEvents bt2 As System.Windows.Forms.Button
    Friend WithEvents bt1 As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txt6 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txt5 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txt4 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txt3 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txt2 As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txt1 As System.Windows.Forms.TextBox
    Friend WithEvents txt6b As System.Windows.Forms.TextBox
    Friend WithEvents txt5b As System.Windows.Forms.TextBox
    Friend WithEvents txt4b As System.Windows.Forms.TextBox
    Friend WithEvents txt3b As System.Windows.Forms.TextBox
    Friend WithEvents txt2b As System.Windows.Forms.TextBox
    Friend WithEvents txt1b As System.Windows.Forms.TextBox
End Class
