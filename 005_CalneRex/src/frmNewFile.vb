''' <summary>
''' Asks for the name and type of a new macro file. Its callers (clsMacros.AddDocument)
''' fill ComboBox1 with the file types and select one, show the dialog, and on
''' OK take the name from TextBox1 and the type from ComboBox1.SelectedIndex (0 .scr, 1 .lsp).
''' </summary>
Public Class frmNewFile

    ''' <summary>
    ''' OK is offered only once a name has been typed.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        OK_Button.Enabled = TextBox1.Text.Trim <> ""
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
