<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileselect
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFileselect))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.LabelFileDescr = New System.Windows.Forms.Label()
        Me.TextBoxName = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.ComboBoxExtension = New System.Windows.Forms.ComboBox()
        Me.ComboBoxProfile = New System.Windows.Forms.ComboBox()
        Me.ButtonSysTemplate = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ButtonSelectFile = New System.Windows.Forms.Button()
        Me.LabelTemplate = New System.Windows.Forms.Label()
        Me.LabelProfile = New System.Windows.Forms.Label()
        Me.LabelFileType = New System.Windows.Forms.Label()
        Me.LabelUser = New System.Windows.Forms.Label()
        Me.TextBoxFilePath = New System.Windows.Forms.TextBox()
        Me.TextBoxUser = New System.Windows.Forms.TextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(230, 232)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 10
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 7
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 8
        Me.Cancel_Button.Text = "Escape"
        '
        'LabelFileDescr
        '
        Me.LabelFileDescr.AutoSize = True
        Me.LabelFileDescr.Location = New System.Drawing.Point(6, 52)
        Me.LabelFileDescr.Name = "LabelFileDescr"
        Me.LabelFileDescr.Size = New System.Drawing.Size(35, 13)
        Me.LabelFileDescr.TabIndex = 1
        Me.LabelFileDescr.Text = "Name"
        '
        'TextBoxName
        '
        Me.TextBoxName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxName.Location = New System.Drawing.Point(78, 49)
        Me.TextBoxName.Name = "TextBoxName"
        Me.TextBoxName.Size = New System.Drawing.Size(273, 20)
        Me.TextBoxName.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.DateTimePicker1)
        Me.GroupBox1.Controls.Add(Me.ComboBoxExtension)
        Me.GroupBox1.Controls.Add(Me.ComboBoxProfile)
        Me.GroupBox1.Controls.Add(Me.ButtonSysTemplate)
        Me.GroupBox1.Controls.Add(Me.ButtonSelectFile)
        Me.GroupBox1.Controls.Add(Me.LabelTemplate)
        Me.GroupBox1.Controls.Add(Me.LabelProfile)
        Me.GroupBox1.Controls.Add(Me.LabelFileType)
        Me.GroupBox1.Controls.Add(Me.LabelUser)
        Me.GroupBox1.Controls.Add(Me.LabelFileDescr)
        Me.GroupBox1.Controls.Add(Me.TextBoxFilePath)
        Me.GroupBox1.Controls.Add(Me.TextBoxUser)
        Me.GroupBox1.Controls.Add(Me.TextBoxName)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(358, 182)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Open file"
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DateTimePicker1.Location = New System.Drawing.Point(153, 139)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(198, 20)
        Me.DateTimePicker1.TabIndex = 5
        '
        'ComboBoxExtension
        '
        Me.ComboBoxExtension.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxExtension.FormattingEnabled = True
        Me.ComboBoxExtension.Location = New System.Drawing.Point(78, 22)
        Me.ComboBoxExtension.Name = "ComboBoxExtension"
        Me.ComboBoxExtension.Size = New System.Drawing.Size(273, 21)
        Me.ComboBoxExtension.TabIndex = 6
        Me.ComboBoxExtension.Visible = False
        '
        'ComboBoxProfile
        '
        Me.ComboBoxProfile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxProfile.FormattingEnabled = True
        Me.ComboBoxProfile.Location = New System.Drawing.Point(78, 102)
        Me.ComboBoxProfile.Name = "ComboBoxProfile"
        Me.ComboBoxProfile.Size = New System.Drawing.Size(273, 21)
        Me.ComboBoxProfile.TabIndex = 3
        '
        'ButtonSysTemplate
        '
        Me.ButtonSysTemplate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSysTemplate.ImageKey = "VSObject_Event.bmp"
        Me.ButtonSysTemplate.ImageList = Me.ImageList1
        Me.ButtonSysTemplate.Location = New System.Drawing.Point(294, 73)
        Me.ButtonSysTemplate.Name = "ButtonSysTemplate"
        Me.ButtonSysTemplate.Size = New System.Drawing.Size(26, 23)
        Me.ButtonSysTemplate.TabIndex = 2
        Me.ButtonSysTemplate.UseVisualStyleBackColor = True
        Me.ButtonSysTemplate.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "VSObject_Event.bmp")
        '
        'ButtonSelectFile
        '
        Me.ButtonSelectFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSelectFile.Location = New System.Drawing.Point(323, 73)
        Me.ButtonSelectFile.Name = "ButtonSelectFile"
        Me.ButtonSelectFile.Size = New System.Drawing.Size(26, 23)
        Me.ButtonSelectFile.TabIndex = 2
        Me.ButtonSelectFile.Text = "..."
        Me.ButtonSelectFile.UseVisualStyleBackColor = True
        '
        'LabelTemplate
        '
        Me.LabelTemplate.AutoSize = True
        Me.LabelTemplate.Location = New System.Drawing.Point(6, 78)
        Me.LabelTemplate.Name = "LabelTemplate"
        Me.LabelTemplate.Size = New System.Drawing.Size(51, 13)
        Me.LabelTemplate.TabIndex = 1
        Me.LabelTemplate.Text = "Template"
        '
        'LabelProfile
        '
        Me.LabelProfile.AutoSize = True
        Me.LabelProfile.Location = New System.Drawing.Point(6, 105)
        Me.LabelProfile.Name = "LabelProfile"
        Me.LabelProfile.Size = New System.Drawing.Size(36, 13)
        Me.LabelProfile.TabIndex = 1
        Me.LabelProfile.Text = "Profile"
        '
        'LabelFileType
        '
        Me.LabelFileType.AutoSize = True
        Me.LabelFileType.Location = New System.Drawing.Point(6, 25)
        Me.LabelFileType.Name = "LabelFileType"
        Me.LabelFileType.Size = New System.Drawing.Size(31, 13)
        Me.LabelFileType.TabIndex = 1
        Me.LabelFileType.Text = "Type"
        Me.LabelFileType.Visible = False
        '
        'LabelUser
        '
        Me.LabelUser.AutoSize = True
        Me.LabelUser.Location = New System.Drawing.Point(6, 142)
        Me.LabelUser.Name = "LabelUser"
        Me.LabelUser.Size = New System.Drawing.Size(29, 13)
        Me.LabelUser.TabIndex = 1
        Me.LabelUser.Text = "User"
        '
        'TextBoxFilePath
        '
        Me.TextBoxFilePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxFilePath.Location = New System.Drawing.Point(78, 75)
        Me.TextBoxFilePath.Name = "TextBoxFilePath"
        Me.TextBoxFilePath.ReadOnly = True
        Me.TextBoxFilePath.Size = New System.Drawing.Size(239, 20)
        Me.TextBoxFilePath.TabIndex = 1
        '
        'TextBoxUser
        '
        Me.TextBoxUser.Location = New System.Drawing.Point(78, 139)
        Me.TextBoxUser.Name = "TextBoxUser"
        Me.TextBoxUser.Size = New System.Drawing.Size(69, 20)
        Me.TextBoxUser.TabIndex = 4
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(2, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(377, 223)
        Me.TabControl1.TabIndex = 9
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(369, 197)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Default"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'frmFileselect
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(382, 268)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFileselect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Fileselection"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents LabelFileDescr As System.Windows.Forms.Label
    Friend WithEvents TextBoxName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonSelectFile As System.Windows.Forms.Button
    Friend WithEvents LabelTemplate As System.Windows.Forms.Label
    Friend WithEvents LabelFileType As System.Windows.Forms.Label
    Friend WithEvents TextBoxFilePath As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxProfile As System.Windows.Forms.ComboBox
    Friend WithEvents LabelProfile As System.Windows.Forms.Label
    Friend WithEvents ComboBoxExtension As System.Windows.Forms.ComboBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents LabelUser As System.Windows.Forms.Label
    Friend WithEvents TextBoxUser As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents ButtonSysTemplate As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

End Class
