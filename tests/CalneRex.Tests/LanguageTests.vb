Imports System.Reflection
Imports Microsoft.Win32
Imports ZwcadStandin

''' <summary>MBA_Translate and MBA_Language, on the language file of the installation's prefix.</summary>
Public Class LanguageTests

    ''' <summary>
    ''' The file lives in Home under the name the installation prefix uses.
    ''' </summary>
    Private Shared ReadOnly Property LangFile As String
        Get
            Return IO.Path.Combine(Home, "LanguageM10.xml")
        End Get
    End Property

    ''' <summary>The installation's language file (prefix PWT10) with one translated text of the command class.</summary>
    Private Shared Sub InstallLanguageFile()
        Dim ds As New DataSet("RsXml")
        Dim t As DataTable = ds.Tables.Add("Dialog")
        ' ID is an auto-increment column, so each row passes Nothing for it and gets the next
        ' number.
        t.Columns.Add("ID", GetType(Integer)).AutoIncrement = True
        For Each c As String In {"Module", "Component", "Original", "English"}
            t.Columns.Add(c, GetType(String))
        Next
        ' A "Language" row in the Dialog table, with "byCode" under Original and "English" under
        ' English.
        t.Rows.Add(Nothing, "Language", "", "byCode", "English")
        t.Rows.Add(Nothing, "MBACommands.MBACommands", "VA_txTitleLayers", "CALDATEC - Layersteuerung", "CALDATEC - Layer control")
        ' WriteSchema keeps the column types, including ID as Integer, when the file is read back.
        ds.WriteXml(LangFile, XmlWriteMode.WriteSchema)
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\PWT10", "xmlPath", LangFile)
    End Sub

    <Fact>
    Public Sub Translate_AppliesTheLanguageFileToTheCommandClass_Language_OpensTheEditorOnIt()
        If RanInChild(GetType(LanguageTests), AddressOf InstallLanguageFile) Then Return
        Assert.Equal(LangFile, CStr(ModuleField("basInit", "xmlpath")))

        Run("MBA_Translate")
        ' The command class's texts without a row are added to the file; the translated one keeps its row.
        Dim ds As New DataSet()
        ds.ReadXml(LangFile)
        ' Selects only the rows of the command class's module.
        Dim rows = ds.Tables("Dialog").Select("Module = 'MBACommands.MBACommands'")
        Assert.Contains(rows, Function(r) CStr(r("Component")) = "VA_txTitleStairs" AndAlso CStr(r("Original")) = "CALDATEC - Treppenstufen")
        ' The already translated text must keep exactly one row and must not be added again.
        Assert.Single(rows, Function(r) CStr(r("Component")) = "VA_txTitleLayers")
        Assert.Equal(LangFile, Registry.GetValue("HKEY_CURRENT_USER\Software\CALDATEC\Translations", "CalneRex_MBACommands", Nothing))

        ' The editor opens (modal) on the command class's file; the driver notes its file and closes it.
        Dim shown As String = Nothing
        Dim ticks As Integer = 0
        ' A WinForms timer ticks on the UI thread every 200 ms. Because MBA_Language blocks in a
        ' modal editor, the Tick handler is the only code that can act while the editor is open.
        Dim driver As New Timer() With {.Interval = 200}
        AddHandler driver.Tick, Sub()
                                    ticks += 1
                                    Dim open As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).ToList()
                                    Dim box As Form = open.FirstOrDefault(Function(x) x.GetType().Name = "MessageBoxForm")
                                    ' A save prompt is recognised by a visible message box that
                                    ' has a "No" button.
                                    Dim no As Button = If(box Is Nothing, Nothing, box.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "No"))
                                    Dim f As Form = open.FirstOrDefault(Function(x) x.GetType().Name = "transLang")
                                    If no IsNot Nothing Then
                                        ' The editor asks whether to save on closing: no.
                                        box.BeginInvoke(New Action(AddressOf no.PerformClick))
                                    ElseIf f IsNot Nothing AndAlso shown Is Nothing Then
                                        ' Reads the editor's private xmlPath field by reflection,
                                        ' once, before the editor is closed.
                                        shown = CStr(f.GetType().GetField("xmlPath", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f))
                                        f.BeginInvoke(New Action(AddressOf f.Close))
                                    ElseIf ticks > 100 Then
                                        open.ForEach(Sub(o) o.Close())
                                    End If
                                End Sub
        driver.Start()
        Run("MBA_Language")
        driver.Stop()
        Assert.Equal(LangFile, shown)
        Assert.Empty(Host.Errors)
    End Sub

End Class
