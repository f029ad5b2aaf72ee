Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwcadStandin

''' <summary>What the profile tools draw, read through the stand-in's COM objects.</summary>
Friend Module ProfileDrawing

    Function PdDoc() As ZWCAD.ZcadDocument
        Return CType(Application.DocumentManager.MdiActiveDocument.ZcadDocument, ZWCAD.ZcadDocument)
    End Function

    ''' <summary>The entities of a block or space with the given object name.</summary>
    Function PdEntities(blk As Object, objectName As String) As List(Of Object)
        Dim l As New List(Of Object)
        For Each e As Object In blk
            If CStr(e.ObjectName) = objectName Then l.Add(e)
        Next
        Return l
    End Function

    ''' <summary>The block references in model space whose block name starts with prefix.</summary>
    Function PdRefs(prefix As String) As List(Of Object)
        Return PdEntities(PdDoc().ModelSpace, "AcDbBlockReference").Where(Function(r) CStr(r.Name).StartsWith(prefix)).ToList()
    End Function

    ''' <summary>Tag -&gt; text of a block reference's attributes.</summary>
    Function PdAttributes(ref As Object) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For Each a As Object In CType(ref.GetAttributes(), Object())
            d(CStr(a.TagString)) = CStr(a.TextString)
        Next
        Return d
    End Function

    ''' <summary>A polyline's vertices as "x,y" texts (rounded to 0.1).</summary>
    Function PdVertices(pl As Object) As String()
        Dim c As Double() = CType(pl.Coordinates, Double())
        Return Enumerable.Range(0, c.Length \ 2).Select(Function(i) Math.Round(c(2 * i), 1).ToString(Globalization.CultureInfo.InvariantCulture) & "," & Math.Round(c(2 * i + 1), 1).ToString(Globalization.CultureInfo.InvariantCulture)).ToArray()
    End Function

End Module

''' <summary>The profile generator (MBA_PROFIL3a, MBA_PROFIL3C, MBA_PROFIL4, MBA_Sheet3) on the stand-in's drawing.</summary>
Public Class ProfileGeneratorTests

    ''' <summary>The baseline as the user gives it: Enter for a new one, its points, Enter.</summary>
    Private Const Baseline As String = vbLf & "0,0" & vbLf & "300,0" & vbLf & "300,200" & vbLf & vbLf

    ''' <summary>One block per baseline segment, the profile's outline mitred at the corner, its edges in it.</summary>
    Private Shared Sub AssertIpeAlongTheBaseline()
        Dim refs As List(Of Object) = PdRefs("PR_")
        Assert.Equal(2, refs.Count)
        Assert.Equal({"ST_EDGE", "ST_EDGE"}, refs.Select(Function(r) CStr(r.Layer)))
        Assert.Equal({"0,0", "300,0"}, refs.Select(Function(r) String.Join(",", CType(r.InsertionPoint, Double()).Take(2).Select(Function(v) Math.Round(v, 3).ToString(Globalization.CultureInfo.InvariantCulture)))))
        Assert.Equal({0.0, 90.0}, refs.Select(Function(r) Math.Round(CDbl(r.Rotation) * 180 / Math.PI, 3)))
        ' First segment: the outline from the corner mitre round to the start, the web's centre line and flange edges.
        Dim blk As Object = PdDoc().Blocks.Item(CStr(refs(0).Name))
        Dim lines As List(Of Object) = PdEntities(blk, "AcDbPolyline")
        Assert.Contains(lines, Function(p) PdVertices(p).SequenceEqual({"200,100", "300,0", "0,0", "0,100", "200,100"}))
        Assert.Contains(lines, Function(p) CStr(p.Layer) = "ST_CENT" AndAlso PdVertices(p).SequenceEqual({"0,50", "250,50"}))
        Assert.Contains(lines, Function(p) PdVertices(p).SequenceEqual({"0,5.7", "294.3,5.7"}))
        Assert.Contains(lines, Function(p) PdVertices(p).SequenceEqual({"0,94.3", "205.7,94.3"}))
        ' Its definition marker names profile, material layer, block and height.
        Dim def As Object = PdEntities(blk, "AcDbBlockReference").Single()
        Dim att As Dictionary(Of String, String) = PdAttributes(def)
        Assert.Equal({"IPE100", "ST_EDGE", CStr(refs(0).Name), "100", "4", "0"}, {att("PRF"), att("MAT"), att("NAME"), att("THICK"), att("ATT1"), att("ATT2")})
        ' Model space keeps only the blocks: baseline and helper lines went into them.
        Assert.Empty(PdEntities(PdDoc().ModelSpace, "AcDbPolyline"))
    End Sub

    <Fact>
    Public Sub Profil3a_LispValues_DrawTheProfileInBlocksAlongThePickedBaseline()
        If RanInChild(GetType(ProfileGeneratorTests)) Then Return
        Host.Input = New StringReader(Baseline)
        Host.Execute("(MBA_PROFIL3a ""Träger"" ""IPE100"" ""I"" 100 55 4.1 5.7 0 1 1 ""ST"" ""0"" ""0"" ""0"" 0 0 0 0 0)")
        ' The profile is drawn on the timer's tick, after the LISP call has returned.
        Assert.Empty(PdRefs("PR_"))
        Assert.True(PumpUntil(Function() PdRefs("PR_").Count = 2))
        AssertIpeAlongTheBaseline()
        Assert.NotNull(Layer("ST_CONT"))
        Assert.NotNull(Layer("ST_MAT_HIDD"))
        Assert.Empty(Host.Errors)
        Assert.Empty(Host.NotAvailable)
    End Sub

    <Fact>
    Public Sub Profil3C_ByPrompts_AndProfil4_ByOneString_DrawTheSameProfile()
        If RanInChild(GetType(ProfileGeneratorTests)) Then Return
        ' Typed values are German numbers.
        Dim values As String() = {"Träger", "IPE100", "I", "100", "55", "4,1", "5,7", "0", "1", "1", "ST", "0", "0", "0", "0", "0", "0", "0", "0"}
        Host.Input = New StringReader(String.Join(vbLf, values) & vbLf & Baseline)
        Host.Execute("MBA_PROFIL3C")
        Assert.True(PumpUntil(Function() PdRefs("PR_").Count = 2))
        AssertIpeAlongTheBaseline()
        For Each r As Object In PdRefs("PR_")
            r.Delete()
        Next
        ' PROFIL4: one string, "~" for ";" and "$" for a space; drawn at once.
        Host.Input = New StringReader(Baseline)
        Host.Execute("(MBA_PROFIL4 ""Träger~IPE100~I~100~55~4,1~5,7~0~1~1~ST~0~0~0~0~0~0~0~0~"")")
        AssertIpeAlongTheBaseline()
        Assert.Empty(Host.Errors)
    End Sub

    ''' <summary>A bent sheet as the sheet tools leave it: its section on MBA_DEF, the point on its material side and
    ''' the mba_def block with its data, grouped.</summary>
    Private Shared Sub Sheet()
        Dim d As ZWCAD.ZcadDocument = PdDoc()
        d.Layers.Add("MBA_DEF")
        d.Layers.Add("TELVOVAN_DEF")
        Dim def As ZWCAD.ZcadBlock = d.Blocks.Add(New Double() {0, 0, 0}, "mba_def")
        For Each tag As String In {"MAT", "RAD", "NAME", "THICK", "PRF", "MI", "ATT1", "ATT2", "AXIS"}
            def.AddAttribute(2.5, ZWCAD.ZcAttributeMode.zcAttributeModeInvisible, tag, New Double() {0, 0, 0}, tag, "")
        Next
        Dim section As ZWCAD.ZcadLWPolyline = d.ModelSpace.AddLightWeightPolyline(New Double() {0, 0, 100, 0, 100, 50})
        section.Layer = "MBA_DEF"
        Dim side As ZWCAD.ZcadPoint = d.ModelSpace.AddPoint(New Double() {0, 1.5, 0})
        side.Layer = "MBA_DEF"
        Dim data As ZWCAD.ZcadBlockReference = d.ModelSpace.InsertBlock(New Double() {0, 0, 0}, "mba_def", 1, 1, 1, 0)
        Dim values As New Dictionary(Of String, String) From {{"MAT", "ST"}, {"RAD", "200"}, {"NAME", "Blech 1"}, {"THICK", "150"}, {"PRF", "BL-W100"}}
        For Each a As Object In CType(data.GetAttributes(), Object())
            If values.ContainsKey(CStr(a.TagString)) Then a.TextString = values(CStr(a.TagString))
        Next
        d.Groups.Add("SHEET1").AppendItems(New ZWCAD.ZcadEntity() {section, side, data})
    End Sub

    <Fact>
    Public Sub Sheet3_DrawsTheSelectedSheetAlongABaseline()
        If RanInChild(GetType(ProfileGeneratorTests)) Then Return
        Sheet()
        ' The sheet is picked on its section (the group brings its side point and data), then the baseline.
        Host.Input = New StringReader("50,0" & vbLf & vbLf & "0,-300" & vbLf & "500,-300" & vbLf & vbLf)
        Host.Execute("MBA_Sheet3")
        Assert.True(PumpUntil(Function() PdRefs("BL_").Count = 1))
        Dim sheetRef As Object = PdRefs("BL_").Single()
        Assert.Equal({0.0, -300.0}, CType(sheetRef.InsertionPoint, Double()).Take(2))
        Assert.Equal("ST_EDGE", CStr(sheetRef.Layer))
        ' Seen along its length: the outline over the sheet's 50 height, the 1,5 thick leg's faces as edges.
        Dim blk As Object = PdDoc().Blocks.Item(CStr(sheetRef.Name))
        Dim lines As List(Of Object) = PdEntities(blk, "AcDbPolyline")
        Assert.Contains(lines, Function(p) PdVertices(p).SequenceEqual({"500,50", "500,0", "0,0", "0,50", "500,50"}))
        Assert.Equal({"0,0|500,0", "0,50|500,50", "0,1.5|500,1.5", "0,1.5|500,1.5"}, lines.Where(Function(p) CStr(p.Layer) = "ST_EDGE").Select(Function(p) String.Join("|", PdVertices(p))))
        ' The definition marker carries the sheet's data: the outline's cut string with thickness and side, and the
        ' faces of the filleted sheet (radius 2 inside, 3,5 outside).
        Dim att As Dictionary(Of String, String) = PdAttributes(PdEntities(blk, "AcDbBlockReference").Single())
        Assert.Equal({"BL-W100", "ST_EDGE", "200"}, {att("PRF"), att("MAT"), att("RAD")})
        Assert.Equal("150,0;0,0;100,0;100,50", att("AXIS"))
        Assert.StartsWith("2;0,0;", att("ATT1"))
        Assert.StartsWith("2;0,1.5;", att("ATT2"))
        ' The section, its point and data stay; the fillet's helper lines are gone.
        Assert.Single(PdEntities(PdDoc().ModelSpace, "AcDbPolyline"))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Sheet3_FaceStringsKeepEachPointsXAndYApart_AsTheGirthReadsThem()
        If RanInChild(GetType(ProfileGeneratorTests)) Then Return
        Sheet()
        Host.Input = New StringReader("50,0" & vbLf & vbLf & "0,-300" & vbLf & "500,-300" & vbLf & vbLf)
        Host.Execute("MBA_Sheet3")
        Assert.True(PumpUntil(Function() PdRefs("BL_").Count = 1))
        Dim blk As Object = PdDoc().Blocks.Item(CStr(PdRefs("BL_").Single().Name))
        Dim att As Dictionary(Of String, String) = PdAttributes(PdEntities(blk, "AcDbBlockReference").Single())
        ' The inner face filleted with radius 2: its fillet ends at 96,5 and 3,5, written with a decimal point (the
        ' plug-in runs in German culture, whose decimal comma would run into the comma between x and y).
        Assert.Equal("2;0,0;96.5,0;100,3.5;100,50", att("ATT1"))
        ' The girth palette reads the two segments' points back from it.
        Assert.Equal({0.0, 0, 96.5, 0, 100, 3.5, 100, 50}, CType(CallMember(NewOf("clsGirth"), "CreatePointList", att("ATT1"), 2), Double()))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Sheet3_GivesBackPickstyleAndCmdecho_AndLeavesNoSelectionSets()
        If RanInChild(GetType(ProfileGeneratorTests)) Then Return
        Sheet()
        PdDoc().SetVariable("PICKSTYLE", 0)
        Host.Input = New StringReader("50,0" & vbLf & vbLf & "0,-300" & vbLf & "500,-300" & vbLf & vbLf)
        Host.Execute("MBA_Sheet3")
        Assert.True(PumpUntil(Function() PdRefs("BL_").Count = 1))
        Assert.Equal(0, CInt(PdDoc().GetVariable("PICKSTYLE")))
        Assert.Equal(1, CInt(PdDoc().GetVariable("CMDECHO")))
        Assert.Equal(0, PdDoc().SelectionSets.Count)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Profil3a_HollowSectionSeenFromTheSide_DrawsItsOutlineOverItsWidth()
        If RanInChild(GetType(ProfileGeneratorTests)) Then Return
        ' HS 100 x 50, wall 4, placed 5 (seen from the side, across its width).
        Host.Input = New StringReader(Baseline)
        Host.Execute("(MBA_PROFIL3a ""Rohr"" ""RR100x50"" ""HS"" 100 50 4 4 0 5 1 ""ST"" ""0"" ""0"" ""0"" 0 0 0 0 0)")
        Assert.True(PumpUntil(Function() PdRefs("PR_").Count = 2))
        Dim blk As Object = PdDoc().Blocks.Item(CStr(PdRefs("PR_")(0).Name))
        Dim lines As List(Of Object) = PdEntities(blk, "AcDbPolyline")
        ' The outline over the 50 width, baseline and its definition copy, the two wall faces and the far edge; no
        ' further line on the baseline.
        Assert.Equal({"0,0|300,0", "0,0|300,0", "0,23|277,23", "0,27|273,27", "0,50|250,50", "250,50|300,0|0,0|0,50|250,50"},
                     lines.Select(Function(p) String.Join("|", PdVertices(p))).OrderBy(Function(v) v, StringComparer.Ordinal))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub ValueListsTooShort_AndNoSheetSide_GetTheCodesOwnAnswers()
        If RanInChild(GetType(ProfileGeneratorTests)) Then Return
        ' PROFIL3a: fewer than 19 values start nothing and say nothing.
        Dim seen As List(Of String) = Answered(Sub()
                                                   Host.Execute("(MBA_PROFIL3a ""Träger"" ""IPE100"" ""I"" 100 55)")
                                                   PumpUntil(Function() False, 1)
                                               End Sub, Sub(f) Press(f, "OK"))
        Assert.Empty(seen)
        ' PROFIL3C: input that ends early cancels the prompt, which ends the command: nothing is built, nothing said.
        Host.Input = New StringReader("Träger" & vbLf & "IPE100" & vbLf & "I" & vbLf)
        seen = Answered(Sub()
                            Host.Execute("MBA_PROFIL3C")
                            PumpUntil(Function() False, 1)
                        End Sub, Sub(f) Press(f, "OK"))
        Assert.Empty(seen)
        ' PROFIL4: a string with fewer fields than 19 ends in its message.
        seen = Answered(Sub() Host.Execute("(MBA_PROFIL4 ""Träger~IPE100~I~100~"")"), Sub(f) Press(f, "OK"))
        Assert.Contains("Call MBP_Profil2:", seen.Single())
        ' ATTR2 0 (no sheet side) has no drawing: "No Function", before any baseline is asked for.
        Host.Input = New StringReader("")
        seen = Answered(Sub() Host.Execute("(MBA_PROFIL4 ""Träger~IPE100~I~100~55~4,1~5,7~0~1~0~ST~0~0~0~0~0~0~0~0~"")"), Sub(f) Press(f, "OK"))
        Assert.Contains("No Function", seen.Single())
        Assert.DoesNotContain("Basis-Objekt", Output.ToString())
        Assert.Empty(PdRefs(""))
        Assert.Empty(Host.Errors)
    End Sub

End Class
