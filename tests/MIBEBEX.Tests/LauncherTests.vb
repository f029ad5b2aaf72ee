Imports Xunit

''' <summary>What the launcher does, each part run as a user starts MIBEBEX.exe (Main -> MibeBex2.Start).</summary>
Public Class LauncherTests

    ''' <summary>
    ''' The message box the launcher shows when it offers no CAD, captioned with PWT10, the prefix
    ''' that LauncherSetup writes to LIMInfo.ini by default; a run that finds no CAD ends with it as
    ''' the driver's last line.
    ''' </summary>
    Private Const NoCad As String = "MSG|PWT10|Keine gültige CAD-Version gefunden Vorgang abgebrochen"
    ''' <summary>
    ''' The default profile's Config key that InstallZwcad seeds with ZWCAD=CadDir; the launcher
    ''' extends that search path.
    ''' </summary>
    Private Const Profile As String = "HKCU\Software\ZWSOFT\ZWCAD\2015\R2015\Profiles\Default\Config"

    <Fact>
    Public Sub Diag_ShowsTheStepMessages()
        Using s As New LauncherSetup()
            ' "diag" reaches the launcher as its argument through the driver; with no CAD
            ' registered, the step messages come first and NoCad last.
            Dim o As List(Of String) = s.Run("diag")
            Assert.Equal("MSG|MIBEBEX|Diag-mode enabled", o(0))
            Assert.Contains("MSG|MIBEBEX|LIMInfo.ini Prefix = PWT10", o)
            Assert.Contains("MSG|MIBEBEX|Versions = 0", o)
            Assert.Equal(NoCad, o.Last)
        End Using
    End Sub

    <Fact>
    Public Sub En_TranslatesTheLauncherTextsFromTheFirstLanguageColumn()
        Using s As New LauncherSetup()
            ' One row: module, component, the original German text, then the English text; only
            ' the first part of the message is translated, and "Vorgang abgebrochen" stays as it
            ' is.
            s.WriteLanguages({"English"}, {"MibeBex2.MibeBex2", "VA_txNoAcad", "Keine gültige CAD-Version gefunden", "No valid CAD version found"})
            Assert.Equal(NoCad, s.Run().Last)
            Assert.Equal("MSG|PWT10|No valid CAD version found Vorgang abgebrochen", s.Run("En").Last)
        End Using
    End Sub

    <Fact>
    Public Sub Prefix_FromLimInfoIni_NamesTheDefaultLanguageFile()
        ' With no stored xmlPath the launcher writes one; the file name takes the prefix's last
        ' two characters (XYZ42 gives LanguageM42.xml, PWT10 gives LanguageM10.xml).
        Using s As New LauncherSetup("XYZ42", storedXmlPath:=False)
            Dim o As List(Of String) = s.Run(dump:="HKCU\Software\CALDATEC\XYZ42|xmlPath")
            Assert.EndsWith("\CALDATEC\XYZ42\LanguageM42.xml", o.Last)
            Assert.StartsWith("REG|HKCU\Software\CALDATEC\XYZ42|xmlPath|" & Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), o.Last)
        End Using
    End Sub

    <Fact>
    Public Sub Prefix_EmptyInLimInfoIni_TakesTheDefaultAndWritesItBack()
        ' An empty prefix falls back to PWT10, which is also written back into LIMInfo.ini.
        Using s As New LauncherSetup("", storedXmlPath:=False)
            Dim o As List(Of String) = s.Run(dump:="HKCU\Software\CALDATEC\PWT10|xmlPath")
            Assert.EndsWith("\CALDATEC\PWT10\LanguageM10.xml", o.Last)
            Assert.Contains("Prefix=PWT10", IO.File.ReadAllLines(IO.Path.Combine(s.StartupDir, "LIMInfo.ini")))
        End Using
    End Sub

    <Fact>
    Public Sub Translation_AddsTheLaunchersMissingTextsToTheXml()
        Using s As New LauncherSetup()
            ' A table with the header row only; the run must append the launcher's own texts with
            ' their German originals and keep row 0 as the language-name row.
            s.WriteLanguages({"English"})
            s.Run()
            Dim ds As New DataSet()
            ds.ReadXml(s.XmlPath)
            Dim row As DataRow = ds.Tables("Dialog").Select("Component='VA_txNoAcad'").Single()
            Assert.Equal("Keine gültige CAD-Version gefunden", row("Original"))
            Assert.Equal("English", ds.Tables("Dialog").Rows(0)("English"))
        End Using
    End Sub

    <Fact>
    Public Sub Selection_ListsTheInstalledCadWithItsPluginAndTheLanguages()
        Using s As New LauncherSetup()
            ' The default script CANCEL closes the version dialog, so the SELECT line is the only
            ' output and the CAD is never started.
            s.InstallZwcad()
            s.CopyShippedLanguages()
            Dim o As List(Of String) = s.Run()
            Assert.Equal({"SELECT|ZWCAD+ 2015|English,Español|English"}, o)
            Assert.False(s.CadStarted())
        End Using
    End Sub

    <Fact>
    Public Sub Selection_WithoutThePluginDll_SaysNoCadFound()
        Using s As New LauncherSetup()
            ' The registered CAD is offered only when MBA-ToolsZW2015.dll lies beside the
            ' launcher.
            s.InstallZwcad(withPlugin:=False)
            Assert.Equal({NoCad}, s.Run())
        End Using
    End Sub

    <Fact>
    Public Sub Ok_SavesTheChosenLanguageForThePlugin()
        Using s As New LauncherSetup()
            s.InstallZwcad()
            s.CopyShippedLanguages()
            ' The dump prints the stored value after the launcher's lines, so it is the last line;
            ' the test expects 5 for Español.
            Dim o As List(Of String) = s.Run(script:="LANG=Español;OK", dump:="HKCU\Software\CALDATEC\Translations|Language")
            Assert.Equal("REG|HKCU\Software\CALDATEC\Translations|Language|5", o.Last)
        End Using
    End Sub

    <Fact>
    Public Sub Ok_SetsUpTheCadProfile_Once()
        Using s As New LauncherSetup()
            s.InstallZwcad()
            Dim mnl As String = IO.Path.Combine(s.CadDir, "zwcad.mnl")
            IO.File.WriteAllText(mnl, "(princ)" & vbCrLf)
            IO.Directory.CreateDirectory(IO.Path.Combine(s.StartupDir, "Plotstyle"))
            IO.File.WriteAllText(IO.Path.Combine(s.StartupDir, "Plotstyle", "new.ctb"), "new")
            IO.File.WriteAllText(IO.Path.Combine(s.StartupDir, "Plotstyle", "mine.ctb"), "shipped")
            IO.Directory.CreateDirectory(IO.Path.Combine(s.CadDir, "plotstyles"))
            IO.File.WriteAllText(IO.Path.Combine(s.CadDir, "plotstyles", "mine.ctb"), "edited")
            ' The second run must find everything already in place: the path holds StartupDir
            ' once, the mnl has each command once after its earlier content, and only missing plot
            ' styles are copied, so the edited mine.ctb is kept.
            s.Run(script:="OK")
            Dim o As List(Of String) = s.Run(script:="OK", dump:=Profile & "|ZWCAD")
            Assert.Equal("REG|" & Profile & "|ZWCAD|" & s.CadDir & ";" & s.StartupDir & ";", o.Last)
            Assert.Equal({"(princ)", "(command ""netload"" ""MBA-ToolsZW2015.dll"")", "(command ""CALDATEC-POWERTOOLS"")"}, IO.File.ReadAllLines(mnl))
            Assert.Equal("new", IO.File.ReadAllText(IO.Path.Combine(s.CadDir, "plotstyles", "new.ctb")))
            Assert.Equal("edited", IO.File.ReadAllText(IO.Path.Combine(s.CadDir, "plotstyles", "mine.ctb")))
        End Using
    End Sub

    <Fact>
    Public Sub Ok_WithoutAnMnl_CopiesTheTemplate()
        Using s As New LauncherSetup()
            s.InstallZwcad()
            ' Without zwcad.mnl in the CAD folder, the shipped PowertoolsZc2015.mnl is copied
            ' unchanged.
            s.Run(script:="OK")
            Assert.Equal(IO.File.ReadAllText(IO.Path.Combine(s.StartupDir, "PowertoolsZc2015.mnl")), IO.File.ReadAllText(IO.Path.Combine(s.CadDir, "zwcad.mnl")))
        End Using
    End Sub

    <Fact>
    Public Sub Ok_StartsTheCad_CancelDoesNot()
        Using s As New LauncherSetup()
            s.InstallZwcad()
            s.Run(script:="CANCEL")
            Assert.False(s.CadStarted())
            s.Run(script:="OK")
            Assert.True(s.CadStarted())
        End Using
    End Sub

End Class
