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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsFrame))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.ButtonRefresh = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.chkMixed = New System.Windows.Forms.CheckBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageFrame = New System.Windows.Forms.TabPage()
        Me.TabPageLayer = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtBreite = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtTeilungH = New System.Windows.Forms.TextBox()
        Me.txtMassH = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtHoehe = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtTeilungV = New System.Windows.Forms.TextBox()
        Me.txtMassV = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtOb1 = New System.Windows.Forms.TextBox()
        Me.txtOb2 = New System.Windows.Forms.TextBox()
        Me.btOb = New System.Windows.Forms.Button()
        Me.btObS = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtLi1 = New System.Windows.Forms.TextBox()
        Me.txtLi2 = New System.Windows.Forms.TextBox()
        Me.btLi = New System.Windows.Forms.Button()
        Me.btLiS = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtRe1 = New System.Windows.Forms.TextBox()
        Me.txtRe2 = New System.Windows.Forms.TextBox()
        Me.btRe = New System.Windows.Forms.Button()
        Me.btReS = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtUn1 = New System.Windows.Forms.TextBox()
        Me.txtUn2 = New System.Windows.Forms.TextBox()
        Me.btUn = New System.Windows.Forms.Button()
        Me.btUnS = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtHo1 = New System.Windows.Forms.TextBox()
        Me.txtHo2 = New System.Windows.Forms.TextBox()
        Me.btHo = New System.Windows.Forms.Button()
        Me.btHoS = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtVe1 = New System.Windows.Forms.TextBox()
        Me.txtVe2 = New System.Windows.Forms.TextBox()
        Me.btVe = New System.Windows.Forms.Button()
        Me.btVeS = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.ButtonCopyP = New System.Windows.Forms.Button()
        Me.btPic1 = New System.Windows.Forms.Button()
        Me.btPic2 = New System.Windows.Forms.Button()
        Me.btPic3 = New System.Windows.Forms.Button()
        Me.btPic4 = New System.Windows.Forms.Button()
        Me.btPic5 = New System.Windows.Forms.Button()
        Me.btPic6 = New System.Windows.Forms.Button()
        Me.btPic7 = New System.Windows.Forms.Button()
        Me.btPic8 = New System.Windows.Forms.Button()
        Me.btPic9 = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.chkKlinkung = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnGetPoint = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtPoint1 = New System.Windows.Forms.TextBox()
        Me.btnGetPoint2 = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtPoint2 = New System.Windows.Forms.TextBox()
        Me.lblOffset = New System.Windows.Forms.Label()
        Me.txtOffset = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkDimensions = New System.Windows.Forms.CheckBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.txtDimStyle = New System.Windows.Forms.TextBox()
        Me.txtScale = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.btnScriptSave = New System.Windows.Forms.Button()
        Me.btnScriptGet = New System.Windows.Forms.Button()
        Me.txtXmlFile = New System.Windows.Forms.TextBox()
        Me.txtTrans1 = New System.Windows.Forms.TextBox()
        Me.txtTrans2 = New System.Windows.Forms.TextBox()
        Me.GroupBoxLayers = New System.Windows.Forms.GroupBox()
        Me.TextBoxLay1 = New System.Windows.Forms.TextBox()
        Me.ButtonLay1 = New System.Windows.Forms.Button()
        Me.TextBoxLay2 = New System.Windows.Forms.TextBox()
        Me.ButtonLay2 = New System.Windows.Forms.Button()
        Me.TextBoxLay3 = New System.Windows.Forms.TextBox()
        Me.ButtonLay3 = New System.Windows.Forms.Button()
        Me.TextBoxLay4 = New System.Windows.Forms.TextBox()
        Me.ButtonLay4 = New System.Windows.Forms.Button()
        Me.TextBoxLay5 = New System.Windows.Forms.TextBox()
        Me.ButtonLay5 = New System.Windows.Forms.Button()
        Me.TextBoxLay6 = New System.Windows.Forms.TextBox()
        Me.ButtonLay6 = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txt1 = New System.Windows.Forms.TextBox()
        Me.txt1b = New System.Windows.Forms.TextBox()
        Me.bt1 = New System.Windows.Forms.Button()
        Me.btS1 = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txt2 = New System.Windows.Forms.TextBox()
        Me.txt2b = New System.Windows.Forms.TextBox()
        Me.bt2 = New System.Windows.Forms.Button()
        Me.btS2 = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txt3 = New System.Windows.Forms.TextBox()
        Me.txt3b = New System.Windows.Forms.TextBox()
        Me.bt3 = New System.Windows.Forms.Button()
        Me.btS3 = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txt4 = New System.Windows.Forms.TextBox()
        Me.txt4b = New System.Windows.Forms.TextBox()
        Me.bt4 = New System.Windows.Forms.Button()
        Me.btS4 = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txt5 = New System.Windows.Forms.TextBox()
        Me.txt5b = New System.Windows.Forms.TextBox()
        Me.bt5 = New System.Windows.Forms.Button()
        Me.btS5 = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txt6 = New System.Windows.Forms.TextBox()
        Me.txt6b = New System.Windows.Forms.TextBox()
        Me.bt6 = New System.Windows.Forms.Button()
        Me.btS6 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ChkClose = New System.Windows.Forms.CheckBox()
        Me.btDraw = New System.Windows.Forms.Button()
        Me.BtEscape = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPageFrame.SuspendLayout()
        Me.TabPageLayer.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBoxLayers.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "OL1.bmp")
        Me.ImageList1.Images.SetKeyName(1, "OL2.bmp")
        Me.ImageList1.Images.SetKeyName(2, "OL3.bmp")
        Me.ImageList1.Images.SetKeyName(3, "ML1.bmp")
        Me.ImageList1.Images.SetKeyName(4, "ML2.bmp")
        Me.ImageList1.Images.SetKeyName(5, "UL1.bmp")
        Me.ImageList1.Images.SetKeyName(6, "UL2.bmp")
        Me.ImageList1.Images.SetKeyName(7, "UL3.bmp")
        Me.ImageList1.Images.SetKeyName(8, "OM1.bmp")
        Me.ImageList1.Images.SetKeyName(9, "OM2.bmp")
        Me.ImageList1.Images.SetKeyName(10, "MM1.bmp")
        Me.ImageList1.Images.SetKeyName(11, "MM2.bmp")
        Me.ImageList1.Images.SetKeyName(12, "UM1.bmp")
        Me.ImageList1.Images.SetKeyName(13, "UM2.bmp")
        Me.ImageList1.Images.SetKeyName(14, "OR1.bmp")
        Me.ImageList1.Images.SetKeyName(15, "OR2.bmp")
        Me.ImageList1.Images.SetKeyName(16, "OR3.bmp")
        Me.ImageList1.Images.SetKeyName(17, "MR1.bmp")
        Me.ImageList1.Images.SetKeyName(18, "MR2.bmp")
        Me.ImageList1.Images.SetKeyName(19, "UR1.bmp")
        Me.ImageList1.Images.SetKeyName(20, "UR2.bmp")
        Me.ImageList1.Images.SetKeyName(21, "UR3.bmp")
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "Refresh.bmp")
        Me.ImageList2.Images.SetKeyName(1, "Copy.bmp")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.Text = "Lieferant:"
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        '
        'ComboBox1
        '
        Me.ComboBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(66, 6)
        Me.ComboBox1.Size = New System.Drawing.Size(200, 21)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.TabIndex = 1
        '
        'ButtonRefresh
        '
        Me.ButtonRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonRefresh.ImageKey = "Refresh.bmp"
        Me.ButtonRefresh.ImageList = Me.ImageList2
        Me.ButtonRefresh.Location = New System.Drawing.Point(272, 5)
        Me.ButtonRefresh.Size = New System.Drawing.Size(23, 23)
        Me.ButtonRefresh.UseVisualStyleBackColor = True
        Me.ButtonRefresh.Name = "ButtonRefresh"
        Me.ButtonRefresh.TabIndex = 2
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 36)
        Me.Label14.Size = New System.Drawing.Size(44, 13)
        Me.Label14.Text = "System:"
        Me.Label14.Name = "Label14"
        Me.Label14.TabIndex = 3
        '
        'ComboBox2
        '
        Me.ComboBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(66, 33)
        Me.ComboBox2.Size = New System.Drawing.Size(200, 21)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.TabIndex = 4
        '
        'chkMixed
        '
        Me.chkMixed.AutoSize = True
        Me.chkMixed.Location = New System.Drawing.Point(66, 59)
        Me.chkMixed.Size = New System.Drawing.Size(130, 17)
        Me.chkMixed.Text = "Bibliotheken mischen"
        Me.chkMixed.UseVisualStyleBackColor = True
        Me.chkMixed.Name = "chkMixed"
        Me.chkMixed.TabIndex = 5
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPageFrame)
        Me.TabControl1.Controls.Add(Me.TabPageLayer)
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Location = New System.Drawing.Point(3, 80)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(294, 516)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.TabIndex = 6
        '
        'TabPageFrame
        '
        Me.TabPageFrame.Controls.Add(Me.Label3)
        Me.TabPageFrame.Controls.Add(Me.txtBreite)
        Me.TabPageFrame.Controls.Add(Me.Label2)
        Me.TabPageFrame.Controls.Add(Me.txtTeilungH)
        Me.TabPageFrame.Controls.Add(Me.txtMassH)
        Me.TabPageFrame.Controls.Add(Me.Label5)
        Me.TabPageFrame.Controls.Add(Me.txtHoehe)
        Me.TabPageFrame.Controls.Add(Me.Label4)
        Me.TabPageFrame.Controls.Add(Me.txtTeilungV)
        Me.TabPageFrame.Controls.Add(Me.txtMassV)
        Me.TabPageFrame.Controls.Add(Me.Label7)
        Me.TabPageFrame.Controls.Add(Me.Label13)
        Me.TabPageFrame.Controls.Add(Me.Label6)
        Me.TabPageFrame.Controls.Add(Me.txtOb1)
        Me.TabPageFrame.Controls.Add(Me.txtOb2)
        Me.TabPageFrame.Controls.Add(Me.btOb)
        Me.TabPageFrame.Controls.Add(Me.btObS)
        Me.TabPageFrame.Controls.Add(Me.Label8)
        Me.TabPageFrame.Controls.Add(Me.txtLi1)
        Me.TabPageFrame.Controls.Add(Me.txtLi2)
        Me.TabPageFrame.Controls.Add(Me.btLi)
        Me.TabPageFrame.Controls.Add(Me.btLiS)
        Me.TabPageFrame.Controls.Add(Me.Label9)
        Me.TabPageFrame.Controls.Add(Me.txtRe1)
        Me.TabPageFrame.Controls.Add(Me.txtRe2)
        Me.TabPageFrame.Controls.Add(Me.btRe)
        Me.TabPageFrame.Controls.Add(Me.btReS)
        Me.TabPageFrame.Controls.Add(Me.Label10)
        Me.TabPageFrame.Controls.Add(Me.txtUn1)
        Me.TabPageFrame.Controls.Add(Me.txtUn2)
        Me.TabPageFrame.Controls.Add(Me.btUn)
        Me.TabPageFrame.Controls.Add(Me.btUnS)
        Me.TabPageFrame.Controls.Add(Me.Label11)
        Me.TabPageFrame.Controls.Add(Me.txtHo1)
        Me.TabPageFrame.Controls.Add(Me.txtHo2)
        Me.TabPageFrame.Controls.Add(Me.btHo)
        Me.TabPageFrame.Controls.Add(Me.btHoS)
        Me.TabPageFrame.Controls.Add(Me.Label12)
        Me.TabPageFrame.Controls.Add(Me.txtVe1)
        Me.TabPageFrame.Controls.Add(Me.txtVe2)
        Me.TabPageFrame.Controls.Add(Me.btVe)
        Me.TabPageFrame.Controls.Add(Me.btVeS)
        Me.TabPageFrame.Controls.Add(Me.btnReset)
        Me.TabPageFrame.Controls.Add(Me.ButtonCopyP)
        Me.TabPageFrame.Controls.Add(Me.btPic1)
        Me.TabPageFrame.Controls.Add(Me.btPic2)
        Me.TabPageFrame.Controls.Add(Me.btPic3)
        Me.TabPageFrame.Controls.Add(Me.btPic4)
        Me.TabPageFrame.Controls.Add(Me.btPic5)
        Me.TabPageFrame.Controls.Add(Me.btPic6)
        Me.TabPageFrame.Controls.Add(Me.btPic7)
        Me.TabPageFrame.Controls.Add(Me.btPic8)
        Me.TabPageFrame.Controls.Add(Me.btPic9)
        Me.TabPageFrame.Controls.Add(Me.PictureBox1)
        Me.TabPageFrame.Controls.Add(Me.chkKlinkung)
        Me.TabPageFrame.Controls.Add(Me.GroupBox1)
        Me.TabPageFrame.Controls.Add(Me.GroupBox2)
        Me.TabPageFrame.Controls.Add(Me.GroupBox3)
        Me.TabPageFrame.Controls.Add(Me.GroupBox4)
        Me.TabPageFrame.Controls.Add(Me.txtTrans1)
        Me.TabPageFrame.Controls.Add(Me.txtTrans2)
        Me.TabPageFrame.AutoScroll = True
        Me.TabPageFrame.Location = New System.Drawing.Point(4, 22)
        Me.TabPageFrame.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageFrame.Size = New System.Drawing.Size(286, 490)
        Me.TabPageFrame.Text = "Rahmen"
        Me.TabPageFrame.UseVisualStyleBackColor = True
        Me.TabPageFrame.Name = "TabPageFrame"
        Me.TabPageFrame.TabIndex = 0
        '
        'TabPageLayer
        '
        Me.TabPageLayer.Controls.Add(Me.GroupBoxLayers)
        Me.TabPageLayer.Controls.Add(Me.GroupBox5)
        Me.TabPageLayer.AutoScroll = True
        Me.TabPageLayer.Location = New System.Drawing.Point(4, 22)
        Me.TabPageLayer.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageLayer.Size = New System.Drawing.Size(286, 490)
        Me.TabPageLayer.Text = "Layer"
        Me.TabPageLayer.UseVisualStyleBackColor = True
        Me.TabPageLayer.Name = "TabPageLayer"
        Me.TabPageLayer.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 9)
        Me.Label3.Size = New System.Drawing.Size(37, 13)
        Me.Label3.Text = "Breite:"
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 0
        '
        'txtBreite
        '
        Me.txtBreite.Location = New System.Drawing.Point(52, 6)
        Me.txtBreite.Size = New System.Drawing.Size(64, 20)
        Me.txtBreite.Text = "1000"
        Me.txtBreite.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtBreite.Name = "txtBreite"
        Me.txtBreite.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(122, 9)
        Me.Label2.Size = New System.Drawing.Size(45, 13)
        Me.Label2.Text = "Teilung:"
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        '
        'txtTeilungH
        '
        Me.txtTeilungH.Location = New System.Drawing.Point(170, 6)
        Me.txtTeilungH.Size = New System.Drawing.Size(30, 20)
        Me.txtTeilungH.Text = "2"
        Me.txtTeilungH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtTeilungH.Name = "txtTeilungH"
        Me.txtTeilungH.TabIndex = 3
        '
        'txtMassH
        '
        Me.txtMassH.Location = New System.Drawing.Point(204, 6)
        Me.txtMassH.ReadOnly = True
        Me.txtMassH.Size = New System.Drawing.Size(62, 20)
        Me.txtMassH.TabStop = False
        Me.txtMassH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtMassH.Name = "txtMassH"
        Me.txtMassH.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 35)
        Me.Label5.Size = New System.Drawing.Size(36, 13)
        Me.Label5.Text = "Höhe:"
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 5
        '
        'txtHoehe
        '
        Me.txtHoehe.Location = New System.Drawing.Point(52, 32)
        Me.txtHoehe.Size = New System.Drawing.Size(64, 20)
        Me.txtHoehe.Text = "2000"
        Me.txtHoehe.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtHoehe.Name = "txtHoehe"
        Me.txtHoehe.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(122, 35)
        Me.Label4.Size = New System.Drawing.Size(45, 13)
        Me.Label4.Text = "Teilung:"
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 7
        '
        'txtTeilungV
        '
        Me.txtTeilungV.Location = New System.Drawing.Point(170, 32)
        Me.txtTeilungV.Size = New System.Drawing.Size(30, 20)
        Me.txtTeilungV.Text = "2"
        Me.txtTeilungV.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtTeilungV.Name = "txtTeilungV"
        Me.txtTeilungV.TabIndex = 8
        '
        'txtMassV
        '
        Me.txtMassV.Location = New System.Drawing.Point(204, 32)
        Me.txtMassV.ReadOnly = True
        Me.txtMassV.Size = New System.Drawing.Size(62, 20)
        Me.txtMassV.TabStop = False
        Me.txtMassV.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtMassV.Name = "txtMassV"
        Me.txtMassV.TabIndex = 9
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(52, 60)
        Me.Label7.Size = New System.Drawing.Size(30, 13)
        Me.Label7.Text = "Profil"
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 10
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(196, 60)
        Me.Label13.Size = New System.Drawing.Size(70, 13)
        Me.Label13.Text = "Bibl. / Zchn."
        Me.Label13.Name = "Label13"
        Me.Label13.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 79)
        Me.Label6.Size = New System.Drawing.Size(44, 13)
        Me.Label6.Text = "Oben:"
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 12
        '
        'txtOb1
        '
        Me.txtOb1.BackColor = System.Drawing.Color.White
        Me.txtOb1.Location = New System.Drawing.Point(52, 76)
        Me.txtOb1.ReadOnly = True
        Me.txtOb1.Size = New System.Drawing.Size(138, 20)
        Me.txtOb1.Name = "txtOb1"
        Me.txtOb1.TabIndex = 13
        '
        'txtOb2
        '
        Me.txtOb2.Location = New System.Drawing.Point(52, 76)
        Me.txtOb2.Size = New System.Drawing.Size(138, 20)
        Me.txtOb2.Visible = False
        Me.txtOb2.Name = "txtOb2"
        Me.txtOb2.TabIndex = 14
        '
        'btOb
        '
        Me.btOb.Location = New System.Drawing.Point(196, 75)
        Me.btOb.Size = New System.Drawing.Size(34, 22)
        Me.btOb.Text = "..."
        Me.btOb.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btOb, "Profil aus der Bibliothek wählen")
        Me.btOb.Name = "btOb"
        Me.btOb.TabIndex = 15
        '
        'btObS
        '
        Me.btObS.Location = New System.Drawing.Point(232, 75)
        Me.btObS.Size = New System.Drawing.Size(34, 22)
        Me.btObS.Text = "<"
        Me.btObS.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btObS, "Profil aus der Zeichnung wählen")
        Me.btObS.Name = "btObS"
        Me.btObS.TabIndex = 16
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 104)
        Me.Label8.Size = New System.Drawing.Size(44, 13)
        Me.Label8.Text = "Links:"
        Me.Label8.Name = "Label8"
        Me.Label8.TabIndex = 17
        '
        'txtLi1
        '
        Me.txtLi1.Enabled = False
        Me.txtLi1.Location = New System.Drawing.Point(52, 101)
        Me.txtLi1.ReadOnly = True
        Me.txtLi1.Size = New System.Drawing.Size(138, 20)
        Me.txtLi1.Name = "txtLi1"
        Me.txtLi1.TabIndex = 18
        '
        'txtLi2
        '
        Me.txtLi2.Location = New System.Drawing.Point(52, 101)
        Me.txtLi2.Size = New System.Drawing.Size(138, 20)
        Me.txtLi2.Visible = False
        Me.txtLi2.Name = "txtLi2"
        Me.txtLi2.TabIndex = 19
        '
        'btLi
        '
        Me.btLi.Enabled = False
        Me.btLi.Location = New System.Drawing.Point(196, 100)
        Me.btLi.Size = New System.Drawing.Size(34, 22)
        Me.btLi.Text = "..."
        Me.btLi.UseVisualStyleBackColor = True
        Me.btLi.Name = "btLi"
        Me.btLi.TabIndex = 20
        '
        'btLiS
        '
        Me.btLiS.Enabled = False
        Me.btLiS.Location = New System.Drawing.Point(232, 100)
        Me.btLiS.Size = New System.Drawing.Size(34, 22)
        Me.btLiS.Text = "<"
        Me.btLiS.UseVisualStyleBackColor = True
        Me.btLiS.Name = "btLiS"
        Me.btLiS.TabIndex = 21
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 129)
        Me.Label9.Size = New System.Drawing.Size(44, 13)
        Me.Label9.Text = "Rechts:"
        Me.Label9.Name = "Label9"
        Me.Label9.TabIndex = 22
        '
        'txtRe1
        '
        Me.txtRe1.Enabled = False
        Me.txtRe1.Location = New System.Drawing.Point(52, 126)
        Me.txtRe1.ReadOnly = True
        Me.txtRe1.Size = New System.Drawing.Size(138, 20)
        Me.txtRe1.Name = "txtRe1"
        Me.txtRe1.TabIndex = 23
        '
        'txtRe2
        '
        Me.txtRe2.Location = New System.Drawing.Point(52, 126)
        Me.txtRe2.Size = New System.Drawing.Size(138, 20)
        Me.txtRe2.Visible = False
        Me.txtRe2.Name = "txtRe2"
        Me.txtRe2.TabIndex = 24
        '
        'btRe
        '
        Me.btRe.Enabled = False
        Me.btRe.Location = New System.Drawing.Point(196, 125)
        Me.btRe.Size = New System.Drawing.Size(34, 22)
        Me.btRe.Text = "..."
        Me.btRe.UseVisualStyleBackColor = True
        Me.btRe.Name = "btRe"
        Me.btRe.TabIndex = 25
        '
        'btReS
        '
        Me.btReS.Enabled = False
        Me.btReS.Location = New System.Drawing.Point(232, 125)
        Me.btReS.Size = New System.Drawing.Size(34, 22)
        Me.btReS.Text = "<"
        Me.btReS.UseVisualStyleBackColor = True
        Me.btReS.Name = "btReS"
        Me.btReS.TabIndex = 26
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 154)
        Me.Label10.Size = New System.Drawing.Size(44, 13)
        Me.Label10.Text = "Unten:"
        Me.Label10.Name = "Label10"
        Me.Label10.TabIndex = 27
        '
        'txtUn1
        '
        Me.txtUn1.Enabled = False
        Me.txtUn1.Location = New System.Drawing.Point(52, 151)
        Me.txtUn1.ReadOnly = True
        Me.txtUn1.Size = New System.Drawing.Size(138, 20)
        Me.txtUn1.Name = "txtUn1"
        Me.txtUn1.TabIndex = 28
        '
        'txtUn2
        '
        Me.txtUn2.Location = New System.Drawing.Point(52, 151)
        Me.txtUn2.Size = New System.Drawing.Size(138, 20)
        Me.txtUn2.Visible = False
        Me.txtUn2.Name = "txtUn2"
        Me.txtUn2.TabIndex = 29
        '
        'btUn
        '
        Me.btUn.Enabled = False
        Me.btUn.Location = New System.Drawing.Point(196, 150)
        Me.btUn.Size = New System.Drawing.Size(34, 22)
        Me.btUn.Text = "..."
        Me.btUn.UseVisualStyleBackColor = True
        Me.btUn.Name = "btUn"
        Me.btUn.TabIndex = 30
        '
        'btUnS
        '
        Me.btUnS.Enabled = False
        Me.btUnS.Location = New System.Drawing.Point(232, 150)
        Me.btUnS.Size = New System.Drawing.Size(34, 22)
        Me.btUnS.Text = "<"
        Me.btUnS.UseVisualStyleBackColor = True
        Me.btUnS.Name = "btUnS"
        Me.btUnS.TabIndex = 31
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 179)
        Me.Label11.Size = New System.Drawing.Size(44, 13)
        Me.Label11.Text = "Horiz.:"
        Me.Label11.Name = "Label11"
        Me.Label11.TabIndex = 32
        '
        'txtHo1
        '
        Me.txtHo1.Enabled = False
        Me.txtHo1.Location = New System.Drawing.Point(52, 176)
        Me.txtHo1.ReadOnly = True
        Me.txtHo1.Size = New System.Drawing.Size(138, 20)
        Me.txtHo1.Name = "txtHo1"
        Me.txtHo1.TabIndex = 33
        '
        'txtHo2
        '
        Me.txtHo2.Location = New System.Drawing.Point(52, 176)
        Me.txtHo2.Size = New System.Drawing.Size(138, 20)
        Me.txtHo2.Visible = False
        Me.txtHo2.Name = "txtHo2"
        Me.txtHo2.TabIndex = 34
        '
        'btHo
        '
        Me.btHo.Enabled = False
        Me.btHo.Location = New System.Drawing.Point(196, 175)
        Me.btHo.Size = New System.Drawing.Size(34, 22)
        Me.btHo.Text = "..."
        Me.btHo.UseVisualStyleBackColor = True
        Me.btHo.Name = "btHo"
        Me.btHo.TabIndex = 35
        '
        'btHoS
        '
        Me.btHoS.Enabled = False
        Me.btHoS.Location = New System.Drawing.Point(232, 175)
        Me.btHoS.Size = New System.Drawing.Size(34, 22)
        Me.btHoS.Text = "<"
        Me.btHoS.UseVisualStyleBackColor = True
        Me.btHoS.Name = "btHoS"
        Me.btHoS.TabIndex = 36
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 204)
        Me.Label12.Size = New System.Drawing.Size(44, 13)
        Me.Label12.Text = "Vert.:"
        Me.Label12.Name = "Label12"
        Me.Label12.TabIndex = 37
        '
        'txtVe1
        '
        Me.txtVe1.Enabled = False
        Me.txtVe1.Location = New System.Drawing.Point(52, 201)
        Me.txtVe1.ReadOnly = True
        Me.txtVe1.Size = New System.Drawing.Size(138, 20)
        Me.txtVe1.Name = "txtVe1"
        Me.txtVe1.TabIndex = 38
        '
        'txtVe2
        '
        Me.txtVe2.Location = New System.Drawing.Point(52, 201)
        Me.txtVe2.Size = New System.Drawing.Size(138, 20)
        Me.txtVe2.Visible = False
        Me.txtVe2.Name = "txtVe2"
        Me.txtVe2.TabIndex = 39
        '
        'btVe
        '
        Me.btVe.Enabled = False
        Me.btVe.Location = New System.Drawing.Point(196, 200)
        Me.btVe.Size = New System.Drawing.Size(34, 22)
        Me.btVe.Text = "..."
        Me.btVe.UseVisualStyleBackColor = True
        Me.btVe.Name = "btVe"
        Me.btVe.TabIndex = 40
        '
        'btVeS
        '
        Me.btVeS.Enabled = False
        Me.btVeS.Location = New System.Drawing.Point(232, 200)
        Me.btVeS.Size = New System.Drawing.Size(34, 22)
        Me.btVeS.Text = "<"
        Me.btVeS.UseVisualStyleBackColor = True
        Me.btVeS.Name = "btVeS"
        Me.btVeS.TabIndex = 41
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(6, 227)
        Me.btnReset.Size = New System.Drawing.Size(100, 23)
        Me.btnReset.Text = "Zurücksetzen"
        Me.btnReset.UseVisualStyleBackColor = True
        Me.btnReset.Name = "btnReset"
        Me.btnReset.TabIndex = 42
        '
        'ButtonCopyP
        '
        Me.ButtonCopyP.ImageKey = "Copy.bmp"
        Me.ButtonCopyP.ImageList = Me.ImageList2
        Me.ButtonCopyP.Location = New System.Drawing.Point(243, 227)
        Me.ButtonCopyP.Size = New System.Drawing.Size(23, 23)
        Me.ButtonCopyP.UseVisualStyleBackColor = True
        Me.ButtonCopyP.Name = "ButtonCopyP"
        Me.ButtonCopyP.TabIndex = 43
        '
        'btPic1
        '
        Me.btPic1.ImageKey = "OL1.bmp"
        Me.btPic1.ImageList = Me.ImageList1
        Me.btPic1.Location = New System.Drawing.Point(10, 262)
        Me.btPic1.Size = New System.Drawing.Size(36, 36)
        Me.btPic1.UseVisualStyleBackColor = True
        Me.btPic1.Name = "btPic1"
        Me.btPic1.TabIndex = 44
        '
        'btPic2
        '
        Me.btPic2.ImageKey = "ML1.bmp"
        Me.btPic2.ImageList = Me.ImageList1
        Me.btPic2.Location = New System.Drawing.Point(10, 298)
        Me.btPic2.Size = New System.Drawing.Size(36, 36)
        Me.btPic2.UseVisualStyleBackColor = True
        Me.btPic2.Name = "btPic2"
        Me.btPic2.TabIndex = 45
        '
        'btPic3
        '
        Me.btPic3.ImageKey = "UL1.bmp"
        Me.btPic3.ImageList = Me.ImageList1
        Me.btPic3.Location = New System.Drawing.Point(10, 334)
        Me.btPic3.Size = New System.Drawing.Size(36, 36)
        Me.btPic3.UseVisualStyleBackColor = True
        Me.btPic3.Name = "btPic3"
        Me.btPic3.TabIndex = 46
        '
        'btPic4
        '
        Me.btPic4.ImageKey = "OM1.bmp"
        Me.btPic4.ImageList = Me.ImageList1
        Me.btPic4.Location = New System.Drawing.Point(46, 262)
        Me.btPic4.Size = New System.Drawing.Size(36, 36)
        Me.btPic4.UseVisualStyleBackColor = True
        Me.btPic4.Name = "btPic4"
        Me.btPic4.TabIndex = 47
        '
        'btPic5
        '
        Me.btPic5.ImageKey = "MM1.bmp"
        Me.btPic5.ImageList = Me.ImageList1
        Me.btPic5.Location = New System.Drawing.Point(46, 298)
        Me.btPic5.Size = New System.Drawing.Size(36, 36)
        Me.btPic5.UseVisualStyleBackColor = True
        Me.btPic5.Name = "btPic5"
        Me.btPic5.TabIndex = 48
        '
        'btPic6
        '
        Me.btPic6.ImageKey = "UM1.bmp"
        Me.btPic6.ImageList = Me.ImageList1
        Me.btPic6.Location = New System.Drawing.Point(46, 334)
        Me.btPic6.Size = New System.Drawing.Size(36, 36)
        Me.btPic6.UseVisualStyleBackColor = True
        Me.btPic6.Name = "btPic6"
        Me.btPic6.TabIndex = 49
        '
        'btPic7
        '
        Me.btPic7.ImageKey = "OR1.bmp"
        Me.btPic7.ImageList = Me.ImageList1
        Me.btPic7.Location = New System.Drawing.Point(82, 262)
        Me.btPic7.Size = New System.Drawing.Size(36, 36)
        Me.btPic7.UseVisualStyleBackColor = True
        Me.btPic7.Name = "btPic7"
        Me.btPic7.TabIndex = 50
        '
        'btPic8
        '
        Me.btPic8.ImageKey = "MR1.bmp"
        Me.btPic8.ImageList = Me.ImageList1
        Me.btPic8.Location = New System.Drawing.Point(82, 298)
        Me.btPic8.Size = New System.Drawing.Size(36, 36)
        Me.btPic8.UseVisualStyleBackColor = True
        Me.btPic8.Name = "btPic8"
        Me.btPic8.TabIndex = 51
        '
        'btPic9
        '
        Me.btPic9.ImageKey = "UR1.bmp"
        Me.btPic9.ImageList = Me.ImageList1
        Me.btPic9.Location = New System.Drawing.Point(82, 334)
        Me.btPic9.Size = New System.Drawing.Size(36, 36)
        Me.btPic9.UseVisualStyleBackColor = True
        Me.btPic9.Name = "btPic9"
        Me.btPic9.TabIndex = 52
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(6, 258)
        Me.PictureBox1.Size = New System.Drawing.Size(116, 116)
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabIndex = 53
        '
        'chkKlinkung
        '
        Me.chkKlinkung.AutoSize = True
        Me.chkKlinkung.Location = New System.Drawing.Point(6, 380)
        Me.chkKlinkung.Size = New System.Drawing.Size(110, 17)
        Me.chkKlinkung.Text = "Klinkung T-Stöße"
        Me.chkKlinkung.UseVisualStyleBackColor = True
        Me.chkKlinkung.Name = "chkKlinkung"
        Me.chkKlinkung.TabIndex = 54
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnGetPoint)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.txtPoint1)
        Me.GroupBox1.Controls.Add(Me.btnGetPoint2)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.txtPoint2)
        Me.GroupBox1.Controls.Add(Me.lblOffset)
        Me.GroupBox1.Controls.Add(Me.txtOffset)
        Me.GroupBox1.Location = New System.Drawing.Point(128, 254)
        Me.GroupBox1.Size = New System.Drawing.Size(138, 120)
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Einfügepunkt"
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabIndex = 55
        '
        'btnGetPoint
        '
        Me.btnGetPoint.Location = New System.Drawing.Point(6, 17)
        Me.btnGetPoint.Size = New System.Drawing.Size(26, 23)
        Me.btnGetPoint.Text = "+"
        Me.btnGetPoint.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnGetPoint, "Ecke unten links in der Zeichnung wählen")
        Me.btnGetPoint.Name = "btnGetPoint"
        Me.btnGetPoint.TabIndex = 0
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(36, 22)
        Me.Label15.Size = New System.Drawing.Size(87, 13)
        Me.Label15.Text = "Ecke unten links"
        Me.Label15.Name = "Label15"
        Me.Label15.TabIndex = 1
        '
        'txtPoint1
        '
        Me.txtPoint1.Location = New System.Drawing.Point(36, 17)
        Me.txtPoint1.Size = New System.Drawing.Size(20, 20)
        Me.txtPoint1.Visible = False
        Me.txtPoint1.Name = "txtPoint1"
        Me.txtPoint1.TabIndex = 2
        '
        'btnGetPoint2
        '
        Me.btnGetPoint2.Location = New System.Drawing.Point(6, 45)
        Me.btnGetPoint2.Size = New System.Drawing.Size(26, 23)
        Me.btnGetPoint2.Text = "+"
        Me.btnGetPoint2.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnGetPoint2, "Punkt in einem umgrenzten Feld wählen")
        Me.btnGetPoint2.Name = "btnGetPoint2"
        Me.btnGetPoint2.TabIndex = 3
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(36, 50)
        Me.Label16.Size = New System.Drawing.Size(74, 13)
        Me.Label16.Text = "Punkt im Feld"
        Me.Label16.Name = "Label16"
        Me.Label16.TabIndex = 4
        '
        'txtPoint2
        '
        Me.txtPoint2.Location = New System.Drawing.Point(36, 45)
        Me.txtPoint2.Size = New System.Drawing.Size(20, 20)
        Me.txtPoint2.Visible = False
        Me.txtPoint2.Name = "txtPoint2"
        Me.txtPoint2.TabIndex = 5
        '
        'lblOffset
        '
        Me.lblOffset.AutoSize = True
        Me.lblOffset.Location = New System.Drawing.Point(6, 82)
        Me.lblOffset.Size = New System.Drawing.Size(46, 13)
        Me.lblOffset.Text = "Abstand:"
        Me.lblOffset.Visible = False
        Me.lblOffset.Name = "lblOffset"
        Me.lblOffset.TabIndex = 6
        '
        'txtOffset
        '
        Me.txtOffset.Location = New System.Drawing.Point(62, 79)
        Me.txtOffset.Size = New System.Drawing.Size(68, 20)
        Me.txtOffset.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtOffset.Visible = False
        Me.txtOffset.Name = "txtOffset"
        Me.txtOffset.TabIndex = 7
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkDimensions)
        Me.GroupBox2.Controls.Add(Me.PictureBox2)
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.Controls.Add(Me.RadioButton2)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 402)
        Me.GroupBox2.Size = New System.Drawing.Size(128, 92)
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Bemaßung"
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabIndex = 56
        '
        'chkDimensions
        '
        Me.chkDimensions.AutoSize = True
        Me.chkDimensions.Checked = True
        Me.chkDimensions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDimensions.Location = New System.Drawing.Point(8, 19)
        Me.chkDimensions.Size = New System.Drawing.Size(72, 17)
        Me.chkDimensions.Text = "Bemaßen"
        Me.chkDimensions.UseVisualStyleBackColor = True
        Me.chkDimensions.Name = "chkDimensions"
        Me.chkDimensions.TabIndex = 0
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(100, 17)
        Me.PictureBox2.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabIndex = 1
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(8, 42)
        Me.RadioButton1.Size = New System.Drawing.Size(68, 17)
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Achsmaß"
        Me.RadioButton1.UseVisualStyleBackColor = True
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 2
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(8, 65)
        Me.RadioButton2.Size = New System.Drawing.Size(62, 17)
        Me.RadioButton2.Text = "Ansicht"
        Me.RadioButton2.UseVisualStyleBackColor = True
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 3
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.PictureBox3)
        Me.GroupBox3.Controls.Add(Me.txtDimStyle)
        Me.GroupBox3.Controls.Add(Me.txtScale)
        Me.GroupBox3.Location = New System.Drawing.Point(138, 402)
        Me.GroupBox3.Size = New System.Drawing.Size(128, 92)
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Stil / Maßstab"
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabIndex = 57
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(6, 19)
        Me.PictureBox3.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox3.TabStop = False
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.TabIndex = 0
        '
        'txtDimStyle
        '
        Me.txtDimStyle.Location = New System.Drawing.Point(30, 19)
        Me.txtDimStyle.ReadOnly = True
        Me.txtDimStyle.Size = New System.Drawing.Size(90, 20)
        Me.txtDimStyle.Name = "txtDimStyle"
        Me.txtDimStyle.TabIndex = 1
        '
        'txtScale
        '
        Me.txtScale.Location = New System.Drawing.Point(30, 49)
        Me.txtScale.ReadOnly = True
        Me.txtScale.Size = New System.Drawing.Size(90, 20)
        Me.txtScale.Name = "txtScale"
        Me.txtScale.TabIndex = 2
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnScriptSave)
        Me.GroupBox4.Controls.Add(Me.btnScriptGet)
        Me.GroupBox4.Controls.Add(Me.txtXmlFile)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 500)
        Me.GroupBox4.Size = New System.Drawing.Size(260, 76)
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Skript"
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabIndex = 58
        '
        'btnScriptSave
        '
        Me.btnScriptSave.Enabled = False
        Me.btnScriptSave.Location = New System.Drawing.Point(6, 17)
        Me.btnScriptSave.Size = New System.Drawing.Size(121, 23)
        Me.btnScriptSave.Text = "Speichern"
        Me.btnScriptSave.UseVisualStyleBackColor = True
        Me.btnScriptSave.Name = "btnScriptSave"
        Me.btnScriptSave.TabIndex = 0
        '
        'btnScriptGet
        '
        Me.btnScriptGet.Location = New System.Drawing.Point(133, 17)
        Me.btnScriptGet.Size = New System.Drawing.Size(121, 23)
        Me.btnScriptGet.Text = "Laden"
        Me.btnScriptGet.UseVisualStyleBackColor = True
        Me.btnScriptGet.Name = "btnScriptGet"
        Me.btnScriptGet.TabIndex = 1
        '
        'txtXmlFile
        '
        Me.txtXmlFile.Location = New System.Drawing.Point(6, 46)
        Me.txtXmlFile.Size = New System.Drawing.Size(248, 20)
        Me.txtXmlFile.Name = "txtXmlFile"
        Me.txtXmlFile.TabIndex = 2
        '
        'txtTrans1
        '
        Me.txtTrans1.Location = New System.Drawing.Point(6, 582)
        Me.txtTrans1.Size = New System.Drawing.Size(60, 20)
        Me.txtTrans1.Visible = False
        Me.txtTrans1.Name = "txtTrans1"
        Me.txtTrans1.TabIndex = 59
        '
        'txtTrans2
        '
        Me.txtTrans2.Location = New System.Drawing.Point(70, 582)
        Me.txtTrans2.Size = New System.Drawing.Size(60, 20)
        Me.txtTrans2.Visible = False
        Me.txtTrans2.Name = "txtTrans2"
        Me.txtTrans2.TabIndex = 60
        '
        'GroupBoxLayers
        '
        Me.GroupBoxLayers.Controls.Add(Me.TextBoxLay1)
        Me.GroupBoxLayers.Controls.Add(Me.ButtonLay1)
        Me.GroupBoxLayers.Controls.Add(Me.TextBoxLay2)
        Me.GroupBoxLayers.Controls.Add(Me.ButtonLay2)
        Me.GroupBoxLayers.Controls.Add(Me.TextBoxLay3)
        Me.GroupBoxLayers.Controls.Add(Me.ButtonLay3)
        Me.GroupBoxLayers.Controls.Add(Me.TextBoxLay4)
        Me.GroupBoxLayers.Controls.Add(Me.ButtonLay4)
        Me.GroupBoxLayers.Controls.Add(Me.TextBoxLay5)
        Me.GroupBoxLayers.Controls.Add(Me.ButtonLay5)
        Me.GroupBoxLayers.Controls.Add(Me.TextBoxLay6)
        Me.GroupBoxLayers.Controls.Add(Me.ButtonLay6)
        Me.GroupBoxLayers.Location = New System.Drawing.Point(6, 6)
        Me.GroupBoxLayers.Size = New System.Drawing.Size(274, 186)
        Me.GroupBoxLayers.TabStop = False
        Me.GroupBoxLayers.Text = "Layer"
        Me.GroupBoxLayers.Name = "GroupBoxLayers"
        Me.GroupBoxLayers.TabIndex = 0
        '
        'TextBoxLay1
        '
        Me.TextBoxLay1.Location = New System.Drawing.Point(8, 19)
        Me.TextBoxLay1.Size = New System.Drawing.Size(220, 20)
        Me.TextBoxLay1.Name = "TextBoxLay1"
        Me.TextBoxLay1.TabIndex = 0
        '
        'ButtonLay1
        '
        Me.ButtonLay1.Location = New System.Drawing.Point(232, 18)
        Me.ButtonLay1.Size = New System.Drawing.Size(34, 22)
        Me.ButtonLay1.Text = "<"
        Me.ButtonLay1.UseVisualStyleBackColor = True
        Me.ButtonLay1.Name = "ButtonLay1"
        Me.ButtonLay1.TabIndex = 1
        '
        'TextBoxLay2
        '
        Me.TextBoxLay2.Location = New System.Drawing.Point(8, 46)
        Me.TextBoxLay2.Size = New System.Drawing.Size(220, 20)
        Me.TextBoxLay2.Name = "TextBoxLay2"
        Me.TextBoxLay2.TabIndex = 2
        '
        'ButtonLay2
        '
        Me.ButtonLay2.Location = New System.Drawing.Point(232, 45)
        Me.ButtonLay2.Size = New System.Drawing.Size(34, 22)
        Me.ButtonLay2.Text = "<"
        Me.ButtonLay2.UseVisualStyleBackColor = True
        Me.ButtonLay2.Name = "ButtonLay2"
        Me.ButtonLay2.TabIndex = 3
        '
        'TextBoxLay3
        '
        Me.TextBoxLay3.Location = New System.Drawing.Point(8, 73)
        Me.TextBoxLay3.Size = New System.Drawing.Size(220, 20)
        Me.TextBoxLay3.Name = "TextBoxLay3"
        Me.TextBoxLay3.TabIndex = 4
        '
        'ButtonLay3
        '
        Me.ButtonLay3.Location = New System.Drawing.Point(232, 72)
        Me.ButtonLay3.Size = New System.Drawing.Size(34, 22)
        Me.ButtonLay3.Text = "<"
        Me.ButtonLay3.UseVisualStyleBackColor = True
        Me.ButtonLay3.Name = "ButtonLay3"
        Me.ButtonLay3.TabIndex = 5
        '
        'TextBoxLay4
        '
        Me.TextBoxLay4.Location = New System.Drawing.Point(8, 100)
        Me.TextBoxLay4.Size = New System.Drawing.Size(220, 20)
        Me.TextBoxLay4.Name = "TextBoxLay4"
        Me.TextBoxLay4.TabIndex = 6
        '
        'ButtonLay4
        '
        Me.ButtonLay4.Location = New System.Drawing.Point(232, 99)
        Me.ButtonLay4.Size = New System.Drawing.Size(34, 22)
        Me.ButtonLay4.Text = "<"
        Me.ButtonLay4.UseVisualStyleBackColor = True
        Me.ButtonLay4.Name = "ButtonLay4"
        Me.ButtonLay4.TabIndex = 7
        '
        'TextBoxLay5
        '
        Me.TextBoxLay5.Location = New System.Drawing.Point(8, 127)
        Me.TextBoxLay5.Size = New System.Drawing.Size(220, 20)
        Me.TextBoxLay5.Name = "TextBoxLay5"
        Me.TextBoxLay5.TabIndex = 8
        '
        'ButtonLay5
        '
        Me.ButtonLay5.Location = New System.Drawing.Point(232, 126)
        Me.ButtonLay5.Size = New System.Drawing.Size(34, 22)
        Me.ButtonLay5.Text = "<"
        Me.ButtonLay5.UseVisualStyleBackColor = True
        Me.ButtonLay5.Name = "ButtonLay5"
        Me.ButtonLay5.TabIndex = 9
        '
        'TextBoxLay6
        '
        Me.TextBoxLay6.Location = New System.Drawing.Point(8, 154)
        Me.TextBoxLay6.Size = New System.Drawing.Size(220, 20)
        Me.TextBoxLay6.Name = "TextBoxLay6"
        Me.TextBoxLay6.TabIndex = 10
        '
        'ButtonLay6
        '
        Me.ButtonLay6.Location = New System.Drawing.Point(232, 153)
        Me.ButtonLay6.Size = New System.Drawing.Size(34, 22)
        Me.ButtonLay6.Text = "<"
        Me.ButtonLay6.UseVisualStyleBackColor = True
        Me.ButtonLay6.Name = "ButtonLay6"
        Me.ButtonLay6.TabIndex = 11
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label23)
        Me.GroupBox5.Controls.Add(Me.txt1)
        Me.GroupBox5.Controls.Add(Me.txt1b)
        Me.GroupBox5.Controls.Add(Me.bt1)
        Me.GroupBox5.Controls.Add(Me.btS1)
        Me.GroupBox5.Controls.Add(Me.Label22)
        Me.GroupBox5.Controls.Add(Me.txt2)
        Me.GroupBox5.Controls.Add(Me.txt2b)
        Me.GroupBox5.Controls.Add(Me.bt2)
        Me.GroupBox5.Controls.Add(Me.btS2)
        Me.GroupBox5.Controls.Add(Me.Label21)
        Me.GroupBox5.Controls.Add(Me.txt3)
        Me.GroupBox5.Controls.Add(Me.txt3b)
        Me.GroupBox5.Controls.Add(Me.bt3)
        Me.GroupBox5.Controls.Add(Me.btS3)
        Me.GroupBox5.Controls.Add(Me.Label20)
        Me.GroupBox5.Controls.Add(Me.txt4)
        Me.GroupBox5.Controls.Add(Me.txt4b)
        Me.GroupBox5.Controls.Add(Me.bt4)
        Me.GroupBox5.Controls.Add(Me.btS4)
        Me.GroupBox5.Controls.Add(Me.Label19)
        Me.GroupBox5.Controls.Add(Me.txt5)
        Me.GroupBox5.Controls.Add(Me.txt5b)
        Me.GroupBox5.Controls.Add(Me.bt5)
        Me.GroupBox5.Controls.Add(Me.btS5)
        Me.GroupBox5.Controls.Add(Me.Label18)
        Me.GroupBox5.Controls.Add(Me.txt6)
        Me.GroupBox5.Controls.Add(Me.txt6b)
        Me.GroupBox5.Controls.Add(Me.bt6)
        Me.GroupBox5.Controls.Add(Me.btS6)
        Me.GroupBox5.Controls.Add(Me.Button2)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 198)
        Me.GroupBox5.Size = New System.Drawing.Size(274, 218)
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Profile"
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabIndex = 1
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(8, 22)
        Me.Label23.Size = New System.Drawing.Size(16, 13)
        Me.Label23.Text = "1:"
        Me.Label23.Name = "Label23"
        Me.Label23.TabIndex = 0
        '
        'txt1
        '
        Me.txt1.BackColor = System.Drawing.Color.White
        Me.txt1.Location = New System.Drawing.Point(28, 19)
        Me.txt1.ReadOnly = True
        Me.txt1.Size = New System.Drawing.Size(162, 20)
        Me.txt1.Name = "txt1"
        Me.txt1.TabIndex = 1
        '
        'txt1b
        '
        Me.txt1b.Location = New System.Drawing.Point(28, 19)
        Me.txt1b.Size = New System.Drawing.Size(162, 20)
        Me.txt1b.Visible = False
        Me.txt1b.Name = "txt1b"
        Me.txt1b.TabIndex = 2
        '
        'bt1
        '
        Me.bt1.Location = New System.Drawing.Point(194, 18)
        Me.bt1.Size = New System.Drawing.Size(34, 22)
        Me.bt1.Text = "..."
        Me.bt1.UseVisualStyleBackColor = True
        Me.bt1.Name = "bt1"
        Me.bt1.TabIndex = 3
        '
        'btS1
        '
        Me.btS1.Location = New System.Drawing.Point(232, 18)
        Me.btS1.Size = New System.Drawing.Size(34, 22)
        Me.btS1.Text = "<"
        Me.btS1.UseVisualStyleBackColor = True
        Me.btS1.Name = "btS1"
        Me.btS1.TabIndex = 4
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(8, 49)
        Me.Label22.Size = New System.Drawing.Size(16, 13)
        Me.Label22.Text = "2:"
        Me.Label22.Name = "Label22"
        Me.Label22.TabIndex = 5
        '
        'txt2
        '
        Me.txt2.BackColor = System.Drawing.SystemColors.Control
        Me.txt2.Enabled = False
        Me.txt2.Location = New System.Drawing.Point(28, 46)
        Me.txt2.ReadOnly = True
        Me.txt2.Size = New System.Drawing.Size(162, 20)
        Me.txt2.Name = "txt2"
        Me.txt2.TabIndex = 6
        '
        'txt2b
        '
        Me.txt2b.Location = New System.Drawing.Point(28, 46)
        Me.txt2b.Size = New System.Drawing.Size(162, 20)
        Me.txt2b.Visible = False
        Me.txt2b.Name = "txt2b"
        Me.txt2b.TabIndex = 7
        '
        'bt2
        '
        Me.bt2.Enabled = False
        Me.bt2.Location = New System.Drawing.Point(194, 45)
        Me.bt2.Size = New System.Drawing.Size(34, 22)
        Me.bt2.Text = "..."
        Me.bt2.UseVisualStyleBackColor = True
        Me.bt2.Name = "bt2"
        Me.bt2.TabIndex = 8
        '
        'btS2
        '
        Me.btS2.Enabled = False
        Me.btS2.Location = New System.Drawing.Point(232, 45)
        Me.btS2.Size = New System.Drawing.Size(34, 22)
        Me.btS2.Text = "<"
        Me.btS2.UseVisualStyleBackColor = True
        Me.btS2.Name = "btS2"
        Me.btS2.TabIndex = 9
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(8, 76)
        Me.Label21.Size = New System.Drawing.Size(16, 13)
        Me.Label21.Text = "3:"
        Me.Label21.Name = "Label21"
        Me.Label21.TabIndex = 10
        '
        'txt3
        '
        Me.txt3.BackColor = System.Drawing.SystemColors.Control
        Me.txt3.Enabled = False
        Me.txt3.Location = New System.Drawing.Point(28, 73)
        Me.txt3.ReadOnly = True
        Me.txt3.Size = New System.Drawing.Size(162, 20)
        Me.txt3.Name = "txt3"
        Me.txt3.TabIndex = 11
        '
        'txt3b
        '
        Me.txt3b.Location = New System.Drawing.Point(28, 73)
        Me.txt3b.Size = New System.Drawing.Size(162, 20)
        Me.txt3b.Visible = False
        Me.txt3b.Name = "txt3b"
        Me.txt3b.TabIndex = 12
        '
        'bt3
        '
        Me.bt3.Enabled = False
        Me.bt3.Location = New System.Drawing.Point(194, 72)
        Me.bt3.Size = New System.Drawing.Size(34, 22)
        Me.bt3.Text = "..."
        Me.bt3.UseVisualStyleBackColor = True
        Me.bt3.Name = "bt3"
        Me.bt3.TabIndex = 13
        '
        'btS3
        '
        Me.btS3.Enabled = False
        Me.btS3.Location = New System.Drawing.Point(232, 72)
        Me.btS3.Size = New System.Drawing.Size(34, 22)
        Me.btS3.Text = "<"
        Me.btS3.UseVisualStyleBackColor = True
        Me.btS3.Name = "btS3"
        Me.btS3.TabIndex = 14
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(8, 103)
        Me.Label20.Size = New System.Drawing.Size(16, 13)
        Me.Label20.Text = "4:"
        Me.Label20.Name = "Label20"
        Me.Label20.TabIndex = 15
        '
        'txt4
        '
        Me.txt4.BackColor = System.Drawing.SystemColors.Control
        Me.txt4.Enabled = False
        Me.txt4.Location = New System.Drawing.Point(28, 100)
        Me.txt4.ReadOnly = True
        Me.txt4.Size = New System.Drawing.Size(162, 20)
        Me.txt4.Name = "txt4"
        Me.txt4.TabIndex = 16
        '
        'txt4b
        '
        Me.txt4b.Location = New System.Drawing.Point(28, 100)
        Me.txt4b.Size = New System.Drawing.Size(162, 20)
        Me.txt4b.Visible = False
        Me.txt4b.Name = "txt4b"
        Me.txt4b.TabIndex = 17
        '
        'bt4
        '
        Me.bt4.Enabled = False
        Me.bt4.Location = New System.Drawing.Point(194, 99)
        Me.bt4.Size = New System.Drawing.Size(34, 22)
        Me.bt4.Text = "..."
        Me.bt4.UseVisualStyleBackColor = True
        Me.bt4.Name = "bt4"
        Me.bt4.TabIndex = 18
        '
        'btS4
        '
        Me.btS4.Enabled = False
        Me.btS4.Location = New System.Drawing.Point(232, 99)
        Me.btS4.Size = New System.Drawing.Size(34, 22)
        Me.btS4.Text = "<"
        Me.btS4.UseVisualStyleBackColor = True
        Me.btS4.Name = "btS4"
        Me.btS4.TabIndex = 19
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(8, 130)
        Me.Label19.Size = New System.Drawing.Size(16, 13)
        Me.Label19.Text = "5:"
        Me.Label19.Name = "Label19"
        Me.Label19.TabIndex = 20
        '
        'txt5
        '
        Me.txt5.BackColor = System.Drawing.SystemColors.Control
        Me.txt5.Enabled = False
        Me.txt5.Location = New System.Drawing.Point(28, 127)
        Me.txt5.ReadOnly = True
        Me.txt5.Size = New System.Drawing.Size(162, 20)
        Me.txt5.Name = "txt5"
        Me.txt5.TabIndex = 21
        '
        'txt5b
        '
        Me.txt5b.Location = New System.Drawing.Point(28, 127)
        Me.txt5b.Size = New System.Drawing.Size(162, 20)
        Me.txt5b.Visible = False
        Me.txt5b.Name = "txt5b"
        Me.txt5b.TabIndex = 22
        '
        'bt5
        '
        Me.bt5.Enabled = False
        Me.bt5.Location = New System.Drawing.Point(194, 126)
        Me.bt5.Size = New System.Drawing.Size(34, 22)
        Me.bt5.Text = "..."
        Me.bt5.UseVisualStyleBackColor = True
        Me.bt5.Name = "bt5"
        Me.bt5.TabIndex = 23
        '
        'btS5
        '
        Me.btS5.Enabled = False
        Me.btS5.Location = New System.Drawing.Point(232, 126)
        Me.btS5.Size = New System.Drawing.Size(34, 22)
        Me.btS5.Text = "<"
        Me.btS5.UseVisualStyleBackColor = True
        Me.btS5.Name = "btS5"
        Me.btS5.TabIndex = 24
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(8, 157)
        Me.Label18.Size = New System.Drawing.Size(16, 13)
        Me.Label18.Text = "6:"
        Me.Label18.Name = "Label18"
        Me.Label18.TabIndex = 25
        '
        'txt6
        '
        Me.txt6.BackColor = System.Drawing.SystemColors.Control
        Me.txt6.Enabled = False
        Me.txt6.Location = New System.Drawing.Point(28, 154)
        Me.txt6.ReadOnly = True
        Me.txt6.Size = New System.Drawing.Size(162, 20)
        Me.txt6.Name = "txt6"
        Me.txt6.TabIndex = 26
        '
        'txt6b
        '
        Me.txt6b.Location = New System.Drawing.Point(28, 154)
        Me.txt6b.Size = New System.Drawing.Size(162, 20)
        Me.txt6b.Visible = False
        Me.txt6b.Name = "txt6b"
        Me.txt6b.TabIndex = 27
        '
        'bt6
        '
        Me.bt6.Enabled = False
        Me.bt6.Location = New System.Drawing.Point(194, 153)
        Me.bt6.Size = New System.Drawing.Size(34, 22)
        Me.bt6.Text = "..."
        Me.bt6.UseVisualStyleBackColor = True
        Me.bt6.Name = "bt6"
        Me.bt6.TabIndex = 28
        '
        'btS6
        '
        Me.btS6.Enabled = False
        Me.btS6.Location = New System.Drawing.Point(232, 153)
        Me.btS6.Size = New System.Drawing.Size(34, 22)
        Me.btS6.Text = "<"
        Me.btS6.UseVisualStyleBackColor = True
        Me.btS6.Name = "btS6"
        Me.btS6.TabIndex = 29
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(8, 184)
        Me.Button2.Size = New System.Drawing.Size(100, 23)
        Me.Button2.Text = "Alle löschen"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Name = "Button2"
        Me.Button2.TabIndex = 30
        '
        'ChkClose
        '
        Me.ChkClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ChkClose.AutoSize = True
        Me.ChkClose.Location = New System.Drawing.Point(6, 606)
        Me.ChkClose.Size = New System.Drawing.Size(74, 17)
        Me.ChkClose.Text = "Schließen"
        Me.ChkClose.UseVisualStyleBackColor = True
        Me.ChkClose.Name = "ChkClose"
        Me.ChkClose.TabIndex = 7
        '
        'btDraw
        '
        Me.btDraw.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btDraw.Enabled = False
        Me.btDraw.Location = New System.Drawing.Point(137, 602)
        Me.btDraw.Size = New System.Drawing.Size(78, 25)
        Me.btDraw.Text = "Zeichnen"
        Me.btDraw.UseVisualStyleBackColor = True
        Me.btDraw.Name = "btDraw"
        Me.btDraw.TabIndex = 8
        '
        'BtEscape
        '
        Me.BtEscape.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtEscape.Location = New System.Drawing.Point(219, 602)
        Me.BtEscape.Size = New System.Drawing.Size(78, 25)
        Me.BtEscape.Text = "Abbrechen"
        Me.BtEscape.UseVisualStyleBackColor = True
        Me.BtEscape.Name = "BtEscape"
        Me.BtEscape.TabIndex = 9
        '
        'clsFrame
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Size = New System.Drawing.Size(300, 632)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.ButtonRefresh)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.chkMixed)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ChkClose)
        Me.Controls.Add(Me.btDraw)
        Me.Controls.Add(Me.BtEscape)
        Me.Name = "clsFrame"
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBoxLayers.ResumeLayout(False)
        Me.GroupBoxLayers.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageLayer.ResumeLayout(False)
        Me.TabPageLayer.PerformLayout()
        Me.TabPageFrame.ResumeLayout(False)
        Me.TabPageFrame.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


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
