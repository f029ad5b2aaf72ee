''' <summary>
''' A temporary installation of the launcher: a copy of the install folder's launcher files (or of
''' all its files) with the dialog driver beside them (so the startup folder is this copy), its own
''' HOME and MONO_REGISTRY_PATH, and a CAD: a script that records its start, or the ZWCAD stand-in.
''' </summary>
Public Class LauncherSetup
    Implements IDisposable

    Public Shared ReadOnly Repo As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", ".."))
    Public ReadOnly Root As String = IO.Path.Combine(IO.Path.GetTempPath(), "mibebex-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly StartupDir As String = IO.Path.Combine(Root, "app")
    Public ReadOnly CadDir As String = IO.Path.Combine(Root, "cad")
    Public ReadOnly XmlPath As String = IO.Path.Combine(Root, "LanguageM10.xml")
    Public ReadOnly Registry As New List(Of String)

    ''' <param name="wholeInstall">copies the whole install folder (the plug-in and its parts, the ZWCAD stand-in in zwcad\ too)</param>
    Public Sub New(Optional ByVal prefix As String = "PWT10", Optional ByVal storedXmlPath As Boolean = True, Optional ByVal wholeInstall As Boolean = False)
        IO.Directory.CreateDirectory(StartupDir)
        IO.Directory.CreateDirectory(CadDir)
        Dim files() As String = {"MIBEBEX.exe", "ANT_Trans.dll", "System.Resources.Extensions.dll", "System.Memory.dll", "System.Buffers.dll", "System.Runtime.CompilerServices.Unsafe.dll", "System.Numerics.Vectors.dll", "PowertoolsZc2015.mnl"}
        Dim install As String = IO.Path.Combine(Repo, "install")
        If wholeInstall Then files = IO.Directory.GetFiles(install, "*", IO.SearchOption.AllDirectories).Select(Function(f) f.Substring(install.Length + 1)).ToArray()
        For Each f As String In files
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.Combine(StartupDir, f)))
            IO.File.Copy(IO.Path.Combine(install, f), IO.Path.Combine(StartupDir, f))
        Next
        IO.File.Copy(IO.Path.Combine(Repo, "tests", "LauncherDriver", "bin", "LauncherDriver.exe"), IO.Path.Combine(StartupDir, "LauncherDriver.exe"))
        IO.File.WriteAllText(IO.Path.Combine(StartupDir, "LIMInfo.ini"), "[Installation]" & vbCrLf & "Prefix=" & prefix & vbCrLf)
        If storedXmlPath Then Registry.Add("HKCU\Software\CALDATEC\" & prefix & "|xmlPath|" & XmlPath)
    End Sub

    ''' <summary>Registers ZWCAD+ 2015 as an installed CAD would, with the plug-in DLL beside the launcher.</summary>
    Public Sub InstallZwcad(Optional ByVal withPlugin As Boolean = True)
        Registry.Add("HKCU\Software\ZWSoft\ZWCAD\2015|CurVer|R2015")
        Registry.Add("HKLM\SOFTWARE\ZWSOFT\ZWCAD\2015\R2015|Location|" & CadDir)
        Registry.Add("HKCU\Software\ZWSOFT\ZWCAD\2015\R2015\Profiles||Default")
        Registry.Add("HKCU\Software\ZWSOFT\ZWCAD\2015\R2015\Profiles\Default\CommonSettings|MenuFile|" & IO.Path.Combine(CadDir, "zwcad.cuix"))
        Registry.Add("HKCU\Software\ZWSOFT\ZWCAD\2015\R2015\Profiles\Default\Config|ZWCAD|" & CadDir)
        Registry.Add("HKCU\Software\ZWSOFT\ZWCAD\2015\R2015\Profiles\Default\Config|PLOTSTYLETABLEPATH|" & IO.Path.Combine(CadDir, "plotstyles"))
        IO.File.WriteAllText(IO.Path.Combine(CadDir, "ZWCAD.exe"), "#!/bin/sh" & vbLf & "echo started > '" & IO.Path.Combine(CadDir, "started.txt") & "'" & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(CadDir, "ZWCAD.exe")).WaitForExit()
        If withPlugin Then IO.File.WriteAllText(IO.Path.Combine(StartupDir, "MBA-ToolsZW2015.dll"), "")
    End Sub

    ''' <summary>Installs the ZWCAD stand-in of the copied install folder (zwcad\ inside it) for this HOME as its install step does (registry keys, profile, menu).</summary>
    Public Sub InstallStandin()
        Dim psi As New ProcessStartInfo("mono", """" & IO.Path.Combine(StartupDir, "zwcad", "ZwHost.exe") & """ --install") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        SetEnvironment(psi)
        Using p As Process = Process.Start(psi)
            p.StandardOutput.ReadToEnd()
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>The launcher's translation table as the build ships it (English, Español, no texts).</summary>
    Public Sub CopyShippedLanguages()
        IO.File.Copy(IO.Path.Combine(Repo, "001_MIBEBEX", "src", "Data", "LanguageM10.xml"), XmlPath)
    End Sub

    ''' <summary>Writes the launcher's translation table: a header row with the language names and the given rows.</summary>
    Public Sub WriteLanguages(ByVal languages() As String, ParamArray rows()() As String)
        Dim ds As New DataSet("RsXml")
        Dim t As DataTable = ds.Tables.Add("Dialog")
        t.Columns.Add("ID", GetType(Integer)).AutoIncrement = True
        For Each c As String In {"Module", "Component", "Original"}.Concat(languages)
            t.Columns.Add(c, GetType(String))
        Next
        t.Rows.Add(New Object() {Nothing, "Language", "", "byCode"}.Concat(languages).ToArray())
        For Each r As String() In rows
            t.Rows.Add(New Object() {Nothing}.Concat(r).ToArray())
        Next
        ds.WriteXml(XmlPath, XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>
    ''' Runs the launcher as a user starts it and returns the driver's lines (with the output of
    ''' what it starts, until that ends: its standard input is closed).
    ''' </summary>
    Public Function Run(Optional ByVal args As String = "", Optional ByVal script As String = "CANCEL", Optional ByVal dump As String = "", Optional ByVal workDir As String = Nothing) As List(Of String)
        Dim psi As New ProcessStartInfo("mono", """" & IO.Path.Combine(StartupDir, "LauncherDriver.exe") & """ " & args) With {.WorkingDirectory = If(workDir, StartupDir), .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True}
        SetEnvironment(psi)
        psi.EnvironmentVariables("DRIVER_TARGET") = "MIBEBEX.exe"
        psi.EnvironmentVariables("DRIVER_SCRIPT") = script
        psi.EnvironmentVariables("DRIVER_REG") = String.Join(vbLf, Registry)
        psi.EnvironmentVariables("DRIVER_DUMP") = dump
        Using p As Process = Process.Start(psi)
            p.StandardInput.Close()
            Dim output As String = p.StandardOutput.ReadToEnd()
            If Not p.WaitForExit(60000) Then p.Kill()
            Return output.Split(New Char() {ChrW(10)}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.TrimEnd(ChrW(13))).ToList()
        End Using
    End Function

    Private Sub SetEnvironment(ByVal psi As ProcessStartInfo)
        psi.EnvironmentVariables("HOME") = IO.Path.Combine(Root, "home")
        psi.EnvironmentVariables("MONO_REGISTRY_PATH") = IO.Path.Combine(Root, "machine")
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
    End Sub

    ''' <summary>True once the stand-in CAD has recorded its start (it is started without waiting).</summary>
    Public Function CadStarted() As Boolean
        For i As Integer = 1 To 50
            If IO.File.Exists(IO.Path.Combine(CadDir, "started.txt")) Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            IO.Directory.Delete(Root, True)
        Catch ex As Exception
        End Try
    End Sub

End Class
