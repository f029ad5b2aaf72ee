<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHeader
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHeader))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextBoxRemark = New System.Windows.Forms.TextBox()
        Me.TextBoxDescription = New System.Windows.Forms.TextBox()
        Me.ButtonHeaderSelect = New System.Windows.Forms.Button()
        Me.LabelRemark = New System.Windows.Forms.Label()
        Me.TextBoxDwgFile = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBoxPKAttributes = New System.Windows.Forms.GroupBox()
        Me.ButtonExport = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ButtonImport = New System.Windows.Forms.Button()
        Me.cbListViewCombo = New System.Windows.Forms.ComboBox()
        Me.ListViewPKAttributes = New System.Windows.Forms.ListView()
        Me.ColumnHeaderAtt = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderDescr = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ButtonReadAtt = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxPKAttributes.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(243, 379)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TextBoxRemark)
        Me.GroupBox1.Controls.Add(Me.TextBoxDescription)
        Me.GroupBox1.Controls.Add(Me.ButtonHeaderSelect)
        Me.GroupBox1.Controls.Add(Me.LabelRemark)
        Me.GroupBox1.Controls.Add(Me.TextBoxDwgFile)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(376, 118)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Header file"
        '
        'TextBoxRemark
        '
        Me.TextBoxRemark.AcceptsReturn = True
        Me.TextBoxRemark.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxRemark.Location = New System.Drawing.Point(82, 68)
        Me.TextBoxRemark.Multiline = True
        Me.TextBoxRemark.Name = "TextBoxRemark"
        Me.TextBoxRemark.Size = New System.Drawing.Size(288, 41)
        Me.TextBoxRemark.TabIndex = 3
        '
        'TextBoxDescription
        '
        Me.TextBoxDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxDescription.Location = New System.Drawing.Point(82, 42)
        Me.TextBoxDescription.Name = "TextBoxDescription"
        Me.TextBoxDescription.Size = New System.Drawing.Size(288, 20)
        Me.TextBoxDescription.TabIndex = 3
        '
        'ButtonHeaderSelect
        '
        Me.ButtonHeaderSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonHeaderSelect.Location = New System.Drawing.Point(345, 15)
        Me.ButtonHeaderSelect.Name = "ButtonHeaderSelect"
        Me.ButtonHeaderSelect.Size = New System.Drawing.Size(25, 20)
        Me.ButtonHeaderSelect.TabIndex = 2
        Me.ButtonHeaderSelect.Text = "..."
        Me.ButtonHeaderSelect.UseVisualStyleBackColor = True
        '
        'LabelRemark
        '
        Me.LabelRemark.AutoSize = True
        Me.LabelRemark.Location = New System.Drawing.Point(7, 71)
        Me.LabelRemark.Name = "LabelRemark"
        Me.LabelRemark.Size = New System.Drawing.Size(44, 13)
        Me.LabelRemark.TabIndex = 0
        Me.LabelRemark.Text = "Remark"
        '
        'TextBoxDwgFile
        '
        Me.TextBoxDwgFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxDwgFile.Location = New System.Drawing.Point(82, 15)
        Me.TextBoxDwgFile.Name = "TextBoxDwgFile"
        Me.TextBoxDwgFile.ReadOnly = True
        Me.TextBoxDwgFile.Size = New System.Drawing.Size(257, 20)
        Me.TextBoxDwgFile.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Description"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(23, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "File"
        '
        'GroupBoxPKAttributes
        '
        Me.GroupBoxPKAttributes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxPKAttributes.Controls.Add(Me.ButtonExport)
        Me.GroupBoxPKAttributes.Controls.Add(Me.ButtonImport)
        Me.GroupBoxPKAttributes.Controls.Add(Me.cbListViewCombo)
        Me.GroupBoxPKAttributes.Controls.Add(Me.ListViewPKAttributes)
        Me.GroupBoxPKAttributes.Controls.Add(Me.ButtonReadAtt)
        Me.GroupBoxPKAttributes.Location = New System.Drawing.Point(13, 136)
        Me.GroupBoxPKAttributes.Name = "GroupBoxPKAttributes"
        Me.GroupBoxPKAttributes.Size = New System.Drawing.Size(376, 237)
        Me.GroupBoxPKAttributes.TabIndex = 3
        Me.GroupBoxPKAttributes.TabStop = False
        Me.GroupBoxPKAttributes.Text = "Attributes"
        '
        'ButtonExport
        '
        Me.ButtonExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonExport.ImageIndex = 0
        Me.ButtonExport.ImageList = Me.ImageList1
        Me.ButtonExport.Location = New System.Drawing.Point(318, 19)
        Me.ButtonExport.Name = "ButtonExport"
        Me.ButtonExport.Size = New System.Drawing.Size(23, 23)
        Me.ButtonExport.TabIndex = 4
        Me.ButtonExport.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "Save1.gif")
        Me.ImageList1.Images.SetKeyName(1, "OpenFolder.bmp")
        '
        'ButtonImport
        '
        Me.ButtonImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonImport.ImageIndex = 1
        Me.ButtonImport.ImageList = Me.ImageList1
        Me.ButtonImport.Location = New System.Drawing.Point(347, 19)
        Me.ButtonImport.Name = "ButtonImport"
        Me.ButtonImport.Size = New System.Drawing.Size(23, 23)
        Me.ButtonImport.TabIndex = 3
        Me.ButtonImport.UseVisualStyleBackColor = True
        '
        'cbListViewCombo
        '
        Me.cbListViewCombo.FormattingEnabled = True
        Me.cbListViewCombo.Location = New System.Drawing.Point(144, 19)
        Me.cbListViewCombo.Name = "cbListViewCombo"
        Me.cbListViewCombo.Size = New System.Drawing.Size(45, 21)
        Me.cbListViewCombo.TabIndex = 2
        Me.cbListViewCombo.Visible = False
        '
        'ListViewPKAttributes
        '
        Me.ListViewPKAttributes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewPKAttributes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderAtt, Me.ColumnHeaderDescr})
        Me.ListViewPKAttributes.FullRowSelect = True
        Me.ListViewPKAttributes.GridLines = True
        Me.ListViewPKAttributes.LabelEdit = True
        Me.ListViewPKAttributes.Location = New System.Drawing.Point(6, 49)
        Me.ListViewPKAttributes.Name = "ListViewPKAttributes"
        Me.ListViewPKAttributes.Size = New System.Drawing.Size(364, 182)
        Me.ListViewPKAttributes.TabIndex = 1
        Me.ListViewPKAttributes.UseCompatibleStateImageBehavior = False
        Me.ListViewPKAttributes.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderAtt
        '
        Me.ColumnHeaderAtt.Text = "Attribute"
        Me.ColumnHeaderAtt.Width = 160
        '
        'ColumnHeaderDescr
        '
        Me.ColumnHeaderDescr.Text = "Description"
        Me.ColumnHeaderDescr.Width = 160
        '
        'ButtonReadAtt
        '
        Me.ButtonReadAtt.Location = New System.Drawing.Point(6, 19)
        Me.ButtonReadAtt.Name = "ButtonReadAtt"
        Me.ButtonReadAtt.Size = New System.Drawing.Size(132, 23)
        Me.ButtonReadAtt.TabIndex = 0
        Me.ButtonReadAtt.Text = "Read Attributes"
        Me.ButtonReadAtt.UseVisualStyleBackColor = True
        '
        'frmHeader
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(401, 416)
        Me.Controls.Add(Me.GroupBoxPKAttributes)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHeader"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Header Config"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxPKAttributes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonHeaderSelect As System.Windows.Forms.Button
    Friend WithEvents TextBoxDwgFile As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxPKAttributes As System.Windows.Forms.GroupBox
    Friend WithEvents ListViewPKAttributes As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderAtt As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderDescr As System.Windows.Forms.ColumnHeader
    Friend WithEvents ButtonReadAtt As System.Windows.Forms.Button
    Friend WithEvents cbListViewCombo As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxRemark As System.Windows.Forms.TextBox
    Friend WithEvents LabelRemark As System.Windows.Forms.Label
    Friend WithEvents ButtonImport As System.Windows.Forms.Button
    Friend WithEvents ButtonExport As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

End Class
