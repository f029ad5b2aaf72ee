' Draws a glazing cross-section in GrxCAD between two points: up to three panes separated by two
' gaps, each pane drawn as a closed outline filled with parallel lines one unit apart, plus short
' spacer segments across wide gaps. GlasEinf takes points and thicknesses either from its
' arguments or from the form's text boxes, numeric controls and interactive picks. It marks the
' start with an attributed block, names the result with a counter, and collects every entity into
' one named group that it also returns. GlasAnsichtEinf repeatedly asks for boundaries, optionally
' offsets each one, and then hands each to DrawGlazeView with the five thicknesses joined by
' semicolons. GlasEinf also reads and writes class state such as ept1, ept2, angle, pt1, pt2 and
' the m_bln_Zuruck flag.
Imports GrxCAD.Runtime
Imports GrxCAD.EditorInput
Imports GrxCAD.DatabaseServices
Imports GrxCAD.ApplicationServices
Imports GrxCAD.Geometry

Partial Public Class clsGlazing
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Pp1 and Pp2 are three-element coordinate arrays; if either is missing, GL, GR and AB come
    ''' from the text boxes and the points are picked. A non-empty GlDim holds five
    ''' semicolon-separated thicknesses. With given points, GR takes the GL argument, so both ends
    ''' extend equally. Returns Nothing when a pick is cancelled or a GrxCAD exception occurs while
    ''' picking, otherwise the drawn entities.
    ''' </summary>
    Public Function GlasEinf(Optional Pp1() As Double = Nothing, Optional Pp2() As Double = Nothing, Optional GlDim As String = "",
                         Optional ByVal GL As Double = Nothing, Optional ByVal AB As Double = Nothing) As DBObjectCollection

        Dim noPoint As Point3d
        Dim picked As Boolean

        Dim wd As Double
        Dim l As Double
        Dim h As Double

        Dim d1 As Double
        Dim l1 As Double
        Dim d2 As Double
        Dim L2 As Double
        Dim d3 As Double

        Dim aa As String
        Dim bb As String

        Dim cint20 As Integer
        Dim n As Long

        Dim BlockPoint As DBPoint

        Dim pt2dA As Point2d
        Dim pt2dB As Point2d
        Dim pt2dC As Point2d
        Dim pt2dD As Point2d
        Dim pt2dE As Point2d
        Dim pt2dF As Point2d
        Dim vec As Vector2d

        Dim offsetObj As Object
        Dim dicInfos As System.Collections.Generic.Dictionary(Of String, String)

        ' Every thickness starts at 0, so a non-numeric field in GlDim simply drops that layer
        ' from the drawing.
        Dim d01 As Double = 0.0
        Dim d02 As Double = 0.0
        Dim d03 As Double = 0.0
        Dim d04 As Double = 0.0
        Dim d05 As Double = 0.0
        ' GR is copied from the GL argument here, before GL can be replaced by the text box value.
        Dim GR As Double = GL

        If Pp1 Is Nothing Or Pp2 Is Nothing Then
            GL = ParseLocalDouble(txtLinksA.Text)
            GR = ParseLocalDouble(txtRechtsB.Text)
            AB = ParseLocalDouble(txtHöheC.Text)
        End If

        ' The five values are, in drawing order, the outer pane, the first gap, the second pane,
        ' the second gap and the third pane.
        If GlDim = "" Then
            d01 = Convert.ToDouble(nmrAussen.Value)
            d02 = Convert.ToDouble(nmrLZR1.Value)
            d03 = Convert.ToDouble(nmrInnen1.Value)
            d04 = Convert.ToDouble(nmrLZR2.Value)
            d05 = Convert.ToDouble(nmrInnen2.Value)
        Else
            aa = ""
            ' Mid is 1-based while IndexOf is 0-based, so Mid(s, 1, IndexOf(";")) yields the text
            ' before the first semicolon and Mid(s, IndexOf(";") + 2) the text after it. For
            ' "4;16;4;12;4" this gives d01=4, d02=16, d03=4, d04=12, d05=4.
            aa = Mid(GlDim, 1, GlDim.IndexOf(";"))
            If IsNumeric(aa) Then d01 = Convert.ToDouble(aa)
            bb = Mid(GlDim, GlDim.IndexOf(";") + 2)
            aa = Mid(bb, 1, bb.IndexOf(";"))
            If IsNumeric(aa) Then d02 = Convert.ToDouble(aa)
            bb = Mid(bb, bb.IndexOf(";") + 2)
            aa = Mid(bb, 1, bb.IndexOf(";"))
            If IsNumeric(aa) Then d03 = Convert.ToDouble(aa)
            bb = Mid(bb, bb.IndexOf(";") + 2)
            aa = Mid(bb, 1, bb.IndexOf(";"))
            If IsNumeric(aa) Then d04 = Convert.ToDouble(aa)
            bb = Mid(bb, bb.IndexOf(";") + 2)
            ' The fifth field is the whole remaining text, with no further semicolon search.
            aa = bb
            If IsNumeric(aa) Then d05 = Convert.ToDouble(aa)
        End If

        ' wd is the total depth of all panes and gaps and is written to the THICK attribute.
        wd = d01 + d02 + d03 + d04 + d05

        Dim bp1() As Double = New Double(2) {}
        Dim bp2() As Double = New Double(2) {}
        Dim p20() As Double = New Double(11) {}
        Dim p21() As Double = New Double(11) {}
        Dim p22() As Double = New Double(11) {}
        Dim per2a() As Double = New Double(5) {}
        Dim per2i() As Double = New Double(5) {}
        Dim rp1() As Double = New Double(2) {}
        Dim rp2() As Double = New Double(2) {}

        Dim A1 As Polyline = Nothing
        Dim A4 As Polyline = Nothing
        Dim A5 As Object = Nothing
        Dim Poly3IA As Polyline = Nothing
        Dim Poly3Ia1 As Polyline = Nothing
        Dim Offset1R As Polyline = Nothing
        Dim Poly1Ia1 As Polyline = Nothing
        Dim w As Double = Nothing
        Dim Lay1 As LayerTableRecord = Nothing
        Dim Lay2 As LayerTableRecord = Nothing
        Dim Lay3 As LayerTableRecord = Nothing
        Dim Lay7 As LayerTableRecord = Nothing

        Dim pp3() As Double = New Double(2) {}
        Dim pp4() As Double = New Double(2) {}

        Dim p3() As Double = New Double(2) {}
        Dim p1() As Double = New Double(2) {}
        Dim p6() As Double = New Double(2) {}
        Dim p4() As Double = New Double(2) {}
        Dim p5() As Double = New Double(2) {}
        Dim p2() As Double = New Double(2) {}

        Dim col As New DBObjectCollection()
        Dim GlazeBlock As BlockReference = Nothing
        Dim GlazeName As String = ""

        ' USERi1 is a drawing system variable used as a running counter: its current value names
        ' this glazing and the stored value is raised by one for the next call.
        cint20 = CInt(GrxCAD.ApplicationServices.Application.GetSystemVariable("USERi1"))
        SetVariable("USERi1", CStr(cint20 + 1))

        ' The three layers are ensured before anything is drawn on them.
        CheckLayer("GL_CONT", Nothing, False)
        CheckLayer("GL_EDGE", Nothing, False)
        CheckLayer("GL_HATCH", Nothing, False)

        ' With m_bln_Zuruck set, the flag is cleared and both picking and the block are skipped,
        ' so ept1 and ept2 keep the values the class already holds and the group name is built
        ' further down.
        If m_bln_Zuruck Then
            m_bln_Zuruck = False
        Else
            If Pp1 Is Nothing Or Pp2 Is Nothing Then
                Try
                    ept1 = GetPointUser(txFirstPoint, noPoint, picked)
                    ' A cancelled pick (not a pick at the origin) draws nothing, but the counter
                    ' has already been raised.
                    If Not picked Then Return Nothing
                    ept2 = GetPointUser(txSecondPoint, ept1, picked)
                    If Not picked Then Return Nothing
                Catch ex As GrxCAD.Runtime.Exception
                    MsgBox(txAcadSlow, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txGlazeProg)
                    Return Nothing
                End Try
                ' Picked points are converted to WCS and rounded to four decimals, e.g. 1.23456
                ' becomes 1.2346; given points get the same rounding in the other branch.
                ept1 = TranslatePoint3DToWCS(ept1)
                ept2 = TranslatePoint3DToWCS(ept2)
                Dim wcs1() As Double = New Double(2) {}
                Dim wcs2() As Double = New Double(2) {}
                wcs1(0) = Math.Round(ept1.Coordinate(0), 4)
                wcs1(1) = Math.Round(ept1.Coordinate(1), 4)
                wcs1(2) = Math.Round(ept1.Coordinate(2), 4)
                wcs2(0) = Math.Round(ept2.Coordinate(0), 4)
                wcs2(1) = Math.Round(ept2.Coordinate(1), 4)
                wcs2(2) = Math.Round(ept2.Coordinate(2), 4)
                ept1 = ConvertDoubleToPoint3D(wcs1)
                ept2 = ConvertDoubleToPoint3D(wcs2)
            Else
                Dim given1() As Double = New Double(2) {}
                Dim given2() As Double = New Double(2) {}
                given1(0) = Math.Round(Pp1(0), 4)
                given1(1) = Math.Round(Pp1(1), 4)
                given1(2) = Math.Round(Pp1(2), 4)
                given2(0) = Math.Round(Pp2(0), 4)
                given2(1) = Math.Round(Pp2(1), 4)
                given2(2) = Math.Round(Pp2(2), 4)
                ept1 = ConvertDoubleToPoint3D(given1)
                ept2 = ConvertDoubleToPoint3D(given2)
            End If

            ' If insertion yields Nothing, no attributes are written and the group name is built
            ' near the end instead.
            GlazeBlock = InsertBlock("telvovan_def2.dwg", ept1, "TELVOVAN_DEF", 1, 0)
            If Not GlazeBlock Is Nothing Then
                dicInfos = New System.Collections.Generic.Dictionary(Of String, String)
                dicInfos.Add("MAT", "GL_CONT")
                ' The name is "GL", the counter, "_", then a 12-digit yyMMddHHmmss timestamp. The
                ' group at the end uses this same name.
                GlazeName = "GL" & CStr(cint20) & "_" & Format(Now, "yyMMddHHmmss").ToString
                dicInfos.Add("NAME", GlazeName)
                dicInfos.Add("THICK", wd.ToString)
                dicInfos.Add("PRF", CStr(cmbGlasSelection.SelectedItem))
                UpdateAttributes(GlazeBlock, dicInfos)
                DoAttUpdate(GlazeBlock.Name)
            End If
        End If

        ' Clears any leftover state of the legacy Err object.
        If Err.Number <> 0 Then Err.Clear()

        pt2dA = ConvertPoint3DToPoint2D(ept1)
        pt2dB = ConvertPoint3DToPoint2D(ept2)
        ' Vector2d.Angle is in radians from 0 up to 2π, and 57.29577951308232 is 180/π, so h runs
        ' from 0 up to 360 degrees; the radian value is kept in the angle field.
        vec = pt2dA.GetVectorTo(pt2dB)
        l = vec.Angle
        h = l * 57.29577951308232
        angle = l

        Dim movePt() As Double = New Double(2) {}
        ' Int truncates, so any direction from 90 up to but not including 91 degrees, and likewise
        ' 270 to 271, moves the start 0.00001 in X; for an exactly vertical line this makes the X
        ' difference non-zero.
        If Int(h) = 90 Then
            movePt(0) = ept1.Coordinate(0) + 0.00001
            movePt(1) = ept1.Coordinate(1)
            movePt(2) = ept1.Coordinate(2)
            ept1 = ConvertDoubleToPoint3D(movePt)
        End If
        If Int(h) = 270 Then
            movePt(0) = ept1.Coordinate(0) + 0.00001
            movePt(1) = ept1.Coordinate(1)
            movePt(2) = ept1.Coordinate(2)
            ept1 = ConvertDoubleToPoint3D(movePt)
        End If

        ' A positive AB moves both points to the left of the direction of travel, by (-AB·sin,
        ' AB·cos). At angle 0 with AB = 5 they rise 5 in Y; at 90 degrees they move 5 toward
        ' negative X. A zero or negative AB leaves them in place, and Z is set to 0 in both
        ' branches.
        If AB > 0 Then
            pt2dC = ConvertPoint3DToPoint2D(ept1)
            pt2dD = ConvertPoint3DToPoint2D(ept2)
            vec = pt2dC.GetVectorTo(pt2dD)
            d3 = vec.Angle
            d1 = AB * Math.Sin(d3)
            l1 = AB * Math.Cos(d3)
            Console.WriteLine(d1)
            Console.WriteLine(l1)
            bp1(0) = ept1.Coordinate(0) - d1
            bp1(1) = ept1.Coordinate(1) + l1
            bp1(2) = 0
            bp2(0) = ept2.Coordinate(0) - d1
            bp2(1) = ept2.Coordinate(1) + l1
            bp2(2) = 0
        Else
            bp1(0) = ept1.Coordinate(0)
            bp1(1) = ept1.Coordinate(1)
            bp1(2) = 0
            bp2(0) = ept2.Coordinate(0)
            bp2(1) = ept2.Coordinate(1)
            bp2(2) = 0
        End If

        ' The extensions adjust bp1 and bp2, so they act on the points after the AB shift. A
        ' negative GL or GR shortens that end, but only when the other value is positive.
        If GL > 0 Or GR > 0 Then
            pt2dE = ConvertPoint3DToPoint2D(ept1)
            pt2dF = ConvertPoint3DToPoint2D(ept2)
            vec = pt2dE.GetVectorTo(pt2dF)
            d3 = vec.Angle
            ' Both ends are extended along the line: the start moves back by GL and the end moves
            ' forward by GR. At angle 0 with GL = GR = 10, start X drops by 10 and end X rises by 10.
            d2 = GL * Math.Cos(d3)
            L2 = GL * Math.Sin(d3)
            Console.WriteLine(d2)
            Console.WriteLine(L2)
            bp1(0) = bp1(0) - d2
            bp1(1) = bp1(1) - L2
            bp1(2) = 0
            d2 = GR * Math.Cos(d3)
            L2 = GR * Math.Sin(d3)
            bp2(0) = bp2(0) + d2
            bp2(1) = bp2(1) + L2
            bp2(2) = 0
        Else
            bp1(0) = bp1(0)
            bp1(1) = bp1(1)
            bp1(2) = 0
            bp2(0) = bp2(0)
            bp2(1) = bp2(1)
            bp2(2) = 0
        End If

        ' p20 holds four corners as 12 values: start, end, then the end and start moved by the
        ' offset winkel1 leaves in pt1 and pt2, giving the outer pane's outline in drawing order.
        p20(0) = bp1(0)
        p20(1) = bp1(1)
        p20(2) = bp1(2)
        p20(3) = bp2(0)
        p20(4) = bp2(1)
        p20(5) = bp2(2)

        pp3(0) = p20(0)
        pp3(1) = p20(1)
        pp3(2) = 0
        pp4(0) = p20(3)
        pp4(1) = p20(4)
        pp4(2) = 0

        ' The corners are computed as x - pt1 and y + pt2, the same sign pattern as the AB shift,
        ' after winkel1 is given the outer pane thickness d01.
        winkel1(pp3, pp4, d01)
        p20(6) = pp4(0) - pt1
        p20(7) = pp4(1) + pt2
        p20(8) = 0
        winkel1(pp3, pp4, d01)
        p20(9) = pp3(0) - pt1
        p20(10) = pp3(1) + pt2
        p20(11) = 0

        A1 = DrawRectangPoint3D(p20, "GL_CONT")
        col.Add(A1)

        ' p1 and p3 keep the outer pane's far-side start and end corners; the first gap's spacer
        ' segments start from them.
        p3(0) = pp4(0) - pt1
        p3(1) = pp4(1) + pt2
        p3(2) = 0
        p1(0) = pp3(0) - pt1
        p1(1) = pp3(1) + pt2
        p1(2) = 0

        ' The second pane starts d01 + d02 from the base line. bp1 and bp2 are unchanged, so the
        ' first winkel1 call here covers that whole distance, and the second call adds the pane
        ' thickness d03 from the new points.
        If d02 > 0 Then
            pp3(0) = p20(0)
            pp3(1) = p20(1)
            pp3(2) = 0
            pp4(0) = p20(3)
            pp4(1) = p20(4)
            pp4(2) = 0
            winkel1(pp3, pp4, d01 + d02)
            p21(0) = bp1(0) - pt1
            p21(1) = bp1(1) + pt2
            p21(2) = 0
            p21(3) = bp2(0) - pt1
            p21(4) = bp2(1) + pt2
            p21(5) = 0

            pp3(0) = p21(0)
            pp3(1) = p21(1)
            pp3(2) = 0
            pp4(0) = p21(3)
            pp4(1) = p21(4)
            pp4(2) = 0
            winkel1(pp3, pp4, d03)
            p21(6) = pp4(0) - pt1
            p21(7) = pp4(1) + pt2
            p21(8) = 0
            p21(9) = pp3(0) - pt1
            p21(10) = pp3(1) + pt2
            p21(11) = 0

            A4 = DrawRectangPoint3D(p21, "GL_CONT")
            col.Add(A4)

            ' p4 and p6 keep the second pane's far-side start and end corners for the second gap's
            ' spacer segments.
            p6(0) = pp4(0) - pt1
            p6(1) = pp4(1) + pt2
            p6(2) = 0
            p4(0) = pp3(0) - pt1
            p4(1) = pp3(1) + pt2
            p4(2) = 0
        End If

        ' The third pane is placed d01 + d02 + d03 + d04 from the base line with thickness d05,
        ' and is drawn whenever d04 is non-zero, whatever d02 is.
        If d04 <> 0 Then
            pp3(0) = p20(0)
            pp3(1) = p20(1)
            pp3(2) = 0
            pp4(0) = p20(3)
            pp4(1) = p20(4)
            pp4(2) = 0
            winkel1(pp3, pp4, d01 + d02 + d03 + d04)
            p22(0) = bp1(0) - pt1
            p22(1) = bp1(1) + pt2
            p22(2) = 0
            p22(3) = bp2(0) - pt1
            p22(4) = bp2(1) + pt2
            p22(5) = 0

            pp3(0) = p22(0)
            pp3(1) = p22(1)
            pp3(2) = 0
            pp4(0) = p22(3)
            pp4(1) = p22(4)
            pp4(2) = 0
            winkel1(pp3, pp4, d05)
            p22(6) = pp4(0) - pt1
            p22(7) = pp4(1) + pt2
            p22(8) = 0
            p22(9) = pp3(0) - pt1
            p22(10) = pp3(1) + pt2
            p22(11) = 0

            A4 = DrawRectangPoint3D(p22, "GL_CONT")
            col.Add(A4)
        End If

        ' For a gap wider than 2, each end gets a segment from the pane corner across to the next
        ' pane, plus a copy offset by 12 at the start end and by -12 at the far end.
        If d02 > 2 Then
            per2a(0) = p1(0)
            per2a(1) = p1(1)
            per2a(2) = 0
            per2a(3) = p21(0)
            per2a(4) = p21(1)
            per2a(5) = 0
            Poly3IA = DrawRectangPoint3D(per2a, "GL_CONT")
            col.Add(Poly3IA)
            offsetObj = Nothing
            offsetObj = Offset(Poly3IA, 12, "$$")
            col.Add(offsetObj)

            per2i(0) = p3(0)
            per2i(1) = p3(1)
            per2i(2) = 0
            per2i(3) = p21(3)
            per2i(4) = p21(4)
            per2i(5) = 0
            Poly3Ia1 = DrawRectangPoint3D(per2i, "GL_CONT")
            col.Add(Poly3Ia1)
            offsetObj = Nothing
            offsetObj = Offset(Poly3Ia1, -12, "$$")
            col.Add(offsetObj)
        End If

        ' The second gap's spacers need p4 and p6, which are set only when d02 > 0, hence the
        ' nested check.
        If d04 > 2 Then
            If d02 > 0 Then
                per2a(0) = p4(0)
                per2a(1) = p4(1)
                per2a(2) = 0
                per2a(3) = p22(0)
                per2a(4) = p22(1)
                per2a(5) = 0
                Poly3IA = DrawRectangPoint3D(per2a, "GL_CONT")
                col.Add(Poly3IA)
                offsetObj = Nothing
                offsetObj = Offset(Poly3IA, 12, "$$")
                col.Add(offsetObj)

                per2i(0) = p6(0)
                per2i(1) = p6(1)
                per2i(2) = 0
                per2i(3) = p22(3)
                per2i(4) = p22(4)
                per2i(5) = 0
                Poly3Ia1 = DrawRectangPoint3D(per2i, "GL_CONT")
                col.Add(Poly3Ia1)
                offsetObj = Nothing
                offsetObj = Offset(Poly3Ia1, -12, "$$")
                col.Add(offsetObj)
            End If
        End If

        ' Each pane is filled by drawing its base edge on GL_HATCH and offsetting it by 1, 2 and
        ' so on up to CLng(thickness - 1), then deleting the base edge. For d01 = 4 this adds
        ' three lines at distances 1, 2 and 3. CLng rounds halves to even, so a thickness of 1.5
        ' or less adds none.
        Dim hatchPts() As Double = New Double(5) {}
        hatchPts(0) = p20(0)
        hatchPts(1) = p20(1)
        hatchPts(2) = 0
        hatchPts(3) = p20(3)
        hatchPts(4) = p20(4)
        hatchPts(5) = 0
        Offset1R = DrawRectangPoint3D(hatchPts, "GL_HATCH")
        col.Add(Offset1R)
        For n = 1 To CLng(d01 - 1)
            offsetObj = Offset(Offset1R, n * -1, "$$")
            col.Add(offsetObj)
        Next
        Delete(Offset1R)

        ' The second pane's lines grow from its base edge in p21 and count up to d03.
        If d02 > 0 Then
        hatchPts(0) = p21(0)
        hatchPts(1) = p21(1)
        hatchPts(2) = 0
        hatchPts(3) = p21(3)
        hatchPts(4) = p21(4)
        hatchPts(5) = 0
        Poly1Ia1 = DrawRectangPoint3D(hatchPts, "GL_HATCH")
        col.Add(Poly1Ia1)
        offsetObj = Nothing
        For n = 1 To CLng(d03 - 1)
            offsetObj = Offset(Poly1Ia1, n * -1, "$$")
            col.Add(offsetObj)
        Next
        Delete(Poly1Ia1)
        End If

        ' The third pane's lines grow from its base edge in p22 and count up to d05.
        If d04 <> 0 Then
            hatchPts(0) = p22(0)
            hatchPts(1) = p22(1)
            hatchPts(2) = 0
            hatchPts(3) = p22(3)
            hatchPts(4) = p22(4)
            hatchPts(5) = 0
            Poly1Ia1 = DrawRectangPoint3D(hatchPts, "GL_HATCH")
            col.Add(Poly1Ia1)
            offsetObj = Nothing
            For n = 1 To CLng(d05 - 1)
                offsetObj = Offset(Poly1Ia1, n * -1, "$$")
                col.Add(offsetObj)
            Next
            Delete(Poly1Ia1)
        End If

        ' The block reference and a point at the end location join the group, so it carries
        ' markers at both ends of the glazing.
        If Not GlazeBlock Is Nothing Then col.Add(GlazeBlock)
        BlockPoint = AddPoint(ept2, "TELVOVAN_DEF")
        col.Add(BlockPoint)
        ' Uses the same name format as at block insertion; this applies when no block was
        ' inserted, including the m_bln_Zuruck path.
        If GlazeName = "" Then GlazeName = "GL" & CStr(cint20) & "_" & Format(Now, "yyMMddHHmmss").ToString
        CreateGroup(GlazeName, col)

        Return col

    End Function

    ''' <summary>
    ''' Builds the thickness string in the same semicolon format GlasEinf parses, then collects
    ''' boundaries from DrawBoundaryCom until it returns Nothing. A numeric, non-zero txtLinksA
    ''' offsets each boundary by that amount and deletes the original. DrawGlazeView runs for the
    ''' collected boundaries on layer GL_HIDD only after the loop ends, so a GrxCAD exception inside
    ''' the loop shows the message and none of them are drawn.
    ''' </summary>
    Private Sub GlasAnsichtEinf()
        Dim p() As Double = New Double(2) {}
        Dim co_Bounds As New DBObjectCollection

        Dim d As Double = Nothing

        Dim s3 As String = ""
        Dim STR(1) As Entity

        Dim s As Object = Nothing

        Dim Bounds As Object = Nothing

        Dim er As SelectionSet

        Dim sst As String
        Dim sre As String
        Dim sS1 As String
        Dim sS2 As String

        Dim per As String

        Dim cint20 As Integer = Nothing
        Try
            sS1 = nmrAussen.Value.ToString
            sS2 = nmrLZR1.Value.ToString
            sst = nmrInnen1.Value.ToString

            sre = nmrLZR2.Value.ToString
            per = nmrInnen2.Value.ToString
            ' Control values 4, 16, 4, 0 and 0 produce "4;16;4;0;0".
            s3 = sS1 & ";" & sS2 & ";" & sst & ";" & sre & ";" & per
            ReDim p(2)
            p(0) = 0
            p(1) = 0
            p(2) = 0

            AcInit()

            AcadActivate()

            Do
                Dim Offset7I As Polyline
                cint20 = cint20 + 1
                ' Bound1 is class-level state and is overwritten on each pass; a Nothing result is
                ' the only way the loop ends.
                Bound1 = DrawBoundaryCom()
                If Bound1 Is Nothing Then Exit Do

                If IsNumeric(txtLinksA.Text) Then

                    d = Convert.ToDouble(txtLinksA.Text)

                    If d <> 0 Then
                        Offset7I = Offset(Bound1, d, "$$")
                        Delete(Bound1)
                    Else
                        Offset7I = Bound1
                    End If
                Else
                    d = 0

                    Offset7I = Bound1
                End If

                co_Bounds.Add(Offset7I)

                er = Nothing
            Loop

            For Each poly2A As Polyline In co_Bounds

                DrawGlazeView(cmbGlasSelection.Text, s3, poly2A, "GL_HIDD")

            Next

        Catch ex As GrxCAD.Runtime.Exception
            MsgBox(txAcadSlow, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txGlazeProg)
        End Try

    End Sub


End Class
