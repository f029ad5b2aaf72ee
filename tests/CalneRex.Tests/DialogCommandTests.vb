Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwcadStandin

''' <summary>
''' The dialog commands MBA_CONVERTUNIT (frmConvertUnit), MBA_FU1/2/3 (basFu), MBP_LO (frmLO1), MBA_AN1
''' (frmAN), MBP_FBLE (frmFB), MBA_KO / MBP_KU (frmKOUpdate).
''' </summary>
Public Class DialogCommandTests
    Inherits ToolTestBase

    Private Shared Function Pt(x As Double, y As Double) As Double()
        Return New Double() {x, y, 0}
    End Function

    ''' <summary>What a gated command does behind its licence check: the form (or class) made and translated.</summary>
    Private Shared Function Translated(className As String) As Object
        Dim o As Object = NewOf(className)
        Translate(o)
        Return o
    End Function

    ''' <summary>Picks the combo entry with this text.</summary>
    Private Shared Sub Choose(combo As Object, text As String)
        Dim cb As ComboBox = CType(combo, ComboBox)
        cb.SelectedItem = cb.Items.Cast(Of Object)().First(Function(i) i.ToString() = text)
    End Sub

    ''' <summary>Arrow size and text height of the multileader style of that name.</summary>
    Private Shared Function MLeaderSizes(name As String) As Double()
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim d As DBDictionary = CType(tr.GetObject(Db.MLeaderStyleDictionaryId, OpenMode.ForRead), DBDictionary)
            Dim ml As MLeaderStyle = CType(tr.GetObject(d.GetAt(name), OpenMode.ForRead), MLeaderStyle)
            Return {Math.Round(ml.ArrowSize, 9), Math.Round(ml.TextHeight, 9)}
        End Using
    End Function

    <Fact>
    Public Sub ConvertUnit_MillimetreToMetre_ScalesDimensionStylesMultileaderStylesTextStylesVariablesAndModelSpace()
        If RanInChild(GetType(DialogCommandTests)) Then Return
        Dim ln As ZWCAD.ZcadLine = AcDoc.ModelSpace.AddLine(Pt(1000, 0), Pt(3000, 0))
        AcDoc.TextStyles.Item("Standard").Height = 250
        AcDoc.SetVariable("DIMTXT", 2.5)
        AcDoc.ActiveDimStyle.CopyFrom(AcDoc)
        ' A multileader style beside the drawing's Standard (arrow size and text height 4).
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim ml As New MLeaderStyle With {.ArrowSize = 2.5, .TextHeight = 3.5}
            CType(tr.GetObject(Db.MLeaderStyleDictionaryId, OpenMode.ForWrite), DBDictionary).SetAt("ML_PS10", ml)
            tr.AddNewlyCreatedDBObject(ml, True)
            tr.Commit()
        End Using
        Dim items As New List(Of String)
        Dim msgs As List(Of String) = Answered(Sub() Run("MBA_CONVERTUNIT"),
                               Sub(f)
                                   Assert.Equal("frmConvertUnit", f.GetType().Name)
                                   items.AddRange(CType(Member(f, "ComboBoxDestination"), ComboBox).Items.Cast(Of Object)().Select(Function(i) i.ToString()))
                                   Choose(Member(f, "ComboBoxCurrent"), "Millimeter")
                                   Choose(Member(f, "ComboBoxDestination"), "Meter")
                                   f.BeginInvoke(New Action(Sub()
                                                                CType(Member(f, "ButtonStart"), Button).PerformClick()
                                                                f.Close()
                                                            End Sub))
                               End Sub, 20)
        Assert.True(msgs.Count = 1, String.Join(vbLf, msgs))
        Assert.Equal({"Millimeter", "Zoll", "Zentimeter", "Meter"}, items)
        ' Everything in model space scaled about the origin, 1000 mm = 1 m.
        Assert.Equal({1.0, 0, 0}, CType(ln.StartPoint, Double()).Select(Function(v) Math.Round(v, 9)))
        Assert.Equal({3.0, 0, 0}, CType(ln.EndPoint, Double()).Select(Function(v) Math.Round(v, 9)))
        Assert.Equal(0.25, AcDoc.TextStyles.Item("Standard").Height, 9)
        Assert.Equal(0.0025, CDbl(AcDoc.GetVariable("DIMTXT")), 9)
        Assert.Equal({0.004, 0.004}, MLeaderSizes("Standard"))
        Assert.Equal({0.0025, 0.0035}, MLeaderSizes("ML_PS10"))
        Assert.Equal(6, CInt(AcDoc.GetVariable("INSUNITS")))
        Assert.Equal({0.001, 0.001}, CType(AcDoc.GetVariable("SNAPUNIT"), Double()).Take(2).Select(Function(v) Math.Round(v, 9)))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Fu_JointsOfThreeAndFourPoints_WithHatchesCordAndLabel()
        If RanInChild(GetType(DialogCommandTests)) Then Return
        ' MBA_FU2 (Main(0)): all edges curved; joint 10 wide from 0,0 to 10,0, filling up to 10,30.
        Host.Input = New StringReader("0,0" & vbLf & "10,0" & vbLf & "10,30" & vbLf)
        CallFu(0)
        Dim g As ZWCAD.ZcadGroup = Groups().Last()
        Assert.StartsWith("FU", g.Name)
        Dim plines As List(Of ZWCAD.ZcadPolyline) = g.Cast(Of Object)().OfType(Of ZWCAD.ZcadPolyline)().ToList()
        Assert.Equal(2, plines.Count)
        Assert.Equal({0.0, 0, 0, 10, 0, 0, 10, 10, 0, 0, 10, 0}, CType(plines(0).Coordinates, Double()).Select(Function(v) Math.Round(v, 9)))
        Assert.Equal({0.0, 10, 0, 10, 10, 0, 10, 30, 0, 0, 30, 0}, CType(plines(1).Coordinates, Double()).Select(Function(v) Math.Round(v, 9)))
        Assert.Equal({-0.2, 0, -0.5, 0}, Enumerable.Range(0, 4).Select(Function(i) plines(0).GetBulge(i)))
        Assert.Equal({0.5, 0, 0.5, 0}, Enumerable.Range(0, 4).Select(Function(i) plines(1).GetBulge(i)))
        Assert.Equal({"DOTS", "NET"}, g.Cast(Of Object)().OfType(Of ZWCAD.ZcadHatch)().Select(Function(h) h.PatternName).OrderBy(Function(n) n))
        Dim label As ZWCAD.ZcadBlockReference = g.Cast(Of Object)().OfType(Of ZWCAD.ZcadBlockReference)().Single()
        Dim atts As Dictionary(Of String, String) = CType(label.GetAttributes(), Object()).ToDictionary(Function(a) CStr(a.TagString), Function(a) CStr(a.TextString))
        Assert.Equal({"Dichtfuge", "PL_CONT", g.Name}, {atts("PRF"), atts("MAT"), atts("NAME")})
        ' MBA_FU1 (Main(1)): only the first edge curved.
        Host.Input = New StringReader("100,0" & vbLf & "110,0" & vbLf & "110,30" & vbLf)
        CallFu(1)
        plines = Groups().Last().Cast(Of Object)().OfType(Of ZWCAD.ZcadPolyline)().ToList()
        Assert.Equal({-0.2, 0, 0, 0}, Enumerable.Range(0, 4).Select(Function(i) plines(0).GetBulge(i)))
        Assert.Equal({0.0, 0, 0, 0}, Enumerable.Range(0, 4).Select(Function(i) plines(1).GetBulge(i)))
        ' MBA_FU3 (Main(2)): four points, then the backer cord (yes by Enter) with its two points.
        Host.Input = New StringReader("200,0" & vbLf & "210,0" & vbLf & "210,30" & vbLf & "200,30" & vbLf & vbLf & "200,40" & vbLf & "210,40" & vbLf)
        CallFu(2)
        g = Groups().Last()
        plines = g.Cast(Of Object)().OfType(Of ZWCAD.ZcadPolyline)().ToList()
        Assert.Equal(2, plines.Count)
        Assert.Equal({200.0, 0, 0, 210, 0, 0, 210, 30, 0, 200, 30, 0}, CType(plines(0).Coordinates, Double()).Select(Function(v) Math.Round(v, 9)))
        Assert.Equal({200.0, 30, 0, 200, 40, 0, 210, 40, 0, 210, 30, 0}, CType(plines(1).Coordinates, Double()).Select(Function(v) Math.Round(v, 9)))
        Assert.Equal(2, g.Cast(Of Object)().OfType(Of ZWCAD.ZcadHatch)().Count())
        Assert.Single(g.Cast(Of Object)().OfType(Of ZWCAD.ZcadBlockReference)())
        ' Without the cord ("N"): the joint alone.
        Host.Input = New StringReader("300,0" & vbLf & "310,0" & vbLf & "310,30" & vbLf & "300,30" & vbLf & "N" & vbLf)
        CallFu(2)
        Assert.Single(Groups().Last().Cast(Of Object)().OfType(Of ZWCAD.ZcadPolyline)())
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Fu_CancelledPick_DrawsNoJointFromThePointsOfAnEarlierRun()
        If RanInChild(GetType(DialogCommandTests)) Then Return
        Host.Input = New StringReader("0,0" & vbLf & "10,0" & vbLf & "10,30" & vbLf)
        CallFu(0)
        Host.Input = New StringReader("200,0" & vbLf & "210,0" & vbLf & "210,30" & vbLf & "200,30" & vbLf & "N" & vbLf)
        CallFu(2)
        Dim count As Integer = Groups().Count
        ' MBA_FU2 cancelled at its third point: the error is shown, no joint is drawn.
        Host.Input = New StringReader("100,0" & vbLf & "110,0" & vbLf)
        Dim msgs As List(Of String) = Answered(Sub() CallFu(0), Sub(f) Press(f, "OK"), 20)
        Assert.True(msgs.Count = 1, String.Join(vbLf, msgs))
        Assert.Equal(count, Groups().Count)
        ' MBA_FU3 cancelled at its fourth point: nothing drawn.
        Host.Input = New StringReader("300,0" & vbLf & "310,0" & vbLf & "310,30" & vbLf)
        msgs = Answered(Sub() CallFu(2), Sub(f) Press(f, "OK"), 20)
        Assert.Empty(msgs)
        Assert.Equal(count, Groups().Count)
        Assert.Empty(Host.Errors)
    End Sub

    ''' <summary>
    ''' MBP_LO behind its licence check (New frmLO1, TranslateForm, Main): the two points picked, then in the dialog the
    ''' entries set by fill and Zeichnen clicked. Returns the texts of the forms seen (the dialog first).
    ''' </summary>
    Private Shared Function Divide(p1 As String, p2 As String, fill As Action(Of Form)) As List(Of String)
        Dim frm As Object = Translated("frmLO1")
        Host.Input = New StringReader(p1 & vbLf & p2 & vbLf)
        Return Answered(Sub() CallMember(frm, "Main"),
                         Sub(f)
                             If f.GetType().Name <> "frmLO1" Then Press(f, "OK") : Return
                             fill(f)
                             f.BeginInvoke(New Action(Sub() CType(Member(f, "Command1"), Button).PerformClick()))
                         End Sub, 30)
    End Function

    ''' <summary>The colour at x, y of a control as it paints itself.</summary>
    Private Shared Function Painted(c As Object, x As Integer, y As Integer) As Color
        Dim ctl As Control = CType(c, Control)
        Using bmp As New Bitmap(ctl.Width, ctl.Height)
            ctl.DrawToBitmap(bmp, New Rectangle(0, 0, ctl.Width, ctl.Height))
            Return bmp.GetPixel(x, y)
        End Using
    End Function

    ''' <summary>
    ''' The linetypes the dialog gives the centre lines and thread of its hole blocks: it expects them in the drawing
    ''' (the company's drawings carry them; an error message otherwise).
    ''' </summary>
    Private Shared Sub CompanyLinetypes()
        AcDoc.Linetypes.Add("STRICHPUNKT2")
        AcDoc.Linetypes.Add("HIDDEN")
    End Sub

    Private Shared Function Inserts(name As String) As List(Of ZWCAD.ZcadBlockReference)
        Return Entities("AcDbBlockReference").Cast(Of ZWCAD.ZcadBlockReference)().Where(Function(b) b.Name = name).ToList()
    End Function

    Private Shared Function Xy(b As ZWCAD.ZcadBlockReference) As String
        Dim p As Double() = CType(b.InsertionPoint, Double())
        Return Math.Round(p(0), 6) & ";" & Math.Round(p(1), 6)
    End Function

    <Fact>
    Public Sub Lo_DividesTheDistance_PlacesBoreHolesSlotsThreadedHolesOrABlock_DimensionedAt0Or90Degrees()
        If RanInChild(GetType(DialogCommandTests)) Then Return
        CompanyLinetypes()
        ' Bore holes: 1000 long, margins 100, 4 divisions of 200: 5 holes; the preview marks the bore hole option.
        Dim preview As New List(Of String)
        Dim seen As List(Of String) = Divide("0,0", "1000,0",
            Sub(f)
                ' The block option in a drawing without blocks: an empty block list.
                CType(Member(f, "_Option1_3"), RadioButton).Checked = True
                Assert.Empty(CType(Member(f, "Combo1"), ComboBox).Items)
                CType(Member(f, "_Option1_0"), RadioButton).Checked = True
                preview.Add(Member(f, "Text5").Text)
                Member(f, "Text4").Text = "4"
                Member(f, "Text2").Text = "100"
                Member(f, "Text1").Text = "0"
                Member(f, "Text6").Text = "10"
                CType(Member(f, "Check1"), CheckBox).Checked = False
                preview.Add(Member(f, "Label5").Text)
                preview.Add(Member(f, "Text3").Text)
                preview.Add(CStr(Painted(Member(f, "ShapeContainer3"), 5, 30).ToArgb() = Color.Red.ToArgb()))
                preview.Add(CStr(Painted(Member(f, "ShapeContainer5"), 5, 30).ToArgb() = Color.Red.ToArgb()))
                preview.Add(CStr(Painted(Member(f, "ShapeContainer1"), 10, 50).ToArgb() = Color.Yellow.ToArgb()))
            End Sub)
        Assert.True(seen.Count = 1, String.Join(vbLf, seen))
        Assert.Equal({"1000,000", "4 x 200", "100", "True", "False", "True"}, preview)
        Assert.Equal({"100;0", "300;0", "500;0", "700;0", "900;0"}, Inserts("Bohrung Ø 10 mm").Select(AddressOf Xy))
        Dim g As ZWCAD.ZcadGroup = Groups().Single()
        Assert.StartsWith("LR", g.Name)
        Dim label As ZWCAD.ZcadBlockReference = g.Cast(Of Object)().OfType(Of ZWCAD.ZcadBlockReference)().First()
        Dim atts As Dictionary(Of String, String) = CType(label.GetAttributes(), Object()).ToDictionary(Function(a) CStr(a.TagString), Function(a) CStr(a.TextString))
        Assert.Equal({"Bohrung Ø 10 mm", g.Name}, {atts("PRF"), atts("NAME")})
        Assert.Equal(7, g.Count)
        Assert.Empty(Entities("AcDbAlignedDimension"))
        ' Slots 8 x 30 turned by 90°, dimensioned: 600 long, margins 100, 2 divisions of 200: 3 slots, 5 dimensions.
        Assert.Empty(Divide("0,500", "600,500",
            Sub(f)
                Member(f, "Text4").Text = "2"
                Member(f, "Text2").Text = "100"
                Member(f, "Text1").Text = "0"
                CType(Member(f, "_Option2_1"), RadioButton).Checked = True
                Assert.True(CType(Member(f, "_Option1_2"), RadioButton).Checked)
            End Sub).Skip(1))
        Dim slots As List(Of ZWCAD.ZcadBlockReference) = Inserts("Langloch 8x30")
        Assert.Equal({"100;500", "300;500", "500;500"}, slots.Select(AddressOf Xy))
        Assert.All(slots, Sub(b) Assert.Equal(Math.PI / 2, b.Rotation, 9))
        Assert.Equal(5, Entities("AcDbAlignedDimension").Count)
        ' The slots' group holds the helper point at the end point too.
        Assert.Single(Groups().Last().Cast(Of Object)().OfType(Of ZWCAD.ZcadPoint)())
        ' Threaded holes M8 at the divisions of a vertical distance.
        Assert.Empty(Divide("2000,0", "2000,400",
            Sub(f)
                Member(f, "Text4").Text = "2"
                Member(f, "Text2").Text = "100"
                Member(f, "Text1").Text = "0"
                CType(Member(f, "Check1"), CheckBox).Checked = False
                CType(Member(f, "cmbBorhole"), ComboBox).SelectedItem = "8"
                Assert.True(CType(Member(f, "_Option1_1"), RadioButton).Checked)
            End Sub).Skip(1))
        Assert.Equal({"2000;100", "2000;200", "2000;300"}, Inserts("Gewinde M8").Select(AddressOf Xy))
        ' The thread: a hidden three-quarter arc from 180 to 90 degrees.
        Dim thread As ZWCAD.ZcadArc = AcDoc.Blocks.Item("Gewinde M8").Cast(Of Object)().OfType(Of ZWCAD.ZcadArc)().Single()
        Assert.Equal(Math.PI, thread.StartAngle, 9)
        Assert.Equal(Math.PI / 2, thread.EndAngle, 9)
        ' A block of the drawing (the centre mark zp), turned by the angle entered.
        AcDoc.ModelSpace.InsertBlock(Pt(-100, -100), IO.Path.Combine(InstallDir, "zp.dwg"), 1, 1, 1, 0)
        Assert.Empty(Divide("0,-500", "300,-500",
            Sub(f)
                Member(f, "Text4").Text = "3"
                Member(f, "Text2").Text = "0"
                Member(f, "Text1").Text = "0"
                CType(Member(f, "Check1"), CheckBox).Checked = False
                CType(Member(f, "_Option1_3"), RadioButton).Checked = True
                Dim blocks As ComboBox = CType(Member(f, "Combo1"), ComboBox)
                Assert.Contains("zp", blocks.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
                blocks.SelectedItem = "zp"
                Member(f, "txtWinkel").Text = "90"
            End Sub).Skip(1))
        Dim marks As List(Of ZWCAD.ZcadBlockReference) = Inserts("zp").Skip(1).ToList()
        Assert.Equal({"0;-500", "100;-500", "200;-500", "300;-500"}, marks.Select(AddressOf Xy))
        Assert.All(marks, Sub(b) Assert.Equal(Math.PI / 2, b.Rotation, 9))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Lo_WithoutTheCentreLinetype_ShowsTheErrorAndKeepsTheDialogOpen()
        If RanInChild(GetType(DialogCommandTests)) Then Return
        Dim frm As Object = Translated("frmLO1")
        Dim lo As Form = Nothing
        Host.Input = New StringReader("0,0" & vbLf & "1000,0" & vbLf)
        Dim seen As List(Of String) = Answered(Sub() CallMember(frm, "Main"),
            Sub(f)
                If f.GetType().Name = "frmLO1" Then
                    lo = f
                    f.BeginInvoke(New Action(Sub() CType(Member(f, "Command1"), Button).PerformClick()))
                Else
                    Press(f, "OK")
                    ' The dialog is still open after the message: Abbrechen closes it.
                    lo.BeginInvoke(New Action(Sub() If lo.Visible Then CType(Member(lo, "Command2"), Button).PerformClick()))
                End If
            End Sub, 30)
        ' Disposed here: a closed modal dialog left to the finalizer (with its message box as owned form) fails at exit.
        lo.Dispose()
        Assert.Equal(2, seen.Count)
        Assert.EndsWith("eKeyNotFound: linetype STRICHPUNKT2", seen(1))
        Assert.Empty(Inserts("Bohrung Ø 10 mm"))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub BoreOptions_RemainderLeft_ZeroMarginsAndAnExactFit_PlaceTheLastHoleAtTheLineEnd()
        If RanInChild(GetType(DialogCommandTests)) Then Return
        AcDoc.Blocks.Add(Pt(0, 0), "BO_T").AddCircle(Pt(0, 0), 5)
        Dim opts As Object = NewOf("clsBoreOptions")
        CType(Member(opts, "CBBemassung"), CheckBox).Checked = False
        ' "Restmass links", both margins 0 (the left one typed, the right one follows it), spacing 200.
        CType(Member(opts, "ComboBox1"), ComboBox).SelectedIndex = 1
        Member(opts, "Text1").Text = "0"
        ' The line of 1000 picked afterwards: 5 full spacings, no remainder.
        Host.Input = New StringReader("0,0" & vbLf & "1000,0" & vbLf)
        opts.Execute("BO_T")
        Click(Member(opts, "BtnDraw"))
        Assert.Equal({"0;0", "200;0", "400;0", "600;0", "800;0", "1000;0"}, Inserts("BO_T").Select(AddressOf Xy))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub BoreOptions_RemainderSplit_MarginsAndAnExactFit_AddNoHoleBeyondTheRightMargin()
        If RanInChild(GetType(DialogCommandTests)) Then Return
        AcDoc.Blocks.Add(Pt(0, 0), "BO_T").AddCircle(Pt(0, 0), 5)
        Dim opts As Object = NewOf("clsBoreOptions")
        CType(Member(opts, "CBBemassung"), CheckBox).Checked = False
        ' "Restmass links und rechts", margins 100, spacing 200, over 1000: 4 full spacings, no remainder.
        CType(Member(opts, "ComboBox1"), ComboBox).SelectedIndex = 3
        Member(opts, "Text1").Text = "100"
        Host.Input = New StringReader("0,0" & vbLf & "1000,0" & vbLf)
        opts.Execute("BO_T")
        Click(Member(opts, "BtnDraw"))
        Assert.Equal({"100;0", "300;0", "500;0", "700;0", "900;0"}, Inserts("BO_T").Select(AddressOf Xy))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub BoreOptions_RemainderLeft_ATypedCount_SpacesTheHolesEvenlyWithNoOldRemainder()
        If RanInChild(GetType(DialogCommandTests)) Then Return
        AcDoc.Blocks.Add(Pt(0, 0), "BO_T").AddCircle(Pt(0, 0), 5)
        Dim opts As Object = NewOf("clsBoreOptions")
        CType(Member(opts, "CBBemassung"), CheckBox).Checked = False
        ' "Restmass links", margins 20, spacing 200 over 1000: a remainder of 160; then 5 holes typed.
        CType(Member(opts, "ComboBox1"), ComboBox).SelectedIndex = 1
        Member(opts, "Text1").Text = "20"
        Host.Input = New StringReader("0,0" & vbLf & "1000,0" & vbLf)
        opts.Execute("BO_T")
        Member(opts, "Text3").Text = "5"
        Click(Member(opts, "BtnDraw"))
        Assert.Equal({"20;0", "260;0", "500;0", "740;0", "980;0"}, Inserts("BO_T").Select(AddressOf Xy))
        Assert.Empty(Host.Errors)
    End Sub

    ''' <summary>An elevation mark: block KT2 with the attribute KOTE (as the object explorer knows marks), at x, y.</summary>
    Private Shared Function Mark(x As Double, y As Double) As ZWCAD.ZcadBlockReference
        If Not AcDoc.Blocks.Cast(Of ZWCAD.ZcadBlock)().Any(Function(b) b.Name = "KT2") Then
            Dim blk As ZWCAD.ZcadBlock = AcDoc.Blocks.Add(Pt(0, 0), "KT2")
            blk.AddLine(Pt(-5, 5), Pt(0, 0))
            blk.AddLine(Pt(0, 0), Pt(5, 5))
            blk.AddAttribute(2.5, ZWCAD.ZcAttributeMode.zcAttributeModeNormal, "Kote", Pt(0, 7), "KOTE", "")
        End If
        Return AcDoc.ModelSpace.InsertBlock(Pt(x, y), "KT2", 1, 1, 1, 0)
    End Function

    Private Shared Function Kote(b As ZWCAD.ZcadBlockReference) As String
        Return CType(b.GetAttributes(), Object()).Where(Function(a) CStr(a.TagString) = "KOTE").Select(Function(a) CStr(a.TextString)).Single()
    End Function

    <Fact>
    Public Sub An_Fb_ShowTheirForms_Ko_UpdatesTheElevationMarks()
        If RanInChild(GetType(DialogCommandTests)) Then Return
        ' MBA_AN1 (ungated) and MBP_FBLE (behind its licence check): their forms shown, Schliessen closes them.
        Run("MBA_AN1")
        Dim an As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "frmAN")
        Assert.True(an.Visible)
        Assert.Equal("CALDATEC - AN", an.Text)
        CType(Member(an, "ButtonClose"), Button).PerformClick()
        Dim fb As Form = CType(Translated("frmFB"), Form)
        fb.Show()
        Assert.Equal("CALDATEC - FB", fb.Text)
        CType(Member(fb, "ButtonClose"), Button).PerformClick()
        Application.DoEvents()
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) f.GetType().Name = "frmAN" OrElse f.GetType().Name = "frmFB")
        ' MBA_KO / MBP_KU: marks at floor level, 2800 above and 150 below, reference at y 0 = level 0, in metres.
        Dim marks As ZWCAD.ZcadBlockReference() = {Mark(0, 0), Mark(100, 2800), Mark(200, -150)}
        Dim ko As Form = CType(Translated("frmKOUpdate"), Form)
        ko.Show()
        Click(Member(ko, "ButtonUpdate"))
        Assert.Equal({"±0.000", "+2.800", "-0.150"}, marks.Select(AddressOf Kote))
        Assert.Equal("3 Koten aktualisiert", Member(ko, "LabelResult").Text)
        ' Reference picked at y 2800 = level 3,50, two decimals: the picked marks only.
        Member(ko, "TextBoxRefLevel").Text = "3,50"
        Member(ko, "TextBoxDecimals").Text = "2"
        Click(Member(ko, "ButtonPickRef"), "50,2800")
        Assert.Equal("2800", Member(ko, "TextBoxRefY").Text)
        CType(Member(ko, "RadioButtonSelection"), RadioButton).Checked = True
        Click(Member(ko, "ButtonUpdate"), marks(0).Handle & " " & marks(2).Handle)
        Assert.Equal({"+0.70", "+2.800", "+0.55"}, marks.Select(AddressOf Kote))
        ' Invalid entries get the form's message and change nothing.
        Member(ko, "TextBoxFactor").Text = "x"
        Assert.Equal({"CALDATEC - Koten aktualisieren / OK / Bitte gültige Zahlen eingeben"}, Answered(Sub() Click(Member(ko, "ButtonUpdate")), Sub(f) Press(f, "OK")))
        Assert.Equal({"+0.70", "+2.800", "+0.55"}, marks.Select(AddressOf Kote))
        ko.Close()
        Assert.Empty(Host.Errors)
    End Sub

    ''' <summary>MBA_FU1/2/3 behind their licence check: New basFu, TranslateForm, Main(type).</summary>
    Private Shared Sub CallFu(type As Integer)
        CallMember(Translated("basFu"), "Main", type)
    End Sub

    Private Shared Function Groups() As List(Of ZWCAD.ZcadGroup)
        Return AcDoc.Groups.Cast(Of ZWCAD.ZcadGroup)().ToList()
    End Function

    <Fact>
    Public Sub Sn_SectionLineEndedAfterItsFirstPoint_DrawsNothingAndOpensNoDialog()
        If RanInChild(GetType(DialogCommandTests)) Then Return
        ' The section marks' line (frmSN, horizontal): one point picked, then input ended.
        Host.Input = New StringReader("0,0" & vbLf & vbLf)
        Assert.Empty(Answered(Sub() CallMember(NewOf("frmSN"), "Main", "h"), Sub(f) f.Close(), 20))
        Assert.Empty(AcDoc.ModelSpace.Cast(Of ZWCAD.ZcadEntity)())
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub BoreOptions_Distribute_AFractionalLengthAndATypedMargin_KeepTheirDecimalCommaFractions()
        If RanInChild(GetType(DialogCommandTests)) Then Return
        AcDoc.Blocks.Add(Pt(0, 0), "BO_T").AddCircle(Pt(0, 0), 5)
        Dim opts As Object = NewOf("clsBoreOptions")
        CType(Member(opts, "CBBemassung"), CheckBox).Checked = False
        ' "Verteilen", spacing 200, over 1050.5 (shown as 1050,5): 6 holes, margins of 25,25.
        CType(Member(opts, "ComboBox1"), ComboBox).SelectedIndex = 0
        Host.Input = New StringReader("0,0" & vbLf & "1050.5,0" & vbLf)
        opts.Execute("BO_T")
        Assert.Equal({"25,25", "25,25", "6", "200"}, {Member(opts, "Text1").Text, Member(opts, "Text2").Text, Member(opts, "Text3").Text, Member(opts, "Text4").Text})
        ' A left margin of 50,5 typed: the right one follows it, the 6 holes spread over the 949,5 between.
        Member(opts, "Text1").Text = "50,5"
        Click(Member(opts, "BtnDraw"))
        Assert.Equal({"50,5;0", "240,4;0", "430,3;0", "620,2;0", "810,1;0", "1000;0"}, Inserts("BO_T").Select(AddressOf Xy))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub BoreOptions_ADrawingFileChosenOutsideTheSearchPath_IsInsertedAtEachHole()
        If RanInChild(GetType(DialogCommandTests)) Then Return
        ' A drawing of its own in a folder of the user's that no search path names.
        Dim dir As String = IO.Path.Combine(Home, "Bohrbilder")
        IO.Directory.CreateDirectory(dir)
        Dim dwg As String = IO.Path.Combine(dir, "Marke.dwg")
        File.WriteAllText(dwg, "ZWCAD-STANDIN-DRAWING 1" & vbLf & "Line" & vbTab & "start=-5,0,0" & vbTab & "end=5,0,0" & vbLf)
        Dim opts As Object = NewOf("clsBoreOptions")
        CType(Member(opts, "CBBemassung"), CheckBox).Checked = False
        Answering(Sub() Click(Member(opts, "Command3")),
                  Sub(f)
                      All(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = dwg
                      All(f).OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                  End Sub)
        ' "Verteilen", spacing 200, over 1000: 5 holes, margins of 100.
        CType(Member(opts, "ComboBox1"), ComboBox).SelectedIndex = 0
        Host.Input = New StringReader("0,0" & vbLf & "1000,0" & vbLf)
        opts.Execute("BO_T")
        Assert.Empty(Answered(Sub() Click(Member(opts, "BtnDraw")), Sub(f) Press(f, "OK"), 20))
        Assert.Equal({"100;0", "300;0", "500;0", "700;0", "900;0"}, Inserts("Marke").Select(AddressOf Xy))
        Assert.Empty(Host.Errors)
    End Sub

End Class
