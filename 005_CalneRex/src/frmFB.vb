''' <summary>
''' Form of the command MBP_FBLE, which only creates it, translates it and shows it (MBACommands, 008
''' TELVOVANCommands). Nothing else in any port calls it or names its controls, so it is the
''' plainest form: its caption and a Close button.
''' </summary>
Public Class frmFB

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

End Class
