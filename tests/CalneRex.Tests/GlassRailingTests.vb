Imports ZwcadStandin

''' <summary>
''' The glass railing palette MBA_GlassRailing (008's clsGlassRailing; glass types from the glazing data set
''' Gls_Standard.xml that the build installs in %ProgramData%\CALDATEC\Database).
''' </summary>
Public Class GlassRailingTests
    Inherits ToolTestBase

    ''' <summary>The palette as MBA_GlassRailing builds it behind its licence check (level 1).</summary>
    Private Shared Function OpenRailing() As Object
        Return OpenPalette("clsGlassRailing", "CALDATEC - Glasgeländer", "MBA_GlassRailing", "28C6841D-7B97-4D55-958E-0A0E13B784FD", "psGlassRailing", "myCtrlGlassRailing")
    End Function

    Private Shared Function Splits(ctl As Object) As String()
        Return CType(Member(ctl, "ComboBox2"), ComboBox).Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
    End Function

    <Fact>
    Public Sub GlassRailing_DividesTheRunIntoPanes_AndDrawsThem()
        If RanInChild(GetType(GlassRailingTests)) Then Return
        Dim ctl As Object = OpenRailing()
        ' A glass type of the data set is chosen.
        Dim glass As ComboBox = CType(Member(ctl, "cmbGlasSelection"), ComboBox)
        Assert.NotEmpty(glass.Items)
        ' A run of 5000 from 0,0 along +X; panes 1200 wide, gaps 10, 1000 high, 100 set in: distributed, 5 x 992.
        Click(Member(ctl, "ToolStripButtonNew"), "0,0", "5000,0")
        Assert.Equal({"5 x 992"}, Splits(ctl))
        Dim draw As Button = CType(Member(ctl, "ButtonDraw"), Button)
        Assert.True(draw.Enabled)
        Dim before As List(Of ZWCAD.ZcadEntity) = AcDoc.ModelSpace.Cast(Of ZWCAD.ZcadEntity)().ToList()
        Click(draw)
        ' One glass view per pane on GL_EDGE: 992 wide, from 100 below the run up to the height 1000, 10 apart, its
        ' outline and the glass mark in a block with the definition marker naming the glass.
        Dim panes As List(Of ZWCAD.ZcadBlockReference) = AcDoc.ModelSpace.Cast(Of ZWCAD.ZcadEntity)().Except(before).OfType(Of ZWCAD.ZcadBlockReference)().ToList()
        Assert.Equal({"0;-100", "1002;-100", "2004;-100", "3006;-100", "4008;-100"},
                     panes.Select(Function(b) String.Join(";", CType(b.InsertionPoint, Double()).Take(2).Select(Function(v) Math.Round(v, 6)))))
        For Each pane As ZWCAD.ZcadBlockReference In panes
            Assert.Equal("GL_EDGE", pane.Layer)
            Dim def As List(Of Object) = AcDoc.Blocks.Item(pane.Name).Cast(Of Object)().ToList()
            Dim c As Double() = CType(def.OfType(Of ZWCAD.ZcadLWPolyline)().First().Coordinates, Double())
            Assert.Equal(992, c.Where(Function(v, k) k Mod 2 = 0).Max() - c.Where(Function(v, k) k Mod 2 = 0).Min(), 6)
            Assert.Equal(1100, c.Where(Function(v, k) k Mod 2 = 1).Max() - c.Where(Function(v, k) k Mod 2 = 1).Min(), 6)
            Dim marker As ZWCAD.ZcadBlockReference = def.OfType(Of ZWCAD.ZcadBlockReference)().Single(Function(b) b.Name.ToUpper() = "TELVOVAN_DEF2")
            Assert.Contains(CType(marker.GetAttributes(), Object()), Function(a) CStr(a.TagString) = "PRF" AndAlso CStr(a.TextString) = glass.Text)
            Assert.Single(def.OfType(Of ZWCAD.ZcadBlockReference)(), Function(b) b.Name = "GL1")
        Next
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub GlassRailing_RestLeftRightOrBoth_SecondOptionWithOnePaneLess_InvalidEntryAndNoPoints()
        If RanInChild(GetType(GlassRailingTests)) Then Return
        Dim ctl As Object = OpenRailing()
        Click(Member(ctl, "ToolStripButtonNew"), "0,0", "5000,0")
        Dim method As ComboBox = CType(Member(ctl, "ComboBox1"), ComboBox)
        method.SelectedIndex = 1
        Assert.Equal({"160 + 4 x 1200"}, Splits(ctl))
        method.SelectedIndex = 2
        Assert.Equal({"4 x 1200 + 160"}, Splits(ctl))
        ' Rests on both sides narrower than a pane: the split with one full pane less comes first.
        method.SelectedIndex = 3
        Assert.Equal({"680 + 3 x 1200 + 680", "75 + 4 x 1200 + 75"}, Splits(ctl))
        Assert.True(CType(Member(ctl, "ButtonDraw"), Button).Enabled)
        ' Panes narrower than a tenth of their height (H + X) cannot be drawn.
        CType(Member(ctl, "ComboBox2"), ComboBox).SelectedIndex = 1
        Assert.False(CType(Member(ctl, "ButtonDraw"), Button).Enabled)
        ' A non-numeric entry becomes 0 when the box is left: no rest on the left, no gap.
        Dim gap As TextBox = CType(Member(ctl, "TextBox3"), TextBox)
        gap.Text = "x"
        CallMember(ctl, "TextBox1_TextChanged", gap, EventArgs.Empty)
        Assert.Equal("0", gap.Text)
        method.SelectedIndex = 0
        Assert.Equal({"5 x 1000"}, Splits(ctl))
        ' No points picked (Enter): nothing to divide.
        Click(Member(ctl, "ToolStripButtonNew"), "")
        Assert.Empty(Splits(ctl))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub GlassRailing_RunPickedFromRightToLeft_IsDividedAndDrawnAsTheSameRun()
        If RanInChild(GetType(GlassRailingTests)) Then Return
        Dim ctl As Object = OpenRailing()
        ' The run of the first case, picked from its end to its start: the same 5 panes of 992, from 5000 leftwards.
        Click(Member(ctl, "ToolStripButtonNew"), "5000,0", "0,0")
        Assert.Equal({"5 x 992"}, Splits(ctl))
        Dim draw As Button = CType(Member(ctl, "ButtonDraw"), Button)
        Assert.True(draw.Enabled)
        Dim before As List(Of ZWCAD.ZcadEntity) = AcDoc.ModelSpace.Cast(Of ZWCAD.ZcadEntity)().ToList()
        Click(draw)
        Dim panes As List(Of ZWCAD.ZcadBlockReference) = AcDoc.ModelSpace.Cast(Of ZWCAD.ZcadEntity)().Except(before).OfType(Of ZWCAD.ZcadBlockReference)().ToList()
        Assert.Equal(5, panes.Count)
        For Each pane As ZWCAD.ZcadBlockReference In panes
            Dim c As Double() = CType(AcDoc.Blocks.Item(pane.Name).Cast(Of Object)().OfType(Of ZWCAD.ZcadLWPolyline)().First().Coordinates, Double())
            Assert.Equal(992, c.Where(Function(v, k) k Mod 2 = 0).Max() - c.Where(Function(v, k) k Mod 2 = 0).Min(), 6)
        Next
        Assert.Empty(Host.Errors)
    End Sub

End Class
