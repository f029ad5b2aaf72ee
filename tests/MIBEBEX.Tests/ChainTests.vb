Imports Xunit

''' <summary>Launcher -> ZWCAD stand-in host -> plug-in, as a user starts the whole chain.</summary>
Public Class ChainTests

    ''' <summary>Kills the first TelreVia.exe started from the folder; True when one appeared before stopped.</summary>
    Private Shared Function KillTelreVia(ByVal folder As String, ByVal stopped As Func(Of Boolean)) As Boolean
        Do Until stopped()
            For Each p As Process In Process.GetProcesses()
                Dim cmd As String = ""
                Try
                    cmd = IO.File.ReadAllText("/proc/" & p.Id & "/cmdline")
                Catch ex As Exception
                End Try
                If cmd.Contains(IO.Path.Combine(folder, "TelreVia.exe")) Then
                    p.Kill()
                    Return True
                End If
            Next
            Threading.Thread.Sleep(50)
        Loop
        Return False
    End Function

    <Fact>
    Public Sub Launcher_StartsTheStandinHost_WhichLoadsThePluginAndRunsItsStartCommand()
        Using s As New LauncherSetup(wholeInstall:=True)
            s.InstallStandin()
            Dim licence As Boolean = False, ended As Boolean = False
            Dim watcher As New Threading.Thread(Sub() licence = KillTelreVia(s.StartupDir, Function() ended)) With {.IsBackground = True}
            watcher.Start()
            ' Started from another folder, as "mono install/MIBEBEX.exe" from the repository's root: the CAD finds the
            ' plug-in on its search path only, where the launcher puts its folder (the CAD's own folder zwcad\ lies inside it).
            ' The run ends with the host, which waits for TelreVia.exe.
            Dim o As List(Of String) = s.Run(script:="OK", workDir:=s.Root)
            ended = True
            watcher.Join()
            Assert.Equal("SELECT|ZWCAD+ 2015||", o(0))
            Dim mnl As String = o.Single(Function(l) l.StartsWith("loading ")).Substring(8)
            Assert.Equal({"(command ""netload"" ""MBA-ToolsZW2015.dll"")", "(command ""CALDATEC-POWERTOOLS"")"}, IO.File.ReadAllLines(mnl).Where(Function(l) l.StartsWith("(command")))
            ' The start command is gated: without a licence the plug-in starts the registration program.
            Assert.True(licence, String.Join(vbLf, o))
        End Using
    End Sub

End Class
