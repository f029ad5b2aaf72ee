Partial Class clsLayouts
    Inherits System.Windows.Forms.UserControl

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsLayouts))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.TextBoxListview = New System.Windows.Forms.TextBox
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemProp = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemIndex = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemImport = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageListMain = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.ButtonModel = New System.Windows.Forms.Button
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonNewDwg = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonNewLayout = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonDelLayout = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonCopy = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonProperties = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonReadAll = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonNewIndex = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonReload = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonUnlockXml = New System.Windows.Forms.ToolStripButton
        Me.ToolStripPlugins = New System.Windows.Forms.ToolStrip
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonSettings = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonReload2 = New System.Windows.Forms.ToolStripButton
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 556)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(391, 27)
        Me.Panel1.TabIndex = 0
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.SplitContainer1)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(391, 531)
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
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TextBoxListview)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListView1)
        Me.SplitContainer1.Panel1MinSize = 60
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ListView2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Panel2MinSize = 100
        Me.SplitContainer1.Size = New System.Drawing.Size(391, 531)
        Me.SplitContainer1.SplitterDistance = 154
        Me.SplitContainer1.TabIndex = 0
        '
        'TextBoxListview
        '
        Me.TextBoxListview.Location = New System.Drawing.Point(317, 129)
        Me.TextBoxListview.Name = "TextBoxListview"
        Me.TextBoxListview.Size = New System.Drawing.Size(69, 20)
        Me.TextBoxListview.TabIndex = 1
        Me.TextBoxListview.Visible = False
        '
        'ListView1
        '
        Me.ListView1.AllowColumnReorder = True
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(0, 0)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(389, 152)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ListView2
        '
        Me.ListView2.AllowColumnReorder = True
        Me.ListView2.ContextMenuStrip = Me.ContextMenuStrip2
        Me.ListView2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView2.FullRowSelect = True
        Me.ListView2.GridLines = True
        Me.ListView2.Location = New System.Drawing.Point(0, 33)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.ShowItemToolTips = True
        Me.ListView2.Size = New System.Drawing.Size(389, 338)
        Me.ListView2.SmallImageList = Me.ImageListMain
        Me.ListView2.TabIndex = 0
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.Details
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
        'ImageListMain
        '
        Me.ImageListMain.ImageStream = CType(resources.GetObject("ImageListMain.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMain.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageListMain.Images.SetKeyName(0, "Note.bmp")
        Me.ImageListMain.Images.SetKeyName(1, "NewNote.bmp")
        Me.ImageListMain.Images.SetKeyName(2, "checked16.ico")
        Me.ImageListMain.Images.SetKeyName(3, "Layout.ico")
        Me.ImageListMain.Images.SetKeyName(4, "VSProject_database.bmp")
        Me.ImageListMain.Images.SetKeyName(5, "Collapse_small.bmp")
        Me.ImageListMain.Images.SetKeyName(6, "Expand_small.bmp")
        Me.ImageListMain.Images.SetKeyName(7, "warning.bmp")
        Me.ImageListMain.Images.SetKeyName(8, "userAccounts.bmp")
        Me.ImageListMain.Images.SetKeyName(9, "hammer16.ico")
        Me.ImageListMain.Images.SetKeyName(10, "Document16.ico")
        Me.ImageListMain.Images.SetKeyName(11, "Check16.ico")
        Me.ImageListMain.Images.SetKeyName(12, "Symbols_Complete_and_ok_16xLG.png")
        Me.ImageListMain.Images.SetKeyName(13, "LayoutCurrent.ico")
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ButtonModel)
        Me.Panel2.Controls.Add(Me.ComboBox1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(389, 33)
        Me.Panel2.TabIndex = 0
        '
        'ButtonModel
        '
        Me.ButtonModel.Image = CType(resources.GetObject("ButtonModel.Image"), System.Drawing.Image)
        Me.ButtonModel.Location = New System.Drawing.Point(147, 4)
        Me.ButtonModel.Name = "ButtonModel"
        Me.ButtonModel.Size = New System.Drawing.Size(92, 23)
        Me.ButtonModel.TabIndex = 1
        Me.ButtonModel.Text = "Modell"
        Me.ButtonModel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonModel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonModel.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(3, 6)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(138, 21)
        Me.ComboBox1.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonNewDwg, Me.ToolStripButtonNewLayout, Me.ToolStripButtonDelLayout, Me.ToolStripButtonCopy, Me.ToolStripButtonProperties, Me.ToolStripButtonReadAll, Me.ToolStripSeparator1, Me.ToolStripButtonNewIndex, Me.ToolStripSeparator2, Me.ToolStripButtonReload, Me.ToolStripSeparator3, Me.ToolStripButtonUnlockXml})
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(214, 25)
        Me.ToolStrip1.TabIndex = 0
        '
        'ToolStripButtonNewDwg
        '
        Me.ToolStripButtonNewDwg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonNewDwg.Image = My.Resources.Resources.dwg_ico16
        Me.ToolStripButtonNewDwg.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonNewDwg.Name = "ToolStripButtonNewDwg"
        Me.ToolStripButtonNewDwg.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonNewDwg.Text = "Zeichnung neu"
        Me.ToolStripButtonNewDwg.ToolTipText = "Neue Zeichnung hinzufügen"
        '
        'ToolStripButtonNewLayout
        '
        Me.ToolStripButtonNewLayout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonNewLayout.Image = My.Resources.Resources.BtnPlus14
        Me.ToolStripButtonNewLayout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonNewLayout.Name = "ToolStripButtonNewLayout"
        Me.ToolStripButtonNewLayout.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonNewLayout.Text = "Layout neu"
        Me.ToolStripButtonNewLayout.ToolTipText = "Neues Layout hinzufügen"
        '
        'ToolStripButtonDelLayout
        '
        Me.ToolStripButtonDelLayout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDelLayout.Image = My.Resources.Resources.btndelete2
        Me.ToolStripButtonDelLayout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDelLayout.Name = "ToolStripButtonDelLayout"
        Me.ToolStripButtonDelLayout.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonDelLayout.Text = "Löschen"
        Me.ToolStripButtonDelLayout.ToolTipText = "Markierte Layouts löschen"
        '
        'ToolStripButtonCopy
        '
        Me.ToolStripButtonCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonCopy.Image = My.Resources.Resources.COPY161
        Me.ToolStripButtonCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonCopy.Name = "ToolStripButtonCopy"
        Me.ToolStripButtonCopy.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonCopy.Text = "Kopieren"
        Me.ToolStripButtonCopy.ToolTipText = "Ausgewählte Layouts kopieren"
        '
        'ToolStripButtonProperties
        '
        Me.ToolStripButtonProperties.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonProperties.Image = My.Resources.Resources.Properties
        Me.ToolStripButtonProperties.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonProperties.Name = "ToolStripButtonProperties"
        Me.ToolStripButtonProperties.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonProperties.Text = "Eigenschaften"
        Me.ToolStripButtonProperties.ToolTipText = "Ausgewählte Layouts bearbeiten"
        '
        'ToolStripButtonReadAll
        '
        Me.ToolStripButtonReadAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonReadAll.Image = My.Resources.Resources.Layout
        Me.ToolStripButtonReadAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonReadAll.Name = "ToolStripButtonReadAll"
        Me.ToolStripButtonReadAll.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonReadAll.Text = "Einlesen"
        Me.ToolStripButtonReadAll.ToolTipText = "Markierte Layouts der Zeichnung einlesen"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonNewIndex
        '
        Me.ToolStripButtonNewIndex.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonNewIndex.Image = My.Resources.Resources.NewIndex
        Me.ToolStripButtonNewIndex.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonNewIndex.Name = "ToolStripButtonNewIndex"
        Me.ToolStripButtonNewIndex.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonNewIndex.Text = "Index"
        Me.ToolStripButtonNewIndex.ToolTipText = "Neuer Index für alle markierten Layouts"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonReload
        '
        Me.ToolStripButtonReload.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonReload.Image = My.Resources.Resources.Refresh
        Me.ToolStripButtonReload.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonReload.Name = "ToolStripButtonReload"
        Me.ToolStripButtonReload.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonReload.Text = "Datenbank"
        Me.ToolStripButtonReload.ToolTipText = "Datenbank neu laden"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonUnlockXml
        '
        Me.ToolStripButtonUnlockXml.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonUnlockXml.Image = CType(resources.GetObject("ToolStripButtonUnlockXml.Image"), System.Drawing.Image)
        Me.ToolStripButtonUnlockXml.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonUnlockXml.Name = "ToolStripButtonUnlockXml"
        Me.ToolStripButtonUnlockXml.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonUnlockXml.ToolTipText = "XML-Datei freigeben"
        Me.ToolStripButtonUnlockXml.Visible = False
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
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonSettings, Me.ToolStripButtonReload2})
        Me.ToolStrip2.Location = New System.Drawing.Point(217, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(35, 25)
        Me.ToolStrip2.TabIndex = 2
        '
        'ToolStripButtonSettings
        '
        Me.ToolStripButtonSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSettings.Image = My.Resources.Resources.PropertyIcon_24
        Me.ToolStripButtonSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSettings.Name = "ToolStripButtonSettings"
        Me.ToolStripButtonSettings.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonSettings.Text = "Einstellungen"
        '
        'ToolStripButtonReload2
        '
        Me.ToolStripButtonReload2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonReload2.Image = My.Resources.Resources.Refresh
        Me.ToolStripButtonReload2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonReload2.Name = "ToolStripButtonReload2"
        Me.ToolStripButtonReload2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonReload2.Text = "Datenbank"
        Me.ToolStripButtonReload2.ToolTipText = "Datenbank neu laden"
        Me.ToolStripButtonReload2.Visible = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'clsLayouts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "clsLayouts"
        Me.Size = New System.Drawing.Size(391, 583)
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
End Class
