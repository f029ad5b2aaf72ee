<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlAddNote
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlAddNote))
        Me.LabelNo = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ComboBoxNoteType = New System.Windows.Forms.ComboBox()
        Me.LabelType = New System.Windows.Forms.Label()
        Me.TextBoxType = New System.Windows.Forms.TextBox()
        Me.LabelDate = New System.Windows.Forms.Label()
        Me.TextBoxDateUser = New System.Windows.Forms.TextBox()
        Me.LabelChangeDate = New System.Windows.Forms.Label()
        Me.TextBoxChangeUser = New System.Windows.Forms.TextBox()
        Me.LabelDeadline = New System.Windows.Forms.Label()
        Me.LabelIndex = New System.Windows.Forms.Label()
        Me.TextBoxIndex = New System.Windows.Forms.TextBox()
        Me.LabelContact = New System.Windows.Forms.Label()
        Me.ComboBoxContactAdr = New System.Windows.Forms.ComboBox()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonBold = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonItalic = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonLeft = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonCenter = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRight = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonFont = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.LabelStartTime = New System.Windows.Forms.Label()
        Me.LabelEndTime = New System.Windows.Forms.Label()
        Me.TextBoxStartTime = New System.Windows.Forms.TextBox()
        Me.TextBoxEndTime = New System.Windows.Forms.TextBox()
        Me.LabelTotalTime = New System.Windows.Forms.Label()
        Me.TextBoxTotalTime = New System.Windows.Forms.TextBox()
        Me.LabelTitle = New System.Windows.Forms.Label()
        Me.TextBoxTitle = New System.Windows.Forms.TextBox()
        Me.DateTimePickerDate = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePickerChange = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePickerDeadline = New System.Windows.Forms.DateTimePicker()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelNo
        '
        Me.LabelNo.AutoSize = True
        Me.LabelNo.Location = New System.Drawing.Point(3, 6)
        Me.LabelNo.Name = "LabelNo"
        Me.LabelNo.Size = New System.Drawing.Size(50, 13)
        Me.LabelNo.TabIndex = 0
        Me.LabelNo.Text = "Note No."
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(78, 3)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(110, 20)
        Me.TextBox1.TabIndex = 1
        '
        'ComboBoxNoteType
        '
        Me.ComboBoxNoteType.FormattingEnabled = True
        Me.ComboBoxNoteType.Location = New System.Drawing.Point(78, 30)
        Me.ComboBoxNoteType.Name = "ComboBoxNoteType"
        Me.ComboBoxNoteType.Size = New System.Drawing.Size(110, 21)
        Me.ComboBoxNoteType.TabIndex = 3
        '
        'LabelType
        '
        Me.LabelType.AutoSize = True
        Me.LabelType.Location = New System.Drawing.Point(3, 33)
        Me.LabelType.Name = "LabelType"
        Me.LabelType.Size = New System.Drawing.Size(57, 13)
        Me.LabelType.TabIndex = 0
        Me.LabelType.Text = "Note Type"
        '
        'TextBoxType
        '
        Me.TextBoxType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxType.Location = New System.Drawing.Point(197, 31)
        Me.TextBoxType.Name = "TextBoxType"
        Me.TextBoxType.ReadOnly = True
        Me.TextBoxType.Size = New System.Drawing.Size(119, 20)
        Me.TextBoxType.TabIndex = 4
        '
        'LabelDate
        '
        Me.LabelDate.AutoSize = True
        Me.LabelDate.Location = New System.Drawing.Point(3, 61)
        Me.LabelDate.Name = "LabelDate"
        Me.LabelDate.Size = New System.Drawing.Size(30, 13)
        Me.LabelDate.TabIndex = 0
        Me.LabelDate.Text = "Date"
        '
        'TextBoxDateUser
        '
        Me.TextBoxDateUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxDateUser.Location = New System.Drawing.Point(197, 58)
        Me.TextBoxDateUser.Name = "TextBoxDateUser"
        Me.TextBoxDateUser.ReadOnly = True
        Me.TextBoxDateUser.Size = New System.Drawing.Size(119, 20)
        Me.TextBoxDateUser.TabIndex = 7
        '
        'LabelChangeDate
        '
        Me.LabelChangeDate.AutoSize = True
        Me.LabelChangeDate.Location = New System.Drawing.Point(3, 87)
        Me.LabelChangeDate.Name = "LabelChangeDate"
        Me.LabelChangeDate.Size = New System.Drawing.Size(70, 13)
        Me.LabelChangeDate.TabIndex = 0
        Me.LabelChangeDate.Text = "Change Date"
        '
        'TextBoxChangeUser
        '
        Me.TextBoxChangeUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxChangeUser.Location = New System.Drawing.Point(197, 84)
        Me.TextBoxChangeUser.Name = "TextBoxChangeUser"
        Me.TextBoxChangeUser.ReadOnly = True
        Me.TextBoxChangeUser.Size = New System.Drawing.Size(119, 20)
        Me.TextBoxChangeUser.TabIndex = 10
        '
        'LabelDeadline
        '
        Me.LabelDeadline.AutoSize = True
        Me.LabelDeadline.Location = New System.Drawing.Point(3, 113)
        Me.LabelDeadline.Name = "LabelDeadline"
        Me.LabelDeadline.Size = New System.Drawing.Size(49, 13)
        Me.LabelDeadline.TabIndex = 0
        Me.LabelDeadline.Text = "Deadline"
        '
        'LabelIndex
        '
        Me.LabelIndex.AutoSize = True
        Me.LabelIndex.Location = New System.Drawing.Point(194, 6)
        Me.LabelIndex.Name = "LabelIndex"
        Me.LabelIndex.Size = New System.Drawing.Size(33, 13)
        Me.LabelIndex.TabIndex = 0
        Me.LabelIndex.Text = "Index"
        '
        'TextBoxIndex
        '
        Me.TextBoxIndex.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxIndex.Location = New System.Drawing.Point(233, 3)
        Me.TextBoxIndex.Name = "TextBoxIndex"
        Me.TextBoxIndex.ReadOnly = True
        Me.TextBoxIndex.Size = New System.Drawing.Size(83, 20)
        Me.TextBoxIndex.TabIndex = 2
        '
        'LabelContact
        '
        Me.LabelContact.AutoSize = True
        Me.LabelContact.Location = New System.Drawing.Point(3, 191)
        Me.LabelContact.Name = "LabelContact"
        Me.LabelContact.Size = New System.Drawing.Size(44, 13)
        Me.LabelContact.TabIndex = 0
        Me.LabelContact.Text = "Contact"
        '
        'ComboBoxContactAdr
        '
        Me.ComboBoxContactAdr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxContactAdr.FormattingEnabled = True
        Me.ComboBoxContactAdr.Location = New System.Drawing.Point(78, 188)
        Me.ComboBoxContactAdr.Name = "ComboBoxContactAdr"
        Me.ComboBoxContactAdr.Size = New System.Drawing.Size(238, 21)
        Me.ComboBoxContactAdr.TabIndex = 16
        '
        'RichTextBox1
        '
        Me.RichTextBox1.AcceptsTab = True
        Me.RichTextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox1.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(310, 160)
        Me.RichTextBox1.TabIndex = 19
        Me.RichTextBox1.Text = ""
        '
        'ToolStripContainer1
        '
        Me.ToolStripContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.RichTextBox1)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(310, 160)
        Me.ToolStripContainer1.Location = New System.Drawing.Point(6, 241)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(310, 185)
        Me.ToolStripContainer1.TabIndex = 7
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip1)
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonBold, Me.ToolStripButtonItalic, Me.ToolStripButtonLeft, Me.ToolStripButtonCenter, Me.ToolStripButtonRight, Me.ToolStripSeparator1, Me.ToolStripButtonFont, Me.ToolStripSeparator2})
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(162, 25)
        Me.ToolStrip1.TabIndex = 20
        '
        'ToolStripButtonBold
        '
        Me.ToolStripButtonBold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonBold.Image = CType(resources.GetObject("ToolStripButtonBold.Image"), System.Drawing.Image)
        Me.ToolStripButtonBold.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonBold.Name = "ToolStripButtonBold"
        Me.ToolStripButtonBold.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonBold.Text = "Bold"
        '
        'ToolStripButtonItalic
        '
        Me.ToolStripButtonItalic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonItalic.Image = CType(resources.GetObject("ToolStripButtonItalic.Image"), System.Drawing.Image)
        Me.ToolStripButtonItalic.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonItalic.Name = "ToolStripButtonItalic"
        Me.ToolStripButtonItalic.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonItalic.Text = "Italic"
        '
        'ToolStripButtonLeft
        '
        Me.ToolStripButtonLeft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLeft.Image = CType(resources.GetObject("ToolStripButtonLeft.Image"), System.Drawing.Image)
        Me.ToolStripButtonLeft.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonLeft.Name = "ToolStripButtonLeft"
        Me.ToolStripButtonLeft.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLeft.Text = "Align left"
        '
        'ToolStripButtonCenter
        '
        Me.ToolStripButtonCenter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonCenter.Image = CType(resources.GetObject("ToolStripButtonCenter.Image"), System.Drawing.Image)
        Me.ToolStripButtonCenter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonCenter.Name = "ToolStripButtonCenter"
        Me.ToolStripButtonCenter.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonCenter.Text = "Align center"
        '
        'ToolStripButtonRight
        '
        Me.ToolStripButtonRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRight.Image = CType(resources.GetObject("ToolStripButtonRight.Image"), System.Drawing.Image)
        Me.ToolStripButtonRight.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRight.Name = "ToolStripButtonRight"
        Me.ToolStripButtonRight.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonRight.Text = "Align right"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonFont
        '
        Me.ToolStripButtonFont.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonFont.Image = CType(resources.GetObject("ToolStripButtonFont.Image"), System.Drawing.Image)
        Me.ToolStripButtonFont.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonFont.Name = "ToolStripButtonFont"
        Me.ToolStripButtonFont.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonFont.Text = "Set font"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'LabelStartTime
        '
        Me.LabelStartTime.AutoSize = True
        Me.LabelStartTime.Location = New System.Drawing.Point(3, 139)
        Me.LabelStartTime.Name = "LabelStartTime"
        Me.LabelStartTime.Size = New System.Drawing.Size(48, 13)
        Me.LabelStartTime.TabIndex = 0
        Me.LabelStartTime.Text = "Starttime"
        '
        'LabelEndTime
        '
        Me.LabelEndTime.AutoSize = True
        Me.LabelEndTime.Location = New System.Drawing.Point(194, 139)
        Me.LabelEndTime.Name = "LabelEndTime"
        Me.LabelEndTime.Size = New System.Drawing.Size(26, 13)
        Me.LabelEndTime.TabIndex = 0
        Me.LabelEndTime.Text = "End"
        '
        'TextBoxStartTime
        '
        Me.TextBoxStartTime.Location = New System.Drawing.Point(78, 136)
        Me.TextBoxStartTime.Name = "TextBoxStartTime"
        Me.TextBoxStartTime.Size = New System.Drawing.Size(110, 20)
        Me.TextBoxStartTime.TabIndex = 13
        '
        'TextBoxEndTime
        '
        Me.TextBoxEndTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxEndTime.Location = New System.Drawing.Point(233, 136)
        Me.TextBoxEndTime.Name = "TextBoxEndTime"
        Me.TextBoxEndTime.Size = New System.Drawing.Size(83, 20)
        Me.TextBoxEndTime.TabIndex = 14
        '
        'LabelTotalTime
        '
        Me.LabelTotalTime.AutoSize = True
        Me.LabelTotalTime.Location = New System.Drawing.Point(3, 165)
        Me.LabelTotalTime.Name = "LabelTotalTime"
        Me.LabelTotalTime.Size = New System.Drawing.Size(35, 13)
        Me.LabelTotalTime.TabIndex = 0
        Me.LabelTotalTime.Text = "Hours"
        '
        'TextBoxTotalTime
        '
        Me.TextBoxTotalTime.Location = New System.Drawing.Point(78, 162)
        Me.TextBoxTotalTime.Name = "TextBoxTotalTime"
        Me.TextBoxTotalTime.Size = New System.Drawing.Size(110, 20)
        Me.TextBoxTotalTime.TabIndex = 15
        '
        'LabelTitle
        '
        Me.LabelTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTitle.AutoSize = True
        Me.LabelTitle.Location = New System.Drawing.Point(3, 218)
        Me.LabelTitle.Name = "LabelTitle"
        Me.LabelTitle.Size = New System.Drawing.Size(27, 13)
        Me.LabelTitle.TabIndex = 0
        Me.LabelTitle.Text = "Title"
        '
        'TextBoxTitle
        '
        Me.TextBoxTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxTitle.Location = New System.Drawing.Point(78, 215)
        Me.TextBoxTitle.Name = "TextBoxTitle"
        Me.TextBoxTitle.Size = New System.Drawing.Size(238, 20)
        Me.TextBoxTitle.TabIndex = 18
        '
        'DateTimePickerDate
        '
        Me.DateTimePickerDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePickerDate.Location = New System.Drawing.Point(78, 58)
        Me.DateTimePickerDate.Name = "DateTimePickerDate"
        Me.DateTimePickerDate.Size = New System.Drawing.Size(110, 20)
        Me.DateTimePickerDate.TabIndex = 5
        '
        'DateTimePickerChange
        '
        Me.DateTimePickerChange.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePickerChange.Location = New System.Drawing.Point(78, 84)
        Me.DateTimePickerChange.Name = "DateTimePickerChange"
        Me.DateTimePickerChange.ShowCheckBox = True
        Me.DateTimePickerChange.Size = New System.Drawing.Size(110, 20)
        Me.DateTimePickerChange.TabIndex = 8
        '
        'DateTimePickerDeadline
        '
        Me.DateTimePickerDeadline.Checked = False
        Me.DateTimePickerDeadline.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePickerDeadline.Location = New System.Drawing.Point(78, 110)
        Me.DateTimePickerDeadline.Name = "DateTimePickerDeadline"
        Me.DateTimePickerDeadline.ShowCheckBox = True
        Me.DateTimePickerDeadline.Size = New System.Drawing.Size(110, 20)
        Me.DateTimePickerDeadline.TabIndex = 11
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "Bold.bmp")
        Me.ImageList1.Images.SetKeyName(1, "Italic.bmp")
        Me.ImageList1.Images.SetKeyName(2, "AlignTableCellMiddleLeftJust.bmp")
        Me.ImageList1.Images.SetKeyName(3, "AlignTableCellMiddleCenter.bmp")
        Me.ImageList1.Images.SetKeyName(4, "AlignTableCellMiddleRight.bmp")
        Me.ImageList1.Images.SetKeyName(5, "Font.bmp")
        '
        'ctrlAddNote
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.DateTimePickerDeadline)
        Me.Controls.Add(Me.DateTimePickerChange)
        Me.Controls.Add(Me.DateTimePickerDate)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Controls.Add(Me.TextBoxChangeUser)
        Me.Controls.Add(Me.TextBoxDateUser)
        Me.Controls.Add(Me.TextBoxType)
        Me.Controls.Add(Me.LabelDeadline)
        Me.Controls.Add(Me.ComboBoxContactAdr)
        Me.Controls.Add(Me.ComboBoxNoteType)
        Me.Controls.Add(Me.LabelChangeDate)
        Me.Controls.Add(Me.TextBoxEndTime)
        Me.Controls.Add(Me.TextBoxTitle)
        Me.Controls.Add(Me.TextBoxTotalTime)
        Me.Controls.Add(Me.TextBoxStartTime)
        Me.Controls.Add(Me.TextBoxIndex)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.LabelDate)
        Me.Controls.Add(Me.LabelEndTime)
        Me.Controls.Add(Me.LabelTitle)
        Me.Controls.Add(Me.LabelContact)
        Me.Controls.Add(Me.LabelTotalTime)
        Me.Controls.Add(Me.LabelIndex)
        Me.Controls.Add(Me.LabelStartTime)
        Me.Controls.Add(Me.LabelType)
        Me.Controls.Add(Me.LabelNo)
        Me.Name = "ctrlAddNote"
        Me.Size = New System.Drawing.Size(326, 434)
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelNo As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxNoteType As System.Windows.Forms.ComboBox
    Friend WithEvents LabelType As System.Windows.Forms.Label
    Friend WithEvents TextBoxType As System.Windows.Forms.TextBox
    Friend WithEvents LabelDate As System.Windows.Forms.Label
    Friend WithEvents TextBoxDateUser As System.Windows.Forms.TextBox
    Friend WithEvents LabelChangeDate As System.Windows.Forms.Label
    Friend WithEvents TextBoxChangeUser As System.Windows.Forms.TextBox
    Friend WithEvents LabelDeadline As System.Windows.Forms.Label
    Friend WithEvents LabelIndex As System.Windows.Forms.Label
    Friend WithEvents TextBoxIndex As System.Windows.Forms.TextBox
    Friend WithEvents LabelContact As System.Windows.Forms.Label
    Friend WithEvents ComboBoxContactAdr As System.Windows.Forms.ComboBox
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonBold As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonItalic As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLeft As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonCenter As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonRight As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonFont As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LabelStartTime As System.Windows.Forms.Label
    Friend WithEvents LabelEndTime As System.Windows.Forms.Label
    Friend WithEvents TextBoxStartTime As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxEndTime As System.Windows.Forms.TextBox
    Friend WithEvents LabelTotalTime As System.Windows.Forms.Label
    Friend WithEvents TextBoxTotalTime As System.Windows.Forms.TextBox
    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents TextBoxTitle As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePickerDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePickerChange As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePickerDeadline As System.Windows.Forms.DateTimePicker
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
End Class
