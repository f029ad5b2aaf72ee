Imports System.IO
Imports System.Runtime.CompilerServices
Imports Xunit

''' <summary>
''' Runs a test of the registration program in processes of its own. Mono mishandles several WinForms program
''' runs in one process and reads HOME (the registry) once, so each test re-runs itself in a child xunit.console
''' for each of its phases (one program run each). The child runs from a temporary installation: a copy of the
''' install folder's TelreVia.exe with its libraries, its configuration (the web-service address on a free port
''' of this machine), the licence-server stand-in (RegService, which reads that address) and a LIMInfo.ini with a
''' prefix of this test alone, so the program's startup folder is that copy and its licence folder
''' (CommonApplicationData\CALDATEC\&lt;prefix&gt;, fixed /usr/share under Mono) is the test's own. All phases of a
''' test share the copy, a temporary HOME (HKCU, the desktop), MONO_REGISTRY_PATH (HKLM) and TMPDIR. Afterwards
''' the test's licence folder and whatever else the program wrote under CommonApplicationData are removed.
''' </summary>
Friend Module ProgramRun

    Private Const DirVar As String = "TELREVIA_TESTS_DIR"
    Private Const PhaseVar As String = "TELREVIA_TESTS_PHASE"
    Private Const PhaseTimeout As Integer = 300000

    ''' <summary>The repository (the test assembly lies in tests/TelreVia.Tests/bin).</summary>
    ReadOnly Property Repo As String
        Get
            Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(ProgramRun).Assembly.Location), "..", "..", ".."))
        End Get
    End Property

    ''' <summary>In the child: the test's temporary folder (app = the installation, home = HOME).</summary>
    ReadOnly Property TestDir As String
        Get
            Return Environment.GetEnvironmentVariable(DirVar)
        End Get
    End Property

    ''' <summary>In the child: the phase being run (1, 2, ...).</summary>
    ReadOnly Property Phase As Integer
        Get
            Return CInt(Environment.GetEnvironmentVariable(PhaseVar))
        End Get
    End Property

    ReadOnly Property AppDir As String
        Get
            Return Path.Combine(TestDir, "app")
        End Get
    End Property

    ReadOnly Property CommonData As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        End Get
    End Property

    ''' <summary>The prefix of this test's installation (LIMInfo.ini [Installation] Prefix).</summary>
    ReadOnly Property Prefix As String
        Get
            Return File.ReadAllLines(Path.Combine(AppDir, "LIMInfo.ini")).Single(Function(l) l.StartsWith("Prefix=")).Substring(7)
        End Get
    End Property

    ReadOnly Property LicFolder As String
        Get
            Return Path.Combine(CommonData, "CALDATEC", Prefix)
        End Get
    End Property

    ReadOnly Property LicFile As String
        Get
            Return Path.Combine(LicFolder, "lic_N.xml")
        End Get
    End Property

    ReadOnly Property BmpFile As String
        Get
            Return Path.Combine(LicFolder, "Layout-View.bmp")
        End Get
    End Property

    ReadOnly Property Desktop As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        End Get
    End Property

    ''' <summary>The shared proxy settings file of the program (basProxy).</summary>
    ReadOnly Property ProxyFile As String
        Get
            Return Path.Combine(CommonData, "ANTLOG", "Ant112.dat")
        End Get
    End Property

    ''' <summary>The web-service address of the installation's configuration.</summary>
    ReadOnly Property Endpoint As String
        Get
            Return XDocument.Load(Path.Combine(AppDir, "TelreVia.exe.config")).Descendants("endpoint").Single().Attribute("address").Value
        End Get
    End Property

    Private m_Server As Process
    Private ReadOnly m_ServerLog As New List(Of String)

    ''' <summary>
    ''' In the test run: runs the calling test in a child process for each phase, asserts that each passed,
    ''' cleans up and returns True. In the child: starts the licence-server stand-in and returns False; the test
    ''' goes on with the body of its Phase. proxyFile: the test writes the program's shared proxy settings file,
    ''' which is set aside before and put back after.
    ''' </summary>
    Function RanInChild(testClass As Type, Optional phases As Integer = 1, Optional proxyFile As Boolean = False, <CallerMemberName> Optional method As String = "") As Boolean
        If TestDir IsNot Nothing Then
            StartServer()
            Return False
        End If
        Dim dir As String = Path.Combine(Path.GetTempPath(), "telrevia_" & Guid.NewGuid().ToString("N"))
        Dim prefix As String = "PWTT" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim caldatec As String = Path.Combine(CommonData, "CALDATEC")
        Dim permits As String = Path.Combine(caldatec, "BralelixPermits.info")
        Dim antlog As String = Path.Combine(CommonData, "ANTLOG")
        Dim proxyPath As String = Path.Combine(antlog, "Ant112.dat")
        Dim hadCaldatec As Boolean = Directory.Exists(caldatec), hadPermits As Boolean = File.Exists(permits)
        Dim hadAntlog As Boolean = Directory.Exists(antlog), asideProxy As String = Path.Combine(dir, "Ant112.dat.aside")
        Try
            Install(dir, prefix)
            If proxyFile AndAlso File.Exists(proxyPath) Then File.Move(proxyPath, asideProxy)
            For p As Integer = 1 To phases
                RunChild(dir, p, testClass, method)
            Next
        Finally
            Try
                If Directory.Exists(Path.Combine(caldatec, prefix)) Then Directory.Delete(Path.Combine(caldatec, prefix), True)
                If Not hadPermits AndAlso File.Exists(permits) Then File.Delete(permits)
                If Not hadCaldatec AndAlso Directory.Exists(caldatec) AndAlso Not Directory.EnumerateFileSystemEntries(caldatec).Any() Then Directory.Delete(caldatec)
                If proxyFile Then
                    If File.Exists(proxyPath) Then File.Delete(proxyPath)
                    If File.Exists(asideProxy) Then File.Move(asideProxy, proxyPath)
                    If Not hadAntlog AndAlso Directory.Exists(antlog) AndAlso Not Directory.EnumerateFileSystemEntries(antlog).Any() Then Directory.Delete(antlog)
                End If
            Finally
                Try
                    Directory.Delete(dir, True)
                Catch ex As Exception
                End Try
            End Try
        End Try
        Return True
    End Function

    ' The temporary installation: the program's files from install/ (its configuration with a free port), the
    ' stand-in server, the dialog driver and the test runner beside them, LIMInfo.ini with the test's prefix.
    Private Sub Install(ByVal dir As String, ByVal prefix As String)
        Dim app As String = Path.Combine(dir, "app"), install As String = Path.Combine(Repo, "install")
        Directory.CreateDirectory(Path.Combine(app, "RegService"))
        Directory.CreateDirectory(Path.Combine(dir, "home", "Desktop"))
        Directory.CreateDirectory(Path.Combine(dir, "tmp"))
        For Each f As String In {"TelreVia.exe", "ANT_CheckReg.dll", "ANT_Trans.dll", "Ant112.dat", "System.Resources.Extensions.dll", "System.Memory.dll",
                                 "System.Buffers.dll", "System.Runtime.CompilerServices.Unsafe.dll", "System.Numerics.Vectors.dll", Path.Combine("RegService", "RegService.exe")}
            File.Copy(Path.Combine(install, f), Path.Combine(app, f))
        Next
        File.Copy(Path.Combine(Repo, "tests", "LauncherDriver", "bin", "LauncherDriver.exe"), Path.Combine(app, "LauncherDriver.exe"))
        For Each f As String In Directory.GetFiles(Path.GetDirectoryName(Runner), "*.dll").Concat({Runner})
            File.Copy(f, Path.Combine(app, Path.GetFileName(f)))
        Next
        File.WriteAllText(Path.Combine(app, "LIMInfo.ini"), "[Installation]" & vbCrLf & "Prefix=" & prefix & vbCrLf)
        Dim port As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim config As XDocument = XDocument.Load(Path.Combine(install, "TelreVia.exe.config"))
        Dim endpoint As XAttribute = config.Descendants("endpoint").Single().Attribute("address")
        ' This machine by its name: a proxy is never asked for a loopback address.
        endpoint.Value = New UriBuilder(endpoint.Value) With {.Host = Net.Dns.GetHostName(), .Port = port}.Uri.ToString()
        ' The program's configuration, also as that of the runner and of the driver that run it in their process.
        For Each exe As String In {"TelreVia.exe", Path.GetFileName(Runner), "LauncherDriver.exe"}
            config.Save(Path.Combine(app, exe & ".config"))
        Next
    End Sub

    Private ReadOnly Property Runner As String
        Get
            Dim r As String = Environment.GetCommandLineArgs()(0)
            If r.EndsWith("xunit.console.exe", StringComparison.OrdinalIgnoreCase) Then Return Path.GetFullPath(r)
            Dim pkgs As String = If(Environment.GetEnvironmentVariable("NUGET_PACKAGES"),
                                    Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".nuget", "packages"))
            Return Path.Combine(pkgs, "xunit.runner.console", "2.9.3", "tools", "net472", "xunit.console.exe")
        End Get
    End Property

    Private Sub RunChild(ByVal dir As String, ByVal p As Integer, ByVal testClass As Type, ByVal method As String)
        Dim app As String = Path.Combine(dir, "app")
        Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" -method ""{2}.{3}"" -parallel none -noshadow -noappdomain -nologo",
                                                              Path.Combine(app, Path.GetFileName(Runner)), testClass.Assembly.Location, testClass.FullName, method))
        psi.UseShellExecute = False
        psi.WorkingDirectory = app
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.EnvironmentVariables("HOME") = Path.Combine(dir, "home")
        psi.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(dir, "home", ".config")
        psi.EnvironmentVariables("TMPDIR") = Path.Combine(dir, "tmp")
        psi.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(dir, "machine")
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        psi.EnvironmentVariables(DirVar) = dir
        psi.EnvironmentVariables(PhaseVar) = p.ToString()
        Dim output As New Text.StringBuilder
        Dim logged As Func(Of String) = Function()
                                            SyncLock output
                                                Return output.ToString()
                                            End SyncLock
                                        End Function
        Using child As Process = Process.Start(psi)
            Dim add As DataReceivedEventHandler = Sub(s, e)
                                                      If e.Data IsNot Nothing Then SyncLock output : output.AppendLine(e.Data) : End SyncLock
                                                  End Sub
            AddHandler child.OutputDataReceived, add
            AddHandler child.ErrorDataReceived, add
            child.BeginOutputReadLine()
            child.BeginErrorReadLine()
            Dim until As Date = Now.AddMilliseconds(PhaseTimeout)
            Do Until child.WaitForExit(5000)
                If Now > until Then
                    child.Kill()
                    child.WaitForExit()
                    Assert.Fail("phase " & p & ": child test run timed out" & vbLf & logged())
                End If
                ' Mono at times stays in its shutdown after the run has ended (its main thread waits for threads that
                ' have already ended); a SIGQUIT wakes it, it prints a thread dump and ends as usual.
                If logged().Contains("Total: 1,") Then Mono.Unix.Native.Syscall.kill(child.Id, Mono.Unix.Native.Signum.SIGQUIT)
            Loop
            child.WaitForExit()
            Dim log As String = logged()
            ' The child's own summary decides: Mono may throw at shutdown after it (a non-zero exit code).
            Assert.True(log.Contains("Total: 1, Errors: 0, Failed: 0, Skipped: 0"), "phase " & p & ": " & log)
        End Using
    End Sub

    ' The licence-server stand-in of the installation, on the address of its configuration; it ends with this
    ' process (--parent) and is stopped when the process exits.
    Private Sub StartServer()
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDir, "RegService", "RegService.exe") & """ --parent " & Process.GetCurrentProcess().Id) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        m_Server = Process.Start(psi)
        AddHandler m_Server.OutputDataReceived, Sub(s, e)
                                                    If e.Data IsNot Nothing Then SyncLock m_ServerLog : m_ServerLog.Add(e.Data) : End SyncLock
                                                End Sub
        m_Server.BeginOutputReadLine()
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub()
                                                            Try
                                                                If Not m_Server.HasExited Then m_Server.Kill()
                                                            Catch ex As Exception
                                                            End Try
                                                        End Sub
        Dim until As Date = Now.AddSeconds(60)
        Do Until ServerLog.Any(Function(l) l.StartsWith("RegService listening")) OrElse m_Server.HasExited OrElse Now > until
            Threading.Thread.Sleep(100)
        Loop
        If Not ServerLog.Any(Function(l) l.StartsWith("RegService listening")) Then
            Throw New InvalidOperationException("the licence-server stand-in did not start: " & If(m_Server.HasExited, m_Server.StandardError.ReadToEnd(), "no answer"))
        End If
    End Sub

    ''' <summary>The lines the server printed so far (one per request: "operation: refused").</summary>
    ReadOnly Property ServerLog As List(Of String)
        Get
            SyncLock m_ServerLog
                Return m_ServerLog.ToList()
            End SyncLock
        End Get
    End Property

    ''' <summary>How often the server logged this line, after waiting up to 60 s for it to reach count.</summary>
    Function ServerLogged(ByVal line As String, Optional ByVal count As Integer = 1) As Integer
        Dim until As Date = Now.AddSeconds(60)
        Do While ServerLog.Where(Function(l) l = line).Count() < count AndAlso Now < until
            Threading.Thread.Sleep(50)
        Loop
        Return ServerLog.Where(Function(l) l = line).Count()
    End Function

    ''' <summary>Sets the installer's InstallDate in HKLM (days ago; Nothing: none), as the trial serial reads it.</summary>
    Sub SetInstallDate(ByVal installedDaysAgo As Integer?)
        Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{7B277417-5BB5-4D87-8742-471043BCC14D}")
            If installedDaysAgo.HasValue Then k.SetValue("InstallDate", Today.AddDays(-installedDaysAgo.Value).ToString("yyyyMMdd")) Else k.DeleteValue("InstallDate", False)
        End Using
    End Sub

    ''' <summary>
    ''' Runs the installed program as a separate process, TelreVia.exe args, started through the dialog driver
    ''' beside it (which answers each message box with its first button); returns the message boxes' texts.
    ''' </summary>
    Function RunProgramProcess(ByVal args As String) As List(Of String)
        Dim psi As New ProcessStartInfo("mono", "LauncherDriver.exe " & args) With {.WorkingDirectory = AppDir, .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True}
        psi.EnvironmentVariables("DRIVER_TARGET") = "TelreVia.exe"
        Using p As Process = Process.Start(psi)
            p.StandardInput.Close()
            Dim output = p.StandardOutput.ReadToEndAsync()
            If Not p.WaitForExit(120000) Then
                p.Kill()
                Assert.Fail("TelreVia.exe " & args & " did not end")
            End If
            Return output.Result.Split(New Char() {ChrW(10)}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.TrimEnd(ChrW(13))).
                Where(Function(l) l.StartsWith("MSG|") OrElse l.StartsWith("EXCEPTION|")).Select(Function(l) If(l.StartsWith("MSG|"), l.Substring(l.IndexOf("|"c, 4) + 1), l)).ToList()
        End Using
    End Function

End Module
