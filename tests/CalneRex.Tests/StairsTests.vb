Imports ZwcadStandin

''' <summary>The stair palette MBA_Stairs / STAIRS (clsStair1 over 008's clsStairCalc).</summary>
Public Class StairsTests
    Inherits ToolTestBase

    ''' <summary>The palette as MBA_Stairs builds it behind its licence check (level 2).</summary>
    Private Shared Function OpenStairs() As Object
        Return OpenPalette("clsStair1", "Treppen", "MBA_Stairs", "0656e4ef-20ab-435f-928d-a23e9ac058e8", "psStairs", "myCtrlStair")
    End Function

    <Fact>
    Public Sub Stairs_ComputesTheFlight_AndDrawsTheSteps()
        If RanInChild(GetType(StairsTests)) Then Return
        Dim ctl As Object = OpenStairs()
        ' Floor height 2800, slab 150: 16 risers of 175 by the default, going 280 by 2h + g = 630.
        Member(ctl, "TextBoxHeight").Text = "2800"
        Member(ctl, "TextBoxRisers").Text = ""
        Member(ctl, "TextBoxGoing").Text = ""
        Member(ctl, "TextBoxThickness").Text = "150"
        Click(Member(ctl, "ButtonCalc"))
        Assert.Equal({"16", "280", "175", "280", "630", "32,01°", "4200"},
                     {Member(ctl, "TextBoxRisers").Text, Member(ctl, "TextBoxGoing").Text, Member(ctl, "LabelRiseValue").Text, Member(ctl, "LabelGoingValue").Text,
                      Member(ctl, "LabelStepValue").Text, Member(ctl, "LabelPitchValue").Text, Member(ctl, "LabelRunValue").Text})
        ' Drawn from 100,100 along +X: one closed outline, the 16 risers and 15 treads in steps of 175 and 280.
        Click(Member(ctl, "ButtonDraw"), "100,100", "1000,100")
        Dim flight As ZWCAD.ZcadLWPolyline = Entities("AcDbPolyline").Cast(Of ZWCAD.ZcadLWPolyline)().Single()
        Assert.True(flight.Closed)
        Dim c As Double() = CType(flight.Coordinates, Double())
        Assert.Equal({100.0, 100, 100, 275, 380, 275}, c.Take(6).Select(Function(v) Math.Round(v, 6)))
        Assert.Equal({4300.0, 2900}, c.Skip(2 * 31).Take(2).Select(Function(v) Math.Round(v, 6)))
        Assert.Equal(34, c.Length \ 2)
        ' The underside runs parallel to the pitch line at the slab thickness: from the upper floor down to the lower.
        Dim top As Double() = c.Skip(2 * 32).Take(2).ToArray(), bottom As Double() = c.Skip(2 * 33).Take(2).ToArray()
        Assert.Equal(2900, top(1), 6)
        Assert.Equal(100, bottom(1), 6)
        Assert.Equal(175 / 280, (top(1) - bottom(1)) / (top(0) - bottom(0)), 9)
        Dim undersideAtStart As Double = bottom(1) + (100 - bottom(0)) * 175 / 280
        Assert.Equal(150, (275 - undersideAtStart) * Math.Cos(Math.Atan(175 / 280)), 6)
        ' Grouped with its labelled definition marker, as the object explorer reads stairs ("TR").
        Dim grp As ZWCAD.ZcadGroup = AcDoc.Groups.Cast(Of ZWCAD.ZcadGroup)().Single()
        Assert.StartsWith("TR", grp.Name)
        Dim label As ZWCAD.ZcadBlockReference = grp.Cast(Of Object)().OfType(Of ZWCAD.ZcadBlockReference)().Single()
        Dim atts As Dictionary(Of String, String) = CType(label.GetAttributes(), Object()).ToDictionary(Function(a) CStr(a.TagString), Function(a) CStr(a.TextString))
        Assert.Equal(grp.Name, atts("NAME"))
        Assert.Equal("Treppe 16 Stg. 175/280", atts("PRF"))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Stairs_EmptyOrInvalidInput_GetsTheMessage_AndDrawsNothing()
        If RanInChild(GetType(StairsTests)) Then Return
        Dim ctl As Object = OpenStairs()
        Dim invalid As String = "CALDATEC - Treppen / OK / Bitte gültige Werte eingeben (Zahlen grösser 0)"
        Member(ctl, "TextBoxHeight").Text = ""
        Assert.Equal({invalid}, Answered(Sub() Click(Member(ctl, "ButtonDraw"), "0,0", "100,0"), Sub(f) Press(f, "OK")))
        Member(ctl, "TextBoxHeight").Text = "2800"
        Member(ctl, "TextBoxRisers").Text = "15,5"
        Assert.Equal({invalid}, Answered(Sub() Click(Member(ctl, "ButtonCalc")), Sub(f) Press(f, "OK")))
        Member(ctl, "TextBoxRisers").Text = "16"
        Member(ctl, "TextBoxGoing").Text = "-280"
        Assert.Equal({invalid}, Answered(Sub() Click(Member(ctl, "ButtonDraw"), "0,0", "100,0"), Sub(f) Press(f, "OK")))
        Assert.Equal(0, AcDoc.ModelSpace.Count)
        Assert.Empty(Host.Errors)
    End Sub

End Class
