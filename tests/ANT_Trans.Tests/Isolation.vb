''' <summary>
''' Mono keeps HKCU under $HOME/.mono/registry and reads HOME once per process. Each test therefore runs in a
''' child xunit.console with a HOME and MONO_REGISTRY_PATH of its own (a new temporary folder), so the tests
''' neither see nor touch the registry of the user or of other tests.
''' </summary>
Friend Module Isolation

    Private Const ChildVar As String = "ANT_TRANS_TESTS_HOME"

    ''' <summary>The child's temporary HOME; the tests keep their XML files there too.</summary>
    ReadOnly Property Home As String
        Get
            Return Environment.GetEnvironmentVariable(ChildVar)
        End Get
    End Property

    ''' <summary>
    ''' In the test run: runs the calling test in a child process, asserts that it passed and returns True.
    ''' In the child: returns False, and the test goes on with its body.
    ''' </summary>
    Function RanInChild(testClass As Type, <CallerMemberName> Optional method As String = "") As Boolean
        If Home IsNot Nothing Then Return False
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ant_trans_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim runner As String = Environment.GetCommandLineArgs()(0)
            If Not runner.EndsWith("xunit.console.exe", StringComparison.OrdinalIgnoreCase) Then
                Dim pkgs As String = If(Environment.GetEnvironmentVariable("NUGET_PACKAGES"),
                                        Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".nuget", "packages"))
                runner = Path.Combine(pkgs, "xunit.runner.console", "2.9.3", "tools", "net472", "xunit.console.exe")
            End If
            Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" -method ""{2}.{3}"" -parallel none -noshadow -noappdomain -nologo",
                                                                  runner, testClass.Assembly.Location, testClass.FullName, method))
            psi.UseShellExecute = False
            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True
            psi.EnvironmentVariables("HOME") = dir
            psi.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(dir, "machine")
            psi.EnvironmentVariables("MONO_IOMAP") = "all"
            psi.EnvironmentVariables(ChildVar) = dir
            Using p As Process = Process.Start(psi)
                Dim out = p.StandardOutput.ReadToEndAsync()
                Dim err = p.StandardError.ReadToEndAsync()
                If Not p.WaitForExit(180000) Then
                    p.Kill()
                    p.WaitForExit()
                    Assert.Fail("child test run timed out" & vbLf & out.Result & err.Result)
                End If
                p.WaitForExit()
                Dim log As String = out.Result & err.Result
                ' The child's own summary decides: Mono may throw at shutdown after it (a non-zero exit code).
                Assert.True(log.Contains("Total: 1, Errors: 0, Failed: 0, Skipped: 0"), log)
            End Using
        Finally
            Try
                Directory.Delete(dir, True)
            Catch ex As Exception
            End Try
        End Try
        Return True
    End Function

End Module
