Partial Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsObjectExplorer))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LabelAttrib = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.LabelPos = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.ButtonCollapse = New System.Windows.Forms.Button
        Me.ImageListButton = New System.Windows.Forms.ImageList(Me.components)
        Me.TreeViewObjects = New System.Windows.Forms.TreeView
        Me.ContextMenuStrip3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemPos = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemShow = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemUnmark = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemIdent = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemAttrib = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemDelContext = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageListTreeview = New System.Windows.Forms.ImageList(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.PanelTreeStatus = New System.Windows.Forms.Panel
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ListViewProperties = New System.Windows.Forms.ListView
        Me.ImageListListview = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonReload = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonLabelPos = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonDelLayout = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonNewNote = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonUnselect = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonSelect = New System.Windows.Forms.ToolStripButton
        Me.ToolStripPlugins = New System.Windows.Forms.ToolStrip
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonFilter = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripComboBoxSearch = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripButtonBack = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonFor = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonUnvisible = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonShowList = New System.Windows.Forms.ToolStripButton
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemProp = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemIndex = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemImport = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.ObjektAuswählenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel1.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.ContextMenuStrip3.SuspendLayout()
        Me.PanelTreeStatus.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LabelAttrib)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.LabelPos)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 556)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(391, 27)
        Me.Panel1.TabIndex = 0
        '
        'LabelAttrib
        '
        Me.LabelAttrib.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelAttrib.AutoSize = True
        Me.LabelAttrib.Location = New System.Drawing.Point(162, 5)
        Me.LabelAttrib.Name = "LabelAttrib"
        Me.LabelAttrib.Size = New System.Drawing.Size(46, 13)
        Me.LabelAttrib.TabIndex = 3
        Me.LabelAttrib.Text = "Attribute"
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel4.BackColor = System.Drawing.Color.LavenderBlush
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.ForeColor = System.Drawing.Color.Black
        Me.Panel4.Location = New System.Drawing.Point(129, 6)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(30, 12)
        Me.Panel4.TabIndex = 2
        '
        'LabelPos
        '
        Me.LabelPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelPos.AutoSize = True
        Me.LabelPos.Location = New System.Drawing.Point(36, 5)
        Me.LabelPos.Name = "LabelPos"
        Me.LabelPos.Size = New System.Drawing.Size(73, 13)
        Me.LabelPos.TabIndex = 1
        Me.LabelPos.Text = "Positionierung"
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BackColor = System.Drawing.Color.AliceBlue
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.ForeColor = System.Drawing.Color.Black
        Me.Panel3.Location = New System.Drawing.Point(3, 6)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(30, 12)
        Me.Panel3.TabIndex = 0
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.SplitContainer1)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(391, 506)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(391, 556)
        Me.ToolStripContainer1.TabIndex = 1
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip1)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStripPlugins)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip2)
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelTreeStatus)
        Me.SplitContainer1.Panel1MinSize = 60
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ListViewProperties)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Panel2MinSize = 100
        Me.SplitContainer1.Size = New System.Drawing.Size(391, 506)
        Me.SplitContainer1.SplitterDistance = 317
        Me.SplitContainer1.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 5)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.ButtonCollapse)
        Me.SplitContainer2.Panel1.Controls.Add(Me.TreeViewObjects)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer2.Size = New System.Drawing.Size(389, 310)
        Me.SplitContainer2.SplitterDistance = 260
        Me.SplitContainer2.TabIndex = 1
        '
        'ButtonCollapse
        '
        Me.ButtonCollapse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCollapse.ImageKey = "Expand_large.bmp"
        Me.ButtonCollapse.ImageList = Me.ImageListButton
        Me.ButtonCollapse.Location = New System.Drawing.Point(370, 241)
        Me.ButtonCollapse.Name = "ButtonCollapse"
        Me.ButtonCollapse.Size = New System.Drawing.Size(18, 18)
        Me.ButtonCollapse.TabIndex = 0
        Me.ButtonCollapse.UseVisualStyleBackColor = True
        '
        'ImageListButton
        '
        Me.ImageListButton.ImageStream = CType(resources.GetObject("ImageListButton.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListButton.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageListButton.Images.SetKeyName(0, "Collapse_large.bmp")
        Me.ImageListButton.Images.SetKeyName(1, "Expand_large.bmp")
        '
        'TreeViewObjects
        '
        Me.TreeViewObjects.ContextMenuStrip = Me.ContextMenuStrip3
        Me.TreeViewObjects.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewObjects.ImageIndex = 0
        Me.TreeViewObjects.ImageList = Me.ImageListTreeview
        Me.TreeViewObjects.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewObjects.Name = "TreeViewObjects"
        Me.TreeViewObjects.SelectedImageIndex = 3
        Me.TreeViewObjects.Size = New System.Drawing.Size(389, 260)
        Me.TreeViewObjects.TabIndex = 0
        '
        'ContextMenuStrip3
        '
        Me.ContextMenuStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemPos, Me.ToolStripMenuItemShow, Me.ToolStripMenuItemUnmark, Me.ToolStripMenuItemIdent, Me.ObjektAuswählenToolStripMenuItem, Me.ToolStripSeparator8, Me.ToolStripMenuItemAttrib, Me.ToolStripMenuItemDelContext})
        Me.ContextMenuStrip3.Name = "ContextMenuStrip3"
        Me.ContextMenuStrip3.Size = New System.Drawing.Size(223, 186)
        '
        'ToolStripMenuItemPos
        '
        Me.ToolStripMenuItemPos.Image = My.Resources.Resources.Icon_Pos16
        Me.ToolStripMenuItemPos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMenuItemPos.Name = "ToolStripMenuItemPos"
        Me.ToolStripMenuItemPos.Size = New System.Drawing.Size(222, 22)
        Me.ToolStripMenuItemPos.Text = "Schnellpositionierung"
        '
        'ToolStripMenuItemShow
        '
        Me.ToolStripMenuItemShow.Image = My.Resources.Resources.Ico_ZoomO16
        Me.ToolStripMenuItemShow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMenuItemShow.Name = "ToolStripMenuItemShow"
        Me.ToolStripMenuItemShow.Size = New System.Drawing.Size(222, 22)
        Me.ToolStripMenuItemShow.Text = "Objekt anzeigen"
        '
        'ToolStripMenuItemUnmark
        '
        Me.ToolStripMenuItemUnmark.Image = My.Resources.Resources.Edit_UndoHS
        Me.ToolStripMenuItemUnmark.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMenuItemUnmark.Name = "ToolStripMenuItemUnmark"
        Me.ToolStripMenuItemUnmark.Size = New System.Drawing.Size(222, 22)
        Me.ToolStripMenuItemUnmark.Text = "Ausleuchten zurücknehmen"
        '
        'ToolStripMenuItemIdent
        '
        Me.ToolStripMenuItemIdent.Name = "ToolStripMenuItemIdent"
        Me.ToolStripMenuItemIdent.Size = New System.Drawing.Size(222, 22)
        Me.ToolStripMenuItemIdent.Text = "Identische Objekte suchen"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(219, 6)
        '
        'ToolStripMenuItemAttrib
        '
        Me.ToolStripMenuItemAttrib.Image = My.Resources.Resources.attedit
        Me.ToolStripMenuItemAttrib.Name = "ToolStripMenuItemAttrib"
        Me.ToolStripMenuItemAttrib.Size = New System.Drawing.Size(222, 22)
        Me.ToolStripMenuItemAttrib.Text = "Attribute bearbeiten"
        '
        'ToolStripMenuItemDelContext
        '
        Me.ToolStripMenuItemDelContext.Image = My.Resources.Resources.btndelete2
        Me.ToolStripMenuItemDelContext.Name = "ToolStripMenuItemDelContext"
        Me.ToolStripMenuItemDelContext.Size = New System.Drawing.Size(222, 22)
        Me.ToolStripMenuItemDelContext.Text = "Objekte löschen"
        '
        'ImageListTreeview
        '
        Me.ImageListTreeview.ImageStream = CType(resources.GetObject("ImageListTreeview.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListTreeview.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageListTreeview.Images.SetKeyName(0, "dwg-ico16-search.bmp")
        Me.ImageListTreeview.Images.SetKeyName(1, "Ico-Layout15.gif")
        Me.ImageListTreeview.Images.SetKeyName(2, "Layout.ico")
        Me.ImageListTreeview.Images.SetKeyName(3, "available.ico")
        Me.ImageListTreeview.Images.SetKeyName(4, "ico_tp16.ico")
        Me.ImageListTreeview.Images.SetKeyName(5, "ico_blech16.ico")
        Me.ImageListTreeview.Images.SetKeyName(6, "ico_sheetflat16.ico")
        Me.ImageListTreeview.Images.SetKeyName(7, "ico_blktext16.ico")
        Me.ImageListTreeview.Images.SetKeyName(8, "ico_fillprf16.ico")
        Me.ImageListTreeview.Images.SetKeyName(9, "ico_gl16.ico")
        Me.ImageListTreeview.Images.SetKeyName(10, "ico_profil16.ico")
        Me.ImageListTreeview.Images.SetKeyName(11, "ico_put216.ico")
        Me.ImageListTreeview.Images.SetKeyName(12, "ico_scrnew16.ico")
        Me.ImageListTreeview.Images.SetKeyName(13, "ico_scrn16.ico")
        Me.ImageListTreeview.Images.SetKeyName(14, "ico_quo16.ico")
        Me.ImageListTreeview.Images.SetKeyName(15, "ico_lo16.ico")
        Me.ImageListTreeview.Images.SetKeyName(16, "ico_macroman16.ico")
        Me.ImageListTreeview.Images.SetKeyName(17, "ico_glass16.ico")
        Me.ImageListTreeview.Images.SetKeyName(18, "ico_sbh16.ico")
        Me.ImageListTreeview.Images.SetKeyName(19, "Control_TableLayoutPanel.bmp")
        Me.ImageListTreeview.Images.SetKeyName(20, "ico-kopf16.ico")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(10, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "-"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "-"
        '
        'PanelTreeStatus
        '
        Me.PanelTreeStatus.Controls.Add(Me.ProgressBar1)
        Me.PanelTreeStatus.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTreeStatus.Location = New System.Drawing.Point(0, 0)
        Me.PanelTreeStatus.Name = "PanelTreeStatus"
        Me.PanelTreeStatus.Size = New System.Drawing.Size(389, 5)
        Me.PanelTreeStatus.TabIndex = 0
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 0)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(389, 5)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 0
        '
        'ListViewProperties
        '
        Me.ListViewProperties.AllowColumnReorder = True
        Me.ListViewProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewProperties.FullRowSelect = True
        Me.ListViewProperties.GridLines = True
        Me.ListViewProperties.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewProperties.Location = New System.Drawing.Point(0, 5)
        Me.ListViewProperties.Name = "ListViewProperties"
        Me.ListViewProperties.Size = New System.Drawing.Size(389, 178)
        Me.ListViewProperties.SmallImageList = Me.ImageListListview
        Me.ListViewProperties.TabIndex = 0
        Me.ListViewProperties.UseCompatibleStateImageBehavior = False
        Me.ListViewProperties.View = System.Windows.Forms.View.Details
        '
        'ImageListListview
        '
        Me.ImageListListview.ImageStream = CType(resources.GetObject("ImageListListview.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListListview.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListListview.Images.SetKeyName(0, "lockLight.png")
        Me.ImageListListview.Images.SetKeyName(1, "unlock.png")
        Me.ImageListListview.Images.SetKeyName(2, "lock3.png")
        Me.ImageListListview.Images.SetKeyName(3, "unlockLight.png")
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(389, 5)
        Me.Panel2.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonReload, Me.ToolStripSeparator2, Me.ToolStripButtonLabelPos, Me.ToolStripButtonDelLayout, Me.ToolStripButtonNewNote, Me.ToolStripSeparator3, Me.ToolStripButton1, Me.ToolStripButtonUnselect, Me.ToolStripSeparator1, Me.ToolStripButtonSelect})
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(314, 25)
        Me.ToolStrip1.TabIndex = 0
        '
        'ToolStripButtonReload
        '
        Me.ToolStripButtonReload.Image = My.Resources.Resources.Refresh
        Me.ToolStripButtonReload.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonReload.Name = "ToolStripButtonReload"
        Me.ToolStripButtonReload.Size = New System.Drawing.Size(95, 22)
        Me.ToolStripButtonReload.Text = "Aktualisieren"
        Me.ToolStripButtonReload.ToolTipText = "Objekte neu einlesen"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonLabelPos
        '
        Me.ToolStripButtonLabelPos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLabelPos.Image = My.Resources.Resources.Icon_Pos16
        Me.ToolStripButtonLabelPos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonLabelPos.Name = "ToolStripButtonLabelPos"
        Me.ToolStripButtonLabelPos.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLabelPos.Text = "Beschriften"
        Me.ToolStripButtonLabelPos.ToolTipText = "Objekt Beschriften"
        '
        'ToolStripButtonDelLayout
        '
        Me.ToolStripButtonDelLayout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDelLayout.Enabled = False
        Me.ToolStripButtonDelLayout.Image = My.Resources.Resources.btndelete2
        Me.ToolStripButtonDelLayout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDelLayout.Name = "ToolStripButtonDelLayout"
        Me.ToolStripButtonDelLayout.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonDelLayout.Text = "Löschen"
        Me.ToolStripButtonDelLayout.ToolTipText = "Markiertes Objekt löschen"
        Me.ToolStripButtonDelLayout.Visible = False
        '
        'ToolStripButtonNewNote
        '
        Me.ToolStripButtonNewNote.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonNewNote.Enabled = False
        Me.ToolStripButtonNewNote.Image = My.Resources.Resources.NewNote
        Me.ToolStripButtonNewNote.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonNewNote.Name = "ToolStripButtonNewNote"
        Me.ToolStripButtonNewNote.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonNewNote.Text = "Notiz"
        Me.ToolStripButtonNewNote.ToolTipText = "Notiz hinzufügen"
        Me.ToolStripButtonNewNote.Visible = False
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Image = My.Resources.Resources.Ico_ZoomO16
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(76, 22)
        Me.ToolStripButton1.Text = "Anzeigen"
        Me.ToolStripButton1.ToolTipText = "Objekt zoomen und ausleuchten"
        '
        'ToolStripButtonUnselect
        '
        Me.ToolStripButtonUnselect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonUnselect.Image = My.Resources.Resources.Edit_UndoHS
        Me.ToolStripButtonUnselect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonUnselect.Name = "ToolStripButtonUnselect"
        Me.ToolStripButtonUnselect.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonUnselect.Text = "Entfernen"
        Me.ToolStripButtonUnselect.ToolTipText = "Objekt nicht mehr ausleuchten"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonSelect
        '
        Me.ToolStripButtonSelect.Image = My.Resources.Resources.PointSelect
        Me.ToolStripButtonSelect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSelect.Name = "ToolStripButtonSelect"
        Me.ToolStripButtonSelect.Size = New System.Drawing.Size(67, 22)
        Me.ToolStripButtonSelect.Text = "Wählen"
        Me.ToolStripButtonSelect.ToolTipText = "Objekt in Zeichnung auswählen"
        '
        'ToolStripPlugins
        '
        Me.ToolStripPlugins.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripPlugins.Location = New System.Drawing.Point(171, 0)
        Me.ToolStripPlugins.Name = "ToolStripPlugins"
        Me.ToolStripPlugins.Size = New System.Drawing.Size(111, 25)
        Me.ToolStripPlugins.TabIndex = 1
        Me.ToolStripPlugins.Visible = False
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonFilter, Me.ToolStripButton2, Me.ToolStripSeparator6, Me.ToolStripComboBoxSearch, Me.ToolStripButtonBack, Me.ToolStripButtonFor, Me.ToolStripButtonUnvisible, Me.ToolStripSeparator7, Me.ToolStripButtonShowList})
        Me.ToolStrip2.Location = New System.Drawing.Point(3, 25)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(313, 25)
        Me.ToolStrip2.TabIndex = 2
        Me.ToolStrip2.Text = "Liste"
        '
        'ToolStripButtonFilter
        '
        Me.ToolStripButtonFilter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonFilter.Image = My.Resources.Resources.Filter2
        Me.ToolStripButtonFilter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonFilter.Name = "ToolStripButtonFilter"
        Me.ToolStripButtonFilter.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonFilter.Text = "Filter"
        Me.ToolStripButtonFilter.ToolTipText = "Liste filtern"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = My.Resources.Resources.Filter2_Delete1
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.ToolTipText = "Filter zurücksetzen"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripComboBoxSearch
        '
        Me.ToolStripComboBoxSearch.DropDownWidth = 160
        Me.ToolStripComboBoxSearch.Name = "ToolStripComboBoxSearch"
        Me.ToolStripComboBoxSearch.Size = New System.Drawing.Size(121, 25)
        Me.ToolStripComboBoxSearch.ToolTipText = "Schnellsuche"
        '
        'ToolStripButtonBack
        '
        Me.ToolStripButtonBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonBack.Image = My.Resources.Resources.NavBack
        Me.ToolStripButtonBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonBack.Name = "ToolStripButtonBack"
        Me.ToolStripButtonBack.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonBack.Text = "Zurück"
        '
        'ToolStripButtonFor
        '
        Me.ToolStripButtonFor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonFor.Image = My.Resources.Resources.NavForward
        Me.ToolStripButtonFor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonFor.Name = "ToolStripButtonFor"
        Me.ToolStripButtonFor.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonFor.Text = "Vorwärts"
        '
        'ToolStripButtonUnvisible
        '
        Me.ToolStripButtonUnvisible.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonUnvisible.Image = My.Resources.Resources.searchobj16c
        Me.ToolStripButtonUnvisible.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonUnvisible.Name = "ToolStripButtonUnvisible"
        Me.ToolStripButtonUnvisible.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonUnvisible.Text = "Unsichtbare"
        Me.ToolStripButtonUnvisible.ToolTipText = "Unsichtbare Objekte suchen (Hauptebene)"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonShowList
        '
        Me.ToolStripButtonShowList.Image = My.Resources.Resources.Table
        Me.ToolStripButtonShowList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonShowList.Name = "ToolStripButtonShowList"
        Me.ToolStripButtonShowList.Size = New System.Drawing.Size(51, 22)
        Me.ToolStripButtonShowList.Text = "Liste"
        Me.ToolStripButtonShowList.ToolTipText = "Zeige Liste"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemProp, Me.ToolStripSeparator4, Me.ToolStripMenuItemIndex, Me.ToolStripMenuItemImport, Me.ToolStripSeparator5, Me.ToolStripMenuItemDelete, Me.ToolStripMenuItemCopy})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(215, 126)
        '
        'ToolStripMenuItemProp
        '
        Me.ToolStripMenuItemProp.Image = My.Resources.Resources.Properties
        Me.ToolStripMenuItemProp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMenuItemProp.Name = "ToolStripMenuItemProp"
        Me.ToolStripMenuItemProp.Size = New System.Drawing.Size(214, 22)
        Me.ToolStripMenuItemProp.Text = "Eigenschaften"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(211, 6)
        '
        'ToolStripMenuItemIndex
        '
        Me.ToolStripMenuItemIndex.Image = My.Resources.Resources.NewIndex
        Me.ToolStripMenuItemIndex.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMenuItemIndex.Name = "ToolStripMenuItemIndex"
        Me.ToolStripMenuItemIndex.Size = New System.Drawing.Size(214, 22)
        Me.ToolStripMenuItemIndex.Text = "Neuer Index"
        '
        'ToolStripMenuItemImport
        '
        Me.ToolStripMenuItemImport.Image = My.Resources.Resources.Layout
        Me.ToolStripMenuItemImport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMenuItemImport.Name = "ToolStripMenuItemImport"
        Me.ToolStripMenuItemImport.Size = New System.Drawing.Size(214, 22)
        Me.ToolStripMenuItemImport.Text = "Markierte Layouts einlesen"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(211, 6)
        '
        'ToolStripMenuItemDelete
        '
        Me.ToolStripMenuItemDelete.Image = My.Resources.Resources.btndelete2
        Me.ToolStripMenuItemDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMenuItemDelete.Name = "ToolStripMenuItemDelete"
        Me.ToolStripMenuItemDelete.Size = New System.Drawing.Size(214, 22)
        Me.ToolStripMenuItemDelete.Text = "Löschen"
        '
        'ToolStripMenuItemCopy
        '
        Me.ToolStripMenuItemCopy.Image = My.Resources.Resources.COPY161
        Me.ToolStripMenuItemCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMenuItemCopy.Name = "ToolStripMenuItemCopy"
        Me.ToolStripMenuItemCopy.Size = New System.Drawing.Size(214, 22)
        Me.ToolStripMenuItemCopy.Text = "Kopieren"
        '
        'ObjektAuswählenToolStripMenuItem
        '
        Me.ObjektAuswählenToolStripMenuItem.Image = My.Resources.Resources.MultiSelect
        Me.ObjektAuswählenToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ObjektAuswählenToolStripMenuItem.Name = "ObjektAuswählenToolStripMenuItem"
        Me.ObjektAuswählenToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.ObjektAuswählenToolStripMenuItem.Text = "Objekt auswählen"
        '
        'clsObjectExplorer
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "clsObjectExplorer"
        Me.Size = New System.Drawing.Size(391, 583)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ContextMenuStrip3.ResumeLayout(False)
        Me.PanelTreeStatus.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
