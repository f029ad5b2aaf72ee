Imports System.Reflection
Imports Microsoft.Win32
Imports ZwSoft.ZwCAD.Runtime
Imports ZwcadStandin

''' <summary>The host loads the plug-in (NETLOAD), registers its commands and runs Initialize.</summary>
Public Class StartTests

    <Fact>
    Public Sub Netload_RegistersEveryCommandAndLispFunction_AndInitializeRuns()
        If RanInChild(GetType(StartTests)) Then Return
        Assert.Empty(Host.Errors)
        Dim cmds As Type = Plugin.GetType("CalneRex.MBACommands", True)
        Dim names As New List(Of String), lisp As New List(Of String)
        For Each m As MethodInfo In cmds.GetMethods()
            names.AddRange(m.GetCustomAttributes(Of CommandMethodAttribute)().Select(Function(a) a.GlobalName))
            lisp.AddRange(m.GetCustomAttributes(Of LispFunctionAttribute)().Select(Function(a) a.GlobalName))
        Next
        Assert.True(names.Count > 70)
        Assert.Empty(names.Except(Host.Commands, StringComparer.OrdinalIgnoreCase))
        Assert.Empty(lisp.Except(Host.LispFunctions, StringComparer.OrdinalIgnoreCase))
        ' The names the palettes send.
        Assert.Contains("TELVOVAN_PSDIMMAKE", Host.Commands, StringComparer.OrdinalIgnoreCase)
        Assert.Contains("TELVOVAN_Layers", Host.Commands, StringComparer.OrdinalIgnoreCase)
        ' Translate: the language file path written back under the prefix of LIMInfo.ini.
        ' Translate resolved the language file under the prefix of LIMInfo.ini, and transLang.Init translated the
        ' plug-in object with it (Init keeps the file per caller).
        Dim xmlpath As String = CStr(ModuleField("basInit", "xmlpath"))
        Assert.EndsWith("\CALDATEC\PWT10\LanguageM10.xml", xmlpath)
        Assert.Equal(xmlpath, Registry.GetValue("HKEY_CURRENT_USER\Software\CALDATEC\Translations", "CalneRex_TELVOVANPlugin", Nothing))
        ' basInit's start: the plug-in found its own folder.
        Assert.Equal(InstallDir.TrimEnd("/"c), CStr(ModuleField("basInit", "AppPath")).TrimEnd("/"c))
        ' Common.Start: the event relay exists.
        Assert.NotNull(ModuleField("Common", "ce"))
        ' German dates and numbers from the start on.
        Assert.Equal("de-DE", Threading.Thread.CurrentThread.CurrentCulture.Name)
    End Sub

    <Fact>
    Public Sub CommandFileTimer_RunsTheQueuedCommandsOfOtherPrograms_AndDeletesTheFile()
        If RanInChild(GetType(StartTests)) Then Return
        ' Another program queues x_lay through the plug-in's own writer (%TEMP%\MBACmd\MBACmdFile*.xml).
        Dim send As MethodInfo = Plugin.GetType("CalneRex.Common", True).GetMethod("SendCmdFile")
        Assert.True(CBool(send.Invoke(Nothing, New Object() {False, New String() {"x_lay"}, New ArrayList()})))
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "MBACmd")
        Assert.Single(Directory.GetFiles(folder, "MBACmdFile*"))
        ' The host's message loop runs; Initialize's 500 ms timer polls the folder.
        Dim until As Date = Now.AddSeconds(20)
        Do While Directory.GetFiles(folder, "MBACmdFile*").Length > 0 AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Assert.Empty(Directory.GetFiles(folder, "MBACmdFile*"))
        Assert.Equal("XREF", CurrentLayer(), StringComparer.OrdinalIgnoreCase)
        ' A processed queue keeps the timer polling: a later file runs too.
        Assert.True(CBool(send.Invoke(Nothing, New Object() {False, New String() {"k_lay"}, New ArrayList()})))
        until = Now.AddSeconds(20)
        Do While Directory.GetFiles(folder, "MBACmdFile*").Length > 0 AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Assert.Equal("xline", CurrentLayer(), StringComparer.OrdinalIgnoreCase)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Dbini_OpensTheLibraryDatabaseOfTheRegistry_ThroughTheOleDbReplacement()
        If RanInChild(GetType(StartTests), Sub() Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\LIM", "dbpath", IO.Path.Combine(InstallDir, "Database", "dbLIM.mdb"))) Then Return
        Dim init As Type = Plugin.GetType("CalneRex.basInit", True)
        init.GetMethod("dbini").Invoke(Nothing, Nothing)
        Assert.NotNull(ModuleField("basInit", "g_obj_MD"))
        Assert.Contains("dbLIM.mdb", CStr(ModuleField("basInit", "dbPath")))
        init.GetMethod("LimdbQueryCategory").Invoke(Nothing, Nothing)
        Dim ds As DataSet = CType(ModuleField("basInit", "dsLimCategory"), DataSet)
        Assert.True(ds.Tables(0).Rows.Count > 0)
        Assert.True(ds.Tables(0).Columns.Contains("CategoryName"))
        Assert.Empty(Host.Errors)
    End Sub

End Class
