Partial Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    'NOTE: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsScrewdesigner))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Ueberstand = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ButtonFinish = New System.Windows.Forms.Button
        Me.ButtonDraw = New System.Windows.Forms.Button
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.ListView = New System.Windows.Forms.ListView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Einf_Unten = New System.Windows.Forms.Button
        Me.Einf_Oben = New System.Windows.Forms.Button
        Me.tab_M1 = New System.Windows.Forms.Label
        Me.tab_Su2 = New System.Windows.Forms.Label
        Me.D3 = New System.Windows.Forms.Label
        Me.D2 = New System.Windows.Forms.Label
        Me.tab_So1 = New System.Windows.Forms.Label
        Me.Katalog = New System.Windows.Forms.Button
        Me.ImageListIcon = New System.Windows.Forms.ImageList(Me.components)
        Me.Command2 = New System.Windows.Forms.Button
        Me.Check_M_2 = New System.Windows.Forms.CheckBox
        Me.Material_M_2 = New System.Windows.Forms.ComboBox
        Me.oberfl_M_2 = New System.Windows.Forms.ComboBox
        Me.nenncombo_M_2 = New System.Windows.Forms.ComboBox
        Me.Check_M_1 = New System.Windows.Forms.CheckBox
        Me.Material_M_1 = New System.Windows.Forms.ComboBox
        Me.oberfl_M_1 = New System.Windows.Forms.ComboBox
        Me.nenncombo_M_1 = New System.Windows.Forms.ComboBox
        Me.nenncombo_S_u2 = New System.Windows.Forms.ComboBox
        Me.oberfl_S_u2 = New System.Windows.Forms.ComboBox
        Me.Material_S_u2 = New System.Windows.Forms.ComboBox
        Me.Check_S_u2 = New System.Windows.Forms.CheckBox
        Me.Check_S_u1 = New System.Windows.Forms.CheckBox
        Me.Material_S_u1 = New System.Windows.Forms.ComboBox
        Me.oberfl_S_u1 = New System.Windows.Forms.ComboBox
        Me.nenncombo_S_u1 = New System.Windows.Forms.ComboBox
        Me.nenncombo_S_o2 = New System.Windows.Forms.ComboBox
        Me.nenncombo_S_o1 = New System.Windows.Forms.ComboBox
        Me.oberfl_S_o2 = New System.Windows.Forms.ComboBox
        Me.oberfl_S_o1 = New System.Windows.Forms.ComboBox
        Me.Material_S_o2 = New System.Windows.Forms.ComboBox
        Me.Material_S_o1 = New System.Windows.Forms.ComboBox
        Me.Check_S_o2 = New System.Windows.Forms.CheckBox
        Me.Check_S_o1 = New System.Windows.Forms.CheckBox
        Me.Laenge = New System.Windows.Forms.TextBox
        Me.oberflkopf = New System.Windows.Forms.ComboBox
        Me.MaterialKopf = New System.Windows.Forms.ComboBox
        Me.Check_kopf = New System.Windows.Forms.CheckBox
        Me.nenncombo = New System.Windows.Forms.ComboBox
        Me.Klemmlänge = New System.Windows.Forms.TextBox
        Me.Check1 = New System.Windows.Forms.CheckBox
        Me.Hirafeld = New System.Windows.Forms.Label
        Me.Text_M_2 = New System.Windows.Forms.Label
        Me.tab_M2 = New System.Windows.Forms.Label
        Me.D6 = New System.Windows.Forms.Label
        Me.Blockname6 = New System.Windows.Forms.Label
        Me.Text_M_1 = New System.Windows.Forms.Label
        Me.D5 = New System.Windows.Forms.Label
        Me.Blockname5 = New System.Windows.Forms.Label
        Me.Blockname4 = New System.Windows.Forms.Label
        Me.Blockname3 = New System.Windows.Forms.Label
        Me.Blockname2 = New System.Windows.Forms.Label
        Me.Blockname1 = New System.Windows.Forms.Label
        Me.D4 = New System.Windows.Forms.Label
        Me.Text_S_u2 = New System.Windows.Forms.Label
        Me.Text_S_u1 = New System.Windows.Forms.Label
        Me.tab_Su1 = New System.Windows.Forms.Label
        Me.tab_So2 = New System.Windows.Forms.Label
        Me.D1 = New System.Windows.Forms.Label
        Me.Tab_SC = New System.Windows.Forms.Label
        Me.Text_S_o1 = New System.Windows.Forms.Label
        Me.Text_S_o2 = New System.Windows.Forms.Label
        Me.Text_Kopf = New System.Windows.Forms.Label
        Me._Label1_0 = New System.Windows.Forms.Label
        Me._Label1_1 = New System.Windows.Forms.Label
        Me.Warnung = New System.Windows.Forms.Label
        Me.Image8 = New System.Windows.Forms.PictureBox
        Me.Image7 = New System.Windows.Forms.PictureBox
        Me.Image6 = New System.Windows.Forms.PictureBox
        Me.Image5 = New System.Windows.Forms.PictureBox
        Me.Image4 = New System.Windows.Forms.PictureBox
        Me.Image3 = New System.Windows.Forms.PictureBox
        Me.Image2 = New System.Windows.Forms.PictureBox
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonDelete = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonSave = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonReset = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonStart = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonBack = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStrip3 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonNew = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonEdit = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.Panel1.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.Image8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ToolStrip3.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 575)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(551, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Ueberstand)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.ButtonFinish)
        Me.Panel1.Controls.Add(Me.ButtonDraw)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 541)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(551, 34)
        Me.Panel1.TabIndex = 1
        '
        'Ueberstand
        '
        Me.Ueberstand.AcceptsReturn = True
        Me.Ueberstand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Ueberstand.BackColor = System.Drawing.SystemColors.Window
        Me.Ueberstand.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Ueberstand.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ueberstand.Location = New System.Drawing.Point(103, 8)
        Me.Ueberstand.MaxLength = 0
        Me.Ueberstand.Name = "Ueberstand"
        Me.Ueberstand.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ueberstand.Size = New System.Drawing.Size(33, 20)
        Me.Ueberstand.TabIndex = 31
        Me.Ueberstand.Text = "5"
        Me.Ueberstand.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Überstand mm"
        '
        'ButtonFinish
        '
        Me.ButtonFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonFinish.Location = New System.Drawing.Point(355, 6)
        Me.ButtonFinish.Name = "ButtonFinish"
        Me.ButtonFinish.Size = New System.Drawing.Size(89, 23)
        Me.ButtonFinish.TabIndex = 1
        Me.ButtonFinish.Text = "Abschliessen"
        Me.ButtonFinish.UseVisualStyleBackColor = True
        '
        'ButtonDraw
        '
        Me.ButtonDraw.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonDraw.Location = New System.Drawing.Point(450, 6)
        Me.ButtonDraw.Name = "ButtonDraw"
        Me.ButtonDraw.Size = New System.Drawing.Size(89, 23)
        Me.ButtonDraw.TabIndex = 1
        Me.ButtonDraw.Text = "Zeichnen"
        Me.ButtonDraw.UseVisualStyleBackColor = True
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.SplitContainer1)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(551, 491)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(551, 541)
        Me.ToolStripContainer1.TabIndex = 2
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip1)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip2)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip3)
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListView)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.tab_M1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tab_Su2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.D3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.D2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tab_So1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Katalog)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Command2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Check_M_2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Material_M_2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.oberfl_M_2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.nenncombo_M_2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Check_M_1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Material_M_1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.oberfl_M_1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.nenncombo_M_1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.nenncombo_S_u2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.oberfl_S_u2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Material_S_u2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Check_S_u2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Check_S_u1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Material_S_u1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.oberfl_S_u1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.nenncombo_S_u1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.nenncombo_S_o2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.nenncombo_S_o1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.oberfl_S_o2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.oberfl_S_o1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Material_S_o2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Material_S_o1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Check_S_o2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Check_S_o1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Laenge)
        Me.SplitContainer1.Panel2.Controls.Add(Me.oberflkopf)
        Me.SplitContainer1.Panel2.Controls.Add(Me.MaterialKopf)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Check_kopf)
        Me.SplitContainer1.Panel2.Controls.Add(Me.nenncombo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Klemmlänge)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Check1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Hirafeld)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Text_M_2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tab_M2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.D6)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Blockname6)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Text_M_1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.D5)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Blockname5)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Blockname4)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Blockname3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Blockname2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Blockname1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.D4)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Text_S_u2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Text_S_u1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tab_Su1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tab_So2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.D1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Tab_SC)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Text_S_o1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Text_S_o2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Text_Kopf)
        Me.SplitContainer1.Panel2.Controls.Add(Me._Label1_0)
        Me.SplitContainer1.Panel2.Controls.Add(Me._Label1_1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Warnung)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Image8)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Image7)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Image6)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Image5)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Image4)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Image3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Image2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Image1)
        Me.SplitContainer1.Size = New System.Drawing.Size(551, 491)
        Me.SplitContainer1.SplitterDistance = 233
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 0
        '
        'ListView
        '
        Me.ListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView.LargeImageList = Me.ImageList1
        Me.ListView.Location = New System.Drawing.Point(0, 0)
        Me.ListView.MultiSelect = False
        Me.ListView.Name = "ListView"
        Me.ListView.Size = New System.Drawing.Size(207, 489)
        Me.ListView.SmallImageList = Me.ImageList1
        Me.ListView.TabIndex = 1
        Me.ListView.UseCompatibleStateImageBehavior = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImageList1.Images.SetKeyName(0, "Holzschrauben.bmp")
        Me.ImageList1.Images.SetKeyName(1, "HVG-6Kant.bmp")
        Me.ImageList1.Images.SetKeyName(2, "ScheibemitFase.bmp")
        Me.ImageList1.Images.SetKeyName(3, "DIN 84 A.bmp")
        Me.ImageList1.Images.SetKeyName(4, "Kopf")
        Me.ImageList1.Images.SetKeyName(5, "Mutter")
        Me.ImageList1.Images.SetKeyName(6, "Schaft")
        Me.ImageList1.Images.SetKeyName(7, "Scheibe")
        Me.ImageList1.Images.SetKeyName(8, "ZylSchrmitSchlitz.bmp")
        Me.ImageList1.Images.SetKeyName(9, "DIN 85 A.bmp")
        Me.ImageList1.Images.SetKeyName(10, "FlachKopfSchrmitSchlitz.bmp")
        Me.ImageList1.Images.SetKeyName(11, "DIN 985.bmp")
        Me.ImageList1.Images.SetKeyName(12, "DIN 982.bmp")
        Me.ImageList1.Images.SetKeyName(13, "DIN 986.bmp")
        Me.ImageList1.Images.SetKeyName(14, "DIN 9021.bmp")
        Me.ImageList1.Images.SetKeyName(15, "LinsenMetrisch.bmp")
        Me.ImageList1.Images.SetKeyName(16, "SichMutPolyamid.bmp")
        Me.ImageList1.Images.SetKeyName(17, "Hutmuttern.bmp")
        Me.ImageList1.Images.SetKeyName(18, "DIN 1587.bmp")
        Me.ImageList1.Images.SetKeyName(19, "DIN 917.bmp")
        Me.ImageList1.Images.SetKeyName(20, "DiverseMuttern.bmp")
        Me.ImageList1.Images.SetKeyName(21, "DIN 315.bmp")
        Me.ImageList1.Images.SetKeyName(22, "ZylSchrmitNKopf.bmp")
        Me.ImageList1.Images.SetKeyName(23, "SKTschraubenmitSchaft.bmp")
        Me.ImageList1.Images.SetKeyName(24, "ZylSchrmitSchaft.bmp")
        Me.ImageList1.Images.SetKeyName(25, "DIN 931.bmp")
        Me.ImageList1.Images.SetKeyName(26, "ZylSchrohneSchaft.bmp")
        Me.ImageList1.Images.SetKeyName(27, "SKTMuttern05d.bmp")
        Me.ImageList1.Images.SetKeyName(28, "DIN 439 B.bmp")
        Me.ImageList1.Images.SetKeyName(29, "DIN 912.bmp")
        Me.ImageList1.Images.SetKeyName(30, "DIN 912s.bmp")
        Me.ImageList1.Images.SetKeyName(31, "DIN 7984.bmp")
        Me.ImageList1.Images.SetKeyName(32, "DIN934.bmp")
        Me.ImageList1.Images.SetKeyName(33, "ScheibenohneFase.bmp")
        Me.ImageList1.Images.SetKeyName(34, "DIN125A.bmp")
        Me.ImageList1.Images.SetKeyName(35, "GewindeformendeSchr.bmp")
        Me.ImageList1.Images.SetKeyName(36, "DIN933.bmp")
        Me.ImageList1.Images.SetKeyName(37, "SKTschraubenohneSchaft.bmp")
        Me.ImageList1.Images.SetKeyName(38, "Grobschrauben.bmp")
        Me.ImageList1.Images.SetKeyName(39, "ISKuISRschr.bmp")
        Me.ImageList1.Images.SetKeyName(40, "Muttern.bmp")
        Me.ImageList1.Images.SetKeyName(41, "Scheiben.bmp")
        Me.ImageList1.Images.SetKeyName(42, "SchlitzKreuzschlSchr.bmp")
        Me.ImageList1.Images.SetKeyName(43, "SKTschrauben.bmp")
        Me.ImageList1.Images.SetKeyName(44, "SKTMuttern08d.bmp")
        Me.ImageList1.Images.SetKeyName(45, "GedrehteSchr.bmp")
        Me.ImageList1.Images.SetKeyName(46, "Blech DIN 7981 F.bmp")
        Me.ImageList1.Images.SetKeyName(47, "Blech DIN 7981 C.bmp")
        Me.ImageList1.Images.SetKeyName(48, "Blech DIN 7971 C.bmp")
        Me.ImageList1.Images.SetKeyName(49, "Blech DIN 7971 F.bmp")
        Me.ImageList1.Images.SetKeyName(50, "Blech DIN 7976 C.bmp")
        Me.ImageList1.Images.SetKeyName(51, "Blech H2 Zyl mit Schlitz.bmp")
        Me.ImageList1.Images.SetKeyName(52, "Blech DIN 7972 C.bmp")
        Me.ImageList1.Images.SetKeyName(53, "Blech H2 Linse mit Kreuzschlitz.bmp")
        Me.ImageList1.Images.SetKeyName(54, "Blech H2 Senk Schlitz.bmp")
        Me.ImageList1.Images.SetKeyName(55, "Blech DIN 7973 C.bmp")
        Me.ImageList1.Images.SetKeyName(56, "Blech DIN 7982 C.bmp")
        Me.ImageList1.Images.SetKeyName(57, "Blech DIN 7983 C.bmp")
        Me.ImageList1.Images.SetKeyName(58, "Blech H2 Senk Kreuz.bmp")
        Me.ImageList1.Images.SetKeyName(59, "ISK Senkschrauben.bmp")
        Me.ImageList1.Images.SetKeyName(60, "Blech H2 6kt.bmp")
        Me.ImageList1.Images.SetKeyName(61, "DIN 7991.bmp")
        Me.ImageList1.Images.SetKeyName(62, "DIN 7991 Schaft.bmp")
        Me.ImageList1.Images.SetKeyName(63, "DIN 7985 A.bmp")
        Me.ImageList1.Images.SetKeyName(64, "DIN 963 A.bmp")
        Me.ImageList1.Images.SetKeyName(65, "DIN 964 A.bmp")
        Me.ImageList1.Images.SetKeyName(66, "DIN 7985 A poz.bmp")
        Me.ImageList1.Images.SetKeyName(67, "H2 Senk Kreuz.bmp")
        Me.ImageList1.Images.SetKeyName(68, "H2 Linse Kreuz.bmp")
        Me.ImageList1.Images.SetKeyName(69, "H2 Linsensenk Kreuz.bmp")
        Me.ImageList1.Images.SetKeyName(70, "DIN 965 A.bmp")
        Me.ImageList1.Images.SetKeyName(71, "DIN 965 A poz.bmp")
        Me.ImageList1.Images.SetKeyName(72, "DIN 966 A.bmp")
        Me.ImageList1.Images.SetKeyName(73, "DIN 966 A poz.bmp")
        Me.ImageList1.Images.SetKeyName(74, "Fassadenschrauben.bmp")
        Me.ImageList1.Images.SetKeyName(75, "Fass Spitz Dicht.bmp")
        Me.ImageList1.Images.SetKeyName(76, "Fass Spitz.bmp")
        Me.ImageList1.Images.SetKeyName(77, "Becher.bmp")
        Me.ImageList1.Images.SetKeyName(78, "Fass Stumpf Dicht.bmp")
        Me.ImageList1.Images.SetKeyName(79, "Fass Stumpf.bmp")
        Me.ImageList1.Images.SetKeyName(80, "StifteNiete.bmp")
        Me.ImageList1.Images.SetKeyName(81, "Blech DIN 7504 K.bmp")
        Me.ImageList1.Images.SetKeyName(82, "Blech H2 Bohrschrauben.bmp")
        Me.ImageList1.Images.SetKeyName(83, "Blech DIN 7504 N.bmp")
        Me.ImageList1.Images.SetKeyName(84, "Blech DIN 7504 P.bmp")
        Me.ImageList1.Images.SetKeyName(85, "Fass Bohr.bmp")
        Me.ImageList1.Images.SetKeyName(86, "Fass Bohr Dicht.bmp")
        Me.ImageList1.Images.SetKeyName(87, "DIN 316.bmp")
        Me.ImageList1.Images.SetKeyName(88, "DIN 580.bmp")
        Me.ImageList1.Images.SetKeyName(89, "RingschraubenMuttern.bmp")
        Me.ImageList1.Images.SetKeyName(90, "DIN 582.bmp")
        Me.ImageList1.Images.SetKeyName(91, "DIN 292.bmp")
        Me.ImageList1.Images.SetKeyName(92, "DIN 395.bmp")
        Me.ImageList1.Images.SetKeyName(93, "DIN 603.bmp")
        Me.ImageList1.Images.SetKeyName(94, "DIN 127.bmp")
        Me.ImageList1.Images.SetKeyName(95, "DIN 128.bmp")
        Me.ImageList1.Images.SetKeyName(96, "Federringe.bmp")
        Me.ImageList1.Images.SetKeyName(97, "DiverseScheiben.bmp")
        Me.ImageList1.Images.SetKeyName(98, "HV-6Kant.bmp")
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Einf_Unten)
        Me.Panel2.Controls.Add(Me.Einf_Oben)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(207, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(24, 489)
        Me.Panel2.TabIndex = 0
        '
        'Einf_Unten
        '
        Me.Einf_Unten.Location = New System.Drawing.Point(2, 210)
        Me.Einf_Unten.Name = "Einf_Unten"
        Me.Einf_Unten.Size = New System.Drawing.Size(20, 200)
        Me.Einf_Unten.TabIndex = 0
        Me.Einf_Unten.Text = ">>"
        Me.Einf_Unten.UseVisualStyleBackColor = True
        '
        'Einf_Oben
        '
        Me.Einf_Oben.Location = New System.Drawing.Point(2, 3)
        Me.Einf_Oben.Name = "Einf_Oben"
        Me.Einf_Oben.Size = New System.Drawing.Size(20, 200)
        Me.Einf_Oben.TabIndex = 0
        Me.Einf_Oben.Text = ">>"
        Me.Einf_Oben.UseVisualStyleBackColor = True
        '
        'tab_M1
        '
        Me.tab_M1.BackColor = System.Drawing.SystemColors.Control
        Me.tab_M1.Cursor = System.Windows.Forms.Cursors.Default
        Me.tab_M1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tab_M1.Location = New System.Drawing.Point(267, 345)
        Me.tab_M1.Name = "tab_M1"
        Me.tab_M1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tab_M1.Size = New System.Drawing.Size(33, 17)
        Me.tab_M1.TabIndex = 151
        Me.tab_M1.Text = "tab_M1"
        Me.tab_M1.Visible = False
        '
        'tab_Su2
        '
        Me.tab_Su2.BackColor = System.Drawing.SystemColors.Control
        Me.tab_Su2.Cursor = System.Windows.Forms.Cursors.Default
        Me.tab_Su2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tab_Su2.Location = New System.Drawing.Point(267, 289)
        Me.tab_Su2.Name = "tab_Su2"
        Me.tab_Su2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tab_Su2.Size = New System.Drawing.Size(33, 17)
        Me.tab_Su2.TabIndex = 150
        Me.tab_Su2.Text = "tab_S1"
        Me.tab_Su2.Visible = False
        '
        'D3
        '
        Me.D3.BackColor = System.Drawing.SystemColors.Control
        Me.D3.Cursor = System.Windows.Forms.Cursors.Default
        Me.D3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.D3.Location = New System.Drawing.Point(267, 233)
        Me.D3.Name = "D3"
        Me.D3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.D3.Size = New System.Drawing.Size(17, 17)
        Me.D3.TabIndex = 149
        Me.D3.Text = "D3"
        Me.D3.Visible = False
        '
        'D2
        '
        Me.D2.BackColor = System.Drawing.SystemColors.Control
        Me.D2.Cursor = System.Windows.Forms.Cursors.Default
        Me.D2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.D2.Location = New System.Drawing.Point(269, 79)
        Me.D2.Name = "D2"
        Me.D2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.D2.Size = New System.Drawing.Size(17, 17)
        Me.D2.TabIndex = 148
        Me.D2.Text = "D2"
        Me.D2.Visible = False
        '
        'tab_So1
        '
        Me.tab_So1.BackColor = System.Drawing.SystemColors.Control
        Me.tab_So1.Cursor = System.Windows.Forms.Cursors.Default
        Me.tab_So1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tab_So1.Location = New System.Drawing.Point(267, 129)
        Me.tab_So1.Name = "tab_So1"
        Me.tab_So1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tab_So1.Size = New System.Drawing.Size(33, 17)
        Me.tab_So1.TabIndex = 147
        Me.tab_So1.Text = "tab_S1"
        Me.tab_So1.Visible = False
        '
        'Katalog
        '
        Me.Katalog.BackColor = System.Drawing.SystemColors.Control
        Me.Katalog.Cursor = System.Windows.Forms.Cursors.Default
        Me.Katalog.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Katalog.ImageIndex = 0
        Me.Katalog.ImageList = Me.ImageListIcon
        Me.Katalog.Location = New System.Drawing.Point(258, 53)
        Me.Katalog.Name = "Katalog"
        Me.Katalog.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Katalog.Size = New System.Drawing.Size(52, 23)
        Me.Katalog.TabIndex = 138
        Me.Katalog.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Katalog.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Katalog.UseVisualStyleBackColor = False
        Me.Katalog.Visible = False
        '
        'ImageListIcon
        '
        Me.ImageListIcon.ImageStream = CType(resources.GetObject("ImageListIcon.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListIcon.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageListIcon.Images.SetKeyName(0, "Table.bmp")
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(222, 195)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(95, 23)
        Me.Command2.TabIndex = 136
        Me.Command2.Text = "Neu Definieren"
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Check_M_2
        '
        Me.Check_M_2.BackColor = System.Drawing.SystemColors.Control
        Me.Check_M_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check_M_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check_M_2.Location = New System.Drawing.Point(7, 394)
        Me.Check_M_2.Name = "Check_M_2"
        Me.Check_M_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check_M_2.Size = New System.Drawing.Size(17, 17)
        Me.Check_M_2.TabIndex = 108
        Me.Check_M_2.UseVisualStyleBackColor = False
        Me.Check_M_2.Visible = False
        '
        'Material_M_2
        '
        Me.Material_M_2.BackColor = System.Drawing.SystemColors.Window
        Me.Material_M_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Material_M_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Material_M_2.Location = New System.Drawing.Point(7, 418)
        Me.Material_M_2.Name = "Material_M_2"
        Me.Material_M_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Material_M_2.Size = New System.Drawing.Size(80, 21)
        Me.Material_M_2.TabIndex = 109
        Me.Material_M_2.Text = "Material"
        Me.Material_M_2.Visible = False
        '
        'oberfl_M_2
        '
        Me.oberfl_M_2.BackColor = System.Drawing.SystemColors.Window
        Me.oberfl_M_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.oberfl_M_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.oberfl_M_2.Location = New System.Drawing.Point(87, 418)
        Me.oberfl_M_2.Name = "oberfl_M_2"
        Me.oberfl_M_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.oberfl_M_2.Size = New System.Drawing.Size(113, 21)
        Me.oberfl_M_2.TabIndex = 110
        Me.oberfl_M_2.Text = "Oberfläche"
        Me.oberfl_M_2.Visible = False
        '
        'nenncombo_M_2
        '
        Me.nenncombo_M_2.BackColor = System.Drawing.SystemColors.Window
        Me.nenncombo_M_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.nenncombo_M_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nenncombo_M_2.Location = New System.Drawing.Point(199, 418)
        Me.nenncombo_M_2.Name = "nenncombo_M_2"
        Me.nenncombo_M_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nenncombo_M_2.Size = New System.Drawing.Size(60, 21)
        Me.nenncombo_M_2.TabIndex = 111
        Me.nenncombo_M_2.Text = "Nennmass"
        Me.nenncombo_M_2.Visible = False
        '
        'Check_M_1
        '
        Me.Check_M_1.BackColor = System.Drawing.SystemColors.Control
        Me.Check_M_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check_M_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check_M_1.Location = New System.Drawing.Point(7, 338)
        Me.Check_M_1.Name = "Check_M_1"
        Me.Check_M_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check_M_1.Size = New System.Drawing.Size(17, 17)
        Me.Check_M_1.TabIndex = 103
        Me.Check_M_1.UseVisualStyleBackColor = False
        Me.Check_M_1.Visible = False
        '
        'Material_M_1
        '
        Me.Material_M_1.BackColor = System.Drawing.SystemColors.Window
        Me.Material_M_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Material_M_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Material_M_1.Location = New System.Drawing.Point(7, 362)
        Me.Material_M_1.Name = "Material_M_1"
        Me.Material_M_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Material_M_1.Size = New System.Drawing.Size(80, 21)
        Me.Material_M_1.TabIndex = 104
        Me.Material_M_1.Text = "Material"
        Me.Material_M_1.Visible = False
        '
        'oberfl_M_1
        '
        Me.oberfl_M_1.BackColor = System.Drawing.SystemColors.Window
        Me.oberfl_M_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.oberfl_M_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.oberfl_M_1.Location = New System.Drawing.Point(87, 362)
        Me.oberfl_M_1.Name = "oberfl_M_1"
        Me.oberfl_M_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.oberfl_M_1.Size = New System.Drawing.Size(113, 21)
        Me.oberfl_M_1.TabIndex = 106
        Me.oberfl_M_1.Text = "Oberfläche"
        Me.oberfl_M_1.Visible = False
        '
        'nenncombo_M_1
        '
        Me.nenncombo_M_1.BackColor = System.Drawing.SystemColors.Window
        Me.nenncombo_M_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.nenncombo_M_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nenncombo_M_1.Location = New System.Drawing.Point(199, 362)
        Me.nenncombo_M_1.Name = "nenncombo_M_1"
        Me.nenncombo_M_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nenncombo_M_1.Size = New System.Drawing.Size(60, 21)
        Me.nenncombo_M_1.TabIndex = 107
        Me.nenncombo_M_1.Text = "Nennmass"
        Me.nenncombo_M_1.Visible = False
        '
        'nenncombo_S_u2
        '
        Me.nenncombo_S_u2.BackColor = System.Drawing.SystemColors.Window
        Me.nenncombo_S_u2.Cursor = System.Windows.Forms.Cursors.Default
        Me.nenncombo_S_u2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nenncombo_S_u2.Location = New System.Drawing.Point(199, 306)
        Me.nenncombo_S_u2.Name = "nenncombo_S_u2"
        Me.nenncombo_S_u2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nenncombo_S_u2.Size = New System.Drawing.Size(60, 21)
        Me.nenncombo_S_u2.TabIndex = 102
        Me.nenncombo_S_u2.Text = "Nennmass"
        Me.nenncombo_S_u2.Visible = False
        '
        'oberfl_S_u2
        '
        Me.oberfl_S_u2.BackColor = System.Drawing.SystemColors.Window
        Me.oberfl_S_u2.Cursor = System.Windows.Forms.Cursors.Default
        Me.oberfl_S_u2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.oberfl_S_u2.Location = New System.Drawing.Point(87, 306)
        Me.oberfl_S_u2.Name = "oberfl_S_u2"
        Me.oberfl_S_u2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.oberfl_S_u2.Size = New System.Drawing.Size(113, 21)
        Me.oberfl_S_u2.TabIndex = 101
        Me.oberfl_S_u2.Text = "Oberfläche"
        Me.oberfl_S_u2.Visible = False
        '
        'Material_S_u2
        '
        Me.Material_S_u2.BackColor = System.Drawing.SystemColors.Window
        Me.Material_S_u2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Material_S_u2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Material_S_u2.Location = New System.Drawing.Point(7, 306)
        Me.Material_S_u2.Name = "Material_S_u2"
        Me.Material_S_u2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Material_S_u2.Size = New System.Drawing.Size(80, 21)
        Me.Material_S_u2.TabIndex = 100
        Me.Material_S_u2.Text = "Material"
        Me.Material_S_u2.Visible = False
        '
        'Check_S_u2
        '
        Me.Check_S_u2.BackColor = System.Drawing.SystemColors.Control
        Me.Check_S_u2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check_S_u2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check_S_u2.Location = New System.Drawing.Point(7, 282)
        Me.Check_S_u2.Name = "Check_S_u2"
        Me.Check_S_u2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check_S_u2.Size = New System.Drawing.Size(17, 17)
        Me.Check_S_u2.TabIndex = 99
        Me.Check_S_u2.UseVisualStyleBackColor = False
        Me.Check_S_u2.Visible = False
        '
        'Check_S_u1
        '
        Me.Check_S_u1.BackColor = System.Drawing.SystemColors.Control
        Me.Check_S_u1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check_S_u1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check_S_u1.Location = New System.Drawing.Point(7, 226)
        Me.Check_S_u1.Name = "Check_S_u1"
        Me.Check_S_u1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check_S_u1.Size = New System.Drawing.Size(17, 17)
        Me.Check_S_u1.TabIndex = 95
        Me.Check_S_u1.UseVisualStyleBackColor = False
        Me.Check_S_u1.Visible = False
        '
        'Material_S_u1
        '
        Me.Material_S_u1.BackColor = System.Drawing.SystemColors.Window
        Me.Material_S_u1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Material_S_u1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Material_S_u1.Location = New System.Drawing.Point(7, 250)
        Me.Material_S_u1.Name = "Material_S_u1"
        Me.Material_S_u1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Material_S_u1.Size = New System.Drawing.Size(80, 21)
        Me.Material_S_u1.TabIndex = 96
        Me.Material_S_u1.Text = "Material"
        Me.Material_S_u1.Visible = False
        '
        'oberfl_S_u1
        '
        Me.oberfl_S_u1.BackColor = System.Drawing.SystemColors.Window
        Me.oberfl_S_u1.Cursor = System.Windows.Forms.Cursors.Default
        Me.oberfl_S_u1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.oberfl_S_u1.Location = New System.Drawing.Point(87, 250)
        Me.oberfl_S_u1.Name = "oberfl_S_u1"
        Me.oberfl_S_u1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.oberfl_S_u1.Size = New System.Drawing.Size(113, 21)
        Me.oberfl_S_u1.TabIndex = 97
        Me.oberfl_S_u1.Text = "Oberfläche"
        Me.oberfl_S_u1.Visible = False
        '
        'nenncombo_S_u1
        '
        Me.nenncombo_S_u1.BackColor = System.Drawing.SystemColors.Window
        Me.nenncombo_S_u1.Cursor = System.Windows.Forms.Cursors.Default
        Me.nenncombo_S_u1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nenncombo_S_u1.Location = New System.Drawing.Point(199, 250)
        Me.nenncombo_S_u1.Name = "nenncombo_S_u1"
        Me.nenncombo_S_u1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nenncombo_S_u1.Size = New System.Drawing.Size(60, 21)
        Me.nenncombo_S_u1.TabIndex = 98
        Me.nenncombo_S_u1.Text = "Nennmass"
        Me.nenncombo_S_u1.Visible = False
        '
        'nenncombo_S_o2
        '
        Me.nenncombo_S_o2.BackColor = System.Drawing.SystemColors.Window
        Me.nenncombo_S_o2.Cursor = System.Windows.Forms.Cursors.Default
        Me.nenncombo_S_o2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nenncombo_S_o2.Location = New System.Drawing.Point(199, 90)
        Me.nenncombo_S_o2.Name = "nenncombo_S_o2"
        Me.nenncombo_S_o2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nenncombo_S_o2.Size = New System.Drawing.Size(60, 21)
        Me.nenncombo_S_o2.TabIndex = 90
        Me.nenncombo_S_o2.Text = "Nennmass"
        Me.nenncombo_S_o2.Visible = False
        '
        'nenncombo_S_o1
        '
        Me.nenncombo_S_o1.BackColor = System.Drawing.SystemColors.Window
        Me.nenncombo_S_o1.Cursor = System.Windows.Forms.Cursors.Default
        Me.nenncombo_S_o1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nenncombo_S_o1.Location = New System.Drawing.Point(199, 146)
        Me.nenncombo_S_o1.Name = "nenncombo_S_o1"
        Me.nenncombo_S_o1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nenncombo_S_o1.Size = New System.Drawing.Size(60, 21)
        Me.nenncombo_S_o1.TabIndex = 94
        Me.nenncombo_S_o1.Text = "Nennmass"
        Me.nenncombo_S_o1.Visible = False
        '
        'oberfl_S_o2
        '
        Me.oberfl_S_o2.BackColor = System.Drawing.SystemColors.Window
        Me.oberfl_S_o2.Cursor = System.Windows.Forms.Cursors.Default
        Me.oberfl_S_o2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.oberfl_S_o2.Location = New System.Drawing.Point(87, 90)
        Me.oberfl_S_o2.Name = "oberfl_S_o2"
        Me.oberfl_S_o2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.oberfl_S_o2.Size = New System.Drawing.Size(113, 21)
        Me.oberfl_S_o2.TabIndex = 89
        Me.oberfl_S_o2.Text = "Oberfläche"
        Me.oberfl_S_o2.Visible = False
        '
        'oberfl_S_o1
        '
        Me.oberfl_S_o1.BackColor = System.Drawing.SystemColors.Window
        Me.oberfl_S_o1.Cursor = System.Windows.Forms.Cursors.Default
        Me.oberfl_S_o1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.oberfl_S_o1.Location = New System.Drawing.Point(87, 146)
        Me.oberfl_S_o1.Name = "oberfl_S_o1"
        Me.oberfl_S_o1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.oberfl_S_o1.Size = New System.Drawing.Size(113, 21)
        Me.oberfl_S_o1.TabIndex = 93
        Me.oberfl_S_o1.Text = "Oberfläche"
        Me.oberfl_S_o1.Visible = False
        '
        'Material_S_o2
        '
        Me.Material_S_o2.BackColor = System.Drawing.SystemColors.Window
        Me.Material_S_o2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Material_S_o2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Material_S_o2.Location = New System.Drawing.Point(7, 90)
        Me.Material_S_o2.Name = "Material_S_o2"
        Me.Material_S_o2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Material_S_o2.Size = New System.Drawing.Size(80, 21)
        Me.Material_S_o2.TabIndex = 88
        Me.Material_S_o2.Text = "Material"
        Me.Material_S_o2.Visible = False
        '
        'Material_S_o1
        '
        Me.Material_S_o1.BackColor = System.Drawing.SystemColors.Window
        Me.Material_S_o1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Material_S_o1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Material_S_o1.Location = New System.Drawing.Point(7, 146)
        Me.Material_S_o1.Name = "Material_S_o1"
        Me.Material_S_o1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Material_S_o1.Size = New System.Drawing.Size(80, 21)
        Me.Material_S_o1.TabIndex = 92
        Me.Material_S_o1.Text = "Material"
        Me.Material_S_o1.Visible = False
        '
        'Check_S_o2
        '
        Me.Check_S_o2.BackColor = System.Drawing.SystemColors.Control
        Me.Check_S_o2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check_S_o2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check_S_o2.Location = New System.Drawing.Point(7, 66)
        Me.Check_S_o2.Name = "Check_S_o2"
        Me.Check_S_o2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check_S_o2.Size = New System.Drawing.Size(17, 17)
        Me.Check_S_o2.TabIndex = 87
        Me.Check_S_o2.UseVisualStyleBackColor = False
        Me.Check_S_o2.Visible = False
        '
        'Check_S_o1
        '
        Me.Check_S_o1.BackColor = System.Drawing.SystemColors.Control
        Me.Check_S_o1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check_S_o1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check_S_o1.Location = New System.Drawing.Point(7, 122)
        Me.Check_S_o1.Name = "Check_S_o1"
        Me.Check_S_o1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check_S_o1.Size = New System.Drawing.Size(17, 17)
        Me.Check_S_o1.TabIndex = 91
        Me.Check_S_o1.UseVisualStyleBackColor = False
        Me.Check_S_o1.Visible = False
        '
        'Laenge
        '
        Me.Laenge.AcceptsReturn = True
        Me.Laenge.BackColor = System.Drawing.SystemColors.Control
        Me.Laenge.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Laenge.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Laenge.Location = New System.Drawing.Point(260, 34)
        Me.Laenge.MaxLength = 0
        Me.Laenge.Name = "Laenge"
        Me.Laenge.ReadOnly = True
        Me.Laenge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Laenge.Size = New System.Drawing.Size(49, 20)
        Me.Laenge.TabIndex = 105
        Me.Laenge.TabStop = False
        Me.Laenge.Text = "Text1"
        Me.Laenge.Visible = False
        '
        'oberflkopf
        '
        Me.oberflkopf.BackColor = System.Drawing.SystemColors.Window
        Me.oberflkopf.Cursor = System.Windows.Forms.Cursors.Default
        Me.oberflkopf.ForeColor = System.Drawing.SystemColors.WindowText
        Me.oberflkopf.Location = New System.Drawing.Point(87, 34)
        Me.oberflkopf.Name = "oberflkopf"
        Me.oberflkopf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.oberflkopf.Size = New System.Drawing.Size(113, 21)
        Me.oberflkopf.TabIndex = 85
        Me.oberflkopf.Text = "Oberfläche"
        Me.oberflkopf.Visible = False
        '
        'MaterialKopf
        '
        Me.MaterialKopf.BackColor = System.Drawing.SystemColors.Window
        Me.MaterialKopf.Cursor = System.Windows.Forms.Cursors.Default
        Me.MaterialKopf.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MaterialKopf.Location = New System.Drawing.Point(7, 34)
        Me.MaterialKopf.Name = "MaterialKopf"
        Me.MaterialKopf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MaterialKopf.Size = New System.Drawing.Size(80, 21)
        Me.MaterialKopf.TabIndex = 84
        Me.MaterialKopf.Text = "Material"
        Me.MaterialKopf.Visible = False
        '
        'Check_kopf
        '
        Me.Check_kopf.BackColor = System.Drawing.SystemColors.Control
        Me.Check_kopf.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check_kopf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check_kopf.Location = New System.Drawing.Point(7, 10)
        Me.Check_kopf.Name = "Check_kopf"
        Me.Check_kopf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check_kopf.Size = New System.Drawing.Size(17, 17)
        Me.Check_kopf.TabIndex = 83
        Me.Check_kopf.UseVisualStyleBackColor = False
        Me.Check_kopf.Visible = False
        '
        'nenncombo
        '
        Me.nenncombo.BackColor = System.Drawing.SystemColors.Window
        Me.nenncombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.nenncombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nenncombo.Location = New System.Drawing.Point(199, 34)
        Me.nenncombo.Name = "nenncombo"
        Me.nenncombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nenncombo.Size = New System.Drawing.Size(60, 21)
        Me.nenncombo.TabIndex = 86
        Me.nenncombo.Text = "Nennmass"
        Me.nenncombo.Visible = False
        '
        'Klemmlänge
        '
        Me.Klemmlänge.AcceptsReturn = True
        Me.Klemmlänge.BackColor = System.Drawing.SystemColors.Window
        Me.Klemmlänge.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Klemmlänge.Enabled = False
        Me.Klemmlänge.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Klemmlänge.Location = New System.Drawing.Point(139, 197)
        Me.Klemmlänge.MaxLength = 0
        Me.Klemmlänge.Name = "Klemmlänge"
        Me.Klemmlänge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Klemmlänge.Size = New System.Drawing.Size(50, 20)
        Me.Klemmlänge.TabIndex = 113
        Me.Klemmlänge.TabStop = False
        Me.Klemmlänge.Text = "Klemmlänge"
        '
        'Check1
        '
        Me.Check1.BackColor = System.Drawing.SystemColors.Control
        Me.Check1.Checked = True
        Me.Check1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.Location = New System.Drawing.Point(222, 178)
        Me.Check1.Name = "Check1"
        Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check1.Size = New System.Drawing.Size(97, 17)
        Me.Check1.TabIndex = 82
        Me.Check1.Text = "Verdeckt"
        Me.Check1.UseVisualStyleBackColor = False
        '
        'Hirafeld
        '
        Me.Hirafeld.BackColor = System.Drawing.SystemColors.Control
        Me.Hirafeld.Cursor = System.Windows.Forms.Cursors.Default
        Me.Hirafeld.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Hirafeld.Location = New System.Drawing.Point(277, 214)
        Me.Hirafeld.Name = "Hirafeld"
        Me.Hirafeld.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Hirafeld.Size = New System.Drawing.Size(33, 17)
        Me.Hirafeld.TabIndex = 137
        Me.Hirafeld.Text = "Label2"
        Me.Hirafeld.Visible = False
        '
        'Text_M_2
        '
        Me.Text_M_2.BackColor = System.Drawing.SystemColors.Control
        Me.Text_M_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Text_M_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Text_M_2.Location = New System.Drawing.Point(31, 394)
        Me.Text_M_2.Name = "Text_M_2"
        Me.Text_M_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text_M_2.Size = New System.Drawing.Size(305, 17)
        Me.Text_M_2.TabIndex = 135
        Me.Text_M_2.Visible = False
        '
        'tab_M2
        '
        Me.tab_M2.BackColor = System.Drawing.SystemColors.Control
        Me.tab_M2.Cursor = System.Windows.Forms.Cursors.Default
        Me.tab_M2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tab_M2.Location = New System.Drawing.Point(260, 426)
        Me.tab_M2.Name = "tab_M2"
        Me.tab_M2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tab_M2.Size = New System.Drawing.Size(33, 13)
        Me.tab_M2.TabIndex = 134
        Me.tab_M2.Text = "tab_M2"
        Me.tab_M2.Visible = False
        '
        'D6
        '
        Me.D6.BackColor = System.Drawing.SystemColors.Control
        Me.D6.Cursor = System.Windows.Forms.Cursors.Default
        Me.D6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.D6.Location = New System.Drawing.Point(260, 418)
        Me.D6.Name = "D6"
        Me.D6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.D6.Size = New System.Drawing.Size(17, 17)
        Me.D6.TabIndex = 133
        Me.D6.Text = "D6"
        Me.D6.Visible = False
        '
        'Blockname6
        '
        Me.Blockname6.BackColor = System.Drawing.SystemColors.Control
        Me.Blockname6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Blockname6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Blockname6.Location = New System.Drawing.Point(292, 418)
        Me.Blockname6.Name = "Blockname6"
        Me.Blockname6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Blockname6.Size = New System.Drawing.Size(9, 17)
        Me.Blockname6.TabIndex = 132
        Me.Blockname6.Text = "Label2"
        Me.Blockname6.Visible = False
        '
        'Text_M_1
        '
        Me.Text_M_1.BackColor = System.Drawing.SystemColors.Control
        Me.Text_M_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Text_M_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Text_M_1.Location = New System.Drawing.Point(31, 338)
        Me.Text_M_1.Name = "Text_M_1"
        Me.Text_M_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text_M_1.Size = New System.Drawing.Size(305, 17)
        Me.Text_M_1.TabIndex = 131
        Me.Text_M_1.Visible = False
        '
        'D5
        '
        Me.D5.BackColor = System.Drawing.SystemColors.Control
        Me.D5.Cursor = System.Windows.Forms.Cursors.Default
        Me.D5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.D5.Location = New System.Drawing.Point(260, 362)
        Me.D5.Name = "D5"
        Me.D5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.D5.Size = New System.Drawing.Size(17, 17)
        Me.D5.TabIndex = 130
        Me.D5.Text = "D5"
        Me.D5.Visible = False
        '
        'Blockname5
        '
        Me.Blockname5.BackColor = System.Drawing.SystemColors.Control
        Me.Blockname5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Blockname5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Blockname5.Location = New System.Drawing.Point(292, 362)
        Me.Blockname5.Name = "Blockname5"
        Me.Blockname5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Blockname5.Size = New System.Drawing.Size(9, 17)
        Me.Blockname5.TabIndex = 129
        Me.Blockname5.Text = "Label2"
        Me.Blockname5.Visible = False
        '
        'Blockname4
        '
        Me.Blockname4.BackColor = System.Drawing.SystemColors.Control
        Me.Blockname4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Blockname4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Blockname4.Location = New System.Drawing.Point(292, 306)
        Me.Blockname4.Name = "Blockname4"
        Me.Blockname4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Blockname4.Size = New System.Drawing.Size(9, 17)
        Me.Blockname4.TabIndex = 128
        Me.Blockname4.Text = "Label2"
        Me.Blockname4.Visible = False
        '
        'Blockname3
        '
        Me.Blockname3.BackColor = System.Drawing.SystemColors.Control
        Me.Blockname3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Blockname3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Blockname3.Location = New System.Drawing.Point(292, 250)
        Me.Blockname3.Name = "Blockname3"
        Me.Blockname3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Blockname3.Size = New System.Drawing.Size(9, 17)
        Me.Blockname3.TabIndex = 127
        Me.Blockname3.Text = "Label2"
        Me.Blockname3.Visible = False
        '
        'Blockname2
        '
        Me.Blockname2.BackColor = System.Drawing.SystemColors.Control
        Me.Blockname2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Blockname2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Blockname2.Location = New System.Drawing.Point(292, 90)
        Me.Blockname2.Name = "Blockname2"
        Me.Blockname2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Blockname2.Size = New System.Drawing.Size(9, 17)
        Me.Blockname2.TabIndex = 126
        Me.Blockname2.Text = "Label2"
        Me.Blockname2.Visible = False
        '
        'Blockname1
        '
        Me.Blockname1.BackColor = System.Drawing.SystemColors.Control
        Me.Blockname1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Blockname1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Blockname1.Location = New System.Drawing.Point(292, 146)
        Me.Blockname1.Name = "Blockname1"
        Me.Blockname1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Blockname1.Size = New System.Drawing.Size(9, 17)
        Me.Blockname1.TabIndex = 125
        Me.Blockname1.Text = "Label2"
        Me.Blockname1.Visible = False
        '
        'D4
        '
        Me.D4.BackColor = System.Drawing.SystemColors.Control
        Me.D4.Cursor = System.Windows.Forms.Cursors.Default
        Me.D4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.D4.Location = New System.Drawing.Point(260, 306)
        Me.D4.Name = "D4"
        Me.D4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.D4.Size = New System.Drawing.Size(17, 17)
        Me.D4.TabIndex = 124
        Me.D4.Text = "D4"
        Me.D4.Visible = False
        '
        'Text_S_u2
        '
        Me.Text_S_u2.BackColor = System.Drawing.SystemColors.Control
        Me.Text_S_u2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Text_S_u2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Text_S_u2.Location = New System.Drawing.Point(31, 282)
        Me.Text_S_u2.Name = "Text_S_u2"
        Me.Text_S_u2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text_S_u2.Size = New System.Drawing.Size(305, 17)
        Me.Text_S_u2.TabIndex = 123
        Me.Text_S_u2.Visible = False
        '
        'Text_S_u1
        '
        Me.Text_S_u1.BackColor = System.Drawing.SystemColors.Control
        Me.Text_S_u1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Text_S_u1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Text_S_u1.Location = New System.Drawing.Point(23, 226)
        Me.Text_S_u1.Name = "Text_S_u1"
        Me.Text_S_u1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text_S_u1.Size = New System.Drawing.Size(313, 17)
        Me.Text_S_u1.TabIndex = 122
        Me.Text_S_u1.Visible = False
        '
        'tab_Su1
        '
        Me.tab_Su1.BackColor = System.Drawing.SystemColors.Control
        Me.tab_Su1.Cursor = System.Windows.Forms.Cursors.Default
        Me.tab_Su1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tab_Su1.Location = New System.Drawing.Point(260, 250)
        Me.tab_Su1.Name = "tab_Su1"
        Me.tab_Su1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tab_Su1.Size = New System.Drawing.Size(33, 17)
        Me.tab_Su1.TabIndex = 121
        Me.tab_Su1.Text = "tab_S1"
        Me.tab_Su1.Visible = False
        '
        'tab_So2
        '
        Me.tab_So2.BackColor = System.Drawing.SystemColors.Control
        Me.tab_So2.Cursor = System.Windows.Forms.Cursors.Default
        Me.tab_So2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tab_So2.Location = New System.Drawing.Point(260, 90)
        Me.tab_So2.Name = "tab_So2"
        Me.tab_So2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tab_So2.Size = New System.Drawing.Size(33, 17)
        Me.tab_So2.TabIndex = 120
        Me.tab_So2.Text = "tab_S2"
        Me.tab_So2.Visible = False
        '
        'D1
        '
        Me.D1.BackColor = System.Drawing.SystemColors.Control
        Me.D1.Cursor = System.Windows.Forms.Cursors.Default
        Me.D1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.D1.Location = New System.Drawing.Point(260, 146)
        Me.D1.Name = "D1"
        Me.D1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.D1.Size = New System.Drawing.Size(17, 17)
        Me.D1.TabIndex = 119
        Me.D1.Text = "D1"
        Me.D1.Visible = False
        '
        'Tab_SC
        '
        Me.Tab_SC.BackColor = System.Drawing.SystemColors.Control
        Me.Tab_SC.Cursor = System.Windows.Forms.Cursors.Default
        Me.Tab_SC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Tab_SC.Location = New System.Drawing.Point(284, 10)
        Me.Tab_SC.Name = "Tab_SC"
        Me.Tab_SC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Tab_SC.Size = New System.Drawing.Size(17, 17)
        Me.Tab_SC.TabIndex = 118
        Me.Tab_SC.Text = "Label2"
        Me.Tab_SC.Visible = False
        '
        'Text_S_o1
        '
        Me.Text_S_o1.BackColor = System.Drawing.SystemColors.Control
        Me.Text_S_o1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Text_S_o1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Text_S_o1.Location = New System.Drawing.Point(31, 122)
        Me.Text_S_o1.Name = "Text_S_o1"
        Me.Text_S_o1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text_S_o1.Size = New System.Drawing.Size(305, 17)
        Me.Text_S_o1.TabIndex = 117
        Me.Text_S_o1.Visible = False
        '
        'Text_S_o2
        '
        Me.Text_S_o2.BackColor = System.Drawing.SystemColors.Control
        Me.Text_S_o2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Text_S_o2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Text_S_o2.Location = New System.Drawing.Point(25, 66)
        Me.Text_S_o2.Name = "Text_S_o2"
        Me.Text_S_o2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text_S_o2.Size = New System.Drawing.Size(284, 17)
        Me.Text_S_o2.TabIndex = 116
        Me.Text_S_o2.Visible = False
        '
        'Text_Kopf
        '
        Me.Text_Kopf.BackColor = System.Drawing.SystemColors.Control
        Me.Text_Kopf.Cursor = System.Windows.Forms.Cursors.Default
        Me.Text_Kopf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Text_Kopf.Location = New System.Drawing.Point(31, 10)
        Me.Text_Kopf.Name = "Text_Kopf"
        Me.Text_Kopf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text_Kopf.Size = New System.Drawing.Size(313, 17)
        Me.Text_Kopf.TabIndex = 115
        Me.Text_Kopf.Visible = False
        '
        '_Label1_0
        '
        Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_0.Location = New System.Drawing.Point(140, 179)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(75, 17)
        Me._Label1_0.TabIndex = 112
        Me._Label1_0.Text = "Klemmlänge"
        '
        '_Label1_1
        '
        Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_1.Location = New System.Drawing.Point(193, 200)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(28, 17)
        Me._Label1_1.TabIndex = 114
        Me._Label1_1.Text = "mm"
        '
        'Warnung
        '
        Me.Warnung.BackColor = System.Drawing.Color.Red
        Me.Warnung.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Warnung.Cursor = System.Windows.Forms.Cursors.Default
        Me.Warnung.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Warnung.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Warnung.Location = New System.Drawing.Point(0, 456)
        Me.Warnung.Name = "Warnung"
        Me.Warnung.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Warnung.Size = New System.Drawing.Size(315, 33)
        Me.Warnung.TabIndex = 43
        Me.Warnung.Text = "Die gewählte Schraube ist nicht im Sortiment, wählen Sie ein grösseres Nennmass o" & _
            "der reduzieren Sie den Überstand"
        Me.Warnung.Visible = False
        '
        'Image8
        '
        Me.Image8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image8.Image = CType(resources.GetObject("Image8.Image"), System.Drawing.Image)
        Me.Image8.Location = New System.Drawing.Point(7, 174)
        Me.Image8.Name = "Image8"
        Me.Image8.Size = New System.Drawing.Size(129, 49)
        Me.Image8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image8.TabIndex = 139
        Me.Image8.TabStop = False
        '
        'Image7
        '
        Me.Image7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image7.Image = CType(resources.GetObject("Image7.Image"), System.Drawing.Image)
        Me.Image7.Location = New System.Drawing.Point(7, 390)
        Me.Image7.Name = "Image7"
        Me.Image7.Size = New System.Drawing.Size(129, 49)
        Me.Image7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image7.TabIndex = 140
        Me.Image7.TabStop = False
        '
        'Image6
        '
        Me.Image6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image6.Image = CType(resources.GetObject("Image6.Image"), System.Drawing.Image)
        Me.Image6.Location = New System.Drawing.Point(7, 334)
        Me.Image6.Name = "Image6"
        Me.Image6.Size = New System.Drawing.Size(129, 49)
        Me.Image6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image6.TabIndex = 141
        Me.Image6.TabStop = False
        '
        'Image5
        '
        Me.Image5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image5.Image = CType(resources.GetObject("Image5.Image"), System.Drawing.Image)
        Me.Image5.Location = New System.Drawing.Point(7, 282)
        Me.Image5.Name = "Image5"
        Me.Image5.Size = New System.Drawing.Size(129, 49)
        Me.Image5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image5.TabIndex = 142
        Me.Image5.TabStop = False
        '
        'Image4
        '
        Me.Image4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image4.Image = CType(resources.GetObject("Image4.Image"), System.Drawing.Image)
        Me.Image4.Location = New System.Drawing.Point(7, 230)
        Me.Image4.Name = "Image4"
        Me.Image4.Size = New System.Drawing.Size(129, 49)
        Me.Image4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image4.TabIndex = 143
        Me.Image4.TabStop = False
        '
        'Image3
        '
        Me.Image3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image3.Image = CType(resources.GetObject("Image3.Image"), System.Drawing.Image)
        Me.Image3.Location = New System.Drawing.Point(7, 122)
        Me.Image3.Name = "Image3"
        Me.Image3.Size = New System.Drawing.Size(129, 49)
        Me.Image3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image3.TabIndex = 144
        Me.Image3.TabStop = False
        '
        'Image2
        '
        Me.Image2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image2.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
        Me.Image2.Location = New System.Drawing.Point(7, 66)
        Me.Image2.Name = "Image2"
        Me.Image2.Size = New System.Drawing.Size(129, 49)
        Me.Image2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image2.TabIndex = 145
        Me.Image2.TabStop = False
        '
        'Image1
        '
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(7, 6)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(129, 57)
        Me.Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image1.TabIndex = 146
        Me.Image1.TabStop = False
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonDelete, Me.ToolStripButtonSave, Me.ToolStripSeparator2, Me.ToolStripComboBox1})
        Me.ToolStrip2.Location = New System.Drawing.Point(159, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(246, 25)
        Me.ToolStrip2.TabIndex = 1
        '
        'ToolStripButtonDelete
        '
        Me.ToolStripButtonDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDelete.Image = My.Resources.Resources.btndelete2
        Me.ToolStripButtonDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDelete.Name = "ToolStripButtonDelete"
        Me.ToolStripButtonDelete.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonDelete.Text = "Löschen"
        Me.ToolStripButtonDelete.ToolTipText = "Gespeicherte Verbindung löschen"
        '
        'ToolStripButtonSave
        '
        Me.ToolStripButtonSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSave.Image = My.Resources.Resources.Save
        Me.ToolStripButtonSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSave.Name = "ToolStripButtonSave"
        Me.ToolStripButtonSave.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonSave.Text = "Speichern"
        Me.ToolStripButtonSave.ToolTipText = "Aktive Verbindung speichern"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(180, 25)
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonReset, Me.ToolStripSeparator1, Me.ToolStripButtonStart, Me.ToolStripSeparator3, Me.ToolStripButtonBack, Me.ToolStripSeparator4})
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 25)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(226, 25)
        Me.ToolStrip1.TabIndex = 0
        '
        'ToolStripButtonReset
        '
        Me.ToolStripButtonReset.Image = My.Resources.Resources.Edit_UndoHS
        Me.ToolStripButtonReset.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonReset.Name = "ToolStripButtonReset"
        Me.ToolStripButtonReset.Size = New System.Drawing.Size(55, 22)
        Me.ToolStripButtonReset.Text = "Reset"
        Me.ToolStripButtonReset.ToolTipText = "Schraubendesigner auf Anfangseinstellungen zurücksetzen"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonStart
        '
        Me.ToolStripButtonStart.Image = My.Resources.Resources.DataContainer_MoveFirst
        Me.ToolStripButtonStart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonStart.Name = "ToolStripButtonStart"
        Me.ToolStripButtonStart.Size = New System.Drawing.Size(77, 22)
        Me.ToolStripButtonStart.Text = "Kategorie"
        Me.ToolStripButtonStart.ToolTipText = "Auf oberste Kategorie wechseln"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonBack
        '
        Me.ToolStripButtonBack.Image = My.Resources.Resources.DataContainer_MovePrevious
        Me.ToolStripButtonBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonBack.Name = "ToolStripButtonBack"
        Me.ToolStripButtonBack.Size = New System.Drawing.Size(64, 22)
        Me.ToolStripButtonBack.Text = "Zurück"
        Me.ToolStripButtonBack.ToolTipText = "Eine Kategorie aufwärts"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStrip3
        '
        Me.ToolStrip3.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonNew, Me.ToolStripSeparator6, Me.ToolStripButtonEdit, Me.ToolStripSeparator5})
        Me.ToolStrip3.Location = New System.Drawing.Point(3, 0)
        Me.ToolStrip3.Name = "ToolStrip3"
        Me.ToolStrip3.Size = New System.Drawing.Size(156, 25)
        Me.ToolStrip3.TabIndex = 2
        '
        'ToolStripButtonNew
        '
        Me.ToolStripButtonNew.Image = My.Resources.Resources.ICO_SCRN
        Me.ToolStripButtonNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonNew.Name = "ToolStripButtonNew"
        Me.ToolStripButtonNew.Size = New System.Drawing.Size(49, 22)
        Me.ToolStripButtonNew.Text = "Neu"
        Me.ToolStripButtonNew.ToolTipText = "Neue Verbindung erstellen"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonEdit
        '
        Me.ToolStripButtonEdit.Image = My.Resources.Resources.ICO_SCRE
        Me.ToolStripButtonEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonEdit.Name = "ToolStripButtonEdit"
        Me.ToolStripButtonEdit.Size = New System.Drawing.Size(83, 22)
        Me.ToolStripButtonEdit.Text = "Bearbeiten"
        Me.ToolStripButtonEdit.ToolTipText = "Bestehende Verbindung wählen und bearbeiten"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'clsScrewdesigner
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "clsScrewdesigner"
        Me.Size = New System.Drawing.Size(551, 597)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.Image8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ToolStrip3.ResumeLayout(False)
        Me.ToolStrip3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
