Imports Microsoft.Win32
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Windows
Imports ZwcadStandin

''' <summary>The profile designer (MBA_Profile, MBA_Pailings, MBA_FastDraw, MBA_Profile2) and its welding,
''' bore and slot tools on the stand-in's drawing.</summary>
Public Class ProfileDesignerTests

    ''' <summary>An installation: the library database, the favourites file (a copy: the designer writes it) and the
    ''' user's TEMP folder.</summary>
    Private Shared Sub Installed()
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\LIM", "dbpath", IO.Path.Combine(InstallDir, "Database", "dbLIM.mdb"))
        Dim fav As String = IO.Path.Combine(Home, "PD-Favorites.xml")
        File.Copy(IO.Path.Combine(InstallDir, "Database", "PD-Favorites.xml"), fav)
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\TELVOVAN-Tools\clsProfileDesigner", "xmlpath", fav)
        Environment.SetEnvironmentVariable("TEMP", Home)
    End Sub

    Private Shared Function C(ctl As Object, name As String) As Object
        Return Member(ctl, name)
    End Function

    ''' <summary>The palette as MBA_Profile builds it behind its licence check (level 2), with its presets.</summary>
    Private Shared Function OpenProfile() As Object
        Dim ctl As Object = OpenPalette("clsProfileDesigner", "CALDATEC - Profildesigner", "MBA_Profile", "e7414b85-bef0-4fcf-be7b-0149a3c55d12", "psProfile", "myCtrlProfile", New Size(350, 600))
        ' Sheet mode (USERI5 above 0) opens the fill page; USERI2 preselects a subcategory, USERS2 jumps to a drawing
        ' (USERI5 = 2 draws it at once).
        Dim flat As Integer = CInt(Application.GetSystemVariable("USERI5"))
        C(ctl, "Button4").Enabled = flat <= 0
        C(ctl, "Button2").Enabled = flat <= 0
        If flat <= 0 Then C(ctl, "Button3").Enabled = True
        CType(C(ctl, "TabControl1"), TabControl).SelectedIndex = If(flat > 0, 1, 0)
        CType(C(ctl, "SplitContainerTreeView"), SplitContainer).Panel1Collapsed = True
        Dim subCat As Integer = CInt(Application.GetSystemVariable("USERI2"))
        If subCat > 0 Then C(ctl, "lblSubCategoryID").Text = subCat.ToString()
        Dim jump As String = CStr(Application.GetSystemVariable("USERS2"))
        If jump <> "" Then
            If flat = 2 Then ctl.AutoEx = True
            ctl.JumpToDWG(jump & ".dwg")
        End If
        Application.SetSystemVariable("USERS2", "")
        System.Windows.Forms.Application.DoEvents()
        Return ctl
    End Function

    Private Shared Function Tree(ctl As Object) As TreeView
        Return CType(C(ctl, "TreeViewProfile"), TreeView)
    End Function

    ''' <summary>The drawing node of the library's rectangular tube (subcategory Pfosten, preselected by USERI2 = 31).</summary>
    Private Shared Sub SelectTube(ctl As Object)
        C(ctl, "lblSubCategoryID").Text = "31"
        Dim tv As TreeView = Tree(ctl)
        Dim subCat As TreeNode = If(CStr(tv.SelectedNode.Tag) = "3|31", tv.SelectedNode, tv.SelectedNode.Parent)
        tv.SelectedNode = subCat.Nodes.Cast(Of TreeNode)().First(Function(n) CStr(n.Tag) = "DWG202")
    End Sub

    Private Shared Sub Click(ctl As Object, button As String)
        CType(C(ctl, button), Button).PerformClick()
    End Sub

    ''' <summary>The baseline as the user gives it: Enter for a new one, its points, Enter.</summary>
    Private Shared Function Baseline(ParamArray points As String()) As StringReader
        Return New StringReader(vbLf & String.Join(vbLf, points) & vbLf & vbLf)
    End Function

    ''' <summary>The box around the black pixels of a picture.</summary>
    Private Shared Function InkBox(img As Image) As Rectangle
        Dim bmp As New Bitmap(img)
        Dim x0 As Integer = bmp.Width, y0 As Integer = bmp.Height, x1 As Integer = -1, y1 As Integer = -1
        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1
                If bmp.GetPixel(x, y).ToArgb() = Color.Black.ToArgb() Then
                    x0 = Math.Min(x0, x) : y0 = Math.Min(y0, y) : x1 = Math.Max(x1, x) : y1 = Math.Max(y1, y)
                End If
            Next
        Next
        Return Rectangle.FromLTRB(x0, y0, x1, y1)
    End Function

    <Fact>
    Public Sub Palette_LibraryTree_PreviewFromTheDrawing_Parameters_AndFavourites()
        If RanInChild(GetType(ProfileDesignerTests), AddressOf Installed) Then Return
        Application.SetSystemVariable("USERI2", 21)
        Dim ctl As Object = OpenProfile()
        Dim tv As TreeView = Tree(ctl)
        ' Categories with drawings, by name; USERI2 opened subcategory 21 (HEA) at its first drawing, with the
        ' drawings' pictures in the tree.
        Assert.Equal({"Aluminiumprofile", "Rahmenprofile", "Stahlprofile", "System"}, tv.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Name))
        Dim hea As TreeNode = tv.Nodes(2).Nodes(0).Nodes(0)
        Assert.Equal({"HEA", "2|21"}, {hea.Name, CStr(hea.Tag)})
        Assert.Equal({"HEA100", "HEA120"}, hea.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        Assert.Equal("DWG101", CStr(tv.SelectedNode.Tag))
        Assert.Equal(3, CType(C(ctl, "ImageListTreeview"), ImageList).Images.Count)
        ' Another drawing: its preview is drawn from the stand-in drawing in the library (black on white, 60 x 40
        ' fitted into 180 x 180).
        Dim pfosten As TreeNode = tv.Nodes(0).Nodes(0).Nodes(0)
        tv.SelectedNode = pfosten
        Assert.Equal({"P50x50", "RR60x40"}, pfosten.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        tv.SelectedNode = pfosten.Nodes(1)
        Dim pic As Image = CType(C(ctl, "picDWG"), PictureBox).Image
        Assert.Equal(New Size(180, 180), pic.Size)
        Assert.Equal(Color.White.ToArgb(), New Bitmap(pic).GetPixel(1, 1).ToArgb())
        Dim ink As Rectangle = InkBox(pic)
        Assert.InRange(ink.Left, 5, 7) : Assert.InRange(ink.Right, 172, 175)
        Assert.InRange(ink.Top, 33, 35) : Assert.InRange(ink.Bottom, 145, 147)
        Assert.Equal("Aluminiumprofile : RR60x40.dwg", C(ctl, "lblTitel").Text)
        ' Its parameters under the designer's names, codes replaced by their substitutes (line type 1 = EDGE).
        Dim pars As Dictionary(Of String, String) = CType(C(ctl, "ListViewParameters"), ListView).Items.Cast(Of ListViewItem)().ToDictionary(Function(i) i.Text, Function(i) i.SubItems(1).Text)
        Assert.Equal({"AL", "EDGE", "Rechteckrohr 60x40x2", "60", "40", "R"}, {pars("Material"), pars("Linientyp"), pars("Bezeichnung"), pars("Breite mm"), pars("Höhe mm"), pars("Profilform")})
        Assert.True(CType(C(ctl, "Button3"), Button).Enabled)
        ' Favourites: a subcategory is added once (PD-Favorites.xml) and listed with its category.
        tv.SelectedNode = pfosten
        Dim add As ToolStripMenuItem = CType(C(ctl, "ZuFavoritenHinzufügenToolStripMenuItem"), ToolStripMenuItem)
        add.PerformClick()
        Dim lv As ListView = CType(C(ctl, "ListViewFavorites"), ListView)
        Assert.Equal({"Aluminiumprofile - Pfosten"}, lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        Dim saved As New DataSet()
        saved.ReadXml(IO.Path.Combine(Home, "PD-Favorites.xml"))
        Assert.Equal({"31", "Pfosten"}, {CStr(saved.Tables("tbFavorites").Rows(0)("SubCategoryID")), CStr(saved.Tables("tbFavorites").Rows(0)("Name"))})
        Dim seen As List(Of String) = Answered(Sub() add.PerformClick(), Sub(f) Press(f, "OK"))
        Assert.Contains("Dieser Eintrag ist bereits vorhanden", seen.Single())
        ' Elsewhere in the tree, a click on the favourite jumps to its subcategory's first drawing.
        tv.SelectedNode = hea
        lv.Items(0).Selected = True
        CallMember(ctl, "ListViewFavorites_MouseClick", lv, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Assert.Equal("DWG201", CStr(tv.SelectedNode.Tag))
        ' Deleting asks first.
        lv.Items(0).Selected = True
        seen = Answered(Sub() CType(C(ctl, "LöschenToolStripMenuItem"), ToolStripMenuItem).PerformClick(), Sub(f) Press(f, "Yes", "Ja"))
        Assert.Contains("Wollen Sie alle markierten Einträge löschen?", seen.Single())
        Assert.Empty(lv.Items)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Draw_InsertsTheLibraryDrawing_OrBuildsTheProfileAlongABaseline()
        If RanInChild(GetType(ProfileDesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenProfile()
        SelectTube(ctl)
        ' Insert: the library drawing as a block at the view's centre, on the material's layer, then moved by the user.
        Click(ctl, "Button2")
        Dim tube As Object = PdRefs("RR60x40").Single()
        Dim ctr As Double() = CType(PdDoc().GetVariable("VIEWCTR"), Double())
        Assert.Equal(ctr.Take(2), CType(tube.InsertionPoint, Double()).Take(2))
        Assert.Equal("AL_EDGE", CStr(tube.Layer))
        Dim outlines As List(Of Object) = PdEntities(PdDoc().Blocks.Item("RR60x40"), "AcDbPolyline")
        Assert.Equal({"0,0|60,0|60,40|0,40", "2,2|58,2|58,38|2,38"}, outlines.Select(Function(p) String.Join("|", PdVertices(p))))
        Assert.Contains(Host.NotAvailable, Function(s) s.StartsWith("_move _l"))
        Assert.False(File.Exists(IO.Path.Combine(Home, "RR60x40.dwg")))
        ' Turned by 90° (the preview's box): inserted turned.
        CType(C(ctl, "CheckBox1"), CheckBox).Checked = True
        Click(ctl, "Button2")
        Assert.Equal({0.0, 90.0}, PdRefs("RR60x40").Select(Function(r) Math.Round(CDbl(r.Rotation) * 180 / Math.PI, 6)))
        CType(C(ctl, "CheckBox1"), CheckBox).Checked = False
        ' Build: the tube's side along a picked baseline, its walls hidden, its axis dotted, in one block on AL_EDGE.
        Host.Input = Baseline("0,0", "500,0")
        Click(ctl, "Button3")
        Dim prf As Object = PdRefs("PR_").Single()
        Assert.Equal("AL_EDGE", CStr(prf.Layer))
        Dim lines As List(Of Object) = PdEntities(PdDoc().Blocks.Item(CStr(prf.Name)), "AcDbPolyline")
        Assert.Contains(lines, Function(p) PdVertices(p).SequenceEqual({"500,40", "500,0", "0,0", "0,40", "500,40"}))
        Assert.Equal({"0,2|500,2", "0,38|500,38"}, lines.Where(Function(p) CStr(p.Layer) = "AL_HIDD").Select(Function(p) String.Join("|", PdVertices(p))))
        Assert.Equal({"0,20|500,20"}, lines.Where(Function(p) CStr(p.Layer) = "AL_CENT").Select(Function(p) String.Join("|", PdVertices(p))))
        Dim att As Dictionary(Of String, String) = PdAttributes(PdEntities(PdDoc().Blocks.Item(CStr(prf.Name)), "AcDbBlockReference").Single())
        Assert.Equal({"RR60x40", "AL_EDGE", "40"}, {att("PRF"), att("MAT"), att("THICK")})
        ' The profile of a drawn block (its marker's PRF) is taken back into the designer.
        Tree(ctl).SelectedNode = Tree(ctl).SelectedNode.Parent.Nodes(0)
        Host.Input = New StringReader(CStr(prf.Handle) & vbLf)
        Click(ctl, "Button4")
        Assert.Equal("DWG202", CStr(Tree(ctl).SelectedNode.Tag))
        ' A steel beam: HEA120 built the same way, on the steel layers (ST_), its web's axis between the flanges.
        Dim hea As TreeNode = Tree(ctl).Nodes.Find("HEA", True).Single()
        Tree(ctl).SelectedNode = hea
        Tree(ctl).SelectedNode = hea.Nodes.Cast(Of TreeNode)().First(Function(n) CStr(n.Tag) = "DWG102")
        Host.Input = Baseline("0,-300", "500,-300")
        Click(ctl, "Button3")
        Dim beam As Object = PdRefs("PR_").Single(Function(r) CStr(r.Name) <> CStr(prf.Name))
        Assert.Equal("ST_EDGE", CStr(beam.Layer))
        lines = PdEntities(PdDoc().Blocks.Item(CStr(beam.Name)), "AcDbPolyline")
        Assert.Contains(lines, Function(p) PdVertices(p).SequenceEqual({"500,114", "500,0", "0,0", "0,114", "500,114"}))
        Assert.Equal({"0,57|500,57"}, lines.Where(Function(p) CStr(p.Layer) = "ST_CENT").Select(Function(p) String.Join("|", PdVertices(p))))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Insert_ReplacesAnOlderLongerCopyOfTheDrawingInTemp()
        If RanInChild(GetType(ProfileDesignerTests), AddressOf Installed) Then Return
        ' An older copy of the tube's drawing in TEMP, longer than the library's, with a line at its end.
        File.WriteAllText(IO.Path.Combine(Home, "RR60x40.dwg"), "ZWCAD-STANDIN-DRAWING 1" & vbLf & "#" & New String("#"c, 100000) & vbLf & "Line" & vbTab & "start=0,0,0" & vbTab & "end=999,0,0" & vbLf)
        Dim ctl As Object = OpenProfile()
        SelectTube(ctl)
        Click(ctl, "Button2")
        ' The block holds the library drawing alone.
        Assert.Empty(PdEntities(PdDoc().Blocks.Item("RR60x40"), "AcDbLine"))
        Assert.Equal(2, PdEntities(PdDoc().Blocks.Item("RR60x40"), "AcDbPolyline").Count)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Presets_USERS2JumpsToTheDrawing_USERI5Two_DrawsAtOnceAsHeadPlate()
        If RanInChild(GetType(ProfileDesignerTests), AddressOf Installed) Then Return
        Application.SetSystemVariable("USERS2", "RR60x40")
        Application.SetSystemVariable("USERI5", 2)
        Dim ctl As Object = OpenProfile()
        ' The jump selected the drawing in the tree and drew it at once: USERI5 = 2 hands the values to the head plate
        ' LISP (TELVOVAN_KP, not in the plug-in) and is reset for the next call; USERS2 is cleared.
        Assert.Equal("DWG202", CStr(Tree(ctl).SelectedNode.Tag))
        Assert.Contains("(setq PB 60)", Host.NotAvailable)
        Assert.Contains("(setq PH 40)", Host.NotAvailable)
        Assert.Contains(Host.NotAvailable, Function(s) s.StartsWith("TELVOVAN_KP"))
        Assert.Equal(0, CInt(Application.GetSystemVariable("USERI5")))
        Assert.Equal("", CStr(Application.GetSystemVariable("USERS2")))
        Assert.False(CBool(ctl.AutoEx))
        Assert.Empty(PdRefs("PR_"))
    End Sub

    <Fact>
    Public Sub Pailings_FillTheBoundaryWithProfileStrips()
        If RanInChild(GetType(ProfileDesignerTests), AddressOf Installed) Then Return
        ' MBA_Pailings: sheet mode for MBA_Profile.
        Application.SetSystemVariable("USERI5", 1)
        ' A field of 1000 x 500; the drawing has the point layer the boundary search marks its pick on.
        Dim d As ZWCAD.ZcadDocument = PdDoc()
        d.ModelSpace.AddLightWeightPolyline(New Double() {0, 0, 1000, 0, 1000, 500, 0, 500}).Closed = True
        d.Layers.Add("018_POINT")
        Dim ctl As Object = OpenProfile()
        ' Sheet mode: the insert buttons are off, the fill page is open.
        Assert.False(CType(C(ctl, "Button2"), Button).Enabled)
        Assert.False(CType(C(ctl, "Button4"), Button).Enabled)
        Assert.Equal(1, CType(C(ctl, "TabControl1"), TabControl).SelectedIndex)
        SelectTube(ctl)
        CType(C(ctl, "TabControl1"), TabControl).SelectedIndex = 1
        Host.Input = New StringReader("500,250" & vbLf)
        Click(ctl, "btnGetPoint2")
        ' 40 wide strips at a gap of at most 120 ("Verteilen"): 7 gaps of 108,57 over 1000 + 40.
        Assert.Equal("7 x 108,57", C(ctl, "TextBoxDim").Text)
        Click(ctl, "ButtonDraw")
        Dim strips As List(Of Object) = PdRefs("PR_")
        Assert.Equal({108.57, 257.14, 405.71, 554.29, 702.86, 851.43}, strips.Select(Function(r) Math.Round(CType(r.InsertionPoint, Double())(0), 2)))
        Assert.All(strips, Sub(r)
                               Assert.Equal(500.0, Math.Round(CType(r.InsertionPoint, Double())(1), 6))
                               Assert.Equal(270.0, Math.Round(CDbl(r.Rotation) * 180 / Math.PI, 6))
                           End Sub)
        ' Each strip: the tube's side across the field, from the top edge to the bottom.
        Dim lines As List(Of Object) = PdEntities(PdDoc().Blocks.Item(CStr(strips(0).Name)), "AcDbPolyline")
        Assert.Contains(lines, Function(p) PdVertices(p).SequenceEqual({"500,40", "500,0", "0,0", "0,40", "500,40"}))
        ' The boundary, its marker and the strips are grouped; the draw button waits for the next boundary.
        Dim grp As ZWCAD.ZcadGroup = PdDoc().Groups.Item(0)
        Assert.StartsWith("GE", grp.Name)
        Assert.Equal(9, grp.Count)
        Assert.False(CType(C(ctl, "ButtonDraw"), Button).Enabled)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub FastDraw_RedrawsTheSelectedProfileBlock_Profile2_DrawsTheNamedDrawing()
        If RanInChild(GetType(ProfileDesignerTests), AddressOf Installed) Then Return
        ' An earlier insert of the tube, turned by 90°, is the previous selection.
        Dim d As ZWCAD.ZcadDocument = PdDoc()
        d.Blocks.Add(New Double() {0, 0, 0}, "RR60x40").AddLightWeightPolyline(New Double() {0, 0, 60, 0, 60, 40, 0, 40})
        d.ModelSpace.InsertBlock(New Double() {0, 0, 0}, "RR60x40", 1, 1, 1, Math.PI / 2)
        Dim sel As ZWCAD.ZcadSelectionSet = d.SelectionSets.Add("Auswahl")
        sel.Select(ZWCAD.ZcSelect.zcSelectionSetLast)
        sel.Delete()
        ' MBA_FastDraw: a designer of its own draws the profile of that block's drawing along a new baseline, turned as
        ' the block (orientation 5: the width 60 across).
        Dim fast As Object = NewOf("clsProfileDesigner")
        Translate(CType(fast, Control))
        Host.Input = Baseline("0,-200", "300,-200")
        fast.FastDraw()
        Assert.True(PumpUntil(Function() PdRefs("PR_").Count = 1))
        Dim prf As Object = PdRefs("PR_").Single()
        Assert.Contains(PdEntities(PdDoc().Blocks.Item(CStr(prf.Name)), "AcDbPolyline"), Function(p) PdVertices(p).SequenceEqual({"300,60", "300,0", "0,0", "0,60", "300,60"}))
        Dim att As Dictionary(Of String, String) = PdAttributes(PdEntities(PdDoc().Blocks.Item(CStr(prf.Name)), "AcDbBlockReference").Single())
        Assert.Equal({"4", "1", "60"}, {att("ATT1"), att("ATT2"), att("THICK")})
        ' MBA_Profile2: the drawing named at its prompt (a steel beam), in the orientation given, on the steel layers.
        Dim named As Object = NewOf("clsProfileDesigner")
        Translate(CType(named, Control))
        Host.Input = Baseline("0,-400", "300,-400")
        named.Profile2("IPE100", 1)
        Dim second As Object = PdRefs("PR_").Single(Function(r) CStr(r.Name) <> CStr(prf.Name))
        Assert.Equal({"-400", "ST_EDGE"}, {CStr(CType(second.InsertionPoint, Double())(1)), CStr(second.Layer)})
        Dim lines As List(Of Object) = PdEntities(PdDoc().Blocks.Item(CStr(second.Name)), "AcDbPolyline")
        Assert.Contains(lines, Function(p) PdVertices(p).SequenceEqual({"300,100", "300,0", "0,0", "0,100", "300,100"}))
        Assert.Equal({"0,50|300,50"}, lines.Where(Function(p) CStr(p.Layer) = "ST_CENT").Select(Function(p) String.Join("|", PdVertices(p))))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub FastDraw_ABlockTurnedBy180_IsRedrawnMirroredInXAndY()
        If RanInChild(GetType(ProfileDesignerTests), AddressOf Installed) Then Return
        ' The tube inserted turned by 180° (as the designer inserts a mirror in X and Y for the "$2" subcategories).
        Dim d As ZWCAD.ZcadDocument = PdDoc()
        d.Blocks.Add(New Double() {0, 0, 0}, "RR60x40").AddLightWeightPolyline(New Double() {0, 0, 60, 0, 60, 40, 0, 40})
        d.ModelSpace.InsertBlock(New Double() {0, 0, 0}, "RR60x40", 1, 1, 1, Math.PI)
        Dim sel As ZWCAD.ZcadSelectionSet = d.SelectionSets.Add("Auswahl")
        sel.Select(ZWCAD.ZcSelect.zcSelectionSetLast)
        sel.Delete()
        Dim fast As Object = NewOf("clsProfileDesigner")
        Translate(CType(fast, Control))
        Host.Input = Baseline("0,-200", "300,-200")
        fast.FastDraw()
        Assert.True(PumpUntil(Function() PdRefs("PR_").Count = 1))
        ' Orientation 4 (mirrored in X and Y), drawn as ATT1 7.
        Dim att As Dictionary(Of String, String) = PdAttributes(PdEntities(PdDoc().Blocks.Item(CStr(PdRefs("PR_").Single().Name)), "AcDbBlockReference").Single())
        Assert.Equal({"7", "0"}, {att("ATT1"), att("ATT2")})
        Assert.Empty(Host.Errors)
    End Sub

    ''' <summary>A function chosen in the designer's function tree, which the palette shows (the page of the tool and, for
    ''' bore and slot, its options).</summary>
    Private Shared Sub Choose(ctl As Object, tag As String)
        Dim fn As TreeView = CType(C(ctl, "TreeViewFunctions"), TreeView)
        Assert.True(fn.Visible)
        fn.SelectedNode = fn.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) CStr(n.Tag) = tag)
        CType(C(ctl, "TabControl1"), TabControl).SelectedIndex = 1
    End Sub

    Private Shared Function X(r As Object) As Double
        Return Math.Round(CType(r.InsertionPoint, Double())(0), 3)
    End Function

    <Fact>
    Public Sub BoreAndSlot_PlaceTheirBlocksAlongP1P2_WithPitchMarginsAndDimensions_Welding_OnItsPage()
        If RanInChild(GetType(ProfileDesignerTests), AddressOf Installed) Then Return
        PdDoc().Layers.Add("DIM_Auto_ISO-N")
        Dim ctl As Object = OpenProfile()
        Assert.Equal({"Schweissung", "Bohrung", "Langloch"}, CType(C(ctl, "TreeViewFunctions"), TreeView).Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        ' Bore: the hole's picture in the preview, the hole block defined and placed from P1 to P2: pitch 200 spread
        ' evenly ("Verteilen"), 100 at each end, with the overall, end and chain dimensions.
        Choose(ctl, "Bore")
        Assert.NotNull(CType(C(ctl, "picDWG"), PictureBox).Image)
        Dim bore As Object = C(ctl, "ClsFunc")
        Dim opts As Object = C(ctl, "ClsOptions")
        C(bore, "TextBoxDiameter").Text = "9"
        Host.Input = New StringReader("0,0" & vbLf & "1000,0" & vbLf)
        Click(opts, "BtnPoints")
        Assert.Equal("100 + 4 x 200 + 100", C(opts, "TextBoxDim").Text)
        Click(opts, "BtnDraw")
        Dim holes As List(Of Object) = PdRefs("BO")
        Assert.Equal({100.0, 300.0, 500.0, 700.0, 900.0}, holes.Select(AddressOf X))
        Assert.Equal(4.5, CDbl(PdEntities(PdDoc().Blocks.Item(CStr(holes(0).Name)), "AcDbCircle").Single().Radius))
        Dim dims As List(Of Object) = PdEntities(PdDoc().ModelSpace, "AcDbRotatedDimension")
        Assert.Equal({1000.0, 100.0, 100.0, 200.0, 200.0, 200.0, 200.0}, dims.Select(Function(m) Math.Round(CDbl(m.Measurement), 3)))
        Dim grp As ZWCAD.ZcadGroup = PdDoc().Groups.Item(0)
        Assert.StartsWith("LR", grp.Name)
        Assert.Equal(12, grp.Count)
        ' "Restmass links": the margins stay, full pitches from the right, the rest first.
        CType(C(opts, "ComboBox1"), ComboBox).SelectedIndex = 1
        C(opts, "Text1").Text = "20"
        C(opts, "Text2").Text = "20"
        Assert.Equal("20 + 160 + 4 x 200 + 20", C(opts, "TextBoxDim").Text)
        ' Over 1500 spread evenly, any left margin typed settles (the boxes the recalculation writes do not start it
        ' again); "x" counts as 0.
        CType(C(opts, "ComboBox1"), ComboBox).SelectedIndex = 0
        Host.Input = New StringReader("0,0" & vbLf & "1500,0" & vbLf)
        Click(opts, "BtnPoints")
        Assert.Equal("50 + 7 x 200 + 50", C(opts, "TextBoxDim").Text)
        CType(C(opts, "ComboBox1"), ComboBox).SelectedIndex = 1
        C(opts, "Text1").Text = "20"
        Assert.Equal("20 + 60 + 7 x 200 + 20", C(opts, "TextBoxDim").Text)
        For Each margin As String In {"0", "5", "x"}
            C(opts, "Text1").Text = margin
        Next
        Assert.Equal({"0", "0 + 100 + 7 x 200 + 0"}, {C(opts, "Text1").Text, C(opts, "TextBoxDim").Text})
        ' Slot along a vertical P1-P2: the slot blocks turn with the line.
        Choose(ctl, "Slot")
        Host.Input = New StringReader("0,0" & vbLf & "0,600" & vbLf)
        CType(C(opts, "ComboBox1"), ComboBox).SelectedIndex = 0
        Click(opts, "BtnPoints")
        Click(opts, "BtnDraw")
        Dim slots As List(Of Object) = PdRefs("SL")
        Assert.Equal({100.0, 300.0, 500.0}, slots.Select(Function(r) Math.Round(CType(r.InsertionPoint, Double())(1), 3)))
        Assert.All(slots, Sub(r) Assert.Equal(90.0, Math.Round(CDbl(r.Rotation) * 180 / Math.PI, 6)))
        Assert.Equal(2, PdEntities(PdDoc().Blocks.Item(CStr(slots(0).Name)), "AcDbArc").Count)
        ' Welding: its panel on the function page, no options page; drawing makes its group.
        Choose(ctl, "Welding")
        CType(C(ctl, "TabControl1"), TabControl).SelectedIndex = 0
        Assert.Equal(1, CType(C(ctl, "TabPage3"), TabPage).Controls.Count)
        Assert.Empty(CType(C(ctl, "TabPage4"), TabPage).Controls)
        Click(C(ctl, "ClsFuncW"), "BtnDraw")
        Assert.Contains(PdDoc().Groups.Cast(Of ZWCAD.ZcadGroup)(), Function(g) g.Name.StartsWith("SE"))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub PickBore_TakesTheSettingsOfAPlacedHole_ForTheNextRun()
        If RanInChild(GetType(ProfileDesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenProfile()
        Choose(ctl, "Bore")
        Dim bore As Object = C(ctl, "ClsFunc")
        Dim opts As Object = C(ctl, "ClsOptions")
        ' A countersunk hole in section, placed without dimensions.
        C(bore, "TextBoxDiameter").Text = "9"
        C(bore, "TextBoxDepth").Text = "12"
        CType(C(bore, "RBSchnitt"), RadioButton).Checked = True
        CType(C(bore, "CBSenkloch"), CheckBox).Checked = True
        C(bore, "TextBoxCsDiameter").Text = "18"
        CType(C(opts, "CBBemassung"), CheckBox).Checked = False
        Host.Input = New StringReader("0,0" & vbLf & "400,0" & vbLf)
        Click(opts, "BtnPoints")
        Click(opts, "BtnDraw")
        Assert.Empty(PdEntities(PdDoc().ModelSpace, "AcDbRotatedDimension"))
        ' Other settings, then the placed hole is picked: the bore panel takes its settings back.
        C(bore, "TextBoxDiameter").Text = "5"
        CType(C(bore, "CBSenkloch"), CheckBox).Checked = False
        CType(C(bore, "RBAnsicht"), RadioButton).Checked = True
        Dim hole As Object = PdRefs("BO").First()
        Host.Input = New StringReader(CStr(hole.Handle) & vbLf)
        Click(opts, "BtnPickBore")
        Assert.Equal({"9", "12", "18"}, {C(bore, "TextBoxDiameter").Text, C(bore, "TextBoxDepth").Text, C(bore, "TextBoxCsDiameter").Text})
        Assert.True(CType(C(bore, "CBSenkloch"), CheckBox).Checked)
        Assert.True(CType(C(bore, "RBSchnitt"), RadioButton).Checked)
        Assert.Equal(CStr(hole.Name), CStr(C(opts, "BlkName01")))
        Assert.Empty(Host.Errors)
    End Sub

End Class
