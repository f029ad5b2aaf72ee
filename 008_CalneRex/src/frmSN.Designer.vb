<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSN
	Inherits System.Windows.Forms.Form
#Region "Windows-Form-Designer generierter Code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Wird vom Windows Form-Designer benötigt.
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
	'Kann mit dem Windows Form-Designer modifiziert werden.
	'Das Bearbeiten ist mit dem Code-Editor nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSN))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ShapeContainer4 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
		Me._Line1_0 = New Microsoft.VisualBasic.PowerPacks.LineShape
		Me.ShapeContainer3 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
		Me._Line1_1 = New Microsoft.VisualBasic.PowerPacks.LineShape
		Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
		Me._Line1_2 = New Microsoft.VisualBasic.PowerPacks.LineShape
		Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
		Me._Line1_3 = New Microsoft.VisualBasic.PowerPacks.LineShape
		Me.Text3 = New System.Windows.Forms.TextBox
		Me.Frame4 = New System.Windows.Forms.GroupBox
		Me._Command2_3 = New System.Windows.Forms.Button
		Me._Text1_3 = New System.Windows.Forms.TextBox
		Me._Text2_3 = New System.Windows.Forms.TextBox
		Me._Image1_7 = New System.Windows.Forms.PictureBox
		Me._Image1_6 = New System.Windows.Forms.PictureBox
		Me.Frame3 = New System.Windows.Forms.GroupBox
		Me._Command2_2 = New System.Windows.Forms.Button
		Me._Text1_2 = New System.Windows.Forms.TextBox
		Me._Text2_2 = New System.Windows.Forms.TextBox
		Me._Image1_5 = New System.Windows.Forms.PictureBox
		Me._Image1_4 = New System.Windows.Forms.PictureBox
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me._Command2_1 = New System.Windows.Forms.Button
		Me._Text2_1 = New System.Windows.Forms.TextBox
		Me._Text1_1 = New System.Windows.Forms.TextBox
		Me._Image1_2 = New System.Windows.Forms.PictureBox
		Me._Image1_3 = New System.Windows.Forms.PictureBox
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me._Command2_0 = New System.Windows.Forms.Button
		Me._Text2_0 = New System.Windows.Forms.TextBox
		Me._Text1_0 = New System.Windows.Forms.TextBox
		Me._Image1_1 = New System.Windows.Forms.PictureBox
		Me._Image1_0 = New System.Windows.Forms.PictureBox
		Me.Command1 = New System.Windows.Forms.Button
		Me.Label1 = New System.Windows.Forms.Label
		Me.Frame4.SuspendLayout()
		CType(Me._Image1_7, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._Image1_6, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Frame3.SuspendLayout()
		CType(Me._Image1_5, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._Image1_4, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Frame2.SuspendLayout()
		CType(Me._Image1_2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._Image1_3, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Frame1.SuspendLayout()
		CType(Me._Image1_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._Image1_0, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ShapeContainer4
		'
		Me.ShapeContainer4.Location = New System.Drawing.Point(0, 13)
		Me.ShapeContainer4.Margin = New System.Windows.Forms.Padding(0)
		Me.ShapeContainer4.Name = "ShapeContainer4"
		Me.ShapeContainer4.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Line1_0})
		Me.ShapeContainer4.Size = New System.Drawing.Size(201, 58)
		Me.ShapeContainer4.TabIndex = 16
		Me.ShapeContainer4.TabStop = False
		'
		'_Line1_0
		'
		Me._Line1_0.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me._Line1_0.BorderStyle = System.Drawing.Drawing2D.DashStyle.DashDot
		Me._Line1_0.Name = "_Line1_0"
		Me._Line1_0.X1 = 47
		Me._Line1_0.X2 = 155
		Me._Line1_0.Y1 = 43
		Me._Line1_0.Y2 = 43
		'
		'ShapeContainer3
		'
		Me.ShapeContainer3.Location = New System.Drawing.Point(0, 13)
		Me.ShapeContainer3.Margin = New System.Windows.Forms.Padding(0)
		Me.ShapeContainer3.Name = "ShapeContainer3"
		Me.ShapeContainer3.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Line1_1})
		Me.ShapeContainer3.Size = New System.Drawing.Size(201, 58)
		Me.ShapeContainer3.TabIndex = 17
		Me.ShapeContainer3.TabStop = False
		'
		'_Line1_1
		'
		Me._Line1_1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me._Line1_1.BorderStyle = System.Drawing.Drawing2D.DashStyle.DashDot
		Me._Line1_1.Name = "_Line1_1"
		Me._Line1_1.X1 = 46
		Me._Line1_1.X2 = 154
		Me._Line1_1.Y1 = 2
		Me._Line1_1.Y2 = 2
		'
		'ShapeContainer2
		'
		Me.ShapeContainer2.Location = New System.Drawing.Point(0, 13)
		Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
		Me.ShapeContainer2.Name = "ShapeContainer2"
		Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Line1_2})
		Me.ShapeContainer2.Size = New System.Drawing.Size(81, 158)
		Me.ShapeContainer2.TabIndex = 18
		Me.ShapeContainer2.TabStop = False
		'
		'_Line1_2
		'
		Me._Line1_2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me._Line1_2.BorderStyle = System.Drawing.Drawing2D.DashStyle.DashDot
		Me._Line1_2.Name = "_Line1_2"
		Me._Line1_2.X1 = 70
		Me._Line1_2.X2 = 70
		Me._Line1_2.Y1 = 22
		Me._Line1_2.Y2 = 127
		'
		'ShapeContainer1
		'
		Me.ShapeContainer1.Location = New System.Drawing.Point(0, 13)
		Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
		Me.ShapeContainer1.Name = "ShapeContainer1"
		Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Line1_3})
		Me.ShapeContainer1.Size = New System.Drawing.Size(81, 158)
		Me.ShapeContainer1.TabIndex = 19
		Me.ShapeContainer1.TabStop = False
		'
		'_Line1_3
		'
		Me._Line1_3.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me._Line1_3.BorderStyle = System.Drawing.Drawing2D.DashStyle.DashDot
		Me._Line1_3.Name = "_Line1_3"
		Me._Line1_3.X1 = 10
		Me._Line1_3.X2 = 10
		Me._Line1_3.Y1 = 22
		Me._Line1_3.Y2 = 127
		'
		'Text3
		'
		Me.Text3.AcceptsReturn = True
		Me.Text3.BackColor = System.Drawing.SystemColors.Window
		Me.Text3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Text3.Location = New System.Drawing.Point(15, 32)
		Me.Text3.MaxLength = 0
		Me.Text3.Name = "Text3"
		Me.Text3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text3.Size = New System.Drawing.Size(53, 20)
		Me.Text3.TabIndex = 17
		Me.Text3.Text = "7"
		Me.Text3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Frame4
		'
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(Me._Command2_3)
		Me.Frame4.Controls.Add(Me._Text1_3)
		Me.Frame4.Controls.Add(Me._Text2_3)
		Me.Frame4.Controls.Add(Me._Image1_7)
		Me.Frame4.Controls.Add(Me._Image1_6)
		Me.Frame4.Controls.Add(Me.ShapeContainer1)
		Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame4.Location = New System.Drawing.Point(197, 12)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(81, 171)
		Me.Frame4.TabIndex = 8
		Me.Frame4.TabStop = False
		'
		'_Command2_3
		'
		Me._Command2_3.BackColor = System.Drawing.SystemColors.Control
		Me._Command2_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command2_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command2_3.Image = CType(resources.GetObject("_Command2_3.Image"), System.Drawing.Image)
		Me._Command2_3.Location = New System.Drawing.Point(25, 75)
		Me._Command2_3.Name = "_Command2_3"
		Me._Command2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command2_3.Size = New System.Drawing.Size(41, 21)
		Me._Command2_3.TabIndex = 16
		Me._Command2_3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me._Command2_3.UseVisualStyleBackColor = False
		'
		'_Text1_3
		'
		Me._Text1_3.AcceptsReturn = True
		Me._Text1_3.BackColor = System.Drawing.SystemColors.Window
		Me._Text1_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._Text1_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me._Text1_3.Location = New System.Drawing.Point(40, 10)
		Me._Text1_3.MaxLength = 0
		Me._Text1_3.Name = "_Text1_3"
		Me._Text1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Text1_3.Size = New System.Drawing.Size(37, 20)
		Me._Text1_3.TabIndex = 12
		Me._Text1_3.Text = "A"
		Me._Text1_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'_Text2_3
		'
		Me._Text2_3.AcceptsReturn = True
		Me._Text2_3.BackColor = System.Drawing.SystemColors.Window
		Me._Text2_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._Text2_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me._Text2_3.Location = New System.Drawing.Point(40, 145)
		Me._Text2_3.MaxLength = 0
		Me._Text2_3.Name = "_Text2_3"
		Me._Text2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Text2_3.Size = New System.Drawing.Size(37, 20)
		Me._Text2_3.TabIndex = 11
		Me._Text2_3.Text = "A"
		Me._Text2_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'_Image1_7
		'
		Me._Image1_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._Image1_7.Image = CType(resources.GetObject("_Image1_7.Image"), System.Drawing.Image)
		Me._Image1_7.Location = New System.Drawing.Point(10, 130)
		Me._Image1_7.Name = "_Image1_7"
		Me._Image1_7.Size = New System.Drawing.Size(41, 21)
		Me._Image1_7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me._Image1_7.TabIndex = 17
		Me._Image1_7.TabStop = False
		'
		'_Image1_6
		'
		Me._Image1_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._Image1_6.Image = CType(resources.GetObject("_Image1_6.Image"), System.Drawing.Image)
		Me._Image1_6.Location = New System.Drawing.Point(10, 25)
		Me._Image1_6.Name = "_Image1_6"
		Me._Image1_6.Size = New System.Drawing.Size(41, 21)
		Me._Image1_6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me._Image1_6.TabIndex = 18
		Me._Image1_6.TabStop = False
		'
		'Frame3
		'
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me._Command2_2)
		Me.Frame3.Controls.Add(Me._Text1_2)
		Me.Frame3.Controls.Add(Me._Text2_2)
		Me.Frame3.Controls.Add(Me._Image1_5)
		Me.Frame3.Controls.Add(Me._Image1_4)
		Me.Frame3.Controls.Add(Me.ShapeContainer2)
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(107, 12)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(81, 171)
		Me.Frame3.TabIndex = 7
		Me.Frame3.TabStop = False
		'
		'_Command2_2
		'
		Me._Command2_2.BackColor = System.Drawing.SystemColors.Control
		Me._Command2_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command2_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command2_2.Image = CType(resources.GetObject("_Command2_2.Image"), System.Drawing.Image)
		Me._Command2_2.Location = New System.Drawing.Point(10, 75)
		Me._Command2_2.Name = "_Command2_2"
		Me._Command2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command2_2.Size = New System.Drawing.Size(41, 21)
		Me._Command2_2.TabIndex = 15
		Me._Command2_2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me._Command2_2.UseVisualStyleBackColor = False
		'
		'_Text1_2
		'
		Me._Text1_2.AcceptsReturn = True
		Me._Text1_2.BackColor = System.Drawing.SystemColors.Window
		Me._Text1_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._Text1_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me._Text1_2.Location = New System.Drawing.Point(5, 10)
		Me._Text1_2.MaxLength = 0
		Me._Text1_2.Name = "_Text1_2"
		Me._Text1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Text1_2.Size = New System.Drawing.Size(37, 20)
		Me._Text1_2.TabIndex = 10
		Me._Text1_2.Text = "A"
		Me._Text1_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'_Text2_2
		'
		Me._Text2_2.AcceptsReturn = True
		Me._Text2_2.BackColor = System.Drawing.SystemColors.Window
		Me._Text2_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._Text2_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me._Text2_2.Location = New System.Drawing.Point(10, 145)
		Me._Text2_2.MaxLength = 0
		Me._Text2_2.Name = "_Text2_2"
		Me._Text2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Text2_2.Size = New System.Drawing.Size(37, 20)
		Me._Text2_2.TabIndex = 9
		Me._Text2_2.Text = "A"
		Me._Text2_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'_Image1_5
		'
		Me._Image1_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._Image1_5.Image = CType(resources.GetObject("_Image1_5.Image"), System.Drawing.Image)
		Me._Image1_5.Location = New System.Drawing.Point(30, 130)
		Me._Image1_5.Name = "_Image1_5"
		Me._Image1_5.Size = New System.Drawing.Size(41, 21)
		Me._Image1_5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me._Image1_5.TabIndex = 16
		Me._Image1_5.TabStop = False
		'
		'_Image1_4
		'
		Me._Image1_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._Image1_4.Image = CType(resources.GetObject("_Image1_4.Image"), System.Drawing.Image)
		Me._Image1_4.Location = New System.Drawing.Point(30, 25)
		Me._Image1_4.Name = "_Image1_4"
		Me._Image1_4.Size = New System.Drawing.Size(41, 21)
		Me._Image1_4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me._Image1_4.TabIndex = 17
		Me._Image1_4.TabStop = False
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me._Command2_1)
		Me.Frame2.Controls.Add(Me._Text2_1)
		Me.Frame2.Controls.Add(Me._Text1_1)
		Me.Frame2.Controls.Add(Me._Image1_2)
		Me.Frame2.Controls.Add(Me._Image1_3)
		Me.Frame2.Controls.Add(Me.ShapeContainer3)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(89, 87)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(201, 71)
		Me.Frame2.TabIndex = 4
		Me.Frame2.TabStop = False
		'
		'_Command2_1
		'
		Me._Command2_1.BackColor = System.Drawing.SystemColors.Control
		Me._Command2_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command2_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command2_1.Image = CType(resources.GetObject("_Command2_1.Image"), System.Drawing.Image)
		Me._Command2_1.Location = New System.Drawing.Point(85, 20)
		Me._Command2_1.Name = "_Command2_1"
		Me._Command2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command2_1.Size = New System.Drawing.Size(21, 41)
		Me._Command2_1.TabIndex = 14
		Me._Command2_1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me._Command2_1.UseVisualStyleBackColor = False
		'
		'_Text2_1
		'
		Me._Text2_1.AcceptsReturn = True
		Me._Text2_1.BackColor = System.Drawing.SystemColors.Window
		Me._Text2_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._Text2_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me._Text2_1.Location = New System.Drawing.Point(155, 41)
		Me._Text2_1.MaxLength = 0
		Me._Text2_1.Name = "_Text2_1"
		Me._Text2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Text2_1.Size = New System.Drawing.Size(37, 20)
		Me._Text2_1.TabIndex = 6
		Me._Text2_1.Text = "A"
		Me._Text2_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'_Text1_1
		'
		Me._Text1_1.AcceptsReturn = True
		Me._Text1_1.BackColor = System.Drawing.SystemColors.Window
		Me._Text1_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._Text1_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me._Text1_1.Location = New System.Drawing.Point(5, 41)
		Me._Text1_1.MaxLength = 0
		Me._Text1_1.Name = "_Text1_1"
		Me._Text1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Text1_1.Size = New System.Drawing.Size(37, 20)
		Me._Text1_1.TabIndex = 5
		Me._Text1_1.Text = "A"
		Me._Text1_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'_Image1_2
		'
		Me._Image1_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Image1_2.Image = CType(resources.GetObject("_Image1_2.Image"), System.Drawing.Image)
		Me._Image1_2.Location = New System.Drawing.Point(40, 16)
		Me._Image1_2.Name = "_Image1_2"
		Me._Image1_2.Size = New System.Drawing.Size(16, 36)
		Me._Image1_2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me._Image1_2.TabIndex = 15
		Me._Image1_2.TabStop = False
		'
		'_Image1_3
		'
		Me._Image1_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Image1_3.Image = CType(resources.GetObject("_Image1_3.Image"), System.Drawing.Image)
		Me._Image1_3.Location = New System.Drawing.Point(140, 15)
		Me._Image1_3.Name = "_Image1_3"
		Me._Image1_3.Size = New System.Drawing.Size(16, 36)
		Me._Image1_3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me._Image1_3.TabIndex = 16
		Me._Image1_3.TabStop = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me._Command2_0)
		Me.Frame1.Controls.Add(Me._Text2_0)
		Me.Frame1.Controls.Add(Me._Text1_0)
		Me.Frame1.Controls.Add(Me._Image1_1)
		Me.Frame1.Controls.Add(Me._Image1_0)
		Me.Frame1.Controls.Add(Me.ShapeContainer4)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(89, 12)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(201, 71)
		Me.Frame1.TabIndex = 1
		Me.Frame1.TabStop = False
		'
		'_Command2_0
		'
		Me._Command2_0.BackColor = System.Drawing.SystemColors.Control
		Me._Command2_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command2_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Command2_0.Image = CType(resources.GetObject("_Command2_0.Image"), System.Drawing.Image)
		Me._Command2_0.Location = New System.Drawing.Point(85, 10)
		Me._Command2_0.Name = "_Command2_0"
		Me._Command2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command2_0.Size = New System.Drawing.Size(21, 41)
		Me._Command2_0.TabIndex = 13
		Me._Command2_0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me._Command2_0.UseVisualStyleBackColor = False
		'
		'_Text2_0
		'
		Me._Text2_0.AcceptsReturn = True
		Me._Text2_0.BackColor = System.Drawing.SystemColors.Window
		Me._Text2_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._Text2_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._Text2_0.Location = New System.Drawing.Point(160, 15)
		Me._Text2_0.MaxLength = 0
		Me._Text2_0.Name = "_Text2_0"
		Me._Text2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Text2_0.Size = New System.Drawing.Size(37, 20)
		Me._Text2_0.TabIndex = 3
		Me._Text2_0.Text = "A"
		Me._Text2_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'_Text1_0
		'
		Me._Text1_0.AcceptsReturn = True
		Me._Text1_0.BackColor = System.Drawing.SystemColors.Window
		Me._Text1_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._Text1_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._Text1_0.Location = New System.Drawing.Point(5, 15)
		Me._Text1_0.MaxLength = 0
		Me._Text1_0.Name = "_Text1_0"
		Me._Text1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Text1_0.Size = New System.Drawing.Size(37, 20)
		Me._Text1_0.TabIndex = 2
		Me._Text1_0.Text = "A"
		Me._Text1_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'_Image1_1
		'
		Me._Image1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Image1_1.Image = CType(resources.GetObject("_Image1_1.Image"), System.Drawing.Image)
		Me._Image1_1.Location = New System.Drawing.Point(40, 20)
		Me._Image1_1.Name = "_Image1_1"
		Me._Image1_1.Size = New System.Drawing.Size(16, 36)
		Me._Image1_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me._Image1_1.TabIndex = 14
		Me._Image1_1.TabStop = False
		'
		'_Image1_0
		'
		Me._Image1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Image1_0.Image = CType(resources.GetObject("_Image1_0.Image"), System.Drawing.Image)
		Me._Image1_0.Location = New System.Drawing.Point(145, 20)
		Me._Image1_0.Name = "_Image1_0"
		Me._Image1_0.Size = New System.Drawing.Size(16, 36)
		Me._Image1_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me._Image1_0.TabIndex = 15
		Me._Image1_0.TabStop = False
		'
		'Command1
		'
		Me.Command1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Location = New System.Drawing.Point(225, 189)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(60, 22)
		Me.Command1.TabIndex = 0
		Me.Command1.Tag = "546"
		Me.Command1.Text = "&Ok"
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(12, 12)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(88, 16)
		Me.Label1.TabIndex = 18
		Me.Label1.Tag = "925"
		Me.Label1.Text = "Texthöhe"
		'
		'frmSN
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(294, 218)
		Me.Controls.Add(Me.Text3)
		Me.Controls.Add(Me.Frame4)
		Me.Controls.Add(Me.Frame3)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(529, 447)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSN"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Tag = "924"
		Me.Text = "Schnittbezeichnung"
		Me.TopMost = True
		Me.Frame4.ResumeLayout(False)
		Me.Frame4.PerformLayout()
		CType(Me._Image1_7, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._Image1_6, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Frame3.ResumeLayout(False)
		Me.Frame3.PerformLayout()
		CType(Me._Image1_5, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._Image1_4, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Frame2.ResumeLayout(False)
		Me.Frame2.PerformLayout()
		CType(Me._Image1_2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._Image1_3, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		CType(Me._Image1_1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._Image1_0, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents Text3 As System.Windows.Forms.TextBox
	Public WithEvents _Command2_3 As System.Windows.Forms.Button
	Public WithEvents _Text1_3 As System.Windows.Forms.TextBox
	Public WithEvents _Text2_3 As System.Windows.Forms.TextBox
	Public WithEvents _Image1_7 As System.Windows.Forms.PictureBox
	Public WithEvents _Image1_6 As System.Windows.Forms.PictureBox
	Public WithEvents _Line1_3 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents _Command2_2 As System.Windows.Forms.Button
	Public WithEvents _Text1_2 As System.Windows.Forms.TextBox
	Public WithEvents _Text2_2 As System.Windows.Forms.TextBox
	Public WithEvents _Line1_2 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents _Image1_5 As System.Windows.Forms.PictureBox
	Public WithEvents _Image1_4 As System.Windows.Forms.PictureBox
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents _Command2_1 As System.Windows.Forms.Button
	Public WithEvents _Text2_1 As System.Windows.Forms.TextBox
	Public WithEvents _Text1_1 As System.Windows.Forms.TextBox
	Public WithEvents _Image1_2 As System.Windows.Forms.PictureBox
	Public WithEvents _Image1_3 As System.Windows.Forms.PictureBox
	Public WithEvents _Line1_1 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents _Command2_0 As System.Windows.Forms.Button
	Public WithEvents _Text2_0 As System.Windows.Forms.TextBox
	Public WithEvents _Text1_0 As System.Windows.Forms.TextBox
	Public WithEvents _Image1_1 As System.Windows.Forms.PictureBox
	Public WithEvents _Image1_0 As System.Windows.Forms.PictureBox
	Public WithEvents _Line1_0 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents ShapeContainer4 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents ShapeContainer3 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
#End Region
End Class
