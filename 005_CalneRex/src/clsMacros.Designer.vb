<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsMacros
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsMacros))
        Me.TreeNodeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ListViewLargeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ListViewSmallImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.dgDataBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNewCat = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuMacro = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuScript = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewScript = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.CheckBoxFolder = New System.Windows.Forms.CheckBox()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.ListView = New System.Windows.Forms.ListView()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtBDatei = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtBBezeichnung = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.btnGridviewAdd = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonAddFile = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonReadFromDwg = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnGridViewDelete = New System.Windows.Forms.ToolStripButton()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.txtTrans1 = New System.Windows.Forms.TextBox()
        Me.txtTrans2 = New System.Windows.Forms.TextBox()
        Me.txtTrans3 = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ToolStripContainer3 = New System.Windows.Forms.ToolStripContainer()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ToolStrip4 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonAddImage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonOpenImage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDeleteImage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonScale1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonZoom = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnExecute = New System.Windows.Forms.ToolStripButton()
        Me.btnDrag = New System.Windows.Forms.ToolStripButton()
        Me.btnXmlSend = New System.Windows.Forms.ToolStripButton()
        Me.btnXmlCancel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.FoldersToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ListViewToolStripButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LargeIconsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SmallIconsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnNewCategory = New System.Windows.Forms.ToolStripButton()
        Me.btnNewFolder = New System.Windows.Forms.ToolStripButton()
        Me.btnNewMacro = New System.Windows.Forms.ToolStripButton()
        Me.btnNewDoc = New System.Windows.Forms.ToolStripButton()
        Me.btnCreateDoc = New System.Windows.Forms.ToolStripButton()
        Me.btnCopyMacro = New System.Windows.Forms.ToolStripButton()
        Me.btnDelete = New System.Windows.Forms.ToolStripButton()
        Me.lblExpert = New System.Windows.Forms.ToolStripLabel()
        Me.btnInputCancel = New System.Windows.Forms.ToolStripButton()
        Me.btnInputSave = New System.Windows.Forms.ToolStripButton()
        Me.txtInput = New System.Windows.Forms.ToolStripTextBox()
        CType(Me.dgDataBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.ToolStripContainer3.ContentPanel.SuspendLayout()
        Me.ToolStripContainer3.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer3.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip4.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeNodeImageList
        '
        Me.TreeNodeImageList.ImageStream = CType(resources.GetObject("TreeNodeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TreeNodeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TreeNodeImageList.Images.SetKeyName(0, "my computer")
        Me.TreeNodeImageList.Images.SetKeyName(1, "hard drive")
        Me.TreeNodeImageList.Images.SetKeyName(2, "hard driveLocked")
        Me.TreeNodeImageList.Images.SetKeyName(3, "ClosedFolder")
        Me.TreeNodeImageList.Images.SetKeyName(4, "OpenFolder")
        Me.TreeNodeImageList.Images.SetKeyName(5, "ClosedFolderLocked")
        Me.TreeNodeImageList.Images.SetKeyName(6, "OpenFolderLocked")
        '
        'ListViewLargeImageList
        '
        Me.ListViewLargeImageList.ImageStream = CType(resources.GetObject("ListViewLargeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ListViewLargeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ListViewLargeImageList.Images.SetKeyName(0, "LIM2")
        Me.ListViewLargeImageList.Images.SetKeyName(1, "LIM2Locked")
        Me.ListViewLargeImageList.Images.SetKeyName(2, "Ico_Scr")
        Me.ListViewLargeImageList.Images.SetKeyName(3, "Ico_ScrLocked")
        Me.ListViewLargeImageList.Images.SetKeyName(4, "Ico_Lsp")
        Me.ListViewLargeImageList.Images.SetKeyName(5, "Ico_LspLocked")
        '
        'ListViewSmallImageList
        '
        Me.ListViewSmallImageList.ImageStream = CType(resources.GetObject("ListViewSmallImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ListViewSmallImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ListViewSmallImageList.Images.SetKeyName(0, "LIM2")
        Me.ListViewSmallImageList.Images.SetKeyName(1, "LIM2Locked")
        Me.ListViewSmallImageList.Images.SetKeyName(2, "Ico_Scr")
        Me.ListViewSmallImageList.Images.SetKeyName(3, "Ico_ScrLocked")
        Me.ListViewSmallImageList.Images.SetKeyName(4, "Ico_Lsp")
        Me.ListViewSmallImageList.Images.SetKeyName(5, "Ico_LspLocked")
        '
        'dgDataBindingSource
        '
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewCat, Me.mnuNewFolder, Me.mnuRename, Me.mnuDelete})
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(160, 92)
        '
        'mnuNewCat
        '
        Me.mnuNewCat.Size = New System.Drawing.Size(159, 22)
        Me.mnuNewCat.Text = "Neue Kategorie"
        Me.mnuNewCat.Name = "mnuNewCat"
        '
        'mnuNewFolder
        '
        Me.mnuNewFolder.Size = New System.Drawing.Size(159, 22)
        Me.mnuNewFolder.Text = "Neuer Ordner"
        Me.mnuNewFolder.Name = "mnuNewFolder"
        '
        'mnuRename
        '
        Me.mnuRename.Size = New System.Drawing.Size(159, 22)
        Me.mnuRename.Text = "Umbenennen"
        Me.mnuRename.Name = "mnuRename"
        '
        'mnuDelete
        '
        Me.mnuDelete.Size = New System.Drawing.Size(159, 22)
        Me.mnuDelete.Text = "Löschen"
        Me.mnuDelete.Name = "mnuDelete"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMacro, Me.mnuScript, Me.mnuNewScript, Me.mnuCopy, Me.mnuMDelete})
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(170, 114)
        '
        'mnuMacro
        '
        Me.mnuMacro.Size = New System.Drawing.Size(169, 22)
        Me.mnuMacro.Text = "Neues Makro"
        Me.mnuMacro.Name = "mnuMacro"
        '
        'mnuScript
        '
        Me.mnuScript.Size = New System.Drawing.Size(169, 22)
        Me.mnuScript.Text = "Skript hinzufügen"
        Me.mnuScript.Name = "mnuScript"
        '
        'mnuNewScript
        '
        Me.mnuNewScript.Size = New System.Drawing.Size(169, 22)
        Me.mnuNewScript.Text = "Neues Skript"
        Me.mnuNewScript.Name = "mnuNewScript"
        '
        'mnuCopy
        '
        Me.mnuCopy.Size = New System.Drawing.Size(169, 22)
        Me.mnuCopy.Text = "Kopieren"
        Me.mnuCopy.Name = "mnuCopy"
        '
        'mnuMDelete
        '
        Me.mnuMDelete.Size = New System.Drawing.Size(169, 22)
        Me.mnuMDelete.Text = "Löschen"
        Me.mnuMDelete.Name = "mnuMDelete"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CheckBoxFolder)
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainer1.Size = New System.Drawing.Size(300, 475)
        Me.SplitContainer1.SplitterDistance = 110
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.TabIndex = 0
        '
        'TreeView
        '
        Me.TreeView.AllowDrop = True
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.HideSelection = False
        Me.TreeView.ImageKey = "ClosedFolder"
        Me.TreeView.ImageList = Me.TreeNodeImageList
        Me.TreeView.Location = New System.Drawing.Point(0, 0)
        Me.TreeView.SelectedImageKey = "OpenFolder"
        Me.TreeView.Size = New System.Drawing.Size(110, 475)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.TabIndex = 0
        '
        'CheckBoxFolder
        '
        Me.CheckBoxFolder.AutoSize = True
        Me.CheckBoxFolder.Checked = True
        Me.CheckBoxFolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxFolder.Location = New System.Drawing.Point(3, 3)
        Me.CheckBoxFolder.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxFolder.UseVisualStyleBackColor = True
        Me.CheckBoxFolder.Visible = False
        Me.CheckBoxFolder.Name = "CheckBoxFolder"
        Me.CheckBoxFolder.TabIndex = 1
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.ListView)
        Me.SplitContainer2.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer2.Size = New System.Drawing.Size(186, 475)
        Me.SplitContainer2.SplitterDistance = 200
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.TabIndex = 0
        '
        'ListView
        '
        Me.ListView.AllowDrop = True
        Me.ListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView.FullRowSelect = True
        Me.ListView.HideSelection = False
        Me.ListView.LargeImageList = Me.ListViewLargeImageList
        Me.ListView.Location = New System.Drawing.Point(0, 0)
        Me.ListView.Size = New System.Drawing.Size(186, 200)
        Me.ListView.SmallImageList = Me.ListViewSmallImageList
        Me.ListView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView.UseCompatibleStateImageBehavior = False
        Me.ListView.View = System.Windows.Forms.View.Details
        Me.ListView.Name = "ListView"
        Me.ListView.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(186, 271)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.txtBDatei)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.txtBBezeichnung)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.ComboBox1)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.ComboBox2)
        Me.TabPage1.Controls.Add(Me.ToolStrip2)
        Me.TabPage1.Controls.Add(Me.DataGridView1)
        Me.TabPage1.Controls.Add(Me.txtTrans1)
        Me.TabPage1.Controls.Add(Me.txtTrans2)
        Me.TabPage1.Controls.Add(Me.txtTrans3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(178, 245)
        Me.TabPage1.Text = "Makro"
        Me.TabPage1.UseVisualStyleBackColor = True
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.Text = "Name:"
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        '
        'txtBDatei
        '
        Me.txtBDatei.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBDatei.Location = New System.Drawing.Point(88, 6)
        Me.txtBDatei.Size = New System.Drawing.Size(87, 20)
        Me.txtBDatei.Name = "txtBDatei"
        Me.txtBDatei.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 35)
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.Text = "Beschreibung:"
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        '
        'txtBBezeichnung
        '
        Me.txtBBezeichnung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBBezeichnung.Location = New System.Drawing.Point(88, 32)
        Me.txtBBezeichnung.Size = New System.Drawing.Size(87, 20)
        Me.txtBBezeichnung.Name = "txtBBezeichnung"
        Me.txtBBezeichnung.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 61)
        Me.Label3.Size = New System.Drawing.Size(72, 13)
        Me.Label3.Text = "Lieferant:"
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 4
        '
        'ComboBox1
        '
        Me.ComboBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(88, 58)
        Me.ComboBox1.Size = New System.Drawing.Size(87, 21)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 87)
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.Text = "System:"
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 6
        '
        'ComboBox2
        '
        Me.ComboBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(88, 84)
        Me.ComboBox2.Size = New System.Drawing.Size(87, 21)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.TabIndex = 7
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnGridviewAdd, Me.ToolStripButtonAddFile, Me.ToolStripButtonReadFromDwg, Me.ToolStripSeparator4, Me.btnGridViewDelete})
        Me.ToolStrip2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStrip2.AutoSize = False
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.Location = New System.Drawing.Point(3, 110)
        Me.ToolStrip2.Size = New System.Drawing.Size(172, 25)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.TabIndex = 8
        '
        'btnGridviewAdd
        '
        Me.btnGridviewAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnGridviewAdd.Size = New System.Drawing.Size(40, 22)
        Me.btnGridviewAdd.Text = "Profil"
        Me.btnGridviewAdd.ToolTipText = "Profil aus der Bibliothek hinzufügen"
        Me.btnGridviewAdd.Name = "btnGridviewAdd"
        '
        'ToolStripButtonAddFile
        '
        Me.ToolStripButtonAddFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonAddFile.Size = New System.Drawing.Size(40, 22)
        Me.ToolStripButtonAddFile.Text = "Datei"
        Me.ToolStripButtonAddFile.ToolTipText = "Zeichnungsdatei hinzufügen"
        Me.ToolStripButtonAddFile.Name = "ToolStripButtonAddFile"
        '
        'ToolStripButtonReadFromDwg
        '
        Me.ToolStripButtonReadFromDwg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonReadFromDwg.Size = New System.Drawing.Size(40, 22)
        Me.ToolStripButtonReadFromDwg.Text = "Aus Zeichnung"
        Me.ToolStripButtonReadFromDwg.ToolTipText = "Blöcke aus der Zeichnung übernehmen"
        Me.ToolStripButtonReadFromDwg.Name = "ToolStripButtonReadFromDwg"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        '
        'btnGridViewDelete
        '
        Me.btnGridViewDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnGridViewDelete.Size = New System.Drawing.Size(50, 22)
        Me.btnGridViewDelete.Text = "Löschen"
        Me.btnGridViewDelete.ToolTipText = "Markierte Zeilen löschen"
        Me.btnGridViewDelete.Name = "btnGridViewDelete"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(3, 138)
        Me.DataGridView1.RowHeadersWidth = 24
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(172, 104)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.TabIndex = 9
        '
        'txtTrans1
        '
        Me.txtTrans1.Location = New System.Drawing.Point(33, 138)
        Me.txtTrans1.Size = New System.Drawing.Size(20, 20)
        Me.txtTrans1.Visible = False
        Me.txtTrans1.Name = "txtTrans1"
        Me.txtTrans1.TabIndex = 10
        '
        'txtTrans2
        '
        Me.txtTrans2.Location = New System.Drawing.Point(63, 138)
        Me.txtTrans2.Size = New System.Drawing.Size(20, 20)
        Me.txtTrans2.Visible = False
        Me.txtTrans2.Name = "txtTrans2"
        Me.txtTrans2.TabIndex = 11
        '
        'txtTrans3
        '
        Me.txtTrans3.Location = New System.Drawing.Point(93, 138)
        Me.txtTrans3.Size = New System.Drawing.Size(20, 20)
        Me.txtTrans3.Visible = False
        Me.txtTrans3.Name = "txtTrans3"
        Me.txtTrans3.TabIndex = 12
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ToolStripContainer3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Size = New System.Drawing.Size(178, 245)
        Me.TabPage2.Text = "Bild"
        Me.TabPage2.UseVisualStyleBackColor = True
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.TabIndex = 1
        '
        'ToolStripContainer3
        '
        Me.ToolStripContainer3.ContentPanel.Controls.Add(Me.PictureBox1)
        Me.ToolStripContainer3.TopToolStripPanel.Controls.Add(Me.ToolStrip4)
        Me.ToolStripContainer3.ContentPanel.Size = New System.Drawing.Size(178, 220)
        Me.ToolStripContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer3.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer3.Size = New System.Drawing.Size(178, 245)
        Me.ToolStripContainer3.Name = "ToolStripContainer3"
        Me.ToolStripContainer3.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Size = New System.Drawing.Size(178, 220)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabIndex = 0
        '
        'ToolStrip4
        '
        Me.ToolStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonAddImage, Me.ToolStripButtonOpenImage, Me.ToolStripButtonDeleteImage, Me.ToolStripSeparator3, Me.ToolStripButtonScale1, Me.ToolStripButtonZoom})
        Me.ToolStrip4.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip4.Location = New System.Drawing.Point(3, 0)
        Me.ToolStrip4.Size = New System.Drawing.Size(175, 25)
        Me.ToolStrip4.Name = "ToolStrip4"
        Me.ToolStrip4.TabIndex = 0
        '
        'ToolStripButtonAddImage
        '
        Me.ToolStripButtonAddImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonAddImage.Size = New System.Drawing.Size(40, 22)
        Me.ToolStripButtonAddImage.Text = "Aufnehmen"
        Me.ToolStripButtonAddImage.ToolTipText = "Bildausschnitt vom Bildschirm aufnehmen"
        Me.ToolStripButtonAddImage.Name = "ToolStripButtonAddImage"
        '
        'ToolStripButtonOpenImage
        '
        Me.ToolStripButtonOpenImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonOpenImage.Size = New System.Drawing.Size(40, 22)
        Me.ToolStripButtonOpenImage.Text = "Öffnen"
        Me.ToolStripButtonOpenImage.ToolTipText = "Bilddatei öffnen"
        Me.ToolStripButtonOpenImage.Name = "ToolStripButtonOpenImage"
        '
        'ToolStripButtonDeleteImage
        '
        Me.ToolStripButtonDeleteImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonDeleteImage.Size = New System.Drawing.Size(40, 22)
        Me.ToolStripButtonDeleteImage.Text = "Löschen"
        Me.ToolStripButtonDeleteImage.ToolTipText = "Bild löschen"
        Me.ToolStripButtonDeleteImage.Name = "ToolStripButtonDeleteImage"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'ToolStripButtonScale1
        '
        Me.ToolStripButtonScale1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonScale1.Size = New System.Drawing.Size(30, 22)
        Me.ToolStripButtonScale1.Text = "1:1"
        Me.ToolStripButtonScale1.ToolTipText = "Originalgröße"
        Me.ToolStripButtonScale1.Name = "ToolStripButtonScale1"
        '
        'ToolStripButtonZoom
        '
        Me.ToolStripButtonZoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonZoom.Size = New System.Drawing.Size(30, 22)
        Me.ToolStripButtonZoom.Text = "Zoom"
        Me.ToolStripButtonZoom.ToolTipText = "Auf Fenstergröße zoomen"
        Me.ToolStripButtonZoom.Name = "ToolStripButtonZoom"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnExecute, Me.btnDrag, Me.btnXmlSend, Me.btnXmlCancel, Me.ToolStripSeparator1, Me.FoldersToolStripButton, Me.ListViewToolStripButton, Me.ToolStripSeparator2, Me.btnNewCategory, Me.btnNewFolder, Me.btnNewMacro, Me.btnNewDoc, Me.btnCreateDoc, Me.btnCopyMacro, Me.btnDelete, Me.lblExpert, Me.btnInputCancel, Me.btnInputSave, Me.txtInput})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Size = New System.Drawing.Size(300, 25)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.TabIndex = 1
        '
        'btnExecute
        '
        Me.btnExecute.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnExecute.Size = New System.Drawing.Size(50, 22)
        Me.btnExecute.Text = "Ausführen"
        Me.btnExecute.ToolTipText = "Makro ausführen"
        Me.btnExecute.Name = "btnExecute"
        '
        'btnDrag
        '
        Me.btnDrag.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnDrag.Visible = False
        Me.btnDrag.Size = New System.Drawing.Size(50, 22)
        Me.btnDrag.Text = "Ziehen"
        Me.btnDrag.ToolTipText = "Makro in die Zeichnung ziehen"
        Me.btnDrag.Name = "btnDrag"
        '
        'btnXmlSend
        '
        Me.btnXmlSend.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnXmlSend.Visible = False
        Me.btnXmlSend.Size = New System.Drawing.Size(50, 22)
        Me.btnXmlSend.Text = "Senden"
        Me.btnXmlSend.ToolTipText = "Rahmendaten an den Rahmendesigner senden"
        Me.btnXmlSend.Name = "btnXmlSend"
        '
        'btnXmlCancel
        '
        Me.btnXmlCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnXmlCancel.Visible = False
        Me.btnXmlCancel.Size = New System.Drawing.Size(50, 22)
        Me.btnXmlCancel.Text = "Abbrechen"
        Me.btnXmlCancel.ToolTipText = "Senden abbrechen"
        Me.btnXmlCancel.Name = "btnXmlCancel"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'FoldersToolStripButton
        '
        Me.FoldersToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.FoldersToolStripButton.Checked = True
        Me.FoldersToolStripButton.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FoldersToolStripButton.Size = New System.Drawing.Size(50, 22)
        Me.FoldersToolStripButton.Text = "Ordner"
        Me.FoldersToolStripButton.ToolTipText = "Ordneransicht ein/aus"
        Me.FoldersToolStripButton.Name = "FoldersToolStripButton"
        '
        'ListViewToolStripButton
        '
        Me.ListViewToolStripButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ListToolStripMenuItem, Me.DetailsToolStripMenuItem, Me.LargeIconsToolStripMenuItem, Me.SmallIconsToolStripMenuItem, Me.TileToolStripMenuItem})
        Me.ListViewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ListViewToolStripButton.Size = New System.Drawing.Size(60, 22)
        Me.ListViewToolStripButton.Text = "Ansicht"
        Me.ListViewToolStripButton.Name = "ListViewToolStripButton"
        '
        'ListToolStripMenuItem
        '
        Me.ListToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ListToolStripMenuItem.Text = "Liste"
        Me.ListToolStripMenuItem.Name = "ListToolStripMenuItem"
        '
        'DetailsToolStripMenuItem
        '
        Me.DetailsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.DetailsToolStripMenuItem.Text = "Details"
        Me.DetailsToolStripMenuItem.Name = "DetailsToolStripMenuItem"
        '
        'LargeIconsToolStripMenuItem
        '
        Me.LargeIconsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.LargeIconsToolStripMenuItem.Text = "Große Symbole"
        Me.LargeIconsToolStripMenuItem.Name = "LargeIconsToolStripMenuItem"
        '
        'SmallIconsToolStripMenuItem
        '
        Me.SmallIconsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.SmallIconsToolStripMenuItem.Text = "Kleine Symbole"
        Me.SmallIconsToolStripMenuItem.Name = "SmallIconsToolStripMenuItem"
        '
        'TileToolStripMenuItem
        '
        Me.TileToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.TileToolStripMenuItem.Text = "Kacheln"
        Me.TileToolStripMenuItem.Name = "TileToolStripMenuItem"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'btnNewCategory
        '
        Me.btnNewCategory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnNewCategory.Size = New System.Drawing.Size(50, 22)
        Me.btnNewCategory.Text = "+Kategorie"
        Me.btnNewCategory.ToolTipText = "Neue Kategorie"
        Me.btnNewCategory.Name = "btnNewCategory"
        '
        'btnNewFolder
        '
        Me.btnNewFolder.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnNewFolder.Size = New System.Drawing.Size(50, 22)
        Me.btnNewFolder.Text = "+Ordner"
        Me.btnNewFolder.ToolTipText = "Neuer Ordner"
        Me.btnNewFolder.Name = "btnNewFolder"
        '
        'btnNewMacro
        '
        Me.btnNewMacro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnNewMacro.Size = New System.Drawing.Size(50, 22)
        Me.btnNewMacro.Text = "+Makro"
        Me.btnNewMacro.ToolTipText = "Neues Makro"
        Me.btnNewMacro.Name = "btnNewMacro"
        '
        'btnNewDoc
        '
        Me.btnNewDoc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnNewDoc.Size = New System.Drawing.Size(50, 22)
        Me.btnNewDoc.Text = "+Datei"
        Me.btnNewDoc.ToolTipText = "Skript- oder Lisp-Datei hinzufügen"
        Me.btnNewDoc.Name = "btnNewDoc"
        '
        'btnCreateDoc
        '
        Me.btnCreateDoc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnCreateDoc.Size = New System.Drawing.Size(50, 22)
        Me.btnCreateDoc.Text = "+Skript"
        Me.btnCreateDoc.ToolTipText = "Neues Skript erstellen"
        Me.btnCreateDoc.Name = "btnCreateDoc"
        '
        'btnCopyMacro
        '
        Me.btnCopyMacro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnCopyMacro.Size = New System.Drawing.Size(50, 22)
        Me.btnCopyMacro.Text = "Kopieren"
        Me.btnCopyMacro.ToolTipText = "Makro kopieren"
        Me.btnCopyMacro.Name = "btnCopyMacro"
        '
        'btnDelete
        '
        Me.btnDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnDelete.Size = New System.Drawing.Size(50, 22)
        Me.btnDelete.Text = "Löschen"
        Me.btnDelete.ToolTipText = "Makro löschen"
        Me.btnDelete.Name = "btnDelete"
        '
        'lblExpert
        '
        Me.lblExpert.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lblExpert.ForeColor = System.Drawing.Color.Red
        Me.lblExpert.Size = New System.Drawing.Size(45, 22)
        Me.lblExpert.Text = "Experte"
        Me.lblExpert.Visible = False
        Me.lblExpert.Name = "lblExpert"
        '
        'btnInputCancel
        '
        Me.btnInputCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnInputCancel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnInputCancel.Visible = False
        Me.btnInputCancel.Size = New System.Drawing.Size(50, 22)
        Me.btnInputCancel.Text = "Abbrechen"
        Me.btnInputCancel.ToolTipText = "Eingabe verwerfen"
        Me.btnInputCancel.Name = "btnInputCancel"
        '
        'btnInputSave
        '
        Me.btnInputSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnInputSave.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnInputSave.Visible = False
        Me.btnInputSave.Size = New System.Drawing.Size(50, 22)
        Me.btnInputSave.Text = "Speichern"
        Me.btnInputSave.ToolTipText = "Eingabe als Skript speichern"
        Me.btnInputSave.Name = "btnInputSave"
        '
        'txtInput
        '
        Me.txtInput.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.txtInput.Size = New System.Drawing.Size(120, 25)
        Me.txtInput.Visible = False
        Me.txtInput.Name = "txtInput"
        '
        'clsMacros
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Size = New System.Drawing.Size(300, 500)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "clsMacros"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ToolStrip4.ResumeLayout(False)
        Me.ToolStrip4.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripContainer3.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer3.ContentPanel.PerformLayout()
        Me.ToolStripContainer3.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer3.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer3.ResumeLayout(False)
        Me.ToolStripContainer3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.dgDataBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgDataBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnGridviewAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnGridViewDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnXmlSend As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnXmlCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FoldersToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnNewCategory As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnNewFolder As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnNewMacro As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnNewDoc As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCreateDoc As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCopyMacro As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblExpert As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnInputCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnInputSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtInput As System.Windows.Forms.ToolStripTextBox
End Class
