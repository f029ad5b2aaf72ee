<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsGirth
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
        Me.StatusStripGirth = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabelObjects = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PanelInfo = New System.Windows.Forms.Panel()
        Me.LabelInfotext = New System.Windows.Forms.Label()
        Me.ButtonCloseNote = New System.Windows.Forms.Button()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeaderName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DataGridViewMethods = New System.Windows.Forms.DataGridView()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.CheckBoxDimensions = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLabel = New System.Windows.Forms.CheckBox()
        Me.ComboBoxFilterType = New System.Windows.Forms.ComboBox()
        Me.TextBoxFilter = New System.Windows.Forms.TextBox()
        Me.LabelType = New System.Windows.Forms.Label()
        Me.LabelFilter = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LabelSelectedMeth = New System.Windows.Forms.Label()
        Me.ButtonDraw = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonSelect = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonMethods = New System.Windows.Forms.ToolStripButton()
        Me.StatusStripGirth.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.PanelInfo.SuspendLayout()
        CType(Me.DataGridViewMethods, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStripGirth
        '
        Me.StatusStripGirth.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStripGirth.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabelObjects})
        Me.StatusStripGirth.Location = New System.Drawing.Point(0, 0)
        Me.StatusStripGirth.Name = "StatusStripGirth"
        Me.StatusStripGirth.Size = New System.Drawing.Size(371, 22)
        Me.StatusStripGirth.SizingGrip = False
        Me.StatusStripGirth.TabIndex = 0
        Me.StatusStripGirth.Text = "StatusStrip1"
        '
        'ToolStripStatusLabelObjects
        '
        Me.ToolStripStatusLabelObjects.Name = "ToolStripStatusLabelObjects"
        Me.ToolStripStatusLabelObjects.Size = New System.Drawing.Size(13, 17)
        Me.ToolStripStatusLabelObjects.Text = ".."
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.SplitContainer1)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Panel1)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(371, 406)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 22)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(371, 431)
        Me.ToolStripContainer1.TabIndex = 1
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip1)
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelInfo)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListView1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.DataGridViewMethods)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Size = New System.Drawing.Size(371, 372)
        Me.SplitContainer1.SplitterDistance = 192
        Me.SplitContainer1.TabIndex = 1
        '
        'PanelInfo
        '
        Me.PanelInfo.AutoScroll = True
        Me.PanelInfo.BackColor = System.Drawing.Color.Khaki
        Me.PanelInfo.Controls.Add(Me.LabelInfotext)
        Me.PanelInfo.Controls.Add(Me.ButtonCloseNote)
        Me.PanelInfo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PanelInfo.Location = New System.Drawing.Point(53, 60)
        Me.PanelInfo.Name = "PanelInfo"
        Me.PanelInfo.Size = New System.Drawing.Size(222, 126)
        Me.PanelInfo.TabIndex = 1
        '
        'LabelInfotext
        '
        Me.LabelInfotext.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.LabelInfotext.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelInfotext.Location = New System.Drawing.Point(13, 33)
        Me.LabelInfotext.Name = "LabelInfotext"
        Me.LabelInfotext.Size = New System.Drawing.Size(196, 82)
        Me.LabelInfotext.TabIndex = 1
        Me.LabelInfotext.Text = "Info"
        '
        'ButtonCloseNote
        '
        Me.ButtonCloseNote.BackColor = System.Drawing.Color.OrangeRed
        Me.ButtonCloseNote.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonCloseNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCloseNote.ForeColor = System.Drawing.Color.White
        Me.ButtonCloseNote.Location = New System.Drawing.Point(3, 3)
        Me.ButtonCloseNote.Name = "ButtonCloseNote"
        Me.ButtonCloseNote.Size = New System.Drawing.Size(21, 21)
        Me.ButtonCloseNote.TabIndex = 0
        Me.ButtonCloseNote.Text = "X"
        Me.ButtonCloseNote.UseVisualStyleBackColor = False
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderName, Me.ColumnHeaderValue})
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(0, 0)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(367, 188)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderName
        '
        Me.ColumnHeaderName.Text = "Bezeichnung"
        Me.ColumnHeaderName.Width = 140
        '
        'ColumnHeaderValue
        '
        Me.ColumnHeaderValue.Text = "Wert"
        Me.ColumnHeaderValue.Width = 180
        '
        'DataGridViewMethods
        '
        Me.DataGridViewMethods.AllowUserToAddRows = False
        Me.DataGridViewMethods.AllowUserToDeleteRows = False
        Me.DataGridViewMethods.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewMethods.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewMethods.Location = New System.Drawing.Point(0, 58)
        Me.DataGridViewMethods.MultiSelect = False
        Me.DataGridViewMethods.Name = "DataGridViewMethods"
        Me.DataGridViewMethods.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewMethods.Size = New System.Drawing.Size(367, 114)
        Me.DataGridViewMethods.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.CheckBoxDimensions)
        Me.Panel2.Controls.Add(Me.CheckBoxLabel)
        Me.Panel2.Controls.Add(Me.ComboBoxFilterType)
        Me.Panel2.Controls.Add(Me.TextBoxFilter)
        Me.Panel2.Controls.Add(Me.LabelType)
        Me.Panel2.Controls.Add(Me.LabelFilter)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(367, 58)
        Me.Panel2.TabIndex = 0
        '
        'CheckBoxDimensions
        '
        Me.CheckBoxDimensions.AutoSize = True
        Me.CheckBoxDimensions.Checked = True
        Me.CheckBoxDimensions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxDimensions.Location = New System.Drawing.Point(162, 7)
        Me.CheckBoxDimensions.Name = "CheckBoxDimensions"
        Me.CheckBoxDimensions.Size = New System.Drawing.Size(75, 17)
        Me.CheckBoxDimensions.TabIndex = 4
        Me.CheckBoxDimensions.Text = "Bemassen"
        Me.CheckBoxDimensions.UseVisualStyleBackColor = True
        '
        'CheckBoxLabel
        '
        Me.CheckBoxLabel.AutoSize = True
        Me.CheckBoxLabel.Checked = True
        Me.CheckBoxLabel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxLabel.Location = New System.Drawing.Point(9, 7)
        Me.CheckBoxLabel.Name = "CheckBoxLabel"
        Me.CheckBoxLabel.Size = New System.Drawing.Size(112, 17)
        Me.CheckBoxLabel.TabIndex = 3
        Me.CheckBoxLabel.Text = "Objekt beschriften"
        Me.CheckBoxLabel.UseVisualStyleBackColor = True
        '
        'ComboBoxFilterType
        '
        Me.ComboBoxFilterType.FormattingEnabled = True
        Me.ComboBoxFilterType.Location = New System.Drawing.Point(212, 32)
        Me.ComboBoxFilterType.Name = "ComboBoxFilterType"
        Me.ComboBoxFilterType.Size = New System.Drawing.Size(87, 21)
        Me.ComboBoxFilterType.TabIndex = 2
        '
        'TextBoxFilter
        '
        Me.TextBoxFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBoxFilter.Location = New System.Drawing.Point(85, 32)
        Me.TextBoxFilter.Name = "TextBoxFilter"
        Me.TextBoxFilter.Size = New System.Drawing.Size(73, 20)
        Me.TextBoxFilter.TabIndex = 1
        '
        'LabelType
        '
        Me.LabelType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelType.AutoSize = True
        Me.LabelType.Location = New System.Drawing.Point(173, 35)
        Me.LabelType.Name = "LabelType"
        Me.LabelType.Size = New System.Drawing.Size(25, 13)
        Me.LabelType.TabIndex = 0
        Me.LabelType.Text = "Typ"
        '
        'LabelFilter
        '
        Me.LabelFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelFilter.AutoSize = True
        Me.LabelFilter.Location = New System.Drawing.Point(6, 35)
        Me.LabelFilter.Name = "LabelFilter"
        Me.LabelFilter.Size = New System.Drawing.Size(58, 13)
        Me.LabelFilter.TabIndex = 0
        Me.LabelFilter.Text = "Filter Layer"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LabelSelectedMeth)
        Me.Panel1.Controls.Add(Me.ButtonDraw)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 372)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(371, 34)
        Me.Panel1.TabIndex = 0
        '
        'LabelSelectedMeth
        '
        Me.LabelSelectedMeth.AutoSize = True
        Me.LabelSelectedMeth.Location = New System.Drawing.Point(4, 5)
        Me.LabelSelectedMeth.Name = "LabelSelectedMeth"
        Me.LabelSelectedMeth.Size = New System.Drawing.Size(13, 13)
        Me.LabelSelectedMeth.TabIndex = 1
        Me.LabelSelectedMeth.Text = ".."
        '
        'ButtonDraw
        '
        Me.ButtonDraw.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonDraw.Location = New System.Drawing.Point(290, 6)
        Me.ButtonDraw.Name = "ButtonDraw"
        Me.ButtonDraw.Size = New System.Drawing.Size(75, 23)
        Me.ButtonDraw.TabIndex = 0
        Me.ButtonDraw.Text = "Zeichnen"
        Me.ButtonDraw.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonSelect, Me.ToolStripSeparator2, Me.ToolStripButtonMethods})
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(144, 25)
        Me.ToolStrip1.TabIndex = 0
        '
        'ToolStripButtonSelect
        '
        Me.ToolStripButtonSelect.Image = My.Resources.Resources.PointSelect
        Me.ToolStripButtonSelect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSelect.Name = "ToolStripButtonSelect"
        Me.ToolStripButtonSelect.Size = New System.Drawing.Size(103, 22)
        Me.ToolStripButtonSelect.Text = "Objekt wählen"
        Me.ToolStripButtonSelect.ToolTipText = "Wähle Blechprofil-Ansicht oder Schnitt"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonMethods
        '
        Me.ToolStripButtonMethods.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMethods.Image = My.Resources.Resources.Table
        Me.ToolStripButtonMethods.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMethods.Name = "ToolStripButtonMethods"
        Me.ToolStripButtonMethods.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonMethods.Text = "Methoden bearbeiten"
        '
        'clsGirth
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Controls.Add(Me.StatusStripGirth)
        Me.Name = "clsGirth"
        Me.Size = New System.Drawing.Size(371, 453)
        Me.StatusStripGirth.ResumeLayout(False)
        Me.StatusStripGirth.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.PanelInfo.ResumeLayout(False)
        CType(Me.DataGridViewMethods, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStripGirth As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabelObjects As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonDraw As System.Windows.Forms.Button
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonSelect As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonMethods As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents LabelSelectedMeth As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents DataGridViewMethods As System.Windows.Forms.DataGridView
    Friend WithEvents LabelFilter As System.Windows.Forms.Label
    Friend WithEvents TextBoxFilter As System.Windows.Forms.TextBox
    Friend WithEvents PanelInfo As System.Windows.Forms.Panel
    Friend WithEvents ButtonCloseNote As System.Windows.Forms.Button
    Friend WithEvents LabelInfotext As System.Windows.Forms.Label
    Friend WithEvents CheckBoxLabel As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxFilterType As System.Windows.Forms.ComboBox
    Friend WithEvents LabelType As System.Windows.Forms.Label
    Friend WithEvents CheckBoxDimensions As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

End Class
