Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwcadStandin

''' <summary>
''' Runs a test with the plug-in loaded into the stand-in host. Mono reads HOME (the registry) once per process
''' and the plug-in keeps its state in modules, so each test runs in a child xunit.console with a temporary HOME,
''' MONO_REGISTRY_PATH and TMPDIR of its own; there a new drawing is opened and install/MBA-ToolsZW2015.dll is
''' loaded as NETLOAD does (Initialize runs).
''' </summary>
Friend Module PluginRun

    Private Const ChildVar As String = "CALNEREX_TESTS_HOME"

    ''' <summary>The repository's install folder, where the build puts the plug-in.</summary>
    ReadOnly Property InstallDir As String
        Get
            Return IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(PluginRun).Assembly.Location), "..", "..", "..", "install"))
        End Get
    End Property

    ''' <summary>The child's temporary folder (HOME and TMPDIR).</summary>
    ReadOnly Property Home As String
        Get
            Return Environment.GetEnvironmentVariable(ChildVar)
        End Get
    End Property

    ''' <summary>What the host wrote (messages, prompts) during the test.</summary>
    Public Output As StringWriter

    ''' <summary>The loaded plug-in assembly.</summary>
    Public Plugin As Assembly

    ''' <summary>
    ''' In the test run: runs the calling test in a child process, asserts that it passed and returns True.
    ''' In the child: runs before (e.g. registry values an installation has), opens a drawing, loads the plug-in,
    ''' returns False, and the test goes on with its body.
    ''' </summary>
    Function RanInChild(testClass As Type, Optional before As Action = Nothing, <CallerMemberName> Optional method As String = "") As Boolean
        If Home IsNot Nothing Then
            If before IsNot Nothing Then before()
            ' The folder of the installation's prefix (licence, language file), which the launcher makes before it
            ' starts the CAD: the palettes' translation writes the language file there.
            Directory.CreateDirectory(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CALDATEC", "PWT10"))
            Output = New StringWriter()
            Host.Output = Output
            Host.NewDocument()
            Plugin = Host.LoadPlugin(IO.Path.Combine(InstallDir, "MBA-ToolsZW2015.dll"))
            Return False
        End If
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "calnerex_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim runner As String = Environment.GetCommandLineArgs()(0)
            If Not runner.EndsWith("xunit.console.exe", StringComparison.OrdinalIgnoreCase) Then
                Dim pkgs As String = If(Environment.GetEnvironmentVariable("NUGET_PACKAGES"),
                                        IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".nuget", "packages"))
                runner = IO.Path.Combine(pkgs, "xunit.runner.console", "2.9.3", "tools", "net472", "xunit.console.exe")
            End If
            Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" -method ""{2}.{3}"" -parallel none -noshadow -noappdomain -nologo",
                                                                  runner, testClass.Assembly.Location, testClass.FullName, method))
            psi.UseShellExecute = False
            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True
            psi.EnvironmentVariables("HOME") = dir
            psi.EnvironmentVariables("TMPDIR") = dir
            psi.EnvironmentVariables("MONO_REGISTRY_PATH") = IO.Path.Combine(dir, "machine")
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

    ''' <summary>Runs a command line in the active drawing, with answers for its prompts (one per line).</summary>
    Sub Run(commandLine As String, ParamArray answers As String())
        Host.Input = New StringReader(String.Join(vbLf, answers) & vbLf)
        Host.Execute(commandLine)
    End Sub

    ReadOnly Property Db As Database
        Get
            Return Application.DocumentManager.MdiActiveDocument.Database
        End Get
    End Property

    ''' <summary>The layer called name in the active drawing, or Nothing.</summary>
    Function Layer(name As String) As LayerTableRecord
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim lt As LayerTable = CType(tr.GetObject(Db.LayerTableId, OpenMode.ForRead), LayerTable)
            If Not lt.Has(name) Then Return Nothing
            Return CType(tr.GetObject(lt(name), OpenMode.ForRead), LayerTableRecord)
        End Using
    End Function

    ''' <summary>The current layer's name (CLAYER).</summary>
    Function CurrentLayer() As String
        Return CStr(Application.GetSystemVariable("CLAYER"))
    End Function

    ''' <summary>A line on layer lay in model space; returns its handle as the command line names it.</summary>
    Function AddLine(lay As String) As String
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim lt As LayerTable = CType(tr.GetObject(Db.LayerTableId, OpenMode.ForWrite), LayerTable)
            If Not lt.Has(lay) Then
                Dim l As New LayerTableRecord()
                l.Name = lay
                lt.Add(l)
                tr.AddNewlyCreatedDBObject(l, True)
            End If
            tr.Commit()
        End Using
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = CType(tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ms As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim ln As New Line(New ZwSoft.ZwCAD.Geometry.Point3d(0, 0, 0), New ZwSoft.ZwCAD.Geometry.Point3d(10, 0, 0))
            ms.AppendEntity(ln)
            tr.AddNewlyCreatedDBObject(ln, True)
            ln.Layer = lay
            tr.Commit()
            Return ln.Handle.ToString()
        End Using
    End Function

    ''' <summary>A variable of one of the plug-in's modules (e.g. basInit.psPowertools; WithEvents ones are properties).</summary>
    Function ModuleField(moduleName As String, field As String) As Object
        Dim t As Type = Plugin.GetType("CalneRex." & moduleName, True)
        Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static
        Dim f As FieldInfo = t.GetField(field, flags)
        If f IsNot Nothing Then Return f.GetValue(Nothing)
        Return t.GetProperty(field, flags).GetValue(Nothing)
    End Function

End Module
