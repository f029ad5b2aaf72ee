<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFormats
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFormats))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ComboBoxPages = New System.Windows.Forms.ComboBox()
        Me.TextBoxShortname = New System.Windows.Forms.TextBox()
        Me.TextBoxName = New System.Windows.Forms.TextBox()
        Me.ButtonBorder = New System.Windows.Forms.Button()
        Me.ButtonTemplateSelect = New System.Windows.Forms.Button()
        Me.LabelPage = New System.Windows.Forms.Label()
        Me.TextBoxBorder = New System.Windows.Forms.TextBox()
        Me.TextBoxTemplateFile = New System.Windows.Forms.TextBox()
        Me.LabelShortName = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelTemplate = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(243, 173)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Enabled = False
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
        Me.Cancel_Button.Text = "Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ComboBoxPages)
        Me.GroupBox1.Controls.Add(Me.TextBoxShortname)
        Me.GroupBox1.Controls.Add(Me.TextBoxName)
        Me.GroupBox1.Controls.Add(Me.ButtonBorder)
        Me.GroupBox1.Controls.Add(Me.ButtonTemplateSelect)
        Me.GroupBox1.Controls.Add(Me.LabelPage)
        Me.GroupBox1.Controls.Add(Me.TextBoxBorder)
        Me.GroupBox1.Controls.Add(Me.TextBoxTemplateFile)
        Me.GroupBox1.Controls.Add(Me.LabelShortName)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.LabelTemplate)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(376, 154)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Format definition"
        '
        'ComboBoxPages
        '
        Me.ComboBoxPages.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxPages.FormattingEnabled = True
        Me.ComboBoxPages.Location = New System.Drawing.Point(73, 45)
        Me.ComboBoxPages.Name = "ComboBoxPages"
        Me.ComboBoxPages.Size = New System.Drawing.Size(297, 21)
        Me.ComboBoxPages.TabIndex = 4
        '
        'TextBoxShortname
        '
        Me.TextBoxShortname.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxShortname.Location = New System.Drawing.Point(73, 98)
        Me.TextBoxShortname.Name = "TextBoxShortname"
        Me.TextBoxShortname.Size = New System.Drawing.Size(297, 20)
        Me.TextBoxShortname.TabIndex = 1
        '
        'TextBoxName
        '
        Me.TextBoxName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxName.Location = New System.Drawing.Point(73, 72)
        Me.TextBoxName.Name = "TextBoxName"
        Me.TextBoxName.Size = New System.Drawing.Size(297, 20)
        Me.TextBoxName.TabIndex = 0
        '
        'ButtonBorder
        '
        Me.ButtonBorder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonBorder.Location = New System.Drawing.Point(345, 124)
        Me.ButtonBorder.Name = "ButtonBorder"
        Me.ButtonBorder.Size = New System.Drawing.Size(25, 20)
        Me.ButtonBorder.TabIndex = 6
        Me.ButtonBorder.Text = "..."
        Me.ButtonBorder.UseVisualStyleBackColor = True
        '
        'ButtonTemplateSelect
        '
        Me.ButtonTemplateSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonTemplateSelect.Location = New System.Drawing.Point(345, 19)
        Me.ButtonTemplateSelect.Name = "ButtonTemplateSelect"
        Me.ButtonTemplateSelect.Size = New System.Drawing.Size(25, 20)
        Me.ButtonTemplateSelect.TabIndex = 3
        Me.ButtonTemplateSelect.Text = "..."
        Me.ButtonTemplateSelect.UseVisualStyleBackColor = True
        '
        'LabelPage
        '
        Me.LabelPage.AutoSize = True
        Me.LabelPage.Location = New System.Drawing.Point(7, 48)
        Me.LabelPage.Name = "LabelPage"
        Me.LabelPage.Size = New System.Drawing.Size(32, 13)
        Me.LabelPage.TabIndex = 0
        Me.LabelPage.Text = "Page"
        '
        'TextBoxBorder
        '
        Me.TextBoxBorder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxBorder.Location = New System.Drawing.Point(73, 124)
        Me.TextBoxBorder.Name = "TextBoxBorder"
        Me.TextBoxBorder.ReadOnly = True
        Me.TextBoxBorder.Size = New System.Drawing.Size(266, 20)
        Me.TextBoxBorder.TabIndex = 5
        '
        'TextBoxTemplateFile
        '
        Me.TextBoxTemplateFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxTemplateFile.Location = New System.Drawing.Point(73, 19)
        Me.TextBoxTemplateFile.Name = "TextBoxTemplateFile"
        Me.TextBoxTemplateFile.ReadOnly = True
        Me.TextBoxTemplateFile.Size = New System.Drawing.Size(266, 20)
        Me.TextBoxTemplateFile.TabIndex = 2
        '
        'LabelShortName
        '
        Me.LabelShortName.AutoSize = True
        Me.LabelShortName.Location = New System.Drawing.Point(7, 101)
        Me.LabelShortName.Name = "LabelShortName"
        Me.LabelShortName.Size = New System.Drawing.Size(58, 13)
        Me.LabelShortName.TabIndex = 0
        Me.LabelShortName.Text = "Shortname"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 127)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Border"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Full Name"
        '
        'LabelTemplate
        '
        Me.LabelTemplate.AutoSize = True
        Me.LabelTemplate.Location = New System.Drawing.Point(7, 22)
        Me.LabelTemplate.Name = "LabelTemplate"
        Me.LabelTemplate.Size = New System.Drawing.Size(51, 13)
        Me.LabelTemplate.TabIndex = 0
        Me.LabelTemplate.Text = "Template"
        '
        'frmFormats
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(401, 210)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFormats"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Formats config"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxName As System.Windows.Forms.TextBox
    Friend WithEvents ButtonTemplateSelect As System.Windows.Forms.Button
    Friend WithEvents LabelPage As System.Windows.Forms.Label
    Friend WithEvents TextBoxTemplateFile As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelTemplate As System.Windows.Forms.Label
    Friend WithEvents ComboBoxPages As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonBorder As System.Windows.Forms.Button
    Friend WithEvents TextBoxBorder As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxShortname As System.Windows.Forms.TextBox
    Friend WithEvents LabelShortName As System.Windows.Forms.Label

End Class
