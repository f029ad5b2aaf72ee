Partial Class clsLayers
    Inherits System.Windows.Forms.UserControl

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsLayers))
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPageList = New System.Windows.Forms.TabPage
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.ToolStripContainer3 = New System.Windows.Forms.ToolStripContainer
        Me.ListViewLayers = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ImageListLayerIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListLayerFunctions = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonLayOnL = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLayOffL = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLayThawL = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLayFreezeL = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLayLockL = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLayUnlockL = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLayPrintableL = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLayUnprintableL = New System.Windows.Forms.ToolStripButton
        Me.TabPageTable = New System.Windows.Forms.TabPage
        Me.ToolStripContainer2 = New System.Windows.Forms.ToolStripContainer
        Me.DataGridViewLayertable = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonLayOn = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLayOff = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLayThaw = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLayFreeze = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLayLock = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLayUnlock = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLayPrintable = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLayUnprintable = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonFilter = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSwitch = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonMatOff = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonSteel = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonCns = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonAlu = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonGm = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonPl = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonWo = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonGl = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonWa = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonVi = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonLtOff = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonCont = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonEdge = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonHidd = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonCent = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonText = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonHatch = New System.Windows.Forms.ToolStripButton
        Me.ToolStripCmd1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonReload = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripCmd2 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton14 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton13 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton22 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton31 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton16 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton15 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton18 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton17 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton20 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton19 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripCmd3 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton25 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton26 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton24 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton27 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton28 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton29 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton30 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton21 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton23 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonOpenXml = New System.Windows.Forms.ToolStripButton
        Me.TextBoxCLayer = New System.Windows.Forms.TextBox
        Me.ImageListLayerMenu = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.LeftToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPageList.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ToolStripContainer3.ContentPanel.SuspendLayout()
        Me.ToolStripContainer3.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer3.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.TabPageTable.SuspendLayout()
        Me.ToolStripContainer2.ContentPanel.SuspendLayout()
        Me.ToolStripContainer2.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer2.SuspendLayout()
        CType(Me.DataGridViewLayertable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.ToolStripSwitch.SuspendLayout()
        Me.ToolStripCmd1.SuspendLayout()
        Me.ToolStripCmd2.SuspendLayout()
        Me.ToolStripCmd3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.TabControl1)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(310, 442)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'ToolStripContainer1.LeftToolStripPanel
        '
        Me.ToolStripContainer1.LeftToolStripPanel.BackColor = System.Drawing.SystemColors.Window
        Me.ToolStripContainer1.LeftToolStripPanel.Controls.Add(Me.ToolStripSwitch)
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 20)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(403, 517)
        Me.ToolStripContainer1.TabIndex = 0
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStripCmd1)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStripCmd2)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStripCmd3)
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPageList)
        Me.TabControl1.Controls.Add(Me.TabPageTable)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(310, 442)
        Me.TabControl1.TabIndex = 0
        '
        'TabPageList
        '
        Me.TabPageList.Controls.Add(Me.SplitContainer1)
        Me.TabPageList.Location = New System.Drawing.Point(4, 22)
        Me.TabPageList.Name = "TabPageList"
        Me.TabPageList.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageList.Size = New System.Drawing.Size(302, 416)
        Me.TabPageList.TabIndex = 0
        Me.TabPageList.Text = "Liste"
        Me.TabPageList.ToolTipText = "Layer als Liste anzeigen"
        Me.TabPageList.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ToolStripContainer3)
        Me.SplitContainer1.Size = New System.Drawing.Size(296, 410)
        Me.SplitContainer1.SplitterDistance = 25
        Me.SplitContainer1.TabIndex = 0
        '
        'ToolStripContainer3
        '
        '
        'ToolStripContainer3.ContentPanel
        '
        Me.ToolStripContainer3.ContentPanel.Controls.Add(Me.ListViewLayers)
        Me.ToolStripContainer3.ContentPanel.Size = New System.Drawing.Size(296, 356)
        Me.ToolStripContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer3.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer3.Name = "ToolStripContainer3"
        Me.ToolStripContainer3.Size = New System.Drawing.Size(296, 381)
        Me.ToolStripContainer3.TabIndex = 1
        Me.ToolStripContainer3.Text = "ToolStripContainer3"
        '
        'ToolStripContainer3.TopToolStripPanel
        '
        Me.ToolStripContainer3.TopToolStripPanel.Controls.Add(Me.ToolStrip2)
        '
        'ListViewLayers
        '
        Me.ListViewLayers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListViewLayers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewLayers.FullRowSelect = True
        Me.ListViewLayers.GridLines = True
        Me.ListViewLayers.LargeImageList = Me.ImageListLayerIcons
        Me.ListViewLayers.Location = New System.Drawing.Point(0, 0)
        Me.ListViewLayers.Name = "ListViewLayers"
        Me.ListViewLayers.Size = New System.Drawing.Size(296, 356)
        Me.ListViewLayers.SmallImageList = Me.ImageListLayerIcons
        Me.ListViewLayers.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListViewLayers.StateImageList = Me.ImageListLayerFunctions
        Me.ListViewLayers.TabIndex = 0
        Me.ListViewLayers.UseCompatibleStateImageBehavior = False
        Me.ListViewLayers.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 140
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Beschreibung"
        Me.ColumnHeader2.Width = 140
        '
        'ImageListLayerIcons
        '
        Me.ImageListLayerIcons.ImageStream = CType(resources.GetObject("ImageListLayerIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListLayerIcons.TransparentColor = System.Drawing.Color.Silver
        Me.ImageListLayerIcons.Images.SetKeyName(0, "ico_LayAlu-Cent16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(1, "ico_LayAlu-Cont16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(2, "ico_LayAlu-Edge16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(3, "ico_LayAlu-Hidd16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(4, "ico_LayAlu-schraf16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(5, "ico_LayAlu-Text16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(6, "ico_LayCN-Cent16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(7, "ico_LayCN-Cont16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(8, "ico_LayCN-Edge16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(9, "ico_LayCN-Hidd16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(10, "ico_LayCN-schraf16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(11, "ico_LayCN-Text16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(12, "ico_LayGlass-Cent16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(13, "ico_LayGlass-Cont16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(14, "ico_LayGlass-Edge16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(15, "ico_LayGlass-Hidd16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(16, "ico_LayGlass-schraf16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(17, "ico_LayGlass-Text16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(18, "ico_LayGM-Cent16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(19, "ico_LayGM-Cont16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(20, "ico_LayGM-Edge16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(21, "ico_LayGM-Hidd16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(22, "ico_LayGM-schraf16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(23, "ico_LayGM-Text16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(24, "ico_LayGrau-Cent16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(25, "ico_LayGrau-Cont16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(26, "ico_LayGrau-Edge16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(27, "ico_LayGrau-Hidd16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(28, "ico_LayGrau-schraf16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(29, "ico_LayGrau-Text16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(30, "ico_LayPL-Cent16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(31, "ico_LayPL-Cont16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(32, "ico_LayPL-Edge16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(33, "ico_LayPL-Hidd16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(34, "ico_LayPL-schraf16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(35, "ico_LayPL-Text16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(36, "ico_LaySteel-Cent16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(37, "ico_LaySteel-Cont16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(38, "ico_LaySteel-Edge16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(39, "ico_LaySteel-Hidd16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(40, "ico_LaySteel-schraf16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(41, "ico_LaySteel-Text16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(42, "ico_LayVis-Cent16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(43, "ico_LayVis-Cont16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(44, "ico_LayVis-Edge16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(45, "ico_LayVis-Hidd16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(46, "ico_LayVis-schraf16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(47, "ico_LayVis-Text16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(48, "ico_LayWall-Cent16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(49, "ico_LayWall-Cont16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(50, "ico_LayWall-Edge16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(51, "ico_LayWall-Hidd16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(52, "ico_LayWall-schraf16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(53, "ico_LayWall-Text16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(54, "ico_LayWood-Cent16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(55, "ico_LayWood-Cont16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(56, "ico_LayWood-Edge16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(57, "ico_LayWood-Hidd16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(58, "ico_LayWood-schraf16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(59, "ico_LayWood-Text16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(60, "ico_LayOff16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(61, "ico_LayOff-Alu16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(62, "ico_LayOff-Bem16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(63, "ico_LayOff-Cent16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(64, "ico_LayOff-CN16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(65, "ico_LayOff-Cont16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(66, "ico_LayOff-Edge16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(67, "ico_LayOff-Glass16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(68, "ico_LayOff-GM16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(69, "ico_LayOff-Hidd16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(70, "ico_LayOff-Lblau16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(71, "ico_LayOff-Lgelb16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(72, "ico_LayOff-Lgrau16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(73, "ico_LayOff-Lgrün16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(74, "ico_LayOff-Lrot16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(75, "ico_LayOff-Pfeil16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(76, "ico_LayOff-PL16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(77, "ico_LayOff--schraf16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(78, "ico_LayOff-steel16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(79, "ico_LayOff-Text16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(80, "ico_LayOff-Vis16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(81, "ico_LayOff-wall.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(82, "ico_LayOff-wood16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(83, "ico_LayOn16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(84, "ico_LayOn-Alu16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(85, "ico_LayOn-Bem16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(86, "ico_LayOn-Cent16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(87, "ico_LayOn-CN16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(88, "ico_LayOn-Cont16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(89, "ico_LayOn-Edge16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(90, "ico_LayOn-Glass16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(91, "ico_LayOn-GM16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(92, "ico_LayOn-Hidd16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(93, "ico_LayOn-Lblau16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(94, "ico_LayOn-Lgelb16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(95, "ico_LayOn-Lgrau16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(96, "ico_LayOn-Lgrün16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(97, "ico_LayOn-Lrot16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(98, "ico_LayOn-Pfeil16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(99, "ico_LayOn-PL16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(100, "ico_LayOn--schraf16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(101, "ico_LayOn-Steel16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(102, "ico_LayOn-Text16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(103, "ico_LayOn-Vis16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(104, "ico_LayOn-Wall16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(105, "ico_LayOn-Wood16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(106, "ico_LayUnlockAll16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(107, "ico_PurgeLay16.bmp")
        Me.ImageListLayerIcons.Images.SetKeyName(108, "ico_Blanco16.bmp")
        '
        'ImageListLayerFunctions
        '
        Me.ImageListLayerFunctions.ImageStream = CType(resources.GetObject("ImageListLayerFunctions.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListLayerFunctions.TransparentColor = System.Drawing.Color.Silver
        Me.ImageListLayerFunctions.Images.SetKeyName(0, "LayerOnZW.png")
        Me.ImageListLayerFunctions.Images.SetKeyName(1, "LayerOffZW.png")
        Me.ImageListLayerFunctions.Images.SetKeyName(2, "LayerThawZW.png")
        Me.ImageListLayerFunctions.Images.SetKeyName(3, "LayerFreezeZW.png")
        Me.ImageListLayerFunctions.Images.SetKeyName(4, "LayerUnlockZW.png")
        Me.ImageListLayerFunctions.Images.SetKeyName(5, "LayerLockZW.png")
        Me.ImageListLayerFunctions.Images.SetKeyName(6, "LayerPrintableZW.png")
        Me.ImageListLayerFunctions.Images.SetKeyName(7, "LayerUnprintableZW.png")
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonLayOnL, Me.ToolStripButtonLayOffL, Me.ToolStripButtonLayThawL, Me.ToolStripButtonLayFreezeL, Me.ToolStripButtonLayLockL, Me.ToolStripButtonLayUnlockL, Me.ToolStripButtonLayPrintableL, Me.ToolStripButtonLayUnprintableL})
        Me.ToolStrip2.Location = New System.Drawing.Point(3, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(196, 25)
        Me.ToolStrip2.TabIndex = 1
        '
        'ToolStripButtonLayOnL
        '
        Me.ToolStripButtonLayOnL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayOnL.Image = CType(resources.GetObject("ToolStripButtonLayOnL.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayOnL.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayOnL.Name = "ToolStripButtonLayOnL"
        Me.ToolStripButtonLayOnL.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayOnL.Tag = "LayOn"
        Me.ToolStripButtonLayOnL.Text = "Alle markierten Layer einschalten"
        '
        'ToolStripButtonLayOffL
        '
        Me.ToolStripButtonLayOffL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayOffL.Image = CType(resources.GetObject("ToolStripButtonLayOffL.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayOffL.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayOffL.Name = "ToolStripButtonLayOffL"
        Me.ToolStripButtonLayOffL.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayOffL.Tag = "LayOff"
        Me.ToolStripButtonLayOffL.Text = "Alle markierten Layer ausschalten"
        '
        'ToolStripButtonLayThawL
        '
        Me.ToolStripButtonLayThawL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayThawL.Image = CType(resources.GetObject("ToolStripButtonLayThawL.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayThawL.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayThawL.Name = "ToolStripButtonLayThawL"
        Me.ToolStripButtonLayThawL.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayThawL.Tag = "LayThaw"
        Me.ToolStripButtonLayThawL.Text = "Alle markierten Layer tauen"
        '
        'ToolStripButtonLayFreezeL
        '
        Me.ToolStripButtonLayFreezeL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayFreezeL.Image = CType(resources.GetObject("ToolStripButtonLayFreezeL.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayFreezeL.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayFreezeL.Name = "ToolStripButtonLayFreezeL"
        Me.ToolStripButtonLayFreezeL.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayFreezeL.Tag = "LayFreeze"
        Me.ToolStripButtonLayFreezeL.Text = "Alle markierten Layer frieren"
        '
        'ToolStripButtonLayLockL
        '
        Me.ToolStripButtonLayLockL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayLockL.Image = CType(resources.GetObject("ToolStripButtonLayLockL.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayLockL.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayLockL.Name = "ToolStripButtonLayLockL"
        Me.ToolStripButtonLayLockL.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayLockL.Tag = "LayLock"
        Me.ToolStripButtonLayLockL.Text = "Alle markierten Layer sperren"
        '
        'ToolStripButtonLayUnlockL
        '
        Me.ToolStripButtonLayUnlockL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayUnlockL.Image = CType(resources.GetObject("ToolStripButtonLayUnlockL.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayUnlockL.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayUnlockL.Name = "ToolStripButtonLayUnlockL"
        Me.ToolStripButtonLayUnlockL.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayUnlockL.Tag = "LayUnlock"
        Me.ToolStripButtonLayUnlockL.Text = "Alle markierten Layer entsperren"
        '
        'ToolStripButtonLayPrintableL
        '
        Me.ToolStripButtonLayPrintableL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayPrintableL.Image = CType(resources.GetObject("ToolStripButtonLayPrintableL.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayPrintableL.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayPrintableL.Name = "ToolStripButtonLayPrintableL"
        Me.ToolStripButtonLayPrintableL.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayPrintableL.Tag = "LayPrintable"
        Me.ToolStripButtonLayPrintableL.Text = "Alle markierten Layer auf druckbar stellen"
        '
        'ToolStripButtonLayUnprintableL
        '
        Me.ToolStripButtonLayUnprintableL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayUnprintableL.Image = CType(resources.GetObject("ToolStripButtonLayUnprintableL.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayUnprintableL.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayUnprintableL.Name = "ToolStripButtonLayUnprintableL"
        Me.ToolStripButtonLayUnprintableL.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayUnprintableL.Tag = "LayUnprintable"
        Me.ToolStripButtonLayUnprintableL.Text = "Alle markierten Layer auf nicht druckbar stellen"
        '
        'TabPageTable
        '
        Me.TabPageTable.Controls.Add(Me.ToolStripContainer2)
        Me.TabPageTable.Location = New System.Drawing.Point(4, 22)
        Me.TabPageTable.Name = "TabPageTable"
        Me.TabPageTable.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageTable.Size = New System.Drawing.Size(302, 416)
        Me.TabPageTable.TabIndex = 1
        Me.TabPageTable.Text = "Tabelle"
        Me.TabPageTable.ToolTipText = "Layer als Tabelle anzeigen"
        Me.TabPageTable.UseVisualStyleBackColor = True
        '
        'ToolStripContainer2
        '
        '
        'ToolStripContainer2.ContentPanel
        '
        Me.ToolStripContainer2.ContentPanel.Controls.Add(Me.DataGridViewLayertable)
        Me.ToolStripContainer2.ContentPanel.Size = New System.Drawing.Size(296, 385)
        Me.ToolStripContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer2.Location = New System.Drawing.Point(3, 3)
        Me.ToolStripContainer2.Name = "ToolStripContainer2"
        Me.ToolStripContainer2.Size = New System.Drawing.Size(296, 410)
        Me.ToolStripContainer2.TabIndex = 1
        Me.ToolStripContainer2.Text = "ToolStripContainer2"
        '
        'ToolStripContainer2.TopToolStripPanel
        '
        Me.ToolStripContainer2.TopToolStripPanel.Controls.Add(Me.ToolStrip1)
        '
        'DataGridViewLayertable
        '
        Me.DataGridViewLayertable.AllowUserToAddRows = False
        Me.DataGridViewLayertable.AllowUserToDeleteRows = False
        Me.DataGridViewLayertable.AllowUserToOrderColumns = True
        Me.DataGridViewLayertable.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.DataGridViewLayertable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewLayertable.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        Me.DataGridViewLayertable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewLayertable.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridViewLayertable.Location = New System.Drawing.Point(0, 0)
        Me.DataGridViewLayertable.Name = "DataGridViewLayertable"
        Me.DataGridViewLayertable.ReadOnly = True
        Me.DataGridViewLayertable.RowHeadersWidth = 70
        Me.DataGridViewLayertable.ShowEditingIcon = False
        Me.DataGridViewLayertable.Size = New System.Drawing.Size(296, 385)
        Me.DataGridViewLayertable.TabIndex = 0
        '
        'Column1
        '
        Me.Column1.HeaderText = "Column1"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Column2
        '
        Me.Column2.HeaderText = "Column2"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonLayOn, Me.ToolStripButtonLayOff, Me.ToolStripButtonLayThaw, Me.ToolStripButtonLayFreeze, Me.ToolStripButtonLayLock, Me.ToolStripButtonLayUnlock, Me.ToolStripButtonLayPrintable, Me.ToolStripButtonLayUnprintable, Me.ToolStripSeparator12, Me.ToolStripButtonFilter})
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(234, 25)
        Me.ToolStrip1.TabIndex = 0
        '
        'ToolStripButtonLayOn
        '
        Me.ToolStripButtonLayOn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayOn.Image = CType(resources.GetObject("ToolStripButtonLayOn.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayOn.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayOn.Name = "ToolStripButtonLayOn"
        Me.ToolStripButtonLayOn.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayOn.Tag = "LayOn"
        Me.ToolStripButtonLayOn.Text = "Alle markierten Layer einschalten"
        '
        'ToolStripButtonLayOff
        '
        Me.ToolStripButtonLayOff.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayOff.Image = CType(resources.GetObject("ToolStripButtonLayOff.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayOff.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayOff.Name = "ToolStripButtonLayOff"
        Me.ToolStripButtonLayOff.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayOff.Tag = "LayOff"
        Me.ToolStripButtonLayOff.Text = "Alle markierten Layer ausschalten"
        '
        'ToolStripButtonLayThaw
        '
        Me.ToolStripButtonLayThaw.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayThaw.Image = CType(resources.GetObject("ToolStripButtonLayThaw.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayThaw.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayThaw.Name = "ToolStripButtonLayThaw"
        Me.ToolStripButtonLayThaw.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayThaw.Tag = "LayThaw"
        Me.ToolStripButtonLayThaw.Text = "Alle markierten Layer tauen"
        '
        'ToolStripButtonLayFreeze
        '
        Me.ToolStripButtonLayFreeze.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayFreeze.Image = CType(resources.GetObject("ToolStripButtonLayFreeze.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayFreeze.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayFreeze.Name = "ToolStripButtonLayFreeze"
        Me.ToolStripButtonLayFreeze.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayFreeze.Tag = "LayFreeze"
        Me.ToolStripButtonLayFreeze.Text = "Alle markierten Layer frieren"
        '
        'ToolStripButtonLayLock
        '
        Me.ToolStripButtonLayLock.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayLock.Image = CType(resources.GetObject("ToolStripButtonLayLock.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayLock.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayLock.Name = "ToolStripButtonLayLock"
        Me.ToolStripButtonLayLock.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayLock.Tag = "LayLock"
        Me.ToolStripButtonLayLock.Text = "Alle markierten Layer sperren"
        '
        'ToolStripButtonLayUnlock
        '
        Me.ToolStripButtonLayUnlock.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayUnlock.Image = CType(resources.GetObject("ToolStripButtonLayUnlock.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayUnlock.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayUnlock.Name = "ToolStripButtonLayUnlock"
        Me.ToolStripButtonLayUnlock.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayUnlock.Tag = "LayUnlock"
        Me.ToolStripButtonLayUnlock.Text = "Alle markierten Layer entsperren"
        '
        'ToolStripButtonLayPrintable
        '
        Me.ToolStripButtonLayPrintable.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayPrintable.Image = CType(resources.GetObject("ToolStripButtonLayPrintable.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayPrintable.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayPrintable.Name = "ToolStripButtonLayPrintable"
        Me.ToolStripButtonLayPrintable.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayPrintable.Tag = "LayPrintable"
        Me.ToolStripButtonLayPrintable.Text = "Alle markierten Layer auf druckbar stellen"
        '
        'ToolStripButtonLayUnprintable
        '
        Me.ToolStripButtonLayUnprintable.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLayUnprintable.Image = CType(resources.GetObject("ToolStripButtonLayUnprintable.Image"), System.Drawing.Image)
        Me.ToolStripButtonLayUnprintable.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonLayUnprintable.Name = "ToolStripButtonLayUnprintable"
        Me.ToolStripButtonLayUnprintable.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLayUnprintable.Tag = "LayUnprintable"
        Me.ToolStripButtonLayUnprintable.Text = "Alle markierten Layer auf nicht druckbar stellen"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.AutoSize = False
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(15, 25)
        '
        'ToolStripButtonFilter
        '
        Me.ToolStripButtonFilter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonFilter.Image = CType(resources.GetObject("ToolStripButtonFilter.Image"), System.Drawing.Image)
        Me.ToolStripButtonFilter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonFilter.Name = "ToolStripButtonFilter"
        Me.ToolStripButtonFilter.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonFilter.Text = "Layer filtern"
        '
        'ToolStripSwitch
        '
        Me.ToolStripSwitch.BackColor = System.Drawing.SystemColors.Window
        Me.ToolStripSwitch.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripSwitch.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.ToolStripButtonMatOff, Me.ToolStripButtonSteel, Me.ToolStripButtonCns, Me.ToolStripButtonAlu, Me.ToolStripButtonGm, Me.ToolStripButtonPl, Me.ToolStripButtonWo, Me.ToolStripButtonGl, Me.ToolStripButtonWa, Me.ToolStripButtonVi, Me.ToolStripSeparator1, Me.ToolStripButtonLtOff, Me.ToolStripButtonCont, Me.ToolStripButtonEdge, Me.ToolStripButtonHidd, Me.ToolStripButtonCent, Me.ToolStripButtonText, Me.ToolStripButtonHatch})
        Me.ToolStripSwitch.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Table
        Me.ToolStripSwitch.Location = New System.Drawing.Point(0, 3)
        Me.ToolStripSwitch.Name = "ToolStripSwitch"
        Me.ToolStripSwitch.Size = New System.Drawing.Size(93, 437)
        Me.ToolStripSwitch.TabIndex = 1
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 23)
        '
        'ToolStripButtonMatOff
        '
        Me.ToolStripButtonMatOff.CheckOnClick = True
        Me.ToolStripButtonMatOff.Image = CType(resources.GetObject("ToolStripButtonMatOff.Image"), System.Drawing.Image)
        Me.ToolStripButtonMatOff.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMatOff.Name = "ToolStripButtonMatOff"
        Me.ToolStripButtonMatOff.Size = New System.Drawing.Size(49, 20)
        Me.ToolStripButtonMatOff.Tag = "MATOFF"
        Me.ToolStripButtonMatOff.Text = "AUS"
        Me.ToolStripButtonMatOff.ToolTipText = "Automatischer Layerwechsel Materialschalter Ausschalten"
        '
        'ToolStripButtonSteel
        '
        Me.ToolStripButtonSteel.CheckOnClick = True
        Me.ToolStripButtonSteel.Image = CType(resources.GetObject("ToolStripButtonSteel.Image"), System.Drawing.Image)
        Me.ToolStripButtonSteel.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonSteel.Name = "ToolStripButtonSteel"
        Me.ToolStripButtonSteel.Size = New System.Drawing.Size(53, 20)
        Me.ToolStripButtonSteel.Tag = "ST"
        Me.ToolStripButtonSteel.Text = "Stahl"
        Me.ToolStripButtonSteel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonSteel.ToolTipText = "Materialschalter Stahl aktivieren"
        '
        'ToolStripButtonCns
        '
        Me.ToolStripButtonCns.CheckOnClick = True
        Me.ToolStripButtonCns.Image = CType(resources.GetObject("ToolStripButtonCns.Image"), System.Drawing.Image)
        Me.ToolStripButtonCns.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonCns.Name = "ToolStripButtonCns"
        Me.ToolStripButtonCns.Size = New System.Drawing.Size(75, 20)
        Me.ToolStripButtonCns.Tag = "CN"
        Me.ToolStripButtonCns.Text = "CN-Stahl"
        Me.ToolStripButtonCns.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonCns.ToolTipText = "Materialschalter CN-Stahl aktivieren"
        '
        'ToolStripButtonAlu
        '
        Me.ToolStripButtonAlu.CheckOnClick = True
        Me.ToolStripButtonAlu.Image = CType(resources.GetObject("ToolStripButtonAlu.Image"), System.Drawing.Image)
        Me.ToolStripButtonAlu.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonAlu.Name = "ToolStripButtonAlu"
        Me.ToolStripButtonAlu.Size = New System.Drawing.Size(87, 20)
        Me.ToolStripButtonAlu.Tag = "AL"
        Me.ToolStripButtonAlu.Text = "Aluminium"
        Me.ToolStripButtonAlu.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonAlu.ToolTipText = "Materialschalter Aluminium aktivieren"
        '
        'ToolStripButtonGm
        '
        Me.ToolStripButtonGm.CheckOnClick = True
        Me.ToolStripButtonGm.Image = CType(resources.GetObject("ToolStripButtonGm.Image"), System.Drawing.Image)
        Me.ToolStripButtonGm.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonGm.Name = "ToolStripButtonGm"
        Me.ToolStripButtonGm.Size = New System.Drawing.Size(85, 20)
        Me.ToolStripButtonGm.Tag = "GM"
        Me.ToolStripButtonGm.Text = "Buntmetall"
        Me.ToolStripButtonGm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonGm.ToolTipText = "Materialschalter Buntmetall aktivieren"
        '
        'ToolStripButtonPl
        '
        Me.ToolStripButtonPl.CheckOnClick = True
        Me.ToolStripButtonPl.Image = CType(resources.GetObject("ToolStripButtonPl.Image"), System.Drawing.Image)
        Me.ToolStripButtonPl.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonPl.Name = "ToolStripButtonPl"
        Me.ToolStripButtonPl.Size = New System.Drawing.Size(81, 20)
        Me.ToolStripButtonPl.Tag = "PL"
        Me.ToolStripButtonPl.Text = "Kunststoff"
        Me.ToolStripButtonPl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonPl.ToolTipText = "Materialschalter Kunststoff aktivieren"
        '
        'ToolStripButtonWo
        '
        Me.ToolStripButtonWo.CheckOnClick = True
        Me.ToolStripButtonWo.Image = CType(resources.GetObject("ToolStripButtonWo.Image"), System.Drawing.Image)
        Me.ToolStripButtonWo.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonWo.Name = "ToolStripButtonWo"
        Me.ToolStripButtonWo.Size = New System.Drawing.Size(51, 20)
        Me.ToolStripButtonWo.Tag = "WO"
        Me.ToolStripButtonWo.Text = "Holz"
        Me.ToolStripButtonWo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonWo.ToolTipText = "Materialschalter Holz aktivieren"
        '
        'ToolStripButtonGl
        '
        Me.ToolStripButtonGl.CheckOnClick = True
        Me.ToolStripButtonGl.Image = CType(resources.GetObject("ToolStripButtonGl.Image"), System.Drawing.Image)
        Me.ToolStripButtonGl.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonGl.Name = "ToolStripButtonGl"
        Me.ToolStripButtonGl.Size = New System.Drawing.Size(49, 20)
        Me.ToolStripButtonGl.Tag = "GL"
        Me.ToolStripButtonGl.Text = "Glas"
        Me.ToolStripButtonGl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonGl.ToolTipText = "Materialschalter Glas aktivieren"
        '
        'ToolStripButtonWa
        '
        Me.ToolStripButtonWa.CheckOnClick = True
        Me.ToolStripButtonWa.Image = CType(resources.GetObject("ToolStripButtonWa.Image"), System.Drawing.Image)
        Me.ToolStripButtonWa.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonWa.Name = "ToolStripButtonWa"
        Me.ToolStripButtonWa.Size = New System.Drawing.Size(58, 20)
        Me.ToolStripButtonWa.Tag = "WA"
        Me.ToolStripButtonWa.Text = "Wand"
        Me.ToolStripButtonWa.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonWa.ToolTipText = "Materialschalter Wand aktivieren"
        '
        'ToolStripButtonVi
        '
        Me.ToolStripButtonVi.CheckOnClick = True
        Me.ToolStripButtonVi.Image = CType(resources.GetObject("ToolStripButtonVi.Image"), System.Drawing.Image)
        Me.ToolStripButtonVi.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonVi.Name = "ToolStripButtonVi"
        Me.ToolStripButtonVi.Size = New System.Drawing.Size(80, 20)
        Me.ToolStripButtonVi.Tag = "VI"
        Me.ToolStripButtonVi.Text = "Ansichten"
        Me.ToolStripButtonVi.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonVi.ToolTipText = "Materialschalter Ansicht aktivieren"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 23)
        '
        'ToolStripButtonLtOff
        '
        Me.ToolStripButtonLtOff.CheckOnClick = True
        Me.ToolStripButtonLtOff.Image = CType(resources.GetObject("ToolStripButtonLtOff.Image"), System.Drawing.Image)
        Me.ToolStripButtonLtOff.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonLtOff.Name = "ToolStripButtonLtOff"
        Me.ToolStripButtonLtOff.Size = New System.Drawing.Size(49, 20)
        Me.ToolStripButtonLtOff.Tag = "LTOFF"
        Me.ToolStripButtonLtOff.Text = "AUS"
        Me.ToolStripButtonLtOff.ToolTipText = "Automatischer Layerwechsel Schalter Linientyp Ausschalten"
        '
        'ToolStripButtonCont
        '
        Me.ToolStripButtonCont.CheckOnClick = True
        Me.ToolStripButtonCont.Image = CType(resources.GetObject("ToolStripButtonCont.Image"), System.Drawing.Image)
        Me.ToolStripButtonCont.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonCont.Name = "ToolStripButtonCont"
        Me.ToolStripButtonCont.Size = New System.Drawing.Size(92, 20)
        Me.ToolStripButtonCont.Tag = "CONT"
        Me.ToolStripButtonCont.Text = "Ausgezogen"
        Me.ToolStripButtonCont.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonCont.ToolTipText = "Automatisch auf CONT-Layer (Umriss) umschalten"
        '
        'ToolStripButtonEdge
        '
        Me.ToolStripButtonEdge.CheckOnClick = True
        Me.ToolStripButtonEdge.Image = CType(resources.GetObject("ToolStripButtonEdge.Image"), System.Drawing.Image)
        Me.ToolStripButtonEdge.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonEdge.Name = "ToolStripButtonEdge"
        Me.ToolStripButtonEdge.Size = New System.Drawing.Size(57, 20)
        Me.ToolStripButtonEdge.Tag = "EDGE"
        Me.ToolStripButtonEdge.Text = "Kante"
        Me.ToolStripButtonEdge.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonEdge.ToolTipText = "Automatisch auf EDGE-Layer (Ansichtskante) umschalten"
        '
        'ToolStripButtonHidd
        '
        Me.ToolStripButtonHidd.CheckOnClick = True
        Me.ToolStripButtonHidd.Image = CType(resources.GetObject("ToolStripButtonHidd.Image"), System.Drawing.Image)
        Me.ToolStripButtonHidd.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonHidd.Name = "ToolStripButtonHidd"
        Me.ToolStripButtonHidd.Size = New System.Drawing.Size(73, 20)
        Me.ToolStripButtonHidd.Tag = "HIDD"
        Me.ToolStripButtonHidd.Text = "Verdeckt"
        Me.ToolStripButtonHidd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonHidd.ToolTipText = "Automatisch auf HIDD-Layer (Verdeckt) umschalten"
        '
        'ToolStripButtonCent
        '
        Me.ToolStripButtonCent.CheckOnClick = True
        Me.ToolStripButtonCent.Image = CType(resources.GetObject("ToolStripButtonCent.Image"), System.Drawing.Image)
        Me.ToolStripButtonCent.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonCent.Name = "ToolStripButtonCent"
        Me.ToolStripButtonCent.Size = New System.Drawing.Size(59, 20)
        Me.ToolStripButtonCent.Tag = "CENT"
        Me.ToolStripButtonCent.Text = "Achse"
        Me.ToolStripButtonCent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonCent.ToolTipText = "Automatisch auf CENT-Layer (Strichpunkt) umschalten"
        '
        'ToolStripButtonText
        '
        Me.ToolStripButtonText.CheckOnClick = True
        Me.ToolStripButtonText.Image = CType(resources.GetObject("ToolStripButtonText.Image"), System.Drawing.Image)
        Me.ToolStripButtonText.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonText.Name = "ToolStripButtonText"
        Me.ToolStripButtonText.Size = New System.Drawing.Size(49, 20)
        Me.ToolStripButtonText.Tag = "TEXT"
        Me.ToolStripButtonText.Text = "Text"
        Me.ToolStripButtonText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonText.ToolTipText = "Automatisch auf TEXT-Layer (Text) umschalten"
        '
        'ToolStripButtonHatch
        '
        Me.ToolStripButtonHatch.CheckOnClick = True
        Me.ToolStripButtonHatch.Image = CType(resources.GetObject("ToolStripButtonHatch.Image"), System.Drawing.Image)
        Me.ToolStripButtonHatch.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButtonHatch.Name = "ToolStripButtonHatch"
        Me.ToolStripButtonHatch.Size = New System.Drawing.Size(75, 20)
        Me.ToolStripButtonHatch.Tag = "HATCH"
        Me.ToolStripButtonHatch.Text = "Schraffur"
        Me.ToolStripButtonHatch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonHatch.ToolTipText = "Automatisch auf HATCH-Layer (Schraffur) umschalten"
        '
        'ToolStripCmd1
        '
        Me.ToolStripCmd1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ToolStripCmd1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripCmd1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonReload, Me.ToolStripButton2, Me.ToolStripSeparator3, Me.ToolStripButton1, Me.ToolStripButton4, Me.ToolStripButton3, Me.ToolStripSeparator4, Me.ToolStripButton6, Me.ToolStripButton5, Me.ToolStripButton7, Me.ToolStripSeparator5, Me.ToolStripButton9, Me.ToolStripButton8, Me.ToolStripSeparator6, Me.ToolStripButton10, Me.ToolStripButton11, Me.ToolStripButton12})
        Me.ToolStripCmd1.Location = New System.Drawing.Point(3, 0)
        Me.ToolStripCmd1.Name = "ToolStripCmd1"
        Me.ToolStripCmd1.Size = New System.Drawing.Size(312, 25)
        Me.ToolStripCmd1.TabIndex = 0
        '
        'ToolStripButtonReload
        '
        Me.ToolStripButtonReload.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonReload.Image = My.Resources.Resources.Refresh
        Me.ToolStripButtonReload.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonReload.Name = "ToolStripButtonReload"
        Me.ToolStripButtonReload.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonReload.Text = "Neu Laden"
        Me.ToolStripButtonReload.Visible = False
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Tag = "_Layer"
        Me.ToolStripButton2.Text = "Layereigenschaften-Manager"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Tag = "_Laymcur"
        Me.ToolStripButton1.Text = "Objektlayer"
        Me.ToolStripButton1.ToolTipText = "Objektlayer zum Aktuellen machen"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Tag = "_LayerP"
        Me.ToolStripButton4.Text = "Vorheriger Layer"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Tag = "_laycur"
        Me.ToolStripButton3.Text = "Objekt auf aktuellen Layer ändern"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.Image = CType(resources.GetObject("ToolStripButton6.Image"), System.Drawing.Image)
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton6.Tag = "_layon"
        Me.ToolStripButton6.Text = "Alle Layer einschalten"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton5.Tag = "_-layer _off * $$"
        Me.ToolStripButton5.Text = "Alle Layer ausschalten - ausser dem aktuellen"
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton7.Image = CType(resources.GetObject("ToolStripButton7.Image"), System.Drawing.Image)
        Me.ToolStripButton7.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton7.Tag = "_layoff"
        Me.ToolStripButton7.Text = "Layer des ausgewählten Objekts auschalten"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton9.Image = CType(resources.GetObject("ToolStripButton9.Image"), System.Drawing.Image)
        Me.ToolStripButton9.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton9.Tag = "TELVOVAN_Punfrieze"
        Me.ToolStripButton9.Text = "Alle Layer im aktuellen Zeigebereich tauen"
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton8.Image = CType(resources.GetObject("ToolStripButton8.Image"), System.Drawing.Image)
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton8.Tag = "telvovan_pfrieze"
        Me.ToolStripButton8.Text = "Pick frieren"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton10
        '
        Me.ToolStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton10.Image = CType(resources.GetObject("ToolStripButton10.Image"), System.Drawing.Image)
        Me.ToolStripButton10.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ToolStripButton10.Name = "ToolStripButton10"
        Me.ToolStripButton10.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton10.Tag = "_laylck"
        Me.ToolStripButton10.Text = "Layer des gewählten Objekts sperren"
        '
        'ToolStripButton11
        '
        Me.ToolStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton11.Image = CType(resources.GetObject("ToolStripButton11.Image"), System.Drawing.Image)
        Me.ToolStripButton11.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ToolStripButton11.Name = "ToolStripButton11"
        Me.ToolStripButton11.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton11.Tag = "_layulk"
        Me.ToolStripButton11.Text = "Layer des gewählten Objekts entsperren"
        '
        'ToolStripButton12
        '
        Me.ToolStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton12.Image = CType(resources.GetObject("ToolStripButton12.Image"), System.Drawing.Image)
        Me.ToolStripButton12.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButton12.Name = "ToolStripButton12"
        Me.ToolStripButton12.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton12.Tag = "-Layer _unlock * $"
        Me.ToolStripButton12.Text = "Alles entsperren"
        '
        'ToolStripCmd2
        '
        Me.ToolStripCmd2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ToolStripCmd2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripCmd2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton14, Me.ToolStripButton13, Me.ToolStripSeparator7, Me.ToolStripButton22, Me.ToolStripButton31, Me.ToolStripSeparator10, Me.ToolStripButton16, Me.ToolStripButton15, Me.ToolStripSeparator8, Me.ToolStripButton18, Me.ToolStripButton17, Me.ToolStripSeparator9, Me.ToolStripButton20, Me.ToolStripButton19, Me.ToolStripSeparator14})
        Me.ToolStripCmd2.Location = New System.Drawing.Point(3, 25)
        Me.ToolStripCmd2.Name = "ToolStripCmd2"
        Me.ToolStripCmd2.Size = New System.Drawing.Size(272, 25)
        Me.ToolStripCmd2.TabIndex = 1
        '
        'ToolStripButton14
        '
        Me.ToolStripButton14.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton14.Image = CType(resources.GetObject("ToolStripButton14.Image"), System.Drawing.Image)
        Me.ToolStripButton14.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButton14.Name = "ToolStripButton14"
        Me.ToolStripButton14.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton14.Tag = "_-layer _on *dim* $"
        Me.ToolStripButton14.Text = "Alle Bemassungs-Layer einschalten"
        '
        'ToolStripButton13
        '
        Me.ToolStripButton13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton13.Image = CType(resources.GetObject("ToolStripButton13.Image"), System.Drawing.Image)
        Me.ToolStripButton13.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButton13.Name = "ToolStripButton13"
        Me.ToolStripButton13.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton13.Tag = "_-layer _off *dim* $"
        Me.ToolStripButton13.Text = "Alle Bemassungs-Layer ausschalten - ausser dem Aktuellen"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton22
        '
        Me.ToolStripButton22.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton22.Image = CType(resources.GetObject("ToolStripButton22.Image"), System.Drawing.Image)
        Me.ToolStripButton22.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButton22.Name = "ToolStripButton22"
        Me.ToolStripButton22.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton22.Tag = ""
        Me.ToolStripButton22.Text = "Alle Layer der Multiführungslinien einschalten"
        '
        'ToolStripButton31
        '
        Me.ToolStripButton31.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton31.Image = CType(resources.GetObject("ToolStripButton31.Image"), System.Drawing.Image)
        Me.ToolStripButton31.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButton31.Name = "ToolStripButton31"
        Me.ToolStripButton31.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton31.Tag = ""
        Me.ToolStripButton31.Text = "Alle Layer der Multiführungslinien ausschalten"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton16
        '
        Me.ToolStripButton16.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton16.Image = CType(resources.GetObject("ToolStripButton16.Image"), System.Drawing.Image)
        Me.ToolStripButton16.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButton16.Name = "ToolStripButton16"
        Me.ToolStripButton16.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton16.Tag = "_-layer _on xline $"
        Me.ToolStripButton16.Text = "Hilfslinien-Layer einschalten"
        '
        'ToolStripButton15
        '
        Me.ToolStripButton15.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton15.Image = CType(resources.GetObject("ToolStripButton15.Image"), System.Drawing.Image)
        Me.ToolStripButton15.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripButton15.Name = "ToolStripButton15"
        Me.ToolStripButton15.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton15.Tag = "_-layer _off xline* $"
        Me.ToolStripButton15.Text = "Hilfslinien-Layer ausschalten"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton18
        '
        Me.ToolStripButton18.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton18.Image = CType(resources.GetObject("ToolStripButton18.Image"), System.Drawing.Image)
        Me.ToolStripButton18.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ToolStripButton18.Name = "ToolStripButton18"
        Me.ToolStripButton18.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton18.Tag = "_-layer _on *MAT_HIDD $"
        Me.ToolStripButton18.Text = "Alle verdeckten Materialkanten einschalten"
        '
        'ToolStripButton17
        '
        Me.ToolStripButton17.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton17.Image = CType(resources.GetObject("ToolStripButton17.Image"), System.Drawing.Image)
        Me.ToolStripButton17.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ToolStripButton17.Name = "ToolStripButton17"
        Me.ToolStripButton17.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton17.Tag = "_-layer _off *MAT_HIDD $"
        Me.ToolStripButton17.Text = "Alle verdeckten Materialkanten ausschalten"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton20
        '
        Me.ToolStripButton20.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton20.Image = CType(resources.GetObject("ToolStripButton20.Image"), System.Drawing.Image)
        Me.ToolStripButton20.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ToolStripButton20.Name = "ToolStripButton20"
        Me.ToolStripButton20.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton20.Tag = "_vplayer _t *MAT_HIDD _c $"
        Me.ToolStripButton20.Text = "Alle verdeckten Materialkanten im AFenster einschalten"
        '
        'ToolStripButton19
        '
        Me.ToolStripButton19.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton19.Image = CType(resources.GetObject("ToolStripButton19.Image"), System.Drawing.Image)
        Me.ToolStripButton19.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ToolStripButton19.Name = "ToolStripButton19"
        Me.ToolStripButton19.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton19.Tag = "_vplayer _f *MAT_HIDD _c $"
        Me.ToolStripButton19.Text = "Alle verdeckten Materialkanten im AFenster frieren"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripCmd3
        '
        Me.ToolStripCmd3.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ToolStripCmd3.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripCmd3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton25, Me.ToolStripSeparator11, Me.ToolStripButton26, Me.ToolStripButton24, Me.ToolStripButton27, Me.ToolStripButton28, Me.ToolStripButton29, Me.ToolStripSeparator13, Me.ToolStripButton30, Me.ToolStripButton21, Me.ToolStripButton23, Me.ToolStripSeparator15, Me.ToolStripButtonOpenXml})
        Me.ToolStripCmd3.Location = New System.Drawing.Point(3, 50)
        Me.ToolStripCmd3.Name = "ToolStripCmd3"
        Me.ToolStripCmd3.Size = New System.Drawing.Size(291, 25)
        Me.ToolStripCmd3.TabIndex = 2
        '
        'ToolStripButton25
        '
        Me.ToolStripButton25.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton25.Image = CType(resources.GetObject("ToolStripButton25.Image"), System.Drawing.Image)
        Me.ToolStripButton25.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ToolStripButton25.Name = "ToolStripButton25"
        Me.ToolStripButton25.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton25.Tag = "_layerstate"
        Me.ToolStripButton25.Text = "Layerstatus-Manager"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton26
        '
        Me.ToolStripButton26.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton26.Image = CType(resources.GetObject("ToolStripButton26.Image"), System.Drawing.Image)
        Me.ToolStripButton26.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ToolStripButton26.Name = "ToolStripButton26"
        Me.ToolStripButton26.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton26.Tag = "_copytolayer"
        Me.ToolStripButton26.Text = "Objekte in neuen Layer kopieren"
        '
        'ToolStripButton24
        '
        Me.ToolStripButton24.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton24.Image = CType(resources.GetObject("ToolStripButton24.Image"), System.Drawing.Image)
        Me.ToolStripButton24.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ToolStripButton24.Name = "ToolStripButton24"
        Me.ToolStripButton24.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton24.Tag = "_.laywalk"
        Me.ToolStripButton24.Text = "Layeranzeige"
        '
        'ToolStripButton27
        '
        Me.ToolStripButton27.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton27.Image = CType(resources.GetObject("ToolStripButton27.Image"), System.Drawing.Image)
        Me.ToolStripButton27.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ToolStripButton27.Name = "ToolStripButton27"
        Me.ToolStripButton27.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton27.Tag = "_laymch"
        Me.ToolStripButton27.Text = "Layer übertragen"
        '
        'ToolStripButton28
        '
        Me.ToolStripButton28.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton28.Image = CType(resources.GetObject("ToolStripButton28.Image"), System.Drawing.Image)
        Me.ToolStripButton28.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ToolStripButton28.Name = "ToolStripButton28"
        Me.ToolStripButton28.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton28.Tag = "_laymrg"
        Me.ToolStripButton28.Text = "Layer zusammenführen"
        '
        'ToolStripButton29
        '
        Me.ToolStripButton29.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton29.Image = CType(resources.GetObject("ToolStripButton29.Image"), System.Drawing.Image)
        Me.ToolStripButton29.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ToolStripButton29.Name = "ToolStripButton29"
        Me.ToolStripButton29.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton29.Tag = "_laydel"
        Me.ToolStripButton29.Text = "Layer löschen"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton30
        '
        Me.ToolStripButton30.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton30.Image = CType(resources.GetObject("ToolStripButton30.Image"), System.Drawing.Image)
        Me.ToolStripButton30.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ToolStripButton30.Name = "ToolStripButton30"
        Me.ToolStripButton30.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton30.Tag = "_layiso"
        Me.ToolStripButton30.Text = "Layer isolieren"
        '
        'ToolStripButton21
        '
        Me.ToolStripButton21.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton21.Image = CType(resources.GetObject("ToolStripButton21.Image"), System.Drawing.Image)
        Me.ToolStripButton21.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ToolStripButton21.Name = "ToolStripButton21"
        Me.ToolStripButton21.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton21.Tag = "_Layuniso"
        Me.ToolStripButton21.Text = "Layer-Isolierung aufheben"
        '
        'ToolStripButton23
        '
        Me.ToolStripButton23.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton23.Image = CType(resources.GetObject("ToolStripButton23.Image"), System.Drawing.Image)
        Me.ToolStripButton23.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ToolStripButton23.Name = "ToolStripButton23"
        Me.ToolStripButton23.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton23.Tag = "_layvpi"
        Me.ToolStripButton23.Text = "Layer im aktuellen Ansichtsfenster isolieren"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonOpenXml
        '
        Me.ToolStripButtonOpenXml.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonOpenXml.Image = My.Resources.Resources.OpenFolder
        Me.ToolStripButtonOpenXml.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonOpenXml.Name = "ToolStripButtonOpenXml"
        Me.ToolStripButtonOpenXml.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonOpenXml.Text = "Tabelle laden"
        Me.ToolStripButtonOpenXml.ToolTipText = "Layer-Tabelle wechseln"
        '
        'TextBoxCLayer
        '
        Me.TextBoxCLayer.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBoxCLayer.Location = New System.Drawing.Point(0, 0)
        Me.TextBoxCLayer.Name = "TextBoxCLayer"
        Me.TextBoxCLayer.ReadOnly = True
        Me.TextBoxCLayer.Size = New System.Drawing.Size(403, 20)
        Me.TextBoxCLayer.TabIndex = 2
        '
        'ImageListLayerMenu
        '
        Me.ImageListLayerMenu.ImageStream = CType(resources.GetObject("ImageListLayerMenu.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListLayerMenu.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ImageListLayerMenu.Images.SetKeyName(0, "LayerClassic.png")
        Me.ImageListLayerMenu.Images.SetKeyName(1, "LayerClose.png")
        Me.ImageListLayerMenu.Images.SetKeyName(2, "LayerConvert.png")
        Me.ImageListLayerMenu.Images.SetKeyName(3, "LayerCopyto.png")
        Me.ImageListLayerMenu.Images.SetKeyName(4, "LayerDelete.png")
        Me.ImageListLayerMenu.Images.SetKeyName(5, "LayerFreeze.png")
        Me.ImageListLayerMenu.Images.SetKeyName(6, "LayerIso.png")
        Me.ImageListLayerMenu.Images.SetKeyName(7, "LayerIsoVp.png")
        Me.ImageListLayerMenu.Images.SetKeyName(8, "LayerLock.png")
        Me.ImageListLayerMenu.Images.SetKeyName(9, "LayerMch.png")
        Me.ImageListLayerMenu.Images.SetKeyName(10, "LayerMerge.png")
        Me.ImageListLayerMenu.Images.SetKeyName(11, "LayerMolc.png")
        Me.ImageListLayerMenu.Images.SetKeyName(12, "LayerOff.png")
        Me.ImageListLayerMenu.Images.SetKeyName(13, "LayerOn.png")
        Me.ImageListLayerMenu.Images.SetKeyName(14, "LayerPre.png")
        Me.ImageListLayerMenu.Images.SetKeyName(15, "LayerProp.png")
        Me.ImageListLayerMenu.Images.SetKeyName(16, "LayerSave.png")
        Me.ImageListLayerMenu.Images.SetKeyName(17, "LayerThaw.png")
        Me.ImageListLayerMenu.Images.SetKeyName(18, "LayerUniso.png")
        Me.ImageListLayerMenu.Images.SetKeyName(19, "LayerUnlock.png")
        Me.ImageListLayerMenu.Images.SetKeyName(20, "LayerCur.png")
        Me.ImageListLayerMenu.Images.SetKeyName(21, "LayerState.png")
        Me.ImageListLayerMenu.Images.SetKeyName(22, "LayerWalk.png")
        Me.ImageListLayerMenu.Images.SetKeyName(23, "LayerOffAll.png")
        Me.ImageListLayerMenu.Images.SetKeyName(24, "LayerUnlockAll.png")
        '
        'clsLayers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Controls.Add(Me.TextBoxCLayer)
        Me.Name = "clsLayers"
        Me.Size = New System.Drawing.Size(403, 537)
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.LeftToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.LeftToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageList.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ToolStripContainer3.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer3.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer3.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer3.ResumeLayout(False)
        Me.ToolStripContainer3.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.TabPageTable.ResumeLayout(False)
        Me.ToolStripContainer2.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer2.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer2.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer2.ResumeLayout(False)
        Me.ToolStripContainer2.PerformLayout()
        CType(Me.DataGridViewLayertable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ToolStripSwitch.ResumeLayout(False)
        Me.ToolStripSwitch.PerformLayout()
        Me.ToolStripCmd1.ResumeLayout(False)
        Me.ToolStripCmd1.PerformLayout()
        Me.ToolStripCmd2.ResumeLayout(False)
        Me.ToolStripCmd2.PerformLayout()
        Me.ToolStripCmd3.ResumeLayout(False)
        Me.ToolStripCmd3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
