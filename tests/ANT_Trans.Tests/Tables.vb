''' <summary>Translation tables in the layout the program reads and writes (DataSet RsXml, table Dialog, columns
''' ID, Module, Component, Original and one per language, header row first, inline schema).</summary>
Friend Module Tables

    Sub WriteTable(file As String, languages As String(), ParamArray rows As String()())
        Dim ds As New DataSet("RsXml")
        Dim t As DataTable = ds.Tables.Add("Dialog")
        Dim id As DataColumn = t.Columns.Add("ID", GetType(Integer))
        id.AutoIncrement = True
        id.AutoIncrementSeed = 1
        For Each c As String In {"Module", "Component", "Original"}.Concat(languages)
            t.Columns.Add(c, GetType(String))
        Next
        For Each r As String() In rows
            Dim nr As DataRow = t.NewRow()
            For i As Integer = 0 To r.Length - 1
                If r(i) IsNot Nothing Then nr(i + 1) = r(i)
            Next
            t.Rows.Add(nr)
        Next
        ds.WriteXml(file, XmlWriteMode.WriteSchema)
    End Sub

    Function ReadTable(file As String) As DataTable
        Dim ds As New DataSet()
        ds.ReadXml(file)
        Return ds.Tables("Dialog")
    End Function

    ''' <summary>The text of the row with this Component in column ("" for none).</summary>
    Function Cell(t As DataTable, component As String, column As String) As String
        Return t.Rows.Cast(Of DataRow)().Where(Function(r) r("Component").ToString() = component).Select(Function(r) r(column).ToString()).FirstOrDefault()
    End Function

    ''' <summary>A copy of Sample.xml (header + 5 rows, languages German and English) in the test's home.</summary>
    Function CopySample(Optional name As String = "Sample.xml") As String
        Dim target As String = Path.Combine(Home, name)
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(Tables).Assembly.Location), "Sample.xml"), target, True)
        Return target
    End Function

    ''' <summary>The default file ("own translation") that holds the editor's own texts, with a German column.</summary>
    Function OwnFile() As String
        Dim file As String = Path.Combine(Home, "Own.xml")
        WriteTable(file, {"German", "English"},
                   {"Language", "", "byCode", "Deutsch", "English"},
                   {"MainForm", "TX_transLang", "Language settings", "Spracheinstellungen", "Languages"},
                   {"transLang.transLang", "VA_txTotal", "Total Records", "Datensätze gesamt", "Total"},
                   {"transLang.transLang", "VA_txVisible", "Records visible", "sichtbar", "visible"},
                   {"transLang.transLang", "VA_txSave", "Save changed records?", "Geänderte Datensätze speichern?", Nothing},
                   {"transLang.transLang", "VA_txNotAlowed", "Not allowed for this column", "Für diese Spalte nicht erlaubt", Nothing})
        Return file
    End Function

    ''' <summary>Registers the caller's file, the own file and the language as the plug-in's start leaves them.</summary>
    Sub Register(callerFile As String, ownFile As String, language As Integer)
        SetReg(Caller.RegistryName, callerFile)
        SetReg("xmlPath", ownFile)
        SetReg("Language", language.ToString())
    End Sub

End Module

''' <summary>A caller as the plug-in's command class is one: an object (no control) with tx* text fields.</summary>
Public Class Caller
    ''' <summary>The registry value that Start reads for this caller: its ToString with "." as "_".</summary>
    Public Const RegistryName As String = "ANT_Trans_Tests_Caller"
    Public txHello As String = "Hallo"
End Class
