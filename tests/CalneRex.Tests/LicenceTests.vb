Imports ZwcadStandin

''' <summary>Job 3: a gated command without a licence starts TelreVia.exe (waiting for it) and refuses.</summary>
Public Class LicenceTests

    ''' <summary>Kills the first TelreVia.exe process that appears within the time; True when one appeared.</summary>
    Private Shared Function KillTelreVia(seconds As Integer) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do While Now < until
            For Each p As Process In Process.GetProcesses()
                Dim cmd As String = ""
                Try
                    cmd = File.ReadAllText("/proc/" & p.Id & "/cmdline")
                Catch ex As Exception
                End Try
                If cmd.Contains("TelreVia.exe") Then
                    p.Kill()
                    Return True
                End If
            Next
            Threading.Thread.Sleep(100)
        Loop
        Return False
    End Function

    <Fact>
    Public Sub GatedCommand_WithoutLicence_StartsTelreVia_AndRefuses()
        If RanInChild(GetType(LicenceTests)) Then Return
        Dim started As Boolean = False
        Dim watcher As New Threading.Thread(Sub() started = KillTelreVia(60))
        watcher.IsBackground = True
        watcher.Start()
        ' The launcher's start command (Powertools palette, licence level 3).
        Run("CALDATEC-POWERTOOLS")
        watcher.Join(60000)
        Assert.True(started, "TelreVia.exe was not started")
        Assert.Empty(Host.Errors)
        Assert.Null(ModuleField("basInit", "psPowertools"))
        Assert.False(CBool(ModuleField("Common", "RegChecked")))
    End Sub

End Class
