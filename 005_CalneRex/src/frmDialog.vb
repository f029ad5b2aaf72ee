''' <summary>
''' Message dialog with an optional entry field and a "do not show again" box. Its
''' callers (basDbToolsXml.AddFileToDb) set LabelMessage.Text and the
''' caption, hide TextBoxEnter and/or btn_Escape_Dialog as needed, rename and move the buttons,
''' show it modally and then read DialogResult (OK from Btn_OK_Dialog, Cancel from
''' btn_Escape_Dialog) and CheckBoxDisable.Checked.
''' </summary>
Public Class frmDialog

    Private Sub Btn_OK_Dialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK_Dialog.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btn_Escape_Dialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Escape_Dialog.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
