''' <summary>
''' Proxy settings of the registration: server, port, user, password and domain in Ant112.dat (basProxy,
''' stored encrypted) and the flag HKCU Software\CALDATEC\UseProxy that makes the web-service calls use them.
''' </summary>
Public Class frmProxy
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The boxes sit at x 110, 26 px apart (tops 12 to 116), so each lines up with a label that the
    ''' constructor places at x 12, 3 px lower.
    ''' </summary>
    Friend WithEvents TextBoxServer As New TextBox With {.Name = "TextBoxServer", .Location = New Point(110, 12), .Size = New Size(200, 20)}
    Friend WithEvents TextBoxPort As New TextBox With {.Name = "TextBoxPort", .Location = New Point(110, 38), .Size = New Size(60, 20)}
    Friend WithEvents TextBoxUser As New TextBox With {.Name = "TextBoxUser", .Location = New Point(110, 64), .Size = New Size(200, 20)}
    ''' <summary>
    ''' UseSystemPasswordChar only masks the display; the load fills this box with the decrypted
    ''' stored password.
    ''' </summary>
    Friend WithEvents TextBoxPassword As New TextBox With {.Name = "TextBoxPassword", .Location = New Point(110, 90), .Size = New Size(200, 20), .UseSystemPasswordChar = True}
    Friend WithEvents TextBoxDomain As New TextBox With {.Name = "TextBoxDomain", .Location = New Point(110, 116), .Size = New Size(200, 20)}
    Friend WithEvents CheckBoxUseProxy As New CheckBox With {.Name = "CheckBoxUseProxy", .Text = "Proxy verwenden", .Location = New Point(110, 142), .AutoSize = True}
    Friend WithEvents OK_Button As New Button With {.Name = "OK_Button", .Text = "OK", .Location = New Point(154, 172), .Size = New Size(75, 23)}
    ''' <summary>
    ''' A button with DialogResult Cancel closes the dialog without OK_Button_Click running, so
    ''' nothing is written.
    ''' </summary>
    Friend WithEvents Cancel_Button As New Button With {.Name = "Cancel_Button", .Text = "Abbrechen", .Location = New Point(235, 172), .Size = New Size(75, 23), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Me.Text = "Proxy-Einstellungen"
        Me.ClientSize = New Size(322, 205)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        ' Enter presses OK_Button and Esc presses Cancel_Button.
        Me.AcceptButton = OK_Button
        Me.CancelButton = Cancel_Button
        Dim y As Integer = 15
        ' The label order must match the box order above: y runs 15, 41, 67, 93, 119.
        For Each t As String In {"Server", "Port", "Benutzer", "Passwort", "Domäne"}
            Me.Controls.Add(New Label With {.Text = t, .Location = New Point(12, y), .AutoSize = True})
            y += 26
        Next
        Me.Controls.AddRange(New Control() {TextBoxServer, TextBoxPort, TextBoxUser, TextBoxPassword, TextBoxDomain, CheckBoxUseProxy, OK_Button, Cancel_Button})
    End Sub

    Private Sub frmProxy_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim pd As basProxy.New_ProxyDetails = basProxy.getValues()
        TextBoxServer.Text = basEncrypt.Decrypt(pd.ServerName)
        ' A stored port of 0 shows as an empty box, and OK_Button_Click turns an empty box back
        ' into 0 through Val.
        TextBoxPort.Text = If(pd.ServerPort = 0, "", CStr(pd.ServerPort))
        TextBoxUser.Text = basEncrypt.Decrypt(pd.UserName)
        TextBoxPassword.Text = basEncrypt.Decrypt(pd.Password)
        TextBoxDomain.Text = basEncrypt.Decrypt(pd.Domain)
        ' The check box follows the registry flag, not Ant112.dat. Only the exact text "True"
        ' checks it, which is what CStr(True) in OK_Button_Click writes.
        CheckBoxUseProxy.Checked = (basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\UseProxy") = "True")
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        ' Val reads the leading number and stops at the first non-digit, so "8080x" gives 8080 and
        ' "" gives 0; CInt then makes it an Integer.
        basProxy.writeValues(TextBoxServer.Text, CInt(Val(TextBoxPort.Text)), TextBoxUser.Text, TextBoxPassword.Text, TextBoxDomain.Text, CheckBoxUseProxy.Checked)
        ' The key is created first so that, on a first run, the value below has a key to go in.
        basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC")
        basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\UseProxy", CStr(CheckBoxUseProxy.Checked))
        ' Setting DialogResult to OK tells the ShowDialog caller that the settings were saved.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
