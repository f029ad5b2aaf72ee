<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlMainOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlMainOptions))
        Me.TabControlLaOptions = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ToolStripContainerHeaders = New System.Windows.Forms.ToolStripContainer()
        Me.ListViewHeaders = New System.Windows.Forms.ListView()
        Me.ColumnHeaderName = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderFile = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderRemark = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripHeaders = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonAddHeader = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDeleteHeader = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonHeaderProperties = New System.Windows.Forms.ToolStripButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ToolStripContainerPages = New System.Windows.Forms.ToolStripContainer()
        Me.ListViewFormats = New System.Windows.Forms.ListView()
        Me.ColumnHeaderPageName = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderPageform = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderShort = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderBorder = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ToolStripFormats = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonAddFormat = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDeleteFormat = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonChangeFormat = New System.Windows.Forms.ToolStripButton()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBoxSettings = New System.Windows.Forms.GroupBox()
        Me.ComboBoxCAD = New System.Windows.Forms.ComboBox()
        Me.TextBoxTimeout = New System.Windows.Forms.TextBox()
        Me.LabelCAD = New System.Windows.Forms.Label()
        Me.LabelTimeout = New System.Windows.Forms.Label()
        Me.GroupBoxDiv = New System.Windows.Forms.GroupBox()
        Me.CheckBoxIndex1 = New System.Windows.Forms.CheckBox()
        Me.TextBoxInitials = New System.Windows.Forms.TextBox()
        Me.LabelShortname = New System.Windows.Forms.Label()
        Me.TabControlLaOptions.SuspendLayout
        Me.TabPage1.SuspendLayout
        Me.ToolStripContainerHeaders.ContentPanel.SuspendLayout
        Me.ToolStripContainerHeaders.TopToolStripPanel.SuspendLayout
        Me.ToolStripContainerHeaders.SuspendLayout
        Me.ToolStripHeaders.SuspendLayout
        Me.TabPage2.SuspendLayout
        Me.ToolStripContainerPages.ContentPanel.SuspendLayout
        Me.ToolStripContainerPages.TopToolStripPanel.SuspendLayout
        Me.ToolStripContainerPages.SuspendLayout
        Me.ToolStripFormats.SuspendLayout
        Me.TabPage3.SuspendLayout
        Me.GroupBoxSettings.SuspendLayout
        Me.GroupBoxDiv.SuspendLayout
        Me.SuspendLayout
        '
        'TabControlLaOptions
        '
        Me.TabControlLaOptions.Controls.Add(Me.TabPage1)
        Me.TabControlLaOptions.Controls.Add(Me.TabPage2)
        Me.TabControlLaOptions.Controls.Add(Me.TabPage3)
        Me.TabControlLaOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlLaOptions.Location = New System.Drawing.Point(0, 0)
        Me.TabControlLaOptions.Name = "TabControlLaOptions"
        Me.TabControlLaOptions.SelectedIndex = 0
        Me.TabControlLaOptions.Size = New System.Drawing.Size(439, 256)
        Me.TabControlLaOptions.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ToolStripContainerHeaders)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(431, 230)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Headers"
        Me.TabPage1.UseVisualStyleBackColor = true
        '
        'ToolStripContainerHeaders
        '
        '
        'ToolStripContainerHeaders.ContentPanel
        '
        Me.ToolStripContainerHeaders.ContentPanel.Controls.Add(Me.ListViewHeaders)
        Me.ToolStripContainerHeaders.ContentPanel.Size = New System.Drawing.Size(425, 199)
        Me.ToolStripContainerHeaders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainerHeaders.Location = New System.Drawing.Point(3, 3)
        Me.ToolStripContainerHeaders.Name = "ToolStripContainerHeaders"
        Me.ToolStripContainerHeaders.Size = New System.Drawing.Size(425, 224)
        Me.ToolStripContainerHeaders.TabIndex = 0
        Me.ToolStripContainerHeaders.Text = "ToolStripContainer1"
        '
        'ToolStripContainerHeaders.TopToolStripPanel
        '
        Me.ToolStripContainerHeaders.TopToolStripPanel.Controls.Add(Me.ToolStripHeaders)
        '
        'ListViewHeaders
        '
        Me.ListViewHeaders.CheckBoxes = true
        Me.ListViewHeaders.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderName, Me.ColumnHeaderFile, Me.ColumnHeaderRemark})
        Me.ListViewHeaders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewHeaders.FullRowSelect = true
        Me.ListViewHeaders.GridLines = true
        Me.ListViewHeaders.Location = New System.Drawing.Point(0, 0)
        Me.ListViewHeaders.Name = "ListViewHeaders"
        Me.ListViewHeaders.Size = New System.Drawing.Size(425, 199)
        Me.ListViewHeaders.SmallImageList = Me.ImageList1
        Me.ListViewHeaders.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListViewHeaders.TabIndex = 0
        Me.ListViewHeaders.UseCompatibleStateImageBehavior = false
        Me.ListViewHeaders.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderName
        '
        Me.ColumnHeaderName.Text = "Name"
        Me.ColumnHeaderName.Width = 150
        '
        'ColumnHeaderFile
        '
        Me.ColumnHeaderFile.Text = "Filepath"
        Me.ColumnHeaderFile.Width = 150
        '
        'ColumnHeaderRemark
        '
        Me.ColumnHeaderRemark.Text = "Remarks"
        Me.ColumnHeaderRemark.Width = 150
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageList1.Images.SetKeyName(0, "Webcontrol_Propgrideditorpart.bmp")
        Me.ImageList1.Images.SetKeyName(1, "Control_PrintDocument.bmp")
        '
        'ToolStripHeaders
        '
        Me.ToolStripHeaders.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripHeaders.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonAddHeader, Me.ToolStripButtonDeleteHeader, Me.ToolStripSeparator1, Me.ToolStripButtonHeaderProperties})
        Me.ToolStripHeaders.Location = New System.Drawing.Point(3, 0)
        Me.ToolStripHeaders.Name = "ToolStripHeaders"
        Me.ToolStripHeaders.Size = New System.Drawing.Size(87, 25)
        Me.ToolStripHeaders.TabIndex = 0
        '
        'ToolStripButtonAddHeader
        '
        Me.ToolStripButtonAddHeader.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonAddHeader.Image = My.Resources.Resources.BtnPlus14
        Me.ToolStripButtonAddHeader.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonAddHeader.Name = "ToolStripButtonAddHeader"
        Me.ToolStripButtonAddHeader.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonAddHeader.Text = "Add header config"
        '
        'ToolStripButtonDeleteHeader
        '
        Me.ToolStripButtonDeleteHeader.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDeleteHeader.Image = My.Resources.Resources.btndelete2
        Me.ToolStripButtonDeleteHeader.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDeleteHeader.Name = "ToolStripButtonDeleteHeader"
        Me.ToolStripButtonDeleteHeader.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonDeleteHeader.Text = "Delete header config"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonHeaderProperties
        '
        Me.ToolStripButtonHeaderProperties.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonHeaderProperties.Image = My.Resources.Resources.Properties
        Me.ToolStripButtonHeaderProperties.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonHeaderProperties.Name = "ToolStripButtonHeaderProperties"
        Me.ToolStripButtonHeaderProperties.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonHeaderProperties.Text = "Edit header"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ToolStripContainerPages)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(431, 230)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Formats"
        Me.TabPage2.UseVisualStyleBackColor = true
        '
        'ToolStripContainerPages
        '
        '
        'ToolStripContainerPages.ContentPanel
        '
        Me.ToolStripContainerPages.ContentPanel.Controls.Add(Me.ListViewFormats)
        Me.ToolStripContainerPages.ContentPanel.Size = New System.Drawing.Size(425, 199)
        Me.ToolStripContainerPages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainerPages.Location = New System.Drawing.Point(3, 3)
        Me.ToolStripContainerPages.Name = "ToolStripContainerPages"
        Me.ToolStripContainerPages.Size = New System.Drawing.Size(425, 224)
        Me.ToolStripContainerPages.TabIndex = 1
        Me.ToolStripContainerPages.Text = "ToolStripContainer1"
        '
        'ToolStripContainerPages.TopToolStripPanel
        '
        Me.ToolStripContainerPages.TopToolStripPanel.Controls.Add(Me.ToolStripFormats)
        '
        'ListViewFormats
        '
        Me.ListViewFormats.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderPageName, Me.ColumnHeaderPageform, Me.ColumnHeaderShort, Me.ColumnHeaderBorder})
        Me.ListViewFormats.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewFormats.FullRowSelect = true
        Me.ListViewFormats.GridLines = true
        Me.ListViewFormats.Location = New System.Drawing.Point(0, 0)
        Me.ListViewFormats.Name = "ListViewFormats"
        Me.ListViewFormats.Size = New System.Drawing.Size(425, 199)
        Me.ListViewFormats.SmallImageList = Me.ImageList1
        Me.ListViewFormats.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListViewFormats.TabIndex = 0
        Me.ListViewFormats.UseCompatibleStateImageBehavior = false
        Me.ListViewFormats.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderPageName
        '
        Me.ColumnHeaderPageName.Text = "Name"
        Me.ColumnHeaderPageName.Width = 130
        '
        'ColumnHeaderPageform
        '
        Me.ColumnHeaderPageform.Text = "Page format"
        Me.ColumnHeaderPageform.Width = 130
        '
        'ColumnHeaderShort
        '
        Me.ColumnHeaderShort.Text = "Short"
        '
        'ColumnHeaderBorder
        '
        Me.ColumnHeaderBorder.Text = "Borderfile"
        Me.ColumnHeaderBorder.Width = 150
        '
        'ToolStripFormats
        '
        Me.ToolStripFormats.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripFormats.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonAddFormat, Me.ToolStripButtonDeleteFormat, Me.ToolStripSeparator2, Me.ToolStripButtonChangeFormat})
        Me.ToolStripFormats.Location = New System.Drawing.Point(3, 0)
        Me.ToolStripFormats.Name = "ToolStripFormats"
        Me.ToolStripFormats.Size = New System.Drawing.Size(87, 25)
        Me.ToolStripFormats.TabIndex = 0
        '
        'ToolStripButtonAddFormat
        '
        Me.ToolStripButtonAddFormat.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonAddFormat.Image = My.Resources.Resources.BtnPlus14
        Me.ToolStripButtonAddFormat.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonAddFormat.Name = "ToolStripButtonAddFormat"
        Me.ToolStripButtonAddFormat.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonAddFormat.Text = "Add Plotconfiguration"
        '
        'ToolStripButtonDeleteFormat
        '
        Me.ToolStripButtonDeleteFormat.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDeleteFormat.Image = My.Resources.Resources.btndelete2
        Me.ToolStripButtonDeleteFormat.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDeleteFormat.Name = "ToolStripButtonDeleteFormat"
        Me.ToolStripButtonDeleteFormat.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonDeleteFormat.Text = "Delete Plotconfiguration"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonChangeFormat
        '
        Me.ToolStripButtonChangeFormat.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonChangeFormat.Image = My.Resources.Resources.Properties
        Me.ToolStripButtonChangeFormat.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonChangeFormat.Name = "ToolStripButtonChangeFormat"
        Me.ToolStripButtonChangeFormat.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonChangeFormat.Text = "Edit Plotconfiguration"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBoxSettings)
        Me.TabPage3.Controls.Add(Me.GroupBoxDiv)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(431, 230)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "User settings"
        Me.TabPage3.UseVisualStyleBackColor = true
        '
        'GroupBoxSettings
        '
        Me.GroupBoxSettings.Controls.Add(Me.ComboBoxCAD)
        Me.GroupBoxSettings.Controls.Add(Me.TextBoxTimeout)
        Me.GroupBoxSettings.Controls.Add(Me.LabelCAD)
        Me.GroupBoxSettings.Controls.Add(Me.LabelTimeout)
        Me.GroupBoxSettings.Location = New System.Drawing.Point(6, 79)
        Me.GroupBoxSettings.Name = "GroupBoxSettings"
        Me.GroupBoxSettings.Size = New System.Drawing.Size(292, 80)
        Me.GroupBoxSettings.TabIndex = 0
        Me.GroupBoxSettings.TabStop = false
        Me.GroupBoxSettings.Text = "Settings"
        Me.GroupBoxSettings.Visible = false
        '
        'ComboBoxCAD
        '
        Me.ComboBoxCAD.FormattingEnabled = true
        Me.ComboBoxCAD.Location = New System.Drawing.Point(164, 39)
        Me.ComboBoxCAD.Name = "ComboBoxCAD"
        Me.ComboBoxCAD.Size = New System.Drawing.Size(112, 21)
        Me.ComboBoxCAD.TabIndex = 2
        '
        'TextBoxTimeout
        '
        Me.TextBoxTimeout.Location = New System.Drawing.Point(164, 13)
        Me.TextBoxTimeout.Name = "TextBoxTimeout"
        Me.TextBoxTimeout.Size = New System.Drawing.Size(112, 20)
        Me.TextBoxTimeout.TabIndex = 1
        '
        'LabelCAD
        '
        Me.LabelCAD.AutoSize = true
        Me.LabelCAD.Location = New System.Drawing.Point(6, 42)
        Me.LabelCAD.Name = "LabelCAD"
        Me.LabelCAD.Size = New System.Drawing.Size(75, 13)
        Me.LabelCAD.TabIndex = 0
        Me.LabelCAD.Text = "Preferred CAD"
        '
        'LabelTimeout
        '
        Me.LabelTimeout.AutoSize = true
        Me.LabelTimeout.Location = New System.Drawing.Point(6, 16)
        Me.LabelTimeout.Name = "LabelTimeout"
        Me.LabelTimeout.Size = New System.Drawing.Size(117, 13)
        Me.LabelTimeout.TabIndex = 0
        Me.LabelTimeout.Text = "Timeout AutoCAD-Start"
        '
        'GroupBoxDiv
        '
        Me.GroupBoxDiv.Controls.Add(Me.CheckBoxIndex1)
        Me.GroupBoxDiv.Controls.Add(Me.TextBoxInitials)
        Me.GroupBoxDiv.Controls.Add(Me.LabelShortname)
        Me.GroupBoxDiv.Location = New System.Drawing.Point(6, 6)
        Me.GroupBoxDiv.Name = "GroupBoxDiv"
        Me.GroupBoxDiv.Size = New System.Drawing.Size(292, 67)
        Me.GroupBoxDiv.TabIndex = 0
        Me.GroupBoxDiv.TabStop = false
        Me.GroupBoxDiv.Text = "Header"
        '
        'CheckBoxIndex1
        '
        Me.CheckBoxIndex1.AutoSize = true
        Me.CheckBoxIndex1.Location = New System.Drawing.Point(9, 43)
        Me.CheckBoxIndex1.Name = "CheckBoxIndex1"
        Me.CheckBoxIndex1.Size = New System.Drawing.Size(207, 17)
        Me.CheckBoxIndex1.TabIndex = 3
        Me.CheckBoxIndex1.Text = "Ignore existant value of Index-Attribute"
        Me.CheckBoxIndex1.UseVisualStyleBackColor = true
        '
        'TextBoxInitials
        '
        Me.TextBoxInitials.Location = New System.Drawing.Point(164, 13)
        Me.TextBoxInitials.Name = "TextBoxInitials"
        Me.TextBoxInitials.Size = New System.Drawing.Size(112, 20)
        Me.TextBoxInitials.TabIndex = 1
        '
        'LabelShortname
        '
        Me.LabelShortname.AutoSize = true
        Me.LabelShortname.Location = New System.Drawing.Point(6, 16)
        Me.LabelShortname.Name = "LabelShortname"
        Me.LabelShortname.Size = New System.Drawing.Size(88, 13)
        Me.LabelShortname.TabIndex = 0
        Me.LabelShortname.Text = "Initials in headers"
        '
        'ctrlMainOptions
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.TabControlLaOptions)
        Me.Name = "ctrlMainOptions"
        Me.Size = New System.Drawing.Size(439, 256)
        Me.TabControlLaOptions.ResumeLayout(false)
        Me.TabPage1.ResumeLayout(false)
        Me.ToolStripContainerHeaders.ContentPanel.ResumeLayout(false)
        Me.ToolStripContainerHeaders.TopToolStripPanel.ResumeLayout(false)
        Me.ToolStripContainerHeaders.TopToolStripPanel.PerformLayout
        Me.ToolStripContainerHeaders.ResumeLayout(false)
        Me.ToolStripContainerHeaders.PerformLayout
        Me.ToolStripHeaders.ResumeLayout(false)
        Me.ToolStripHeaders.PerformLayout
        Me.TabPage2.ResumeLayout(false)
        Me.ToolStripContainerPages.ContentPanel.ResumeLayout(false)
        Me.ToolStripContainerPages.TopToolStripPanel.ResumeLayout(false)
        Me.ToolStripContainerPages.TopToolStripPanel.PerformLayout
        Me.ToolStripContainerPages.ResumeLayout(false)
        Me.ToolStripContainerPages.PerformLayout
        Me.ToolStripFormats.ResumeLayout(false)
        Me.ToolStripFormats.PerformLayout
        Me.TabPage3.ResumeLayout(false)
        Me.GroupBoxSettings.ResumeLayout(false)
        Me.GroupBoxSettings.PerformLayout
        Me.GroupBoxDiv.ResumeLayout(false)
        Me.GroupBoxDiv.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents TabControlLaOptions As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ToolStripContainerHeaders As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ToolStripHeaders As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonAddHeader As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDeleteHeader As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonHeaderProperties As System.Windows.Forms.ToolStripButton
    Friend WithEvents ListViewHeaders As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderRemark As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStripContainerPages As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ListViewFormats As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderPageName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderPageform As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderBorder As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStripFormats As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonAddFormat As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDeleteFormat As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonChangeFormat As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeaderShort As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBoxDiv As System.Windows.Forms.GroupBox
    Friend WithEvents LabelShortname As System.Windows.Forms.Label
    Friend WithEvents TextBoxInitials As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxSettings As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxTimeout As System.Windows.Forms.TextBox
    Friend WithEvents LabelTimeout As System.Windows.Forms.Label
    Friend WithEvents ComboBoxCAD As System.Windows.Forms.ComboBox
    Friend WithEvents LabelCAD As System.Windows.Forms.Label
    Friend WithEvents CheckBoxIndex1 As System.Windows.Forms.CheckBox

End Class
