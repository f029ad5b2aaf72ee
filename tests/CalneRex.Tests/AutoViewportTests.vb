Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Windows
Imports ZwcadStandin

''' <summary>
''' MBP_MVIEW: the Auto-viewport palette (clsAutoViewport) turns windows picked in model space (the second
''' corner dragged as a rectangle) into chained viewports on a layout.
''' </summary>
Public Class AutoViewportTests

    ''' <summary>
    ''' The palette as MBP_MVIEW builds and shows it after its licence check; its combos filled as the command does
    ''' when the palette is opened again (the palette's own timer does it 3 s after it is shown).
    ''' </summary>
    Private Shared Function OpenAutoViewport() As Object
        Dim ctl As Object = NewOf("clsAutoViewport")
        ctl.cev = ModuleField("Common", "ce")
        Translate(ctl)
        SetModuleField("basInit", "myCtrlAvp", ctl)
        Dim ps As New PaletteSet("CALDATEC - Auto-Mansfen", "MBP_MVIEW", New Guid("6d425354-36b2-4cf3-abb8-c32dd7929250"))
        ps.Add("CALDATEC - Auto-Mansfen", CType(ctl, Control))
        SetModuleField("basInit", "psAvp", ps)
        ps.Visible = True
        ctl.ReloadCombo()
        Return ctl
    End Function

    Private Shared Sub Layers(ParamArray names As String())
        Dim zd As ZWCAD.ZcadDocument = CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument)
        For Each n As String In names
            zd.Layers.Add(n)
        Next
    End Sub

    ''' <summary>The entities of a layout's block (or model space), of a type.</summary>
    Private Shared Function Entities(Of T As Entity)(layout As String) As List(Of T)
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim lay As Layout = CType(tr.GetObject(LayoutManager.Current.GetLayoutId(layout), OpenMode.ForRead), Layout)
            Dim btr As BlockTableRecord = CType(tr.GetObject(lay.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord)
            Dim res As New List(Of T)
            For Each id As ObjectId In btr
                Dim e As T = TryCast(tr.GetObject(id, OpenMode.ForRead), T)
                If e IsNot Nothing Then res.Add(e)
            Next
            Return res
        End Using
    End Function

    Private Shared Function Frozen(vp As Viewport, layer As String) As Boolean
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim lt As LayerTable = CType(tr.GetObject(Db.LayerTableId, OpenMode.ForRead), LayerTable)
            Return vp.IsLayerFrozenInViewport(lt(layer))
        End Using
    End Function

    Private Shared Sub Create(ctl As Object, ParamArray picks As String())
        Host.Input = New StringReader(String.Join(vbLf, picks) & vbLf)
        CType(Member(ctl, "ButtonOk"), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub ImperialDrawing_GetsTheImperialDefaults()
        If RanInChild(GetType(AutoViewportTests)) Then Return
        Application.SetSystemVariable("MEASUREMENT", 0S)
        Dim ctl As Object = OpenAutoViewport()
        Assert.Equal({(0.12).ToString(), "2", "1", "1"}, {"TextBoxDist", "TextBoxDeep", "TextBox1", "TextBox2"}.Select(Function(n) CType(Member(ctl, n), TextBox).Text).ToArray())
    End Sub

    <Fact>
    Public Sub Mview_ChainsAViewportPerPickedWindowOnTheLayout_WithScaleViewLockLayersAndCutLines()
        If RanInChild(GetType(AutoViewportTests)) Then Return
        Layers("MVIEW", "035_CENT", "DIM_PS250", "DIM_PS20")
        Dim ctl As Object = OpenAutoViewport()
        Assert.Equal("Layout1", CType(Member(ctl, "ComboBoxLayout"), ComboBox).Text)
        Dim scale As ComboBox = CType(Member(ctl, "ComboBoxMst"), ComboBox)
        scale.SelectedIndex = scale.FindStringExact("1:25")
        Assert.Equal({"25", "25"}, {CType(Member(ctl, "TextBox1"), TextBox).Text, CType(Member(ctl, "TextBox2"), TextBox).Text})
        CType(Member(ctl, "CheckBox4"), CheckBox).Checked = True
        ' Two windows side by side in model space (horizontal section), each a first corner and a dragged second one.
        Create(ctl, "10,10", "1010,510", "1010,10", "1810,510", "")
        Assert.Equal("Layout1", LayoutManager.Current.CurrentLayout)
        Assert.Equal(1, CInt(Application.GetSystemVariable("CVPORT")))
        ' Each window a named view.
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim vt As ViewTable = CType(tr.GetObject(Db.ViewTableId, OpenMode.ForRead), ViewTable)
            Dim v0 As ViewTableRecord = CType(tr.GetObject(vt("mbp_vp0"), OpenMode.ForRead), ViewTableRecord)
            Assert.Equal({510.0, 260.0, 1000.0, 500.0}, {v0.CenterPoint.X, v0.CenterPoint.Y, v0.Width, v0.Height})
            Assert.True(vt.Has("mbp_vp1"))
        End Using
        ' The viewports from the start point on, chained left to right 3 mm apart, at 1:25, each showing its window,
        ' locked, on MVIEW, the dimension layers of other scales frozen in them.
        Dim vps As List(Of Viewport) = Entities(Of Viewport)("Layout1").OrderBy(Function(v) v.CenterPoint.X).ToList()
        Assert.Equal(2, vps.Count)
        Assert.Equal({45.0, 35.0, 40.0, 20.0}, {vps(0).CenterPoint.X, vps(0).CenterPoint.Y, vps(0).Width, vps(0).Height})
        Assert.Equal({84.0, 35.0, 32.0, 20.0}, {vps(1).CenterPoint.X, vps(1).CenterPoint.Y, vps(1).Width, vps(1).Height})
        Assert.Equal(New Point2d(510, 260), vps(0).ViewCenter)
        Assert.Equal(New Point2d(1410, 260), vps(1).ViewCenter)
        For Each vp As Viewport In vps
            Assert.Equal(0.04, vp.CustomScale, 9)
            Assert.True(vp.Locked)
            Assert.True(vp.NonRectClipOn)
            Assert.Equal("MVIEW", vp.Layer)
            Assert.True(Frozen(vp, "DIM_PS20"))
            Assert.False(Frozen(vp, "DIM_PS250"))
        Next
        ' The windows marked in model space; the cut lines at the sides of the viewports.
        Dim marks As List(Of Polyline) = Entities(Of Polyline)("Model")
        Assert.Equal(2, marks.Count)
        Assert.All(marks, Sub(p) Assert.Equal("MVIEW", p.Layer))
        Assert.Equal(New Point3d(1810, 510, 0), marks.Last().GetPoint3dAt(2))
        Dim cuts As List(Of Polyline) = Entities(Of Polyline)("Layout1").Where(Function(p) p.Layer = "035_CENT").ToList()
        Assert.Equal({25.0, 65.0, 68.0, 100.0}, cuts.Select(Function(p) p.StartPoint.X).OrderBy(Function(x) x))
        Assert.All(cuts, Sub(p) Assert.Equal({25.0, 45.0}, {p.StartPoint.Y, p.EndPoint.Y}))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Mview_StartPointPickedOnTheLayout_VerticalChainInATurnedUcs_AndAFlatWindowIsRefused()
        If RanInChild(GetType(AutoViewportTests)) Then Return
        Dim ctl As Object = OpenAutoViewport()
        Dim scale As ComboBox = CType(Member(ctl, "ComboBoxMst"), ComboBox)
        scale.SelectedIndex = scale.FindStringExact("1:25")
        ' The start point picked on the target layout.
        Host.Input = New StringReader("30,40" & vbLf)
        CType(Member(ctl, "Button1"), Button).PerformClick()
        Assert.Equal("Layout1", LayoutManager.Current.CurrentLayout)
        Assert.Equal({"30", "40"}, {CType(Member(ctl, "TextBox1"), TextBox).Text, CType(Member(ctl, "TextBox2"), TextBox).Text})
        ' Vertical section, picked in a UCS turned by 90 degrees: the windows chain upwards in the first window's
        ' width, each viewport turned so that the UCS lies straight on the sheet.
        CType(Member(ctl, "RadioButton2"), RadioButton).Checked = True
        Host.ActiveDocument.Editor.CurrentUserCoordinateSystem = Matrix3d.Rotation(Math.PI / 2, Vector3d.ZAxis, Point3d.Origin)
        Create(ctl, "10,10", "510,1010", "10,1010", "600,1510", "")
        Dim vps As List(Of Viewport) = Entities(Of Viewport)("Layout1").OrderBy(Function(v) v.CenterPoint.Y).ToList()
        Assert.Equal({40.0, 60.0, 20.0, 40.0}, {vps(0).CenterPoint.X, vps(0).CenterPoint.Y, vps(0).Width, vps(0).Height})
        Assert.Equal({40.0, 93.0, 20.0, 20.0}, {vps(1).CenterPoint.X, vps(1).CenterPoint.Y, vps(1).Width, vps(1).Height})
        Assert.Equal(260, vps(1).ViewCenter.X, 6)
        Assert.Equal(1260, vps(1).ViewCenter.Y, 6)
        Assert.All(vps, Sub(v) Assert.Equal(-Math.PI / 2, v.TwistAngle, 9))
        ' The marks in model space lie where the UCS points are: (10,10) of the UCS is (-10,10) of the world.
        Dim first As Polyline = Entities(Of Polyline)("Model").First()
        Assert.Equal(-10, first.GetPoint3dAt(0).X, 9)
        Assert.Equal(10, first.GetPoint3dAt(0).Y, 9)
        ' A window without height is refused with the palette's message; nothing more is made.
        Dim seen As New List(Of String)
        Answering(Sub() Create(ctl, "10,10", "510,10"), Sub(f)
                                                             seen.Add(MessageText(f))
                                                             f.Close()
                                                         End Sub)
        Assert.Equal({CStr(Member(ctl, "txInvalid"))}, seen)
        Assert.Equal(2, Entities(Of Viewport)("Layout1").Count)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Mview_StartPointAndWindowCornersPickedAtTheOrigin_AreTakenAsPicks()
        If RanInChild(GetType(AutoViewportTests)) Then Return
        Dim ctl As Object = OpenAutoViewport()
        Dim scale As ComboBox = CType(Member(ctl, "ComboBoxMst"), ComboBox)
        scale.SelectedIndex = scale.FindStringExact("1:25")
        ' The start point at the layout's origin.
        Host.Input = New StringReader("0,0" & vbLf)
        CType(Member(ctl, "Button1"), Button).PerformClick()
        Assert.Equal({"0", "0"}, {CType(Member(ctl, "TextBox1"), TextBox).Text, CType(Member(ctl, "TextBox2"), TextBox).Text})
        ' A window whose first corner is the origin, then one whose dragged corner is.
        Create(ctl, "0,0", "1000,500", "-800,-500", "0,0", "")
        Dim vps As List(Of Viewport) = Entities(Of Viewport)("Layout1").OrderBy(Function(v) v.CenterPoint.X).ToList()
        Assert.Equal(2, vps.Count)
        Assert.Equal(New Point2d(500, 250), vps(0).ViewCenter)
        Assert.Empty(Host.Errors)
    End Sub

End Class
