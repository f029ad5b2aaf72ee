<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDialog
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
        Me.LabelMessage = New System.Windows.Forms.Label()
        Me.TextBoxEnter = New System.Windows.Forms.TextBox()
        Me.CheckBoxDisable = New System.Windows.Forms.CheckBox()
        Me.Btn_OK_Dialog = New System.Windows.Forms.Button()
        Me.btn_Escape_Dialog = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelMessage
        '
        Me.LabelMessage.Location = New System.Drawing.Point(12, 12)
        Me.LabelMessage.Name = "LabelMessage"
        Me.LabelMessage.Size = New System.Drawing.Size(330, 45)
        Me.LabelMessage.TabIndex = 0
        Me.LabelMessage.Text = "..."
        '
        'TextBoxEnter
        '
        Me.TextBoxEnter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxEnter.Location = New System.Drawing.Point(15, 64)
        Me.TextBoxEnter.Name = "TextBoxEnter"
        Me.TextBoxEnter.Size = New System.Drawing.Size(327, 20)
        Me.TextBoxEnter.TabIndex = 1
        '
        'CheckBoxDisable
        '
        Me.CheckBoxDisable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxDisable.AutoSize = True
        Me.CheckBoxDisable.Location = New System.Drawing.Point(15, 98)
        Me.CheckBoxDisable.Name = "CheckBoxDisable"
        Me.CheckBoxDisable.Size = New System.Drawing.Size(122, 17)
        Me.CheckBoxDisable.TabIndex = 2
        Me.CheckBoxDisable.Text = "Nicht mehr anzeigen"
        Me.CheckBoxDisable.UseVisualStyleBackColor = True
        '
        'Btn_OK_Dialog
        '
        Me.Btn_OK_Dialog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_OK_Dialog.Location = New System.Drawing.Point(186, 122)
        Me.Btn_OK_Dialog.Name = "Btn_OK_Dialog"
        Me.Btn_OK_Dialog.Size = New System.Drawing.Size(75, 23)
        Me.Btn_OK_Dialog.TabIndex = 3
        Me.Btn_OK_Dialog.Text = "OK"
        Me.Btn_OK_Dialog.UseVisualStyleBackColor = True
        '
        'btn_Escape_Dialog
        '
        Me.btn_Escape_Dialog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Escape_Dialog.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Escape_Dialog.Location = New System.Drawing.Point(267, 122)
        Me.btn_Escape_Dialog.Name = "btn_Escape_Dialog"
        Me.btn_Escape_Dialog.Size = New System.Drawing.Size(75, 23)
        Me.btn_Escape_Dialog.TabIndex = 4
        Me.btn_Escape_Dialog.Text = "Abbrechen"
        Me.btn_Escape_Dialog.UseVisualStyleBackColor = True
        '
        'frmDialog
        '
        Me.AcceptButton = Me.Btn_OK_Dialog
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_Escape_Dialog
        Me.ClientSize = New System.Drawing.Size(354, 157)
        Me.Controls.Add(Me.btn_Escape_Dialog)
        Me.Controls.Add(Me.Btn_OK_Dialog)
        Me.Controls.Add(Me.CheckBoxDisable)
        Me.Controls.Add(Me.TextBoxEnter)
        Me.Controls.Add(Me.LabelMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CALDATEC"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelMessage As System.Windows.Forms.Label
    Friend WithEvents TextBoxEnter As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxDisable As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_OK_Dialog As System.Windows.Forms.Button
    Friend WithEvents btn_Escape_Dialog As System.Windows.Forms.Button

End Class
