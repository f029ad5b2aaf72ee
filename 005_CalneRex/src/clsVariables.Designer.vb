<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsVariables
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsVariables))
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.ListViewVariables = New System.Windows.Forms.ListView()
        Me.Variable = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Wert = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Standard = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageListState = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LabelCount = New System.Windows.Forms.Label()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonDiff = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonSelect = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonUnselect = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonSync = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonReload = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonOpen = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.ListViewVariables)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Panel1)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(490, 483)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(490, 508)
        Me.ToolStripContainer1.TabIndex = 0
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip1)
        '
        'ListViewVariables
        '
        Me.ListViewVariables.AllowColumnReorder = True
        Me.ListViewVariables.CheckBoxes = True
        Me.ListViewVariables.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Variable, Me.Wert, Me.Standard})
        Me.ListViewVariables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewVariables.Location = New System.Drawing.Point(0, 0)
        Me.ListViewVariables.Name = "ListViewVariables"
        Me.ListViewVariables.ShowItemToolTips = True
        Me.ListViewVariables.Size = New System.Drawing.Size(490, 460)
        Me.ListViewVariables.SmallImageList = Me.ImageListState
        Me.ListViewVariables.TabIndex = 0
        Me.ListViewVariables.UseCompatibleStateImageBehavior = False
        Me.ListViewVariables.View = System.Windows.Forms.View.Details
        '
        'Variable
        '
        Me.Variable.Text = "Variable"
        Me.Variable.Width = 240
        '
        'Wert
        '
        Me.Wert.Text = "Wert"
        Me.Wert.Width = 100
        '
        'Standard
        '
        Me.Standard.Text = "Standard"
        Me.Standard.Width = 100
        '
        'ImageListState
        '
        Me.ImageListState.ImageStream = CType(resources.GetObject("ImageListState.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListState.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageListState.Images.SetKeyName(0, "Equal.bmp")
        Me.ImageListState.Images.SetKeyName(1, "Newer.bmp")
        Me.ImageListState.Images.SetKeyName(2, "Older.bmp")
        Me.ImageListState.Images.SetKeyName(3, "Warning.bmp")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LabelCount)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 460)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(490, 23)
        Me.Panel1.TabIndex = 1
        '
        'LabelCount
        '
        Me.LabelCount.AutoSize = True
        Me.LabelCount.Location = New System.Drawing.Point(3, 3)
        Me.LabelCount.Name = "LabelCount"
        Me.LabelCount.Size = New System.Drawing.Size(13, 13)
        Me.LabelCount.TabIndex = 0
        Me.LabelCount.Text = ".."
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonDiff, Me.ToolStripSeparator1, Me.ToolStripButtonSelect, Me.ToolStripSeparator2, Me.ToolStripButtonUnselect, Me.ToolStripSeparator3, Me.ToolStripButtonSync, Me.ToolStripSeparator4, Me.ToolStripButtonReload, Me.ToolStripSeparator5, Me.ToolStripButtonSave, Me.ToolStripSeparator6, Me.ToolStripButtonOpen})
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(487, 25)
        Me.ToolStrip1.TabIndex = 0
        '
        'ToolStripButtonDiff
        '
        Me.ToolStripButtonDiff.CheckOnClick = True
        Me.ToolStripButtonDiff.Image = My.Resources.Resources.Filter2
        Me.ToolStripButtonDiff.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDiff.Name = "ToolStripButtonDiff"
        Me.ToolStripButtonDiff.Size = New System.Drawing.Size(87, 22)
        Me.ToolStripButtonDiff.Text = "Differenzen"
        Me.ToolStripButtonDiff.ToolTipText = "Nur unterschiedliche anzeigen"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonSelect
        '
        Me.ToolStripButtonSelect.Image = My.Resources.Resources.Checkbox
        Me.ToolStripButtonSelect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSelect.Name = "ToolStripButtonSelect"
        Me.ToolStripButtonSelect.Size = New System.Drawing.Size(47, 22)
        Me.ToolStripButtonSelect.Text = "Alle"
        Me.ToolStripButtonSelect.ToolTipText = "Alle auswählen"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonUnselect
        '
        Me.ToolStripButtonUnselect.Image = My.Resources.Resources.CheckboxClear
        Me.ToolStripButtonUnselect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonUnselect.Name = "ToolStripButtonUnselect"
        Me.ToolStripButtonUnselect.Size = New System.Drawing.Size(56, 22)
        Me.ToolStripButtonUnselect.Text = "Keine"
        Me.ToolStripButtonUnselect.ToolTipText = "Keine auswählen"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonSync
        '
        Me.ToolStripButtonSync.Image = My.Resources.Resources.SychronizeList
        Me.ToolStripButtonSync.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSync.Name = "ToolStripButtonSync"
        Me.ToolStripButtonSync.Size = New System.Drawing.Size(96, 22)
        Me.ToolStripButtonSync.Text = "Übernehmen"
        Me.ToolStripButtonSync.ToolTipText = "Alle ausgewählten Variablen übernehmen und speichern"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonReload
        '
        Me.ToolStripButtonReload.Image = My.Resources.Resources.RefreshDocView
        Me.ToolStripButtonReload.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonReload.Name = "ToolStripButtonReload"
        Me.ToolStripButtonReload.Size = New System.Drawing.Size(81, 22)
        Me.ToolStripButtonReload.Text = "Neu laden"
        Me.ToolStripButtonReload.ToolTipText = "Variablen neu einlesen"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonSave
        '
        Me.ToolStripButtonSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSave.Image = My.Resources.Resources.Save
        Me.ToolStripButtonSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSave.Name = "ToolStripButtonSave"
        Me.ToolStripButtonSave.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonSave.Text = "Speichern"
        Me.ToolStripButtonSave.ToolTipText = "Aktuelle Einstellungen in Datei speichern"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonOpen
        '
        Me.ToolStripButtonOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonOpen.Image = My.Resources.Resources.OpenFolder
        Me.ToolStripButtonOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonOpen.Name = "ToolStripButtonOpen"
        Me.ToolStripButtonOpen.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonOpen.Text = "Öffnen"
        Me.ToolStripButtonOpen.ToolTipText = "Tabelle zum Vergleichen öffen"
        '
        'clsVariables
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Name = "clsVariables"
        Me.Size = New System.Drawing.Size(490, 508)
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonDiff As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonSelect As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonUnselect As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonSync As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonReload As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ListViewVariables As System.Windows.Forms.ListView
    Friend WithEvents Variable As System.Windows.Forms.ColumnHeader
    Friend WithEvents Wert As System.Windows.Forms.ColumnHeader
    Friend WithEvents Standard As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageListState As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LabelCount As System.Windows.Forms.Label

End Class
