Partial Class frmLO1
    Inherits System.Windows.Forms.Form

#Region "Vom Windows Form-Designer generierter Code"

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLO1))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._Option2_0 = New System.Windows.Forms.RadioButton
        Me._Option2_1 = New System.Windows.Forms.RadioButton
        Me.Text9 = New System.Windows.Forms.TextBox
        Me.Check1 = New System.Windows.Forms.CheckBox
        Me.Text5 = New System.Windows.Forms.TextBox
        Me.Text4 = New System.Windows.Forms.TextBox
        Me.Text3 = New System.Windows.Forms.TextBox
        Me.Text2 = New System.Windows.Forms.TextBox
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.Text6 = New System.Windows.Forms.TextBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.Combo1 = New System.Windows.Forms.ComboBox
        Me._Option1_3 = New System.Windows.Forms.RadioButton
        Me.txtWinkel = New System.Windows.Forms.TextBox
        Me.Command4 = New System.Windows.Forms.Button
        Me.Command3 = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.ShapeContainer4 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me._Shape1_3 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.Text7 = New System.Windows.Forms.TextBox
        Me.Text8 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me._Option1_1 = New System.Windows.Forms.RadioButton
        Me._Option1_0 = New System.Windows.Forms.RadioButton
        Me._Option1_2 = New System.Windows.Forms.RadioButton
        Me.ShapeContainer5 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me._Shape1_2 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.ShapeContainer3 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me._Shape1_0 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me._Shape1_1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.Shape4 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.Line26 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line24_0 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line25 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line23 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line22 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line21 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line20 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line19 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Shape3_1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me._Shape3_0 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.Line8 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line10 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line11 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line12 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line4 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line5 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line6 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line7 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line9 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line17_5 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line17_4 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line18 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line17_3 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line17_2 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line17_1 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line17_0 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line16 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line15 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line14 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line13_3 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line13_2 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line13_1 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line13_0 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line3 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line2 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line1 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Shape2 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.cmbBorhole = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Command2 = New System.Windows.Forms.Button
        Me.Command1 = New System.Windows.Forms.Button
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Frame4 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me._Label6_1 = New System.Windows.Forms.Label
        Me._Label6_2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me._Label9_3 = New System.Windows.Forms.Label
        Me._Label9_2 = New System.Windows.Forms.Label
        Me._Label9_1 = New System.Windows.Forms.Label
        Me._Label9_0 = New System.Windows.Forms.Label
        Me._Label6_0 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Frame1.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.SuspendLayout()
        '
        '_Option2_0
        '
        Me._Option2_0.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_0.Checked = True
        Me._Option2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option2_0.Location = New System.Drawing.Point(296, 289)
        Me._Option2_0.Name = "_Option2_0"
        Me._Option2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_0.Size = New System.Drawing.Size(54, 17)
        Me._Option2_0.TabIndex = 37
        Me._Option2_0.TabStop = True
        Me._Option2_0.Text = "0°"
        Me.ToolTip1.SetToolTip(Me._Option2_0, "Horizontal einfügen")
        Me._Option2_0.UseVisualStyleBackColor = False
        '
        '_Option2_1
        '
        Me._Option2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option2_1.Location = New System.Drawing.Point(296, 316)
        Me._Option2_1.Name = "_Option2_1"
        Me._Option2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_1.Size = New System.Drawing.Size(53, 17)
        Me._Option2_1.TabIndex = 36
        Me._Option2_1.TabStop = True
        Me._Option2_1.Text = "90°"
        Me.ToolTip1.SetToolTip(Me._Option2_1, "Vertikal einfügen")
        Me._Option2_1.UseVisualStyleBackColor = False
        '
        'Text9
        '
        Me.Text9.AcceptsReturn = True
        Me.Text9.BackColor = System.Drawing.SystemColors.Window
        Me.Text9.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text9.Location = New System.Drawing.Point(92, 46)
        Me.Text9.MaxLength = 0
        Me.Text9.Name = "Text9"
        Me.Text9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text9.Size = New System.Drawing.Size(33, 20)
        Me.Text9.TabIndex = 22
        Me.Text9.Text = "10"
        Me.Text9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.Text9, "Durchmesser in mm")
        Me.Text9.Visible = False
        '
        'Check1
        '
        Me.Check1.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Check1.Checked = True
        Me.Check1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check1.ForeColor = System.Drawing.SystemColors.MenuText
        Me.Check1.Location = New System.Drawing.Point(117, 162)
        Me.Check1.Name = "Check1"
        Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check1.Size = New System.Drawing.Size(204, 18)
        Me.Check1.TabIndex = 11
        Me.Check1.Tag = "741"
        Me.Check1.Text = "Mit Bemassung"
        Me.ToolTip1.SetToolTip(Me.Check1, "Bemassung Ein/Aus")
        Me.Check1.UseVisualStyleBackColor = False
        '
        'Text5
        '
        Me.Text5.AcceptsReturn = True
        Me.Text5.BackColor = System.Drawing.SystemColors.Window
        Me.Text5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text5.Enabled = False
        Me.Text5.Font = New System.Drawing.Font("Arial", 10.5!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text5.Location = New System.Drawing.Point(185, 134)
        Me.Text5.MaxLength = 0
        Me.Text5.Name = "Text5"
        Me.Text5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text5.Size = New System.Drawing.Size(65, 24)
        Me.Text5.TabIndex = 5
        Me.Text5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.Text5, "Länge")
        '
        'Text4
        '
        Me.Text4.AcceptsReturn = True
        Me.Text4.BackColor = System.Drawing.SystemColors.Window
        Me.Text4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text4.Font = New System.Drawing.Font("Arial", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text4.Location = New System.Drawing.Point(137, 134)
        Me.Text4.MaxLength = 0
        Me.Text4.Name = "Text4"
        Me.Text4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text4.Size = New System.Drawing.Size(25, 24)
        Me.Text4.TabIndex = 0
        Me.Text4.Text = "2"
        Me.Text4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.Text4, "Teiler")
        '
        'Text3
        '
        Me.Text3.AcceptsReturn = True
        Me.Text3.BackColor = System.Drawing.SystemColors.Window
        Me.Text3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text3.Location = New System.Drawing.Point(313, 102)
        Me.Text3.MaxLength = 0
        Me.Text3.Name = "Text3"
        Me.Text3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text3.Size = New System.Drawing.Size(33, 20)
        Me.Text3.TabIndex = 3
        Me.Text3.Text = "50"
        Me.Text3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.Text3, "Rechter Randabstand")
        '
        'Text2
        '
        Me.Text2.AcceptsReturn = True
        Me.Text2.BackColor = System.Drawing.SystemColors.Window
        Me.Text2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text2.Location = New System.Drawing.Point(17, 102)
        Me.Text2.MaxLength = 0
        Me.Text2.Name = "Text2"
        Me.Text2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text2.Size = New System.Drawing.Size(33, 20)
        Me.Text2.TabIndex = 2
        Me.Text2.Text = "50"
        Me.Text2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.Text2, "Linker Randabstand")
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(97, 66)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(33, 20)
        Me.Text1.TabIndex = 1
        Me.Text1.Text = "20"
        Me.Text1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.Text1, "Einstand der Einteilungen")
        '
        'Text6
        '
        Me.Text6.AcceptsReturn = True
        Me.Text6.BackColor = System.Drawing.SystemColors.Window
        Me.Text6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text6.Location = New System.Drawing.Point(92, 46)
        Me.Text6.MaxLength = 0
        Me.Text6.Name = "Text6"
        Me.Text6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text6.Size = New System.Drawing.Size(33, 20)
        Me.Text6.TabIndex = 19
        Me.Text6.Text = "10"
        Me.Text6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.Text6, "Durchmesser in mm")
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Combo1)
        Me.Frame1.Controls.Add(Me._Option1_3)
        Me.Frame1.Controls.Add(Me.txtWinkel)
        Me.Frame1.Controls.Add(Me.Command4)
        Me.Frame1.Controls.Add(Me.Command3)
        Me.Frame1.Controls.Add(Me.Label8)
        Me.Frame1.Controls.Add(Me.Label11)
        Me.Frame1.Controls.Add(Me.ShapeContainer4)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(3, 351)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(358, 75)
        Me.Frame1.TabIndex = 6
        Me.Frame1.TabStop = False
        Me.Frame1.Tag = "920"
        Me.Frame1.Text = "Block"
        Me.ToolTip1.SetToolTip(Me.Frame1, "Auswahl des einfüge Typ")
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.SystemColors.Window
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(53, 23)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(203, 21)
        Me.Combo1.TabIndex = 35
        '
        '_Option1_3
        '
        Me._Option1_3.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option1_3.BackColor = System.Drawing.SystemColors.Control
        Me._Option1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option1_3.Image = Global.CalneRex.My.Resources.Resources.block1
        Me._Option1_3.Location = New System.Drawing.Point(18, 21)
        Me._Option1_3.Name = "_Option1_3"
        Me._Option1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_3.Size = New System.Drawing.Size(25, 25)
        Me._Option1_3.TabIndex = 34
        Me._Option1_3.TabStop = True
        Me._Option1_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me._Option1_3, "von Zeichnung Block einfügen")
        Me._Option1_3.UseVisualStyleBackColor = False
        '
        'txtWinkel
        '
        Me.txtWinkel.AcceptsReturn = True
        Me.txtWinkel.BackColor = System.Drawing.SystemColors.Window
        Me.txtWinkel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWinkel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWinkel.Location = New System.Drawing.Point(292, 23)
        Me.txtWinkel.MaxLength = 0
        Me.txtWinkel.Name = "txtWinkel"
        Me.txtWinkel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWinkel.Size = New System.Drawing.Size(34, 20)
        Me.txtWinkel.TabIndex = 14
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(260, 21)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(28, 25)
        Me.Command4.TabIndex = 13
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Location = New System.Drawing.Point(260, 47)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(87, 21)
        Me.Command3.TabIndex = 12
        Me.Command3.Tag = "919"
        Me.Command3.Text = "&Block suchen"
        Me.ToolTip1.SetToolTip(Me.Command3, "Block von HD einfügen")
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.Label8.Location = New System.Drawing.Point(20, 49)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(230, 15)
        Me.Label8.TabIndex = 38
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(322, 19)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(4, 10)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "°"
        '
        'ShapeContainer4
        '
        Me.ShapeContainer4.Location = New System.Drawing.Point(0, 13)
        Me.ShapeContainer4.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer4.Name = "ShapeContainer4"
        Me.ShapeContainer4.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Shape1_3})
        Me.ShapeContainer4.Size = New System.Drawing.Size(358, 62)
        Me.ShapeContainer4.TabIndex = 39
        Me.ShapeContainer4.TabStop = False
        '
        '_Shape1_3
        '
        Me._Shape1_3.BackColor = System.Drawing.SystemColors.Window
        Me._Shape1_3.BorderColor = System.Drawing.Color.Red
        Me._Shape1_3.CornerRadius = 7
        Me._Shape1_3.FillColor = System.Drawing.Color.Black
        Me._Shape1_3.Location = New System.Drawing.Point(3, 2)
        Me._Shape1_3.Name = "_Shape1_3"
        Me._Shape1_3.Size = New System.Drawing.Size(350, 58)
        Me._Shape1_3.Visible = False
        '
        'Text7
        '
        Me.Text7.AcceptsReturn = True
        Me.Text7.BackColor = System.Drawing.SystemColors.Window
        Me.Text7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text7.Location = New System.Drawing.Point(223, 48)
        Me.Text7.MaxLength = 0
        Me.Text7.Name = "Text7"
        Me.Text7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text7.Size = New System.Drawing.Size(26, 20)
        Me.Text7.TabIndex = 31
        Me.Text7.Text = "30"
        Me.Text7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.Text7, "Länge des Schlitzloches")
        '
        'Text8
        '
        Me.Text8.AcceptsReturn = True
        Me.Text8.BackColor = System.Drawing.SystemColors.Window
        Me.Text8.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text8.Location = New System.Drawing.Point(224, 18)
        Me.Text8.MaxLength = 0
        Me.Text8.Name = "Text8"
        Me.Text8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text8.Size = New System.Drawing.Size(25, 20)
        Me.Text8.TabIndex = 29
        Me.Text8.Text = "8"
        Me.Text8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.Text8, "Breite des Schlitzloches")
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(65, 102)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(233, 19)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "---------------"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.Label5, "EINTEILUNGSMASS")
        '
        '_Option1_1
        '
        Me._Option1_1.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Option1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option1_1.Image = Global.CalneRex.My.Resources.Resources.screwthead
        Me._Option1_1.Location = New System.Drawing.Point(19, 20)
        Me._Option1_1.Name = "_Option1_1"
        Me._Option1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_1.Size = New System.Drawing.Size(53, 50)
        Me._Option1_1.TabIndex = 23
        Me._Option1_1.TabStop = True
        Me._Option1_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me._Option1_1, "Gewindeloch einfügen")
        Me._Option1_1.UseVisualStyleBackColor = False
        '
        '_Option1_0
        '
        Me._Option1_0.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Option1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option1_0.Image = Global.CalneRex.My.Resources.Resources.drillhole
        Me._Option1_0.Location = New System.Drawing.Point(18, 18)
        Me._Option1_0.Name = "_Option1_0"
        Me._Option1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_0.Size = New System.Drawing.Size(51, 51)
        Me._Option1_0.TabIndex = 17
        Me._Option1_0.TabStop = True
        Me._Option1_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me._Option1_0, "Bohrloch einfügen")
        Me._Option1_0.UseVisualStyleBackColor = False
        '
        '_Option1_2
        '
        Me._Option1_2.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Option1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option1_2.Image = Global.CalneRex.My.Resources.Resources.oblongslot
        Me._Option1_2.Location = New System.Drawing.Point(19, 19)
        Me._Option1_2.Name = "_Option1_2"
        Me._Option1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_2.Size = New System.Drawing.Size(137, 51)
        Me._Option1_2.TabIndex = 27
        Me._Option1_2.TabStop = True
        Me._Option1_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me._Option1_2, "Langloch einfügen")
        Me._Option1_2.UseVisualStyleBackColor = False
        '
        'ShapeContainer5
        '
        Me.ShapeContainer5.Location = New System.Drawing.Point(0, 13)
        Me.ShapeContainer5.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer5.Name = "ShapeContainer5"
        Me.ShapeContainer5.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Shape1_2})
        Me.ShapeContainer5.Size = New System.Drawing.Size(359, 67)
        Me.ShapeContainer5.TabIndex = 34
        Me.ShapeContainer5.TabStop = False
        '
        '_Shape1_2
        '
        Me._Shape1_2.BackColor = System.Drawing.SystemColors.Window
        Me._Shape1_2.BorderColor = System.Drawing.Color.Red
        Me._Shape1_2.CornerRadius = 7
        Me._Shape1_2.FillColor = System.Drawing.Color.Black
        Me._Shape1_2.Location = New System.Drawing.Point(5, 2)
        Me._Shape1_2.Name = "_Shape1_2"
        Me._Shape1_2.Size = New System.Drawing.Size(348, 62)
        Me._Shape1_2.Visible = False
        '
        'ShapeContainer3
        '
        Me.ShapeContainer3.Location = New System.Drawing.Point(0, 13)
        Me.ShapeContainer3.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer3.Name = "ShapeContainer3"
        Me.ShapeContainer3.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Shape1_0})
        Me.ShapeContainer3.Size = New System.Drawing.Size(179, 67)
        Me.ShapeContainer3.TabIndex = 21
        Me.ShapeContainer3.TabStop = False
        '
        '_Shape1_0
        '
        Me._Shape1_0.BackColor = System.Drawing.SystemColors.Window
        Me._Shape1_0.BorderColor = System.Drawing.Color.Red
        Me._Shape1_0.CornerRadius = 7
        Me._Shape1_0.FillColor = System.Drawing.Color.Black
        Me._Shape1_0.Location = New System.Drawing.Point(5, 2)
        Me._Shape1_0.Name = "_Shape1_0"
        Me._Shape1_0.Size = New System.Drawing.Size(170, 62)
        Me._Shape1_0.Visible = False
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 13)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Shape1_1})
        Me.ShapeContainer2.Size = New System.Drawing.Size(179, 67)
        Me.ShapeContainer2.TabIndex = 44
        Me.ShapeContainer2.TabStop = False
        '
        '_Shape1_1
        '
        Me._Shape1_1.BackColor = System.Drawing.SystemColors.Window
        Me._Shape1_1.BorderColor = System.Drawing.Color.Red
        Me._Shape1_1.CornerRadius = 7
        Me._Shape1_1.FillColor = System.Drawing.Color.Black
        Me._Shape1_1.Location = New System.Drawing.Point(5, 2)
        Me._Shape1_1.Name = "_Shape1_1"
        Me._Shape1_1.Size = New System.Drawing.Size(171, 62)
        Me._Shape1_1.Visible = False
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape4, Me.Line26, Me._Line24_0, Me.Line25, Me.Line23, Me.Line22, Me.Line21, Me.Line20, Me.Line19, Me._Shape3_1, Me._Shape3_0, Me.Line8, Me.Line10, Me.Line11, Me.Line12, Me.Line4, Me.Line5, Me.Line6, Me.Line7, Me.Line9, Me._Line17_5, Me._Line17_4, Me.Line18, Me._Line17_3, Me._Line17_2, Me._Line17_1, Me._Line17_0, Me.Line16, Me.Line15, Me.Line14, Me._Line13_3, Me._Line13_2, Me._Line13_1, Me._Line13_0, Me.Line3, Me.Line2, Me.Line1, Me.Shape2})
        Me.ShapeContainer1.Size = New System.Drawing.Size(365, 462)
        Me.ShapeContainer1.TabIndex = 44
        Me.ShapeContainer1.TabStop = False
        '
        'Shape4
        '
        Me.Shape4.BackColor = System.Drawing.SystemColors.Window
        Me.Shape4.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Shape4.FillColor = System.Drawing.Color.Black
        Me.Shape4.Location = New System.Drawing.Point(171, 72)
        Me.Shape4.Name = "Shape4"
        Me.Shape4.Size = New System.Drawing.Size(12, 12)
        '
        'Line26
        '
        Me.Line26.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Line26.Name = "Line26"
        Me.Line26.X1 = 222
        Me.Line26.X2 = 211
        Me.Line26.Y1 = 79
        Me.Line26.Y2 = 84
        '
        '_Line24_0
        '
        Me._Line24_0.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me._Line24_0.Name = "_Line24_0"
        Me._Line24_0.X1 = 224
        Me._Line24_0.X2 = 212
        Me._Line24_0.Y1 = 78
        Me._Line24_0.Y2 = 72
        '
        'Line25
        '
        Me.Line25.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Line25.Name = "Line25"
        Me.Line25.X1 = 212
        Me.Line25.X2 = 212
        Me.Line25.Y1 = 72
        Me.Line25.Y2 = 85
        '
        'Line23
        '
        Me.Line23.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Line23.Name = "Line23"
        Me.Line23.X1 = 170
        Me.Line23.X2 = 183
        Me.Line23.Y1 = 44
        Me.Line23.Y2 = 44
        '
        'Line22
        '
        Me.Line22.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Line22.Name = "Line22"
        Me.Line22.X1 = 177
        Me.Line22.X2 = 182
        Me.Line22.Y1 = 34
        Me.Line22.Y2 = 44
        '
        'Line21
        '
        Me.Line21.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Line21.Name = "Line21"
        Me.Line21.X1 = 175
        Me.Line21.X2 = 170
        Me.Line21.Y1 = 34
        Me.Line21.Y2 = 45
        '
        'Line20
        '
        Me.Line20.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Line20.Name = "Line20"
        Me.Line20.X1 = 222
        Me.Line20.X2 = 176
        Me.Line20.Y1 = 78
        Me.Line20.Y2 = 78
        '
        'Line19
        '
        Me.Line19.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Line19.Name = "Line19"
        Me.Line19.X1 = 176
        Me.Line19.X2 = 176
        Me.Line19.Y1 = 33
        Me.Line19.Y2 = 79
        '
        '_Shape3_1
        '
        Me._Shape3_1.BackColor = System.Drawing.SystemColors.Window
        Me._Shape3_1.BorderColor = System.Drawing.Color.Cyan
        Me._Shape3_1.CornerRadius = 1
        Me._Shape3_1.FillColor = System.Drawing.Color.Black
        Me._Shape3_1.Location = New System.Drawing.Point(346, 88)
        Me._Shape3_1.Name = "_Shape3_1"
        Me._Shape3_1.Size = New System.Drawing.Size(12, 12)
        '
        '_Shape3_0
        '
        Me._Shape3_0.BackColor = System.Drawing.SystemColors.Window
        Me._Shape3_0.BorderColor = System.Drawing.Color.Cyan
        Me._Shape3_0.CornerRadius = 1
        Me._Shape3_0.FillColor = System.Drawing.Color.Black
        Me._Shape3_0.Location = New System.Drawing.Point(4, 88)
        Me._Shape3_0.Name = "_Shape3_0"
        Me._Shape3_0.Size = New System.Drawing.Size(12, 12)
        '
        'Line8
        '
        Me.Line8.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Line8.Name = "Line8"
        Me.Line8.X1 = 136
        Me.Line8.X2 = 136
        Me.Line8.Y1 = 48
        Me.Line8.Y2 = 104
        '
        'Line10
        '
        Me.Line10.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Line10.Name = "Line10"
        Me.Line10.X1 = 144
        Me.Line10.X2 = 96
        Me.Line10.Y1 = 56
        Me.Line10.Y2 = 56
        '
        'Line11
        '
        Me.Line11.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Line11.BorderWidth = 2
        Me.Line11.Name = "Line11"
        Me.Line11.X1 = 144
        Me.Line11.X2 = 128
        Me.Line11.Y1 = 48
        Me.Line11.Y2 = 64
        '
        'Line12
        '
        Me.Line12.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Line12.BorderWidth = 2
        Me.Line12.Name = "Line12"
        Me.Line12.X1 = 144
        Me.Line12.X2 = 128
        Me.Line12.Y1 = 88
        Me.Line12.Y2 = 104
        '
        'Line4
        '
        Me.Line4.BorderColor = System.Drawing.Color.Red
        Me.Line4.BorderStyle = System.Drawing.Drawing2D.DashStyle.DashDot
        Me.Line4.Name = "Line4"
        Me.Line4.X1 = 23
        Me.Line4.X2 = 87
        Me.Line4.Y1 = 56
        Me.Line4.Y2 = 56
        '
        'Line5
        '
        Me.Line5.BorderColor = System.Drawing.Color.Red
        Me.Line5.BorderStyle = System.Drawing.Drawing2D.DashStyle.DashDot
        Me.Line5.Name = "Line5"
        Me.Line5.X1 = 263
        Me.Line5.X2 = 335
        Me.Line5.Y1 = 56
        Me.Line5.Y2 = 56
        '
        'Line6
        '
        Me.Line6.BorderColor = System.Drawing.Color.Red
        Me.Line6.BorderStyle = System.Drawing.Drawing2D.DashStyle.DashDot
        Me.Line6.Name = "Line6"
        Me.Line6.X1 = 55
        Me.Line6.X2 = 55
        Me.Line6.Y1 = 32
        Me.Line6.Y2 = 80
        '
        'Line7
        '
        Me.Line7.BorderColor = System.Drawing.Color.Red
        Me.Line7.BorderStyle = System.Drawing.Drawing2D.DashStyle.DashDot
        Me.Line7.Name = "Line7"
        Me.Line7.X1 = 303
        Me.Line7.X2 = 303
        Me.Line7.Y1 = 32
        Me.Line7.Y2 = 80
        '
        'Line9
        '
        Me.Line9.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Line9.Name = "Line9"
        Me.Line9.X1 = 65
        Me.Line9.X2 = 297
        Me.Line9.Y1 = 126
        Me.Line9.Y2 = 126
        '
        '_Line17_5
        '
        Me._Line17_5.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Line17_5.BorderWidth = 2
        Me._Line17_5.Name = "_Line17_5"
        Me._Line17_5.X1 = 361
        Me._Line17_5.X2 = 345
        Me._Line17_5.Y1 = 150
        Me._Line17_5.Y2 = 166
        '
        '_Line17_4
        '
        Me._Line17_4.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Line17_4.BorderWidth = 2
        Me._Line17_4.Name = "_Line17_4"
        Me._Line17_4.X1 = 17
        Me._Line17_4.X2 = 1
        Me._Line17_4.Y1 = 150
        Me._Line17_4.Y2 = 166
        '
        'Line18
        '
        Me.Line18.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Line18.Name = "Line18"
        Me.Line18.X1 = 1
        Me.Line18.X2 = 361
        Me.Line18.Y1 = 158
        Me.Line18.Y2 = 158
        '
        '_Line17_3
        '
        Me._Line17_3.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Line17_3.BorderWidth = 2
        Me._Line17_3.Name = "_Line17_3"
        Me._Line17_3.X1 = 361
        Me._Line17_3.X2 = 345
        Me._Line17_3.Y1 = 118
        Me._Line17_3.Y2 = 134
        '
        '_Line17_2
        '
        Me._Line17_2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Line17_2.BorderWidth = 2
        Me._Line17_2.Name = "_Line17_2"
        Me._Line17_2.X1 = 313
        Me._Line17_2.X2 = 297
        Me._Line17_2.Y1 = 118
        Me._Line17_2.Y2 = 134
        '
        '_Line17_1
        '
        Me._Line17_1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Line17_1.BorderWidth = 2
        Me._Line17_1.Name = "_Line17_1"
        Me._Line17_1.X1 = 65
        Me._Line17_1.X2 = 49
        Me._Line17_1.Y1 = 118
        Me._Line17_1.Y2 = 134
        '
        '_Line17_0
        '
        Me._Line17_0.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Line17_0.BorderWidth = 2
        Me._Line17_0.Name = "_Line17_0"
        Me._Line17_0.X1 = 17
        Me._Line17_0.X2 = 1
        Me._Line17_0.Y1 = 118
        Me._Line17_0.Y2 = 134
        '
        'Line16
        '
        Me.Line16.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Line16.Name = "Line16"
        Me.Line16.X1 = 297
        Me.Line16.X2 = 361
        Me.Line16.Y1 = 126
        Me.Line16.Y2 = 126
        '
        'Line15
        '
        Me.Line15.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Line15.Name = "Line15"
        Me.Line15.X1 = 1
        Me.Line15.X2 = 65
        Me.Line15.Y1 = 126
        Me.Line15.Y2 = 126
        '
        'Line14
        '
        Me.Line14.BorderColor = System.Drawing.Color.Red
        Me.Line14.BorderStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot
        Me.Line14.Name = "Line14"
        Me.Line14.X1 = -7
        Me.Line14.X2 = 369
        Me.Line14.Y1 = 12
        Me.Line14.Y2 = 12
        '
        '_Line13_3
        '
        Me._Line13_3.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me._Line13_3.Name = "_Line13_3"
        Me._Line13_3.X1 = 353
        Me._Line13_3.X2 = 353
        Me._Line13_3.Y1 = 102
        Me._Line13_3.Y2 = 166
        '
        '_Line13_2
        '
        Me._Line13_2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me._Line13_2.Name = "_Line13_2"
        Me._Line13_2.X1 = 305
        Me._Line13_2.X2 = 305
        Me._Line13_2.Y1 = 102
        Me._Line13_2.Y2 = 134
        '
        '_Line13_1
        '
        Me._Line13_1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me._Line13_1.Name = "_Line13_1"
        Me._Line13_1.X1 = 9
        Me._Line13_1.X2 = 9
        Me._Line13_1.Y1 = 102
        Me._Line13_1.Y2 = 166
        '
        '_Line13_0
        '
        Me._Line13_0.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me._Line13_0.Name = "_Line13_0"
        Me._Line13_0.X1 = 57
        Me._Line13_0.X2 = 57
        Me._Line13_0.Y1 = 102
        Me._Line13_0.Y2 = 134
        '
        'Line3
        '
        Me.Line3.BorderColor = System.Drawing.Color.Yellow
        Me.Line3.BorderWidth = 3
        Me.Line3.Name = "Line3"
        Me.Line3.X1 = 353
        Me.Line3.X2 = 353
        Me.Line3.Y1 = 93
        Me.Line3.Y2 = 13
        '
        'Line2
        '
        Me.Line2.BorderColor = System.Drawing.Color.Yellow
        Me.Line2.BorderWidth = 3
        Me.Line2.Name = "Line2"
        Me.Line2.X1 = 9
        Me.Line2.X2 = 353
        Me.Line2.Y1 = 94
        Me.Line2.Y2 = 94
        '
        'Line1
        '
        Me.Line1.BorderColor = System.Drawing.Color.Yellow
        Me.Line1.BorderWidth = 3
        Me.Line1.Name = "Line1"
        Me.Line1.X1 = 10
        Me.Line1.X2 = 10
        Me.Line1.Y1 = 12
        Me.Line1.Y2 = 93
        '
        'Shape2
        '
        Me.Shape2.BackColor = System.Drawing.SystemColors.Window
        Me.Shape2.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.Shape2.FillColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Shape2.FillStyle = CType(-1, Microsoft.VisualBasic.PowerPacks.FillStyle)
        Me.Shape2.Location = New System.Drawing.Point(11, 13)
        Me.Shape2.Name = "Shape2"
        Me.Shape2.Size = New System.Drawing.Size(342, 84)
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.cmbBorhole)
        Me.Frame3.Controls.Add(Me._Option1_1)
        Me.Frame3.Controls.Add(Me.Text9)
        Me.Frame3.Controls.Add(Me.Label13)
        Me.Frame3.Controls.Add(Me.Label12)
        Me.Frame3.Controls.Add(Me.ShapeContainer2)
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(182, 182)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(179, 80)
        Me.Frame3.TabIndex = 21
        Me.Frame3.TabStop = False
        Me.Frame3.Tag = "918"
        Me.Frame3.Text = "Gewindeloch"
        '
        'cmbBorhole
        '
        Me.cmbBorhole.BackColor = System.Drawing.SystemColors.Window
        Me.cmbBorhole.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbBorhole.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBorhole.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbBorhole.Items.AddRange(New Object() {"1", "1.2", "1.4", "1.6", "1.8", "2", "2.5", "3", "3.5", "4", "5", "6", "7", "8", "10", "12", "14", "16", "18", "20", "22", "24", "27", "30", "33", "36", "39"})
        Me.cmbBorhole.Location = New System.Drawing.Point(86, 46)
        Me.cmbBorhole.Name = "cmbBorhole"
        Me.cmbBorhole.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbBorhole.Size = New System.Drawing.Size(53, 21)
        Me.cmbBorhole.TabIndex = 43
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(84, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(77, 17)
        Me.Label13.TabIndex = 25
        Me.Label13.Tag = "745"
        Me.Label13.Text = "Durchmesser"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(144, 50)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(25, 17)
        Me.Label12.TabIndex = 24
        Me.Label12.Text = "mm"
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(281, 431)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(78, 24)
        Me.Command2.TabIndex = 8
        Me.Command2.Tag = "547"
        Me.Command2.Text = "&Abbrechen"
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(200, 431)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(78, 24)
        Me.Command1.TabIndex = 7
        Me.Command1.Tag = "749"
        Me.Command1.Text = "&Zeichnen"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Text6)
        Me.Frame2.Controls.Add(Me._Option1_0)
        Me.Frame2.Controls.Add(Me.Label7)
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.Controls.Add(Me.ShapeContainer3)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.MenuText
        Me.Frame2.Location = New System.Drawing.Point(3, 182)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(179, 80)
        Me.Frame2.TabIndex = 16
        Me.Frame2.TabStop = False
        Me.Frame2.Tag = "917"
        Me.Frame2.Text = "Bohrloch"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(132, 50)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(25, 17)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "mm"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(84, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(77, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Tag = "745"
        Me.Label2.Text = "Durchmesser"
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.Text7)
        Me.Frame4.Controls.Add(Me.Text8)
        Me.Frame4.Controls.Add(Me._Option1_2)
        Me.Frame4.Controls.Add(Me.Label3)
        Me.Frame4.Controls.Add(Me._Label6_1)
        Me.Frame4.Controls.Add(Me._Label6_2)
        Me.Frame4.Controls.Add(Me.Label4)
        Me.Frame4.Controls.Add(Me.ShapeContainer5)
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(3, 267)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(359, 80)
        Me.Frame4.TabIndex = 26
        Me.Frame4.TabStop = False
        Me.Frame4.Tag = "213"
        Me.Frame4.Text = "Langloch"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(167, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(52, 18)
        Me.Label3.TabIndex = 33
        Me.Label3.Tag = "746"
        Me.Label3.Text = "Länge"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_Label6_1
        '
        Me._Label6_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label6_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label6_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label6_1.Location = New System.Drawing.Point(252, 52)
        Me._Label6_1.Name = "_Label6_1"
        Me._Label6_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label6_1.Size = New System.Drawing.Size(28, 18)
        Me._Label6_1.TabIndex = 32
        Me._Label6_1.Text = "mm"
        '
        '_Label6_2
        '
        Me._Label6_2.BackColor = System.Drawing.SystemColors.Control
        Me._Label6_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label6_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label6_2.Location = New System.Drawing.Point(252, 21)
        Me._Label6_2.Name = "_Label6_2"
        Me._Label6_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label6_2.Size = New System.Drawing.Size(28, 18)
        Me._Label6_2.TabIndex = 30
        Me._Label6_2.Text = "mm"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(164, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(55, 18)
        Me.Label4.TabIndex = 28
        Me.Label4.Tag = "747"
        Me.Label4.Text = "Breite"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_Label9_3
        '
        Me._Label9_3.BackColor = System.Drawing.Color.Gray
        Me._Label9_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label9_3.ForeColor = System.Drawing.SystemColors.HighlightText
        Me._Label9_3.Location = New System.Drawing.Point(231, 72)
        Me._Label9_3.Name = "_Label9_3"
        Me._Label9_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label9_3.Size = New System.Drawing.Size(10, 14)
        Me._Label9_3.TabIndex = 42
        Me._Label9_3.Text = "X"
        '
        '_Label9_2
        '
        Me._Label9_2.BackColor = System.Drawing.Color.Gray
        Me._Label9_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label9_2.ForeColor = System.Drawing.SystemColors.HighlightText
        Me._Label9_2.Location = New System.Drawing.Point(173, 18)
        Me._Label9_2.Name = "_Label9_2"
        Me._Label9_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label9_2.Size = New System.Drawing.Size(10, 14)
        Me._Label9_2.TabIndex = 41
        Me._Label9_2.Text = "Y"
        '
        '_Label9_1
        '
        Me._Label9_1.BackColor = System.Drawing.Color.Gray
        Me._Label9_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._Label9_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label9_1.ForeColor = System.Drawing.SystemColors.HighlightText
        Me._Label9_1.Location = New System.Drawing.Point(319, 73)
        Me._Label9_1.Name = "_Label9_1"
        Me._Label9_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label9_1.Size = New System.Drawing.Size(30, 14)
        Me._Label9_1.TabIndex = 40
        Me._Label9_1.Text = "P 2"
        '
        '_Label9_0
        '
        Me._Label9_0.BackColor = System.Drawing.Color.Gray
        Me._Label9_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label9_0.ForeColor = System.Drawing.SystemColors.HighlightText
        Me._Label9_0.Location = New System.Drawing.Point(19, 73)
        Me._Label9_0.Name = "_Label9_0"
        Me._Label9_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label9_0.Size = New System.Drawing.Size(24, 14)
        Me._Label9_0.TabIndex = 39
        Me._Label9_0.Text = "P 1"
        '
        '_Label6_0
        '
        Me._Label6_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label6_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label6_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label6_0.Location = New System.Drawing.Point(257, 137)
        Me._Label6_0.Name = "_Label6_0"
        Me._Label6_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label6_0.Size = New System.Drawing.Size(25, 17)
        Me._Label6_0.TabIndex = 10
        Me._Label6_0.Text = "mm"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(52, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(77, 17)
        Me.Label1.TabIndex = 4
        Me.Label1.Tag = "743"
        Me.Label1.Text = "Teilung"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "sm Acad95.ico")
        '
        'frmLO1
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(365, 462)
        Me.Controls.Add(Me._Option2_0)
        Me.Controls.Add(Me._Option2_1)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Text5)
        Me.Controls.Add(Me.Text4)
        Me.Controls.Add(Me.Text3)
        Me.Controls.Add(Me.Text2)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me._Label9_3)
        Me.Controls.Add(Me._Label9_2)
        Me.Controls.Add(Me._Label9_1)
        Me.Controls.Add(Me._Label9_0)
        Me.Controls.Add(Me._Label6_0)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(307, 224)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLO1"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = "740"
        Me.Text = "Einteilungen"
        Me.TopMost = True
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
