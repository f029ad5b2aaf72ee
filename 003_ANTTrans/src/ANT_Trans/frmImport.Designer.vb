Namespace ANT_Trans
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImport
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblLanguages = New System.Windows.Forms.Label()
        Me.CheckedListLanguages = New System.Windows.Forms.CheckedListBox()
        Me.chkOverwrite = New System.Windows.Forms.CheckBox()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblLanguages
        '
        Me.lblLanguages.AutoSize = True
        Me.lblLanguages.Location = New System.Drawing.Point(12, 9)
        Me.lblLanguages.Name = "lblLanguages"
        Me.lblLanguages.Text = "Languages to import"
        '
        'CheckedListLanguages
        '
        Me.CheckedListLanguages.CheckOnClick = True
        Me.CheckedListLanguages.Location = New System.Drawing.Point(12, 28)
        Me.CheckedListLanguages.Name = "CheckedListLanguages"
        Me.CheckedListLanguages.Size = New System.Drawing.Size(260, 124)
        Me.CheckedListLanguages.TabIndex = 0
        '
        'chkOverwrite
        '
        Me.chkOverwrite.AutoSize = True
        Me.chkOverwrite.Location = New System.Drawing.Point(12, 160)
        Me.chkOverwrite.Name = "chkOverwrite"
        Me.chkOverwrite.TabIndex = 1
        Me.chkOverwrite.Text = "Overwrite existing texts"
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(116, 190)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 2
        Me.btnImport.Text = "Import"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(197, 190)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'frmImport
        '
        Me.AcceptButton = Me.btnImport
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(284, 225)
        Me.Controls.Add(Me.lblLanguages)
        Me.Controls.Add(Me.CheckedListLanguages)
        Me.Controls.Add(Me.chkOverwrite)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmImport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Import records from other table"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lblLanguages As System.Windows.Forms.Label
    Friend WithEvents CheckedListLanguages As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkOverwrite As System.Windows.Forms.CheckBox
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
