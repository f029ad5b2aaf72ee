Imports Microsoft.Win32
Imports ZwcadStandin

''' <summary>Girth (sheet development) palette MBA_Girth (clsGirth) and its table editor MBA_GirthTable (frmGirthTable).</summary>
Public Class GirthTests
    Inherits ToolTestBase

    ''' <summary>
    ''' The installation's table file named in Girth\xmlpath (not there yet: the palette copies the template from
    ''' AppPath into it on first use).
    ''' </summary>
    Private Shared Sub Installed()
        Directory.CreateDirectory(IO.Path.Combine(Home, "Database"))
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\Girth", "xmlpath", GirthFile)
    End Sub

    Private Shared ReadOnly Property GirthFile As String
        Get
            Return IO.Path.Combine(Home, "Database", "Girth_Standard.xml")
        End Get
    End Property

    ''' <summary>The palette as MBA_Girth builds it behind its licence check (level 2).</summary>
    Private Shared Function OpenGirth() As Object
        Return OpenPalette("clsGirth", "Abwicklung", "MBA_Girth", "1c045108-0301-42ab-a575-2b963566134d", "psGirth", "myCtrlGirth")
    End Function

    ''' <summary>
    ''' A sheet segment as the sheet tool leaves it: block BL.. (base point at the lower left) holding its view outline
    ''' (a closed polyline length x view width), its axis on layer TELVOVAN_DEF2 (or TELVOVAN_DEF) and the definition marker
    ''' telvovan_def2 with the sheet's data, on its material layer: the cross-section as "segments;x,y;x,y;..." (each segment with its own
    ''' two points), AXIS "thickness*100,...;...", RAD inner radius*100. Inserted at at; returns the insert.
    ''' </summary>
    Private Shared Function SheetBlock(name As String, at As Double(), length As Double, width As Double, section As String, axis As String, rad As String, mat As String,
                                       Optional axisLayer As String = "TELVOVAN_DEF2") As ZWCAD.ZcadBlockReference
        Dim blk As ZWCAD.ZcadBlock = AcDoc.Blocks.Add(New Double() {0, 0, 0}, name)
        blk.AddLightWeightPolyline(New Double() {length, width, 0, width, 0, 0, length, 0}).Closed = True
        AcDoc.Layers.Add(axisLayer)
        blk.AddLightWeightPolyline(New Double() {0, width / 2, length, width / 2}).Layer = axisLayer
        Dim def As ZWCAD.ZcadBlockReference = blk.InsertBlock(New Double() {0, 0, 0}, "telvovan_def2.dwg", 1, 1, 1, 0)
        Dim values As New Dictionary(Of String, String) From {{"PRF", "Blech " & name}, {"MAT", mat}, {"NAME", name}, {"THICK", width.ToString()},
                                                               {"RAD", rad}, {"ATT1", section}, {"ATT2", section}, {"AXIS", axis}}
        For Each a As Object In CType(def.GetAttributes(), Object())
            If values.ContainsKey(CStr(a.TagString)) Then a.TextString = values(CStr(a.TagString))
        Next
        AcDoc.Layers.Add(mat)
        Dim sheet As ZWCAD.ZcadBlockReference = AcDoc.ModelSpace.InsertBlock(at, name, 1, 1, 1, 0)
        sheet.Layer = mat
        Return sheet
    End Function

    Private Shared Function Items(ctl As Object) As Dictionary(Of String, String)
        Return CType(Member(ctl, "ListView1"), ListView).Items.Cast(Of ListViewItem)().ToDictionary(Function(i) CStr(i.Tag), Function(i) i.SubItems(1).Text)
    End Function

    <Fact>
    Public Sub Girth_SelectSheet_ChooseMethod_Draw_WritesDevelopedLengthAndFlatPatternWithDimensions()
        If RanInChild(GetType(GirthTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenGirth()
        ' The template was copied to the installation's file and the methods listed.
        Assert.True(File.Exists(GirthFile))
        Dim grid As DataGridView = CType(Member(ctl, "DataGridViewMethods"), DataGridView)
        Assert.Equal(3, grid.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow))
        Assert.True(CType(Member(ctl, "ToolStripButtonSelect"), ToolStripButton).Enabled)
        ' An L-shaped sheet of 1,5 mm, inner radius 2: legs 50 and 40, 1000 long.
        SheetBlock("BL1_1-1", New Double() {100, 100, 0}, 1000, 50, "2;0,50;0,0;0,0;40,0", "150,150;0,0", "200", "ST_EDGE")
        Click(Member(ctl, "ToolStripButtonSelect"), "100,120")
        Assert.True(CType(Member(ctl, "ButtonDraw"), Button).Enabled, Member(ctl, "LabelInfotext").Text)
        Dim info As Dictionary(Of String, String) = Items(ctl)
        Assert.Equal("Blech BL1_1-1", info("PRF"))
        Assert.Equal("ST_EDGE", info("MAT"))
        Assert.Equal("1,5", info("BLTH"))
        Assert.Equal("2", info("RAD"))
        ' The methods of the sheet's material are offered.
        Assert.Equal("ST*", Member(ctl, "TextBoxFilter").Text)
        Assert.Equal(2, grid.Rows.Count)
        ' Method 1 (K-factor 0,4 at 90°): 50 + (2 + 0,4 x 1,5) x pi/2 + 40.
        Assert.Empty(Answered(Sub() Click(Member(ctl, "ButtonDraw"), "0,0"), Sub(f) f.Close(), 20))
        Dim girth As ZWCAD.ZcadBlockReference = Entities("AcDbBlockReference").Cast(Of ZWCAD.ZcadBlockReference)().Single(Function(r) r.Name.StartsWith("SGIR"))
        Assert.Equal("ST_EDGE", girth.Layer)
        Dim atts As Dictionary(Of String, String) = CType(girth.GetAttributes(), Object()).ToDictionary(Function(a) CStr(a.TagString), Function(a) CStr(a.TextString))
        Dim developed As Double = 50 + (2 + 0.4 * 1.5) * Math.PI / 2 + 40
        Assert.Equal(Math.Round(developed, 2).ToString(), atts("HOEHE"))
        Assert.Equal("1000", atts("BREITE"))
        Assert.Equal("BL1_1-1", atts("PRF").Replace("Blech ", ""))
        ' The flat pattern: outline 1000 x developed from the picked point down, one bend line across it.
        Dim def As ZWCAD.ZcadBlock = AcDoc.Blocks.Item(girth.Name)
        Dim plines As List(Of ZWCAD.ZcadLWPolyline) = def.Cast(Of Object)().OfType(Of ZWCAD.ZcadLWPolyline)().ToList()
        Dim outline As ZWCAD.ZcadLWPolyline = plines.Single(Function(p) p.Closed)
        Dim c As Double() = CType(outline.Coordinates, Double())
        Assert.Equal(1000, c.Where(Function(v, i) i Mod 2 = 0).Max() - c.Where(Function(v, i) i Mod 2 = 0).Min(), 6)
        Assert.Equal(developed, c.Where(Function(v, i) i Mod 2 = 1).Max() - c.Where(Function(v, i) i Mod 2 = 1).Min(), 6)
        Dim bend As ZWCAD.ZcadLWPolyline = plines.Single(Function(p) Not p.Closed)
        Assert.Equal("ST_HIDD", bend.Layer)
        Dim b As Double() = CType(bend.Coordinates, Double())
        Assert.Equal(-(50 + (2 + 0.4 * 1.5) * Math.PI / 4), b(1), 6)
        Assert.Equal(1000, Math.Abs(b(2) - b(0)), 6)
        ' Height dimensioned whole and leg by leg, width on top.
        Dim dims As List(Of ZWCAD.ZcadEntity) = Entities("AcDbRotatedDimension")
        Assert.Equal(4, dims.Count)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Girth_PolylineOnWrongLayer_EmptyPick_ScaledBlock_ThicknessWithoutValues_AxisOnDef_GetTheirMessages()
        If RanInChild(GetType(GirthTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenGirth()
        Dim note As Label = CType(Member(ctl, "LabelInfotext"), Label)
        Dim draw As Button = CType(Member(ctl, "ButtonDraw"), Button)
        ' A closed polyline of its own (not a sheet of the sheet tool): no valid object.
        AcDoc.ModelSpace.AddLightWeightPolyline(New Double() {0, 0, 100, 0, 100, 50, 0, 50}).Closed = True
        Click(Member(ctl, "ToolStripButtonSelect"), "50,0")
        Assert.Equal("Kein gültiges Objekt gewählt", note.Text)
        Assert.Equal("Kein Objekt ausgewählt", CType(Member(ctl, "ToolStripStatusLabelObjects"), ToolStripStatusLabel).Text)
        Assert.False(draw.Enabled)
        ' Nothing picked (Enter).
        Click(Member(ctl, "ButtonCloseNote"))
        Click(Member(ctl, "ToolStripButtonSelect"), "")
        Assert.Equal("Kein gültiges Objekt gewählt", note.Text)
        ' A sheet stretched unevenly is refused with its message.
        Dim sheet As ZWCAD.ZcadBlockReference = SheetBlock("BL2_1-1", New Double() {0, 500, 0}, 1000, 50, "2;0,50;0,0;0,0;40,0", "150,150;0,0", "200", "ST_EDGE")
        sheet.XScaleFactor = 2
        Assert.Equal({"CALDATEC - Abwicklung / OK / Ungleichmässig skalierter Block ist nicht zulässig!"},
                     Answered(Sub() Click(Member(ctl, "ToolStripButtonSelect"), "0,520"), Sub(f) Press(f, "OK")))
        Assert.False(draw.Enabled)
        ' A 3 mm sheet: the table has no value for it; Draw says so and draws nothing.
        SheetBlock("BL3_1-1", New Double() {0, 1000, 0}, 1000, 50, "2;0,50;0,0;0,0;40,0", "300,300;0,0", "200", "ST_EDGE")
        Click(Member(ctl, "ToolStripButtonSelect"), "0,1020")
        Assert.True(draw.Enabled)
        Dim before As Integer = AcDoc.ModelSpace.Count
        Assert.Equal({"CALDATEC - Abwicklung / OK / Fehler beim Laden der Daten"},
                     Answered(Sub() Click(draw, "0,0"), Sub(f) Press(f, "OK")))
        Assert.Equal(before, AcDoc.ModelSpace.Count)
        ' A sheet whose axis lies on TELVOVAN_DEF only: its length is used with a warning, the pattern is drawn.
        SheetBlock("BL4_1-1", New Double() {0, 1500, 0}, 800, 50, "2;0,50;0,0;0,0;40,0", "150,150;0,0", "200", "ST_EDGE", "TELVOVAN_DEF")
        Click(Member(ctl, "ToolStripButtonSelect"), "0,1520")
        Assert.Equal({"CALDATEC - Abwicklung / OK / Achtung: Objekt ist unvollständig, bitte Länge kontrollieren"},
                     Answered(Sub() Click(draw, "0,0"), Sub(f) Press(f, "OK")))
        Dim girth As ZWCAD.ZcadBlockReference = Entities("AcDbBlockReference").Cast(Of ZWCAD.ZcadBlockReference)().Single(Function(r) r.Name.StartsWith("SGIR"))
        Assert.Contains(CType(girth.GetAttributes(), Object()), Function(a) CStr(a.TagString) = "BREITE" AndAlso CStr(a.TextString) = "800")
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub GirthTable_EditsTheBendTable_ValuesOfTheChosenMethod_DeleteAndSave()
        If RanInChild(GetType(GirthTests), Sub()
                                                Installed()
                                                File.Copy(IO.Path.Combine(InstallDir, "Girth_Standard.xml"), GirthFile)
                                            End Sub) Then Return
        Dim shown As New List(Of String)
        Dim table As Form = Nothing
        Dim msgs As List(Of String) = Answered(
            Sub() Run("MBA_GirthTable"),
            Sub(f)
                If f.GetType().Name <> "frmGirthTable" Then Press(f, "Yes", "Ja") : Return
                table = f
                Dim methods As DataGridView = CType(Member(f, "DataGridViewMethods"), DataGridView)
                Dim values As DataGridView = CType(Member(f, "DataGridViewValues"), DataGridView)
                ' Method 2: its values only, with its type's picture.
                methods.CurrentCell = methods.Rows(1).Cells(1)
                shown.Add(String.Join(";", values.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells("MethodID").Value))))
                shown.Add(CStr(CType(Member(f, "PanelHelp"), Panel).BackgroundImage IsNot Nothing))
                ' Method 3 deleted with its values; closing asks to save.
                methods.ClearSelection()
                methods.Rows(2).Selected = True
                CType(Member(f, "ToolStripButtonDelete"), ToolStripButton).PerformClick()
                f.BeginInvoke(New Action(AddressOf f.Close))
            End Sub)
        ' Disposed here: a closed modal dialog left to the finalizer (with its message box as owned form) fails at exit.
        table.Dispose()
        Assert.Equal({"2;2;2;2;2;2", "True"}, shown)
        Assert.Equal(2, msgs.Count)
        Assert.Contains("Änderungen speichern?", msgs(1))
        Dim ds As New DataSet()
        ds.ReadXml(GirthFile)
        Assert.Equal({"1", "2"}, ds.Tables("Methods").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("ID"))))
        Assert.Equal(12, ds.Tables("Values").Rows.Count)
        Assert.DoesNotContain(ds.Tables("Values").Rows.Cast(Of DataRow)(), Function(r) CInt(r("MethodID")) = 3)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub GirthTable_TableFileNotThereYet_IsCreatedWithoutTheWriteProtectedMessage()
        If RanInChild(GetType(GirthTests), AddressOf Installed) Then Return
        Dim table As Form = Nothing
        Dim msgs As List(Of String) = Answered(Sub() Run("MBA_GirthTable"),
                                               Sub(f)
                                                   If f.GetType().Name <> "frmGirthTable" Then Press(f, "OK") : Return
                                                   table = f
                                                   f.BeginInvoke(New Action(AddressOf f.Close))
                                               End Sub)
        table.Dispose()
        Assert.DoesNotContain(msgs, Function(m) m.Contains("schreibgeschützt"))
        Assert.True(File.Exists(GirthFile))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Girth_FirstStartWithoutTheDataFolder_CopiesTheTemplateThereAndListsTheMethods()
        ' The table file named in Girth\xmlpath, its folder not made yet.
        If RanInChild(GetType(GirthTests), Sub() Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\Girth", "xmlpath", GirthFile)) Then Return
        Dim ctl As Object = Nothing
        Dim msgs As New List(Of String)
        Answered(Sub() ctl = OpenGirth(), Sub(f)
                                              If f.Modal Then msgs.Add(DialogText(f)) : f.Close()
                                          End Sub, 20)
        Assert.Empty(msgs)
        Assert.True(File.Exists(GirthFile))
        Dim grid As DataGridView = CType(Member(ctl, "DataGridViewMethods"), DataGridView)
        Assert.Equal(3, grid.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow))
        Assert.True(CType(Member(ctl, "ToolStripButtonSelect"), ToolStripButton).Enabled)
        Assert.Empty(Host.Errors)
    End Sub

End Class
