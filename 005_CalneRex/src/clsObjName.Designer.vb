<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsObjName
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
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonSelect = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonPos = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonLeader = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonText = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonPosNr = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonReload = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabelFile = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GroupBoxLeader = New System.Windows.Forms.GroupBox()
        Me.RadioButtonDescrLong = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDescr = New System.Windows.Forms.RadioButton()
        Me.ListViewData = New System.Windows.Forms.ListView()
        Me.ColumnHeaderProperty = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBoxLeader.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonSelect, Me.ToolStripSeparator1, Me.ToolStripButtonPos, Me.ToolStripButtonLeader, Me.ToolStripButtonText, Me.ToolStripButtonPosNr, Me.ToolStripSeparator2, Me.ToolStripButtonReload})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(360, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButtonSelect
        '
        Me.ToolStripButtonSelect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSelect.Image = Global.CalneRex.My.Resources.Resources.searchobj16c
        Me.ToolStripButtonSelect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSelect.Name = "ToolStripButtonSelect"
        Me.ToolStripButtonSelect.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonSelect.Text = "Objekte wählen"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonPos
        '
        Me.ToolStripButtonPos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonPos.Enabled = False
        Me.ToolStripButtonPos.Image = Global.CalneRex.My.Resources.Resources.Icon_Pos16
        Me.ToolStripButtonPos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPos.Name = "ToolStripButtonPos"
        Me.ToolStripButtonPos.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonPos.Text = "Positionsbeschriftung"
        '
        'ToolStripButtonLeader
        '
        Me.ToolStripButtonLeader.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLeader.Image = Global.CalneRex.My.Resources.Resources.NewNote
        Me.ToolStripButtonLeader.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonLeader.Name = "ToolStripButtonLeader"
        Me.ToolStripButtonLeader.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLeader.Text = "Beschriftung mit Führungslinie"
        '
        'ToolStripButtonText
        '
        Me.ToolStripButtonText.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonText.Image = Global.CalneRex.My.Resources.Resources.EditTable
        Me.ToolStripButtonText.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonText.Name = "ToolStripButtonText"
        Me.ToolStripButtonText.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonText.Text = "Text"
        '
        'ToolStripButtonPosNr
        '
        Me.ToolStripButtonPosNr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonPosNr.Image = Global.CalneRex.My.Resources.Resources.ICON_POS
        Me.ToolStripButtonPosNr.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPosNr.Name = "ToolStripButtonPosNr"
        Me.ToolStripButtonPosNr.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonPosNr.Text = "Positionsnummer"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonReload
        '
        Me.ToolStripButtonReload.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonReload.Image = Global.CalneRex.My.Resources.Resources.Refresh
        Me.ToolStripButtonReload.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonReload.Name = "ToolStripButtonReload"
        Me.ToolStripButtonReload.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonReload.Text = "Positionsdatei neu laden"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabelFile})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 378)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(360, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabelFile
        '
        Me.ToolStripStatusLabelFile.Name = "ToolStripStatusLabelFile"
        Me.ToolStripStatusLabelFile.Size = New System.Drawing.Size(16, 17)
        Me.ToolStripStatusLabelFile.Text = "..."
        '
        'GroupBoxLeader
        '
        Me.GroupBoxLeader.Controls.Add(Me.RadioButtonDescrLong)
        Me.GroupBoxLeader.Controls.Add(Me.RadioButtonDescr)
        Me.GroupBoxLeader.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBoxLeader.Location = New System.Drawing.Point(0, 328)
        Me.GroupBoxLeader.Name = "GroupBoxLeader"
        Me.GroupBoxLeader.Size = New System.Drawing.Size(360, 50)
        Me.GroupBoxLeader.TabIndex = 2
        Me.GroupBoxLeader.TabStop = False
        Me.GroupBoxLeader.Text = "Beschriftungstext"
        '
        'RadioButtonDescrLong
        '
        Me.RadioButtonDescrLong.AutoSize = True
        Me.RadioButtonDescrLong.Location = New System.Drawing.Point(140, 21)
        Me.RadioButtonDescrLong.Name = "RadioButtonDescrLong"
        Me.RadioButtonDescrLong.Size = New System.Drawing.Size(106, 17)
        Me.RadioButtonDescrLong.TabIndex = 1
        Me.RadioButtonDescrLong.Text = "Langbezeichnung"
        Me.RadioButtonDescrLong.UseVisualStyleBackColor = True
        '
        'RadioButtonDescr
        '
        Me.RadioButtonDescr.AutoSize = True
        Me.RadioButtonDescr.Checked = True
        Me.RadioButtonDescr.Location = New System.Drawing.Point(12, 21)
        Me.RadioButtonDescr.Name = "RadioButtonDescr"
        Me.RadioButtonDescr.Size = New System.Drawing.Size(87, 17)
        Me.RadioButtonDescr.TabIndex = 0
        Me.RadioButtonDescr.TabStop = True
        Me.RadioButtonDescr.Text = "Bezeichnung"
        Me.RadioButtonDescr.UseVisualStyleBackColor = True
        '
        'ListViewData
        '
        Me.ListViewData.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderProperty, Me.ColumnHeaderValue})
        Me.ListViewData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewData.FullRowSelect = True
        Me.ListViewData.GridLines = True
        Me.ListViewData.HideSelection = False
        Me.ListViewData.Location = New System.Drawing.Point(0, 25)
        Me.ListViewData.MultiSelect = False
        Me.ListViewData.Name = "ListViewData"
        Me.ListViewData.Size = New System.Drawing.Size(360, 303)
        Me.ListViewData.TabIndex = 1
        Me.ListViewData.UseCompatibleStateImageBehavior = False
        Me.ListViewData.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderProperty
        '
        Me.ColumnHeaderProperty.Text = "Eigenschaft"
        Me.ColumnHeaderProperty.Width = 130
        '
        'ColumnHeaderValue
        '
        Me.ColumnHeaderValue.Text = "Wert"
        Me.ColumnHeaderValue.Width = 200
        '
        'clsObjName
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ListViewData)
        Me.Controls.Add(Me.GroupBoxLeader)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "clsObjName"
        Me.Size = New System.Drawing.Size(360, 400)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBoxLeader.ResumeLayout(False)
        Me.GroupBoxLeader.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonSelect As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonPos As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLeader As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonText As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonPosNr As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonReload As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabelFile As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents GroupBoxLeader As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonDescrLong As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDescr As System.Windows.Forms.RadioButton
    Friend WithEvents ListViewData As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderProperty As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderValue As System.Windows.Forms.ColumnHeader

End Class
