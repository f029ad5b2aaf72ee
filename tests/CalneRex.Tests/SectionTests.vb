Imports Microsoft.Win32
Imports ZwSoft.ZwCAD.Windows
Imports ZwcadStandin

''' <summary>The section generator (MBA_SECTION, MBA_SBH, MBA_SBV: clsSection) on the stand-in's drawing.</summary>
Public Class SectionTests

    ''' <summary>The library database an installation names in LIM\dbpath.</summary>
    Private Shared Sub Installed()
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\LIM", "dbpath", IO.Path.Combine(InstallDir, "Database", "dbLIM.mdb"))
    End Sub

    ''' <summary>The palette as MBA_SECTION (and MBA_SBH, MBA_SBV) builds it behind its licence check (level 1).</summary>
    Private Shared Function OpenSection() As Object
        Dim ctl As Object = NewOf("clsSection")
        SetMember(ctl, "cev", ModuleField("Common", "ce"))
        Dim ps As New PaletteSet("Schnittgenerierung", "MBA_SECTION", New Guid("02670f65-90b0-4fe5-a9f7-af1d67bd8b01"))
        SetModuleField("basInit", "psSection", ps)
        SetModuleField("basInit", "myCtrlSection", ctl)
        ps.MinimumSize = New Size(290, 550)
        ctl.Dock = DockStyle.None
        ps.Add("Schnittgenerierung", CType(ctl, Control))
        ps.Visible = True
        Application.DoEvents()
        Return ctl
    End Function

    Private Shared Sub Closed()
        CType(ModuleField("basInit", "psSection"), PaletteSet).Dispose()
    End Sub

    Private Shared Function Doc() As ZWCAD.ZcadDocument
        Return CType(ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.ZcadDocument, ZWCAD.ZcadDocument)
    End Function

    Private Shared Function Pts(ParamArray d As Double()) As Double()
        Return d
    End Function

    ''' <summary>
    ''' A profile in view as the drawing tools leave it: a block with the profile's outline along X (length x width,
    ''' centred on X) and the definition marker telvovan_def2 naming its library drawing; inserted at the points
    ''' given, turned by rotation (degrees).
    ''' </summary>
    Private Shared Function Profile(name As String, drawing As String, length As Double, width As Double, att1 As String, rotation As Double, ParamArray at As Double()()) As List(Of ZWCAD.ZcadBlockReference)
        Dim blk As ZWCAD.ZcadBlock = Doc().Blocks.Add(Pts(0, 0, 0), name)
        blk.AddLightWeightPolyline(Pts(0, -width / 2, length, -width / 2, length, width / 2, 0, width / 2, 0, -width / 2))
        Dim marker As ZWCAD.ZcadBlockReference = blk.InsertBlock(Pts(0, 0, 0), "telvovan_def2.dwg", 1, 1, 1, 0)
        Dim values As New Dictionary(Of String, String) From {{"MAT", "AL"}, {"NAME", name}, {"THICK", CStr(width)}, {"PRF", drawing}, {"ATT1", att1}, {"ATT2", "0"}}
        For Each a As Object In CType(marker.GetAttributes(), Object())
            If values.ContainsKey(CStr(a.TagString)) Then a.TextString = values(CStr(a.TagString))
        Next
        Dim list As New List(Of ZWCAD.ZcadBlockReference)
        For Each p As Double() In at
            list.Add(Doc().ModelSpace.InsertBlock(p, name, 1, 1, 1, rotation * Math.PI / 180))
        Next
        Return list
    End Function

    ''' <summary>
    ''' A glass pane in view as the glazing leaves it: a block with the pane's outline, its attributes (thickness,
    ''' width, height, build-up) and the marker naming it GL...
    ''' </summary>
    Private Shared Sub Glass(name As String, width As Double, height As Double, buildUp As String, at As Double())
        Dim blk As ZWCAD.ZcadBlock = Doc().Blocks.Add(Pts(0, 0, 0), name)
        blk.AddLightWeightPolyline(Pts(0, 0, width, 0, width, height, 0, height, 0, 0))
        Dim i As Integer = 0
        For Each a As String() In {New String() {"PRF", "28"}, New String() {"BREITE", CStr(width)}, New String() {"HOEHE", CStr(height)}, New String() {"DIM", buildUp}}
            blk.AddAttribute(2.5, ZWCAD.ZcAttributeMode.zcAttributeModeInvisible, a(0), Pts(0, -5 * i, 0), a(0), a(1))
            i += 1
        Next
        Dim marker As ZWCAD.ZcadBlockReference = blk.InsertBlock(Pts(0, 0, 0), "telvovan_def2.dwg", 1, 1, 1, 0)
        Dim values As New Dictionary(Of String, String) From {{"MAT", "GL"}, {"NAME", name}, {"THICK", CStr(width)}, {"RAD", CStr(height)}, {"PRF", "28"}, {"ATT1", "0"}, {"ATT2", "0"}}
        For Each a As Object In CType(marker.GetAttributes(), Object())
            If values.ContainsKey(CStr(a.TagString)) Then a.TextString = values(CStr(a.TagString))
        Next
        Doc().ModelSpace.InsertBlock(at, name, 1, 1, 1, 0)
    End Sub

    ''' <summary>Entities of model space by COM object name (e.g. AcDbBlockReference).</summary>
    Private Shared Function InModel(objectName As String) As List(Of Object)
        Dim list As New List(Of Object)
        For Each e As Object In Doc().ModelSpace
            If CStr(e.ObjectName) = objectName Then list.Add(e)
        Next
        Return list
    End Function

    Private Shared Function Groups(prefix As String) As List(Of ZWCAD.ZcadGroup)
        Dim list As New List(Of ZWCAD.ZcadGroup)
        For Each g As ZWCAD.ZcadGroup In Doc().Groups
            If g.Name.StartsWith(prefix) Then list.Add(g)
        Next
        Return list
    End Function

    ''' <summary>Runs a click of the palette's "Zeichnen" with the prompts' answers; fails on any dialog.</summary>
    Private Shared Sub Draw(ctl As Object, ParamArray answers As String())
        Host.Input = New StringReader(String.Join(vbLf, answers) & vbLf)
        Dim said As List(Of String) = Answered(Sub() CType(Member(ctl, "ButtonSelect"), Button).PerformClick(), Sub(f) Press(f, "OK"))
        Assert.True(said.Count = 0, String.Join(vbLf, said))
    End Sub

    ''' <summary>Runs a click of "Zeichnen" with the prompts' answers; returns the dialogs' texts (answered OK).</summary>
    Private Shared Function DrawSaying(ctl As Object, ParamArray answers As String()) As List(Of String)
        Host.Input = New StringReader(String.Join(vbLf, answers) & vbLf)
        Return Answered(Sub() CType(Member(ctl, "ButtonSelect"), Button).PerformClick(), Sub(f) Press(f, "OK"))
    End Function

    ''' <summary>An office drawing: the section line's linetype loaded, a layer for the dimension style's dimensions.</summary>
    Private Shared Sub OfficeLayers()
        Doc().Linetypes.Load("CENTER2", IO.Path.Combine(InstallDir, "zwcad", "Support", "acadiso.lin"))
        Doc().Layers.Add(Doc().ActiveDimStyle.Name)
    End Sub

    Private Shared Function Xy(p As Object) As String
        Dim d As Double() = CType(p, Double())
        Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.###},{1:0.###}", d(0), d(1))
    End Function

    ''' <summary>The inserts of a block in model space: "x,y" of each, in drawing order.</summary>
    Private Shared Function Placed(blockName As String) As String()
        Return InModel("AcDbBlockReference").Where(Function(b) CStr(b.Name) = blockName).Select(Function(b) Xy(b.InsertionPoint)).ToArray()
    End Function

    ''' <summary>The dimensions' measurements, sorted.</summary>
    Private Shared Function Measured() As Double()
        Return InModel("AcDbRotatedDimension").Select(Function(d) Math.Round(CDbl(d.Measurement), 3)).OrderBy(Function(m) m).ToArray()
    End Function

    Private Shared Function Letter(br As Object) As String
        Return CStr(CType(br.GetAttributes(), Object())(0).TextString)
    End Function

    Private Shared Function Marks() As List(Of Object)
        Return InModel("AcDbBlockReference").Where(Function(b) CStr(b.Name).StartsWith("SB_")).ToList()
    End Function

    ''' <summary>Everything but the profiles in view goes (the next section starts on a clean sheet).</summary>
    Private Shared Sub ClearSections()
        For Each e As Object In Doc().ModelSpace
            If CStr(e.ObjectName) <> "AcDbBlockReference" OrElse Not CStr(e.Name).StartsWith("PR_") Then e.Delete()
        Next
    End Sub


    <Fact>
    Public Sub SectionLine_ReadsTheCrossedProfilesMarkers_AndLooksUpTheirDrawings()
        If RanInChild(GetType(SectionTests), AddressOf Installed) Then Return
        OfficeLayers()
        ' Three mullions; a section line of three points crosses the first two.
        Profile("PR_Pfosten", "P50x50", 1000, 50, "4", 90, Pts(0, 0, 0), Pts(600, 0, 0), Pts(1200, 0, 0))
        Dim ctl As Object = OpenSection()
        Draw(ctl, "-100,500", "300,450", "700,500", "", "0,-300")
        Dim read As List(Of String()) = CType(Member(ctl, "ObjectList"), ArrayList).Cast(Of String())().ToList()
        Assert.True(read.Count = 2, String.Join(vbLf, read.Select(Function(r) String.Join("|", r))))
        ' Per profile: the marker's attributes (NAME, THICK, PRF, ATT1, ATT2), then the insert's rotation and position.
        Assert.Equal({"PR_Pfosten", "50", "P50x50", "4", "0", "90", "0", "0"}, {read(0)(1), read(0)(2), read(0)(5), read(0)(6), read(0)(7), read(0)(10), read(0)(13), read(0)(14)})
        Assert.Equal("600", read(1)(13))
        ' Each looked up in the library: the drawing and its parameters (OLF 50, WID 50, type 0).
        Assert.Equal(201, CInt(CType(Member(ctl, "m_dts_DrawingListDWGBMP"), DataSet).Tables(0).Rows(0)("DrawingIDP")))
        For Each pa As String In {"Pa4", "Pa5", "Pa8"}
            Assert.Equal(2, CType(Member(ctl, pa), ArrayList).Count)
        Next
        Assert.Equal({50.0, 50, 0}, {CDbl(CType(Member(ctl, "Pa4"), ArrayList)(0)), CDbl(CType(Member(ctl, "Pa5"), ArrayList)(0)), CDbl(CType(Member(ctl, "Pa8"), ArrayList)(0))})
        ' Their drawings are inserted from the library at the picked point's height, under their own X.
        Assert.Equal({"0,-300", "600,-300"}, Placed("P50x50"))
        Assert.Equal("AL_EDGE", CStr(InModel("AcDbBlockReference").First(Function(b) CStr(b.Name) = "P50x50").Layer))
        ' The section line keeps all three points.
        Assert.Equal({-100.0, 500, 0, 300, 450, 0, 700, 500, 0}, CType(InModel("AcDb2dPolyline").Single().Coordinates, Double()))
        Assert.Empty(Host.Errors)
        Closed()
    End Sub

    <Fact>
    Public Sub CreateSection_DrawsSectionsLineLabelsAndDimensions_AsTheOptionsSay()
        If RanInChild(GetType(SectionTests), AddressOf Installed) Then Return
        OfficeLayers()
        Profile("PR_Pfosten", "P50x50", 1000, 50, "4", 90, Pts(0, 0, 0), Pts(600, 0, 0))
        Dim ctl As Object = OpenSection()
        ' Defaults: dimensions to the axes, looking down, centred.
        Draw(ctl, "-100,500", "700,500", "", "0,-300")
        Assert.Equal({"0,-300", "600,-300"}, Placed("P50x50"))
        Assert.Equal({25.0, 25, 600, 600, 650}, Measured())
        Assert.True(InModel("AcDbRotatedDimension").All(Function(d) CDbl(d.Rotation) = 0 AndAlso CStr(d.Layer) = Doc().ActiveDimStyle.Name))
        Assert.Equal("VI_CENT", CStr(InModel("AcDb2dPolyline").Single().Layer))
        Assert.Equal({"133", "CENTER2"}, {CStr(CInt(Doc().Layers.Item("VI_CENT").color)), Doc().Layers.Item("VI_CENT").Linetype.ToUpper()})
        Assert.Equal({"-100,500"}, Placed("SB_L"))
        Assert.Equal({"700,500"}, Placed("SB_R"))
        Assert.True(Marks().All(Function(b) Letter(b) = "A" AndAlso CStr(b.Layer) = "VI_TEXT" AndAlso CDbl(b.XScaleFactor) = 7))
        Assert.Equal({7, 3}, {Groups("SE").Single().Count, Groups("SN").Single().Count})
        ' The next section is B.
        Assert.Equal({"B", "B"}, {CStr(Member(ctl, "_Text1_1").Text), CStr(Member(ctl, "_Text2_1").Text)})
        ' Clear widths, looking up, not centred: the sections turn over and sit half a profile further.
        ClearSections()
        CType(Member(ctl, "RadioButton2_Licht"), RadioButton).Checked = True
        CType(Member(ctl, "Button_H_down"), Button).PerformClick()
        CType(Member(ctl, "CheckBox_zentrieren"), CheckBox).Checked = False
        Draw(ctl, "-100,400", "700,400", "", "0,-600")
        Assert.Equal({"0,-625", "600,-625"}, Placed("P50x50"))
        Assert.True(InModel("AcDbBlockReference").Where(Function(b) CStr(b.Name) = "P50x50").All(Function(b) CDbl(b.XScaleFactor) = -1))
        Assert.Equal({50.0, 50, 550, 650}, Measured())
        Assert.Equal({"-100,400"}, Placed("SB_L1"))
        Assert.Equal({"700,400"}, Placed("SB_R1"))
        Assert.True(Marks().All(Function(b) Letter(b) = "B"))
        ' A glass pane between the mullions, without dimensions: the glazing draws its build-up (outline, hatch).
        ClearSections()
        Glass("GL1_1", 550, 1000, "6;16;6;0;0", Pts(25, 0, 0))
        CType(Member(ctl, "chkDimensions"), CheckBox).Checked = False
        Draw(ctl, "-100,500", "700,500", "", "0,-300")
        Assert.Empty(InModel("AcDbRotatedDimension"))
        Assert.Equal(2, Placed("P50x50").Length)
        Dim panes As List(Of Object) = InModel("AcDbPolyline").Where(Function(p) CStr(p.Layer) = "GL_CONT").ToList()
        Assert.NotEmpty(panes)
        Assert.NotEmpty(InModel("AcDbPolyline").Where(Function(p) CStr(p.Layer) = "GL_HATCH"))
        Closed()
    End Sub

    <Fact>
    Public Sub VerticalSection_AcrossTransoms_StacksTheirSectionsWithVerticalDimensionsAndTopBottomMarks()
        If RanInChild(GetType(SectionTests), AddressOf Installed) Then Return
        OfficeLayers()
        ' Two transoms lying flat, 1000 apart; a vertical line through them from the top.
        Profile("PR_Riegel", "P50x50", 600, 50, "4", 0, Pts(0, 0, 0), Pts(0, 1000, 0))
        Dim ctl As Object = OpenSection()
        Draw(ctl, "300,1100", "300,-100", "", "-400,0")
        ' The sections stack at the picked point's X, at their transoms' heights; the dimensions run upright.
        Assert.Equal({"-400,0", "-400,1000"}, Placed("P50x50"))
        Assert.Equal({25.0, 25, 1000, 1000, 1050}, Measured())
        Assert.True(InModel("AcDbRotatedDimension").All(Function(d) Math.Abs(CDbl(d.Rotation) - Math.PI / 2) < 0.000001))
        ' The marks of a vertical section: top and bottom.
        Assert.Equal({"300,1100"}, Placed("SB_O"))
        Assert.Equal({"300,-100"}, Placed("SB_U"))
        Assert.Equal({7, 3}, {Groups("SE").Single().Count, Groups("SN").Single().Count})
        Closed()
    End Sub

    <Fact>
    Public Sub SectionLabelsOnly_AtThePickedEnds_WithTheTextHeightAndTheNextLetters()
        If RanInChild(GetType(SectionTests), AddressOf Installed) Then Return
        OfficeLayers()
        Profile("PR_Pfosten", "P50x50", 1000, 50, "4", 90, Pts(0, 0, 0))
        Dim ctl As Object = OpenSection()
        ' Without "Schnitt erzeugen" the palette labels a section: its line and the two marks at the picked ends.
        CType(Member(ctl, "CheckBox2_S_Y_N"), CheckBox).Checked = False
        Member(ctl, "_Text1_1").Text = "C"
        Member(ctl, "_Text2_1").Text = "D"
        Member(ctl, "Text3").Text = "5"
        Draw(ctl, "-100,500", "100,480", "200,500", "")
        Assert.Empty(Placed("P50x50"))
        Assert.Equal({"-100,500"}, Placed("SB_L"))
        Assert.Equal({"200,500"}, Placed("SB_R"))
        Assert.Equal({"C", "D"}, Marks().Select(Function(b) Letter(b)).ToArray())
        Assert.True(Marks().All(Function(b) CDbl(b.XScaleFactor) = 5))
        Assert.Equal(3, Groups("SN").Single().Count)
        Assert.Empty(Groups("SE"))
        ' Different letters go on as the next pair: E and F.
        Assert.Equal({"E", "F"}, {CStr(Member(ctl, "_Text1_1").Text), CStr(Member(ctl, "_Text2_1").Text)})
        Closed()
    End Sub

    <Fact>
    Public Sub SectionLabels_OnALineOfTwentyOnePoints()
        If RanInChild(GetType(SectionTests), AddressOf Installed) Then Return
        OfficeLayers()
        Dim ctl As Object = OpenSection()
        CType(Member(ctl, "CheckBox2_S_Y_N"), CheckBox).Checked = False
        ' The first point and twenty more: the picking ends there, and the line and its marks are drawn.
        Dim picks As String() = Enumerable.Range(0, 21).Select(Function(i) CStr(i * 10) & "," & CStr(500 - (i Mod 2) * 20)).ToArray()
        Draw(ctl, picks)
        Assert.Equal(63, CType(InModel("AcDb2dPolyline").Single().Coordinates, Double()).Length)
        Assert.Equal({"0,500", "200,500"}, Marks().Select(Function(b) Xy(b.InsertionPoint)).OrderBy(Function(s) s.Length).ToArray())
        Closed()
    End Sub

    <Fact>
    Public Sub SectionLabels_TakeATextHeightTypedWithADecimalPoint()
        If RanInChild(GetType(SectionTests), AddressOf Installed) Then Return
        OfficeLayers()
        Dim ctl As Object = OpenSection()
        CType(Member(ctl, "CheckBox2_S_Y_N"), CheckBox).Checked = False
        Member(ctl, "Text3").Text = "3.5"
        Draw(ctl, "-100,500", "200,500", "")
        Assert.Equal({3.5, 3.5}, Marks().Select(Function(b) CDbl(b.XScaleFactor)).ToArray())
        Closed()
    End Sub

    <Fact>
    Public Sub TooFewPoints_DrawsNothing_AndSelectionsWithoutAProfileOrLibraryDrawing_GetTheGeneratorsMessage()
        If RanInChild(GetType(SectionTests), AddressOf Installed) Then Return
        OfficeLayers()
        Dim ctl As Object = OpenSection()
        ' One point only: nothing is drawn, the letters stay.
        Assert.Empty(DrawSaying(ctl, "0,0", ""))
        Assert.Empty(InModel("AcDb2dPolyline"))
        Assert.Equal("A", CStr(Member(ctl, "_Text1_1").Text))
        ' A block without a profile marker on the line: no section, only the line.
        Dim blk As ZWCAD.ZcadBlock = Doc().Blocks.Add(Pts(0, 0, 0), "Tuer")
        blk.AddLine(Pts(-10, 0, 0), Pts(10, 0, 0))
        Doc().ModelSpace.InsertBlock(Pts(0, 0, 0), "Tuer", 1, 1, 1, Math.PI / 2)
        Dim said As List(Of String) = DrawSaying(ctl, "-100,0", "100,0", "", "0,-300")
        Assert.Empty(said)
        Assert.Empty(Groups("SE"))
        ' A profile whose drawing the library does not hold.
        ClearSections()
        Profile("PR_Sonder", "X99", 1000, 50, "4", 90, Pts(0, 0, 0))
        said = DrawSaying(ctl, "-100,500", "100,500", "", "0,-300")
        Assert.Contains("BtSelect: ", said.Single())
        Assert.Empty(Placed("X99"))
        ' The insertion point cancelled.
        said = DrawSaying(ctl, "-100,500", "100,500", "", "ESC")
        Assert.Contains("BtSelect: ", said.Single())
        Closed()
    End Sub

    <Fact>
    Public Sub ABlockWithoutAMarkerOnTheLine_LeavesTheProfilesSectionAsItIs()
        If RanInChild(GetType(SectionTests), AddressOf Installed) Then Return
        OfficeLayers()
        Profile("PR_Pfosten", "P50x50", 1000, 50, "4", 90, Pts(0, 0, 0), Pts(600, 0, 0))
        Dim blk As ZWCAD.ZcadBlock = Doc().Blocks.Add(Pts(0, 0, 0), "Tuer")
        blk.AddLine(Pts(-10, 0, 0), Pts(10, 0, 0))
        Doc().ModelSpace.InsertBlock(Pts(300, 500, 0), "Tuer", 1, 1, 1, Math.PI / 2)
        Dim ctl As Object = OpenSection()
        Draw(ctl, "-100,500", "700,500", "", "0,-300")
        Assert.Equal({"0,-300", "600,-300"}, Placed("P50x50"))
        Assert.Equal({25.0, 25, 600, 600, 650}, Measured())
        Closed()
    End Sub

    <Fact>
    Public Sub CreateSection_InATurnedUcs_SetsTheSectionsOfSeveralProfilesAtThePickedPointsHeight()
        If RanInChild(GetType(SectionTests), AddressOf Installed) Then Return
        OfficeLayers()
        ' A UCS turned by 30 degrees, and two mullions 600 apart standing upright in it (turned by 120 degrees in the world).
        Host.ActiveDocument.Editor.CurrentUserCoordinateSystem = ZwSoft.ZwCAD.Geometry.Matrix3d.Rotation(Math.PI / 6, ZwSoft.ZwCAD.Geometry.Vector3d.ZAxis, ZwSoft.ZwCAD.Geometry.Point3d.Origin)
        Dim toWorld = Function(x As Double, y As Double) CType(Doc().Utility.TranslateCoordinates(Pts(x, y, 0), ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0), Double())
        Profile("PR_Pfosten", "P50x50", 1000, 50, "4", 120, toWorld(0, 0), toWorld(600, 0))
        Dim ctl As Object = OpenSection()
        Draw(ctl, "-500,500", "1500,500", "", "0,-300")
        ' Both sections sit on one line of the UCS, half a profile below the picked point (centred).
        Dim heights As Double() = InModel("AcDbBlockReference").Where(Function(b) CStr(b.Name) = "P50x50").Select(Function(b) Math.Round(CType(Doc().Utility.TranslateCoordinates(b.InsertionPoint, ZWCAD.ZcCoordinateSystem.zcWorld, ZWCAD.ZcCoordinateSystem.zcUCS, 0), Double())(1), 3)).ToArray()
        Assert.Equal({-325.0, -325}, heights)
        Closed()
    End Sub

    <Fact>
    Public Sub SectionLine_InATurnedUcs_ReadsEachProfileAtThePointItsOwnTurnAsks()
        If RanInChild(GetType(SectionTests), AddressOf Installed) Then Return
        OfficeLayers()
        Host.ActiveDocument.Editor.CurrentUserCoordinateSystem = ZwSoft.ZwCAD.Geometry.Matrix3d.Rotation(Math.PI / 6, ZwSoft.ZwCAD.Geometry.Vector3d.ZAxis, ZwSoft.ZwCAD.Geometry.Point3d.Origin)
        Dim toWorld = Function(x As Double, y As Double) CType(Doc().Utility.TranslateCoordinates(Pts(x, y, 0), ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0), Double())
        ' In a UCS turned by 30 degrees: a mullion straight in the world, then one upright in the UCS (120 degrees in the world).
        Profile("PR_Pfosten", "P50x50", 1000, 50, "4", 90, Pts(0, 0, 0))
        Profile("PR_Schraeg", "P50x50", 1000, 50, "4", 120, toWorld(600, 0))
        Dim ctl As Object = OpenSection()
        Draw(ctl, "-500,500", "1500,500", "", "0,-300")
        Dim read As List(Of String()) = CType(Member(ctl, "ObjectList"), ArrayList).Cast(Of String())().ToList()
        ' The straight one is read at its world point, the turned one after it at its UCS point.
        Assert.Equal({"PR_Pfosten", "0", "0"}, {read(0)(1), read(0)(13), read(0)(14)})
        Assert.Equal({"PR_Schraeg", "600", "0"}, {read(1)(1), read(1)(13), read(1)(14)})
        Closed()
    End Sub

    <Fact>
    Public Sub Dimensions_OfASingleDimensionedProfile_WithATypeOutsideTheShiftedOnes_AreDrawn()
        If RanInChild(GetType(SectionTests), Sub()
                                                 ' The library's mullion of type 20 (dimensioned) and its tube of type 40 (neither inserted nor dimensioned).
                                                 Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "dbLIM.mdb")
                                                 IO.File.Copy(IO.Path.Combine(InstallDir, "Database", "dbLIM.mdb"), file, True)
                                                 Dim cn As Object = Activator.CreateInstance(Type.GetType("Mono.Data.Sqlite.SqliteConnection, Mono.Data.Sqlite, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756"), "Data Source=" & file)
                                                 cn.Open()
                                                 Dim cmd As Object = cn.CreateCommand()
                                                 cmd.CommandText = "UPDATE tbDrawingParameters SET Param8 = '20' WHERE DrawingLibraryIDF = 201; UPDATE tbDrawingParameters SET Param8 = '40' WHERE DrawingLibraryIDF = 202"
                                                 cmd.ExecuteNonQuery()
                                                 cn.Close()
                                                 Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\LIM", "dbpath", file)
                                             End Sub) Then Return
        OfficeLayers()
        ' A horizontal section across the mullion and then the tube: the mullion's section is dimensioned alone.
        Profile("PR_Pfosten", "P50x50", 1000, 50, "4", 90, Pts(0, 0, 0))
        Profile("PR_Rohr", "RR60x40", 1000, 60, "4", 90, Pts(600, 0, 0))
        Dim ctl As Object = OpenSection()
        Draw(ctl, "-100,500", "700,500", "", "0,-300")
        Assert.Equal({"0,-325"}, Placed("P50x50"))
        Assert.Equal({50.0}, Measured())
        Assert.Equal({"B", "B"}, {CStr(Member(ctl, "_Text1_1").Text), CStr(Member(ctl, "_Text2_1").Text)})
        ' The same across the two lying as transoms, in a vertical section.
        ClearSections()
        Profile("PR_Riegel", "P50x50", 600, 50, "4", 0, Pts(0, 0, 0))
        Profile("PR_RohrLiegend", "RR60x40", 600, 60, "4", 0, Pts(0, 1000, 0))
        Draw(ctl, "300,1100", "300,-100", "", "-400,0")
        Assert.Equal({"-425,0"}, Placed("P50x50"))
        Assert.Equal({50.0}, Measured())
        Closed()
    End Sub

End Class
