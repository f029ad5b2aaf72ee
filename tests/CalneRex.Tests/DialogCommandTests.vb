Imports ZwcadStandin

''' <summary>
''' Issue 18: the dialog commands MBA_CONVERTUNIT (frmConvertUnit), MBA_FU1/2/3 (basFu), MBP_LO (frmLO1), MBA_AN1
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
        TranslateAsCommand(o)
        Return o
    End Function

    ''' <summary>Picks the combo entry with this text.</summary>
    Private Shared Sub Choose(combo As Object, text As String)
        Dim cb As ComboBox = CType(combo, ComboBox)
        cb.SelectedItem = cb.Items.Cast(Of Object)().First(Function(i) i.ToString() = text)
    End Sub

    <Fact>
    Public Sub ConvertUnit_MillimetreToMetre_ScalesDimensionStylesTextStylesVariablesAndModelSpace()
        If RanInChild(GetType(DialogCommandTests)) Then Return
        Dim ln As ZWCAD.ZcadLine = AcDoc.ModelSpace.AddLine(Pt(1000, 0), Pt(3000, 0))
        AcDoc.TextStyles.Item("Standard").Height = 250
        AcDoc.SetVariable("DIMTXT", 2.5)
        AcDoc.ActiveDimStyle.CopyFrom(AcDoc)
        Dim items As New List(Of String)
        Dim msgs As List(Of String) = Answering(Sub() Run("MBA_CONVERTUNIT"),
                               Sub(f)
                                   Assert.Equal("frmConvertUnit", f.GetType().Name)
                                   items.AddRange(CType(Get_(f, "ComboBoxDestination"), ComboBox).Items.Cast(Of Object)().Select(Function(i) i.ToString()))
                                   Choose(Get_(f, "ComboBoxCurrent"), "Millimeter")
                                   Choose(Get_(f, "ComboBoxDestination"), "Meter")
                                   f.BeginInvoke(New Action(Sub()
                                                                CType(Get_(f, "ButtonStart"), Button).PerformClick()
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

    ''' <summary>MBA_FU1/2/3 behind their licence check: New basFu, TranslateForm, Main(type).</summary>
    Private Shared Sub CallFu(type As Integer)
        Call_(Translated("basFu"), "Main", type)
    End Sub

    Private Shared Function Groups() As List(Of ZWCAD.ZcadGroup)
        Return AcDoc.Groups.Cast(Of ZWCAD.ZcadGroup)().ToList()
    End Function

End Class
