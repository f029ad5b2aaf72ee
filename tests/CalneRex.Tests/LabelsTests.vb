Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Windows
Imports ZwcadStandin

''' <summary>The labels palette (MBA_OBJNAME, clsObjName), the quick labels and the position update.</summary>
Public Class LabelsTests

    Private Shared Function Pt(x As Double, y As Double) As Double()
        Return New Double() {x, y, 0}
    End Function

    ''' <summary>Columns of the position file as the part list writes it (table TableOfTELVOVAN_PosAttribute).</summary>
    Private Shared ReadOnly Columns As String() = {"Referenz", "PositionsNummer", "ZusatzText", "Bezeichnung", "BezLang", "Material", "Stück", "Länge", "WinkelLinks",
                                                   "WinkelRechts", "Gewicht", "Oberfläche", "Bemerkung", "Hauptposition", "Breite", "Höhe", "Tiefe", "ImportInStückliste"}

    ''' <summary>Writes &lt;drawing&gt;_PosDB.xml beside the drawing: one row per object (values in the order of Columns).</summary>
    Friend Shared Sub WritePosDb(drawing As String, ParamArray rows As String()())
        ' The DataSet name and the table name set the XML element names of the file.
        Dim ds As New DataSet("PosDB")
        Dim t As DataTable = ds.Tables.Add("TableOfTELVOVAN_PosAttribute")
        ' Columns are added without a type, so every column holds strings.
        For Each c As String In Columns
            t.Columns.Add(c)
        Next
        ' Rows.Add receives each String() as the whole value array, so values fill the columns by
        ' position in the order of Columns. A row longer than the 18 columns throws, and a shorter
        ' one leaves the remaining columns empty.
        For Each r As String() In rows
            t.Rows.Add(r)
        Next
        ds.WriteXml(IO.Path.Combine(IO.Path.GetDirectoryName(drawing), IO.Path.GetFileNameWithoutExtension(drawing) & "_PosDB.xml"))
    End Sub

    Friend Shared Function Row(handle As String, nr As String, bez As String, Optional bezLang As String = "", Optional material As String = "S235",
                               Optional stück As String = "1", Optional länge As String = "1000") As String()
        Return {handle, nr, "", bez, bezLang, material, stück, länge, "90", "90", "12,3", "0,56", "feuerverzinkt", "", "", "", "", "Ja"}
    End Function

    ''' <summary>The blocks of the drawing whose names start with prefix.</summary>
    Friend Shared Function BlocksNamed(prefix As String) As List(Of ZWCAD.ZcadBlock)
        ' Label blocks are named "$'Pos" plus the object's handle plus a suffix: "-1" for the
        ' first position label and "-K" for the bubble. Searching by prefix therefore finds every
        ' label of one object.
        Dim l As New List(Of ZWCAD.ZcadBlock)
        Dim bs As ZWCAD.ZcadBlocks = PdDoc().Blocks
        ' Walks the drawing's block collection by index, so the result keeps the collection's
        ' order.
        For i As Integer = 0 To bs.Count - 1
            If bs.Item(i).Name.StartsWith(prefix) Then l.Add(bs.Item(i))
        Next
        Return l
    End Function

    ''' <summary>The palette as MBA_OBJNAME builds it behind its licence check (level 2).</summary>
    Private Shared Function OpenLabels() As Object
        Return OpenPalette("clsObjName", "Beschriften", "MBA_OBJNAME", "e8855010-337d-41c0-b0a1-936b851650f8", "psObjname", "myCtrlObjname", New Size(360, 400))
    End Function

    Private Shared Function Shown(ctl As Object) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        ' Maps the first column of each list row to its second column. A caption that appears
        ' twice keeps the later value, because the indexer assignment overwrites it.
        For Each i As ListViewItem In CType(Member(ctl, "ListViewData"), ListView).Items
            d(i.Text) = i.SubItems(1).Text
        Next
        Return d
    End Function

    <Fact>
    Public Sub LabelsPalette_ShowsThePositionData_AndDrawsPositionAndDescriptionLabels()
        ' Each test begins with this guard. When it returns True, the rest of the test body does
        ' not run here.
        If RanInChild(GetType(LabelsTests)) Then Return
        Dim h As String() = ObjectExplorerTests.MakeDrawing("Plan")
        Dim dwg As String = PdDoc().FullName
        ' Only h(0) gets a position row, so h(2) can serve below as the object without position
        ' data.
        WritePosDb(dwg, Row(h(0), "12", "Stütze", "Stütze HEA 100 feuerverzinkt", "S235", "2", "2500"))
        Dim ctl As Object = OpenLabels()
        ' The status strip shows only the file name, derived from the drawing name as in
        ' WritePosDb.
        Assert.Equal("Positionsdatei: Plan_PosDB.xml", CType(Member(ctl, "ToolStripStatusLabelFile"), ToolStripItem).Text)
        ' Objects picked on the screen: the first one's part-list data.
        Host.Input = New StringReader(h(0) & vbLf)
        Click(CType(Member(ctl, "ToolStripButtonSelect"), ToolStripItem))
        Dim d As Dictionary(Of String, String) = Shown(ctl)
        Assert.Equal("HEA 100", d("Objekt"))
        Assert.Equal(h(0), d("Referenz"))
        Assert.Equal("12", d("Position"))
        Assert.Equal("Stütze", d("Bezeichnung"))
        Assert.Equal("2500", d("Länge"))
        Assert.Equal("Ja", d("Import in Stückliste"))
        Assert.True(CType(Member(ctl, "ToolStripButtonPos"), ToolStripItem).Enabled)
        ' Position label: leader start and text position; a block with the part-list text and the data in attributes.
        Host.Input = New StringReader("10,10" & vbLf & "60,70" & vbLf)
        Click(CType(Member(ctl, "ToolStripButtonPos"), ToolStripItem))
        ' Single also proves that exactly one label block exists for the object, and the next
        ' assert checks that it got the suffix -1.
        Dim label As ZWCAD.ZcadBlock = BlocksNamed("$'Pos" & h(0) & "-").Single()
        Assert.Equal("$'Pos" & h(0) & "-1", label.Name)
        Dim mt As String = CStr(PdEntities(label, "AcDbMText").Single().TextString)
        ' Traced from the row: position "12", then the empty extra text between "\C4; " and
        ' "\C3;", description "Stütze", a paragraph break \P, and then material "S235", quantity
        ' "2" and length "2500". \C sets the MText colour index.
        Assert.StartsWith("\C4;12 \C4; \C3;Stütze\P\C3;-S235\C4; 2\C3;-2500", mt)
        Dim part As Object = PdEntities(label, "AcDbBlockReference").Single()
        Assert.Equal("TELVOVANPosPart3b", CStr(part.Name))
        Dim atts As Dictionary(Of String, String) = PdAttributes(part)
        Assert.Equal("12", atts("POS. NR."))
        Assert.Equal(h(0), atts("REFERENZ"))
        Assert.Equal("Ja", atts("STÜCKLISTE"))
        ' The label block is inserted exactly once in model space.
        Assert.Single(PdEntities(PdDoc().ModelSpace, "AcDbBlockReference").Where(Function(r) CStr(r.Name) = label.Name))
        ' Description label with the long description.
        CType(Member(ctl, "RadioButtonDescrLong"), RadioButton).Checked = True
        Host.Input = New StringReader("300,0" & vbLf & "250,40" & vbLf)
        Click(CType(Member(ctl, "ToolStripButtonLeader"), ToolStripItem))
        ' With the long-description option the text is the BezLang value of the row.
        Assert.Single(PdEntities(PdDoc().ModelSpace, "AcDbMText").Where(Function(t) CStr(t.TextString) = "Stütze HEA 100 feuerverzinkt"))
        ' An object without position data: no position label, its own name as description.
        Host.Input = New StringReader(h(2) & vbLf)
        Click(CType(Member(ctl, "ToolStripButtonSelect"), ToolStripItem))
        ' h(2) has no row, so Position is empty and the position button is disabled.
        Assert.Equal("", Shown(ctl)("Position"))
        Assert.False(CType(Member(ctl, "ToolStripButtonPos"), ToolStripItem).Enabled)
        CType(Member(ctl, "RadioButtonDescr"), RadioButton).Checked = True
        Host.Input = New StringReader("50,100" & vbLf & "90,140" & vbLf)
        Click(CType(Member(ctl, "ToolStripButtonLeader"), ToolStripItem))
        ' Without position data the description falls back to the object's own name.
        Assert.Single(PdEntities(PdDoc().ModelSpace, "AcDbMText").Where(Function(t) CStr(t.TextString) = "SC_M12"))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub FastTextLeaderAndPos_LabelAPickedObject()
        If RanInChild(GetType(LabelsTests)) Then Return
        Dim h As String() = ObjectExplorerTests.MakeDrawing("Plan")
        WritePosDb(PdDoc().FullName, Row(h(0), "12", "Stütze"))
        ' Each command makes a new clsObjName behind its licence check (level 2), as MBA_FastText/Leader/Pos do.
        Host.Input = New StringReader(h(0) & vbLf & "40,60" & vbLf)
        NewOf("clsObjName").FastText()
        Assert.Single(PdEntities(PdDoc().ModelSpace, "AcDbMText").Where(Function(t) CStr(t.TextString) = "Stütze" AndAlso CType(t.InsertionPoint, Double())(1) = 60))
        Host.Input = New StringReader(h(2) & vbLf & "120,160" & vbLf)
        NewOf("clsObjName").FastLeader()
        Assert.Single(PdEntities(PdDoc().ModelSpace, "AcDbMText").Where(Function(t) CStr(t.TextString) = "SC_M12"))
        Assert.Equal(2, PdEntities(PdDoc().ModelSpace, "AcDbLine").Count - 1)
        ' The bubble holds the position number of the file, or the one typed for an object without.
        Host.Input = New StringReader(h(0) & vbLf & "30,80" & vbLf)
        NewOf("clsObjName").FastPos()
        Dim bubble As ZWCAD.ZcadBlock = BlocksNamed("$'Pos" & h(0) & "-K").Single()
        Assert.Equal("12", PdAttributes(PdEntities(bubble, "AcDbBlockReference").Single())("POS"))
        ' Along with its POS attribute, the bubble block holds two circles.
        Assert.Equal(2, PdEntities(bubble, "AcDbCircle").Count)
        ' h(1) has no row in this file, so a third answer "7" supplies the position number.
        Host.Input = New StringReader(h(1) & vbLf & "330,80" & vbLf & "7" & vbLf)
        NewOf("clsObjName").FastPos()
        Assert.Equal("7", PdAttributes(PdEntities(BlocksNamed("$'Pos" & h(1) & "-K").Single(), "AcDbBlockReference").Single())("POS"))
        ' Cancelled at the object prompt: nothing is drawn.
        Dim count As Integer = PdEntities(PdDoc().ModelSpace, "AcDbBlockReference").Count
        ' "ESC" cancels at the object prompt, and the block reference count taken just before must
        ' stay the same.
        Host.Input = New StringReader("ESC" & vbLf)
        NewOf("clsObjName").FastPos()
        Assert.Equal(count, PdEntities(PdDoc().ModelSpace, "AcDbBlockReference").Count)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub PosUpdateLabel_RewritesTheLabelsFromThePositionFile()
        If RanInChild(GetType(LabelsTests)) Then Return
        Dim h As String() = ObjectExplorerTests.MakeDrawing("Plan")
        Dim dwg As String = PdDoc().FullName
        WritePosDb(dwg, Row(h(0), "12", "Stütze", "", "S235", "2", "2500"), Row(h(1), "13", "Riegel", "", "S355", "1", "1800"))
        ' As the object explorer labels objects: its clsObjName on the drawing, the position file read.
        Dim labels As Object = NewOf("clsObjName")
        labels.myApp = PdDoc().Application
        labels.myDoc = PdDoc()
        labels.ReadPosXml("", False)
        For Each i As Integer In {0, 1}
            labels.objname(New Object() {PdDoc().HandleToObject(h(i))})
            labels.Pos_Create(Pt(10, 10), Pt(60, 70), True)
        Next
        ' Adds a bubble for h(0) so the update also has a "-K" block to rewrite.
        Host.Input = New StringReader(h(0) & vbLf & "30,80" & vbLf)
        labels.FastPos()
        ' Without a position file nothing changes (and nothing is asked).
        Dim posDb As String = IO.Path.Combine(Home, "Plan_PosDB.xml")
        File.Move(posDb, posDb & ".away")
        Dim frm0 As Form = CType(NewOf("frmPosUpdate"), Form)
        Assert.Empty(Answering(Sub() CallMember(frm0, "PosUpdate"), Sub(f) f.Close()))
        ' The label still carries the old number 12.
        Assert.Equal("12", PdAttributes(PdEntities(BlocksNamed("$'Pos" & h(0) & "-1").Single(), "AcDbBlockReference").Single())("POS. NR."))
        ' The part list changed: new numbers, a new material and length for 12, a new description for 13.
        WritePosDb(dwg, Row(h(0), "112", "Stütze", "", "S355", "2", "2600"), Row(h(1), "113", "Riegel oben", "", "S355", "1", "1800"))
        Dim frm As Form = CType(NewOf("frmPosUpdate"), Form)
        Translate(frm)
        CallMember(frm, "PosUpdate")
        Dim p1 As ZWCAD.ZcadBlock = BlocksNamed("$'Pos" & h(0) & "-1").Single()
        Dim a1 As Dictionary(Of String, String) = PdAttributes(PdEntities(p1, "AcDbBlockReference").Single())
        Assert.Equal("112", a1("POS. NR."))
        Assert.Equal("S355", a1("MATERIAL"))
        Assert.Equal("2600", a1("LÄNGE"))
        Assert.Equal(h(0), a1("REFERENZ"))
        Assert.StartsWith("\C4;112 \C4; \C3;Stütze\P\C3;-S355\C4; 2\C3;-2600", CStr(PdEntities(p1, "AcDbMText").Single().TextString))
        Dim p2 As ZWCAD.ZcadBlock = BlocksNamed("$'Pos" & h(1) & "-1").Single()
        Assert.Equal("Riegel oben", PdAttributes(PdEntities(p2, "AcDbBlockReference").Single())("BEZEICHNUNG"))
        Assert.StartsWith("\C4;113 \C4; \C3;Riegel oben\P", CStr(PdEntities(p2, "AcDbMText").Single().TextString))
        ' The bubble's POS attribute follows the new number too.
        Assert.Equal("112", PdAttributes(PdEntities(BlocksNamed("$'Pos" & h(0) & "-K").Single(), "AcDbBlockReference").Single())("POS"))
        ' The progress went through every block of the drawing.
        Dim bar As ProgressBar = CType(Member(frm, "ProgressBar1"), ProgressBar)
        ' The bar's Maximum equals the drawing's block count, and its Value reaches Maximum.
        Assert.Equal(bar.Maximum, bar.Value)
        Assert.Equal(PdDoc().Blocks.Count, bar.Maximum)
        ' The form is hidden once the update is done.
        Assert.False(frm.Visible)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub PosUpdate_LeavesALabelWithoutRecordAlone_AndANewExtraTextKeepsTheQuantity()
        If RanInChild(GetType(LabelsTests)) Then Return
        Dim h As String() = ObjectExplorerTests.MakeDrawing("Plan")
        Dim dwg As String = PdDoc().FullName
        WritePosDb(dwg, Row(h(0), "12", "Stütze"), Row(h(1), "13", "Riegel"))
        Dim labels As Object = NewOf("clsObjName")
        labels.myApp = PdDoc().Application
        labels.myDoc = PdDoc()
        labels.ReadPosXml("", False)
        For Each i As Integer In {0, 1}
            labels.objname(New Object() {PdDoc().HandleToObject(h(i))})
            labels.Pos_Create(Pt(10, 10), Pt(60, 70), True)
        Next
        Dim p2 As ZWCAD.ZcadBlock = BlocksNamed("$'Pos" & h(1) & "-1").Single()
        Dim before As String = CStr(PdEntities(p2, "AcDbMText").Single().TextString)
        ' The part list now holds the first object only, with another material and an extra text.
        Dim r As String() = Row(h(0), "12", "Stütze", "", "S355")
        r(2) = "oben"
        WritePosDb(dwg, r)
        Dim frm As Form = CType(NewOf("frmPosUpdate"), Form)
        Translate(frm)
        CallMember(frm, "PosUpdate")
        Dim p1 As ZWCAD.ZcadBlock = BlocksNamed("$'Pos" & h(0) & "-1").Single()
        Dim t1 As String = CStr(PdEntities(p1, "AcDbMText").Single().TextString)
        Assert.Contains("\C3;-S355\C4; 1\C3;-1000", t1)
        ' The second label has no record: its text keeps its own data (S235), none of the first's.
        Assert.Equal(before, CStr(PdEntities(p2, "AcDbMText").Single().TextString))
        Assert.Empty(Host.Errors)
    End Sub

End Class
