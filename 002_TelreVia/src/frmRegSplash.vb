''' <summary>
''' Start form. Once shown it runs the licence check (basRegister.Main) and shows the licence it found; it
''' closes itself after a moment, or as soon as the registration form takes over (CloseSplash). The button
''' replaces an existing registration (Main "Reset").
''' </summary>
Public Class frmRegSplash
    Inherits System.Windows.Forms.Form

    Public BasReg As basRegister
    Friend WithEvents LabelTitle As New Label With {.Name = "LabelTitle", .Text = "Caldatec Registration", .Font = New Font("Microsoft Sans Serif", 12.0!, FontStyle.Bold), .Location = New Point(12, 12), .AutoSize = True}
    Friend WithEvents LabelInfo As New Label With {.Name = "LabelInfo", .Text = "", .Location = New Point(14, 44), .Size = New Size(376, 60)}
    Friend WithEvents ButtonReset As New Button With {.Name = "ButtonReset", .Text = "Bestehende Registrierung ersetzen", .Location = New Point(14, 110), .Size = New Size(220, 23), .Visible = False}
    Private WithEvents CloseTimer As New Timer With {.Interval = 4000}
    Private SplashClosed As Boolean = False

    Public Sub New()
        Me.Text = "Caldatec Registration"
        Me.ClientSize = New Size(400, 145)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Controls.AddRange(New Control() {LabelTitle, LabelInfo, ButtonReset})
    End Sub

    ''' <summary>Hides the splash for good: the registration form takes over.</summary>
    Public Sub CloseSplash()
        SplashClosed = True
        Me.Hide()
    End Sub

    Private Sub frmRegSplash_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Me.Refresh()
        BasReg = New basRegister
        BasReg.Main()
        If SplashClosed Or Me.IsDisposed Then
            ' The registration form took over and ended the program inside its dialog; under Mono that quit went to
            ' the dialog's loop and the closed windows, and this loop runs on: a live window of this thread takes it.
            EndLoop()
        Else
            ButtonReset.Visible = (LabelInfo.Text <> "")
            CloseTimer.Start()
        End If
    End Sub

    Private Sub EndLoop()
        Dim ender As New Form
        Dim window As IntPtr = ender.Handle ' its window (CreateControl makes none for a hidden form), which the quit needs
        My.Application.ApplicationContext.MainForm = ender
        My.Application.ApplicationContext.ExitThread()
    End Sub

    Private Sub CloseTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles CloseTimer.Tick
        CloseTimer.Stop()
        Me.Close()
    End Sub

    Private Sub ButtonReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonReset.Click
        CloseTimer.Stop()
        BasReg.Main("Reset")
        EndLoop()
    End Sub

End Class
