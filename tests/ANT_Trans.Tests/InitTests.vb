''' <summary>transLang.Init translates a caller's form and adds its missing texts to the XML.</summary>
Public Class InitTests

    <Fact>
    Sub Init_translates_a_form_and_adds_the_missing_texts_to_the_XML()
        ' RanInChild returns True in the outer run once a child process has run this test with its
        ' own HOME and registry, so the body below runs only in that child.
        If RanInChild(GetType(InitTests)) Then Return
        Dim sample As String = CopySample()
        Dim f As New frmMain
        Using t As New transLang
            t.Init(5, f, sample)
        End Using
        Assert.Equal({"Main window", "Save", "No drawing open", "Abbrechen", "Neu", "Hallo"},
                     {f.Text, f.btnSave.Text, f.lblInfo.Text, f.btnCancel.Text, f.chkNew.Text, f.txHello})
        Dim x As DataTable = ReadTable(sample)
        ' The sample holds a header and 5 rows, 6 in all; Init adds TX_chkNew and VA_txHello,
        ' giving 8.
        Assert.Equal(8, x.Rows.Count)
        ' Module records the control's path through its containers: form, then panel, then
        ' control.
        Assert.Equal("frmMain.Panel1.chkNew", x.Select("Component='TX_chkNew'").Single()("Module"))
        Assert.Equal("Neu", Cell(x, "TX_chkNew", "Original"))
        Assert.Equal("Hallo", Cell(x, "VA_txHello", "Original"))
        Assert.Equal(sample, GetReg("ANT_Trans_Tests_frmMain"))

        ' A second Init on the same file must find the rows it added and not add them again, so
        ' the count stays at 8.
        Using t As New transLang
            t.Init(5, New frmMain, sample)
        End Using
        Assert.Equal(8, ReadTable(sample).Rows.Count)
    End Sub

    <Fact>
    Sub Init_on_a_missing_file_writes_a_new_table_with_the_header_row()
        If RanInChild(GetType(InitTests)) Then Return
        Dim file As String = Path.Combine(Home, "New.xml")
        Dim f As New frmMain
        Using t As New transLang
            ' The file does not exist yet, so Init must create it.
            t.Init(4, f, file)
        End Using
        Assert.Equal("Hauptfenster", f.Text)
        Dim x As DataTable = ReadTable(file)
        Assert.Equal({"ID", "Module", "Component", "Original", "German"}, x.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal({"Language", "", "byCode"}, {x.Rows(0)("Module"), x.Rows(0)("Component"), x.Rows(0)("Original")})
        Assert.Equal("Hauptfenster", Cell(x, "TX_frmMain", "Original"))
        ' Every row gets its own ID, since the count of distinct IDs equals the row count.
        Assert.Equal(x.Rows.Count, x.Rows.Cast(Of DataRow)().Select(Function(r) r("ID")).Distinct().Count())
    End Sub

End Class

''' <summary>A caller's form: a caption, controls in a panel and a tx* text field.</summary>
Public Class frmMain
    Inherits Form
    ''' <summary>
    ''' A tx* string field, not a control, that Init is expected to translate and record as
    ''' VA_txHello.
    ''' </summary>
    Friend txHello As String = "Hallo"
    Friend ReadOnly Panel1 As New Panel With {.Name = "Panel1"}
    Friend ReadOnly btnSave As New Button With {.Name = "btnSave", .Text = "Speichern"}
    Friend ReadOnly btnCancel As New Button With {.Name = "btnCancel", .Text = "Abbruch"}
    Friend ReadOnly lblInfo As New Label With {.Name = "lblInfo", .Text = "Keine Zeichnung offen"}
    Friend ReadOnly chkNew As New CheckBox With {.Name = "chkNew", .Text = "Neu"}

    Sub New()
        Name = "frmMain"
        Text = "Hauptfenster"
        ' The controls sit inside Panel1, so Init has to walk nested containers to reach them.
        Panel1.Controls.AddRange({btnSave, btnCancel, lblInfo, chkNew})
        Controls.Add(Panel1)
    End Sub
End Class
