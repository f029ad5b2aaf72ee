' Draws a glazing unit's cross-section between two points in ZwCAD, and separately draws glazing
' views inside boundaries the user picks. GlasEinf takes the build-up as five distances, either
' from a semicolon string or from the numeric controls, inserts and tags a marker block, and draws
' the outer pane, up to two inner panes, spacer ends and hatch lines parallel to the axis. It then
' groups everything under a generated name. GlasAnsichtEinf writes the same five values into such
' a string, collects one boundary polyline per pick through the Boundary command, and passes each
' boundary to DrawGlazeView. GlasEinf works through the form fields ept1, ept2 and angle, and
' reads pt1 and pt2 after each winkel1 call.
Imports ZwSoft.ZwCAD
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.BoundaryRepresentation
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime


Partial Public Class clsGlazing
    Inherits System.Windows.Forms.UserControl

    'Diese Variablen werden in der Funktion "Glas Einfügen" verwendet

    Public Function GlasEinf(Optional ByVal Pp1() As Double = Nothing, Optional ByVal Pp2() As Double = Nothing, Optional ByVal GlDim As String = "", Optional ByVal GL As Double = 0, Optional ByVal AB As Double = 0) As DBObjectCollection

        ' GlasEinf either asks for two points or takes Pp1 and Pp2 as x,y,z arrays of at least
        ' three elements, and returns every entity it drew, or Nothing when a pick is cancelled or
        ' fails.
        Dim ct As Point3d
        Dim picked As Boolean

        Dim AbstandA As Double = 0 'Abstand Aussen
        Dim BreiteB1 As Double = 0 'Breite LZR1
        Dim AbstandC1 As Double = 0 'Abstand Innen1
        Dim BreiteB2 As Double = 0 'Breite LZR2
        Dim AbstandC2 As Double = 0 'Abstand Innen2
        ' AL is the extension at the right end, GL the one at the left end.
        Dim AL As Double = GL

        Dim CTInfo As String

        ' Without both points, the text boxes override the GL and AB arguments and supply a
        ' separate AL. With passed points, both ends are extended by the same GL.
        If Pp1 Is Nothing Or Pp2 Is Nothing Then
            GL = ParseLocalDouble(txtLinksA.Text)
            AL = ParseLocalDouble(txtRechtsB.Text)
            AB = ParseLocalDouble(txtHöheC.Text)
        End If

        ' An empty GlDim reads the five distances from the numeric controls. Otherwise GlDim must
        ' hold five fields separated by semicolons.
        If GlDim = "" Then

            AbstandA = CDbl(nmrAussen.Value)
            BreiteB1 = CDbl(nmrLZR1.Value)
            AbstandC1 = CDbl(nmrInnen1.Value)
            BreiteB2 = CDbl(nmrLZR2.Value)
            AbstandC2 = CDbl(nmrInnen2.Value)

        Else
            'Abstand Aussen
            Dim CG As String
            CG = ""
            ' Mid is 1-based and IndexOf is 0-based, so the length IndexOf(";") takes exactly the
            ' characters before the first semicolon, and IndexOf + 2 starts just after it. For
            ' "4;16;4;0;0", IndexOf is 1, the field is "4" and the rest is "16;4;0;0". A missing
            ' semicolon makes IndexOf return -1, and Mid raises an ArgumentException.
            CG = Mid(GlDim, 1, GlDim.IndexOf(";"))
            ' A non-numeric field leaves its distance at 0, which later skips the matching pane or
            ' hatch.
            If IsNumeric(CG) Then
                AbstandA = Convert.ToDouble(CG)
            End If
            CTInfo = Mid(GlDim, GlDim.IndexOf(";") + 2)
            'Breite LZR 1
            CG = Mid(CTInfo, 1, CTInfo.IndexOf(";"))
            If IsNumeric(CG) Then
                BreiteB1 = Convert.ToDouble(CG)
            End If
            CTInfo = Mid(CTInfo, CTInfo.IndexOf(";") + 2)
            'Abstand Innen 1
            CG = Mid(CTInfo, 1, CTInfo.IndexOf(";"))
            If IsNumeric(CG) Then
                AbstandC1 = Convert.ToDouble(CG)
            End If

            CTInfo = Mid(CTInfo, CTInfo.IndexOf(";") + 2)
            'Breite LZR 2
            CG = Mid(CTInfo, 1, CTInfo.IndexOf(";"))
            If IsNumeric(CG) Then
                BreiteB2 = Convert.ToDouble(CG)
            End If

            CTInfo = Mid(CTInfo, CTInfo.IndexOf(";") + 2)
            'Abstand Innen 2 (letzter Wert)
            CG = CTInfo
            If IsNumeric(CG) Then
                AbstandC2 = Convert.ToDouble(CG)
            End If
        End If

        Dim abB As Double     'zur Bestimmung der Breite
        ' The total thickness goes into the THICK attribute. For "4;16;4;0;0" it is 24.
        abB = AbstandA + BreiteB1 + AbstandC1 + BreiteB2 + AbstandC2

        Dim ptCA(2) As Double
        Dim ptDA(2) As Double
        Dim ptC(11) As Double   'Glasfeld
        Dim ptD(11) As Double
        Dim ptF(11) As Double
        Dim HP(5) As Double
        Dim HP2(5) As Double

        Dim plinieCA As Polyline
        Dim penP As Polyline
        Dim HP1 As Polyline
        Dim HP3 As Polyline
        Dim Polyline2 As Polyline
        Dim Polyline3 As Polyline
        Dim Offset2 As Object

        Dim pt11(2) As Double
        Dim pt22(2) As Double
        Dim ptG(2) As Double
        Dim ptH(2) As Double
        Dim ptG1(2) As Double
        Dim ptH1(2) As Double

        Dim objCol As DBObjectCollection
        objCol = New DBObjectCollection

        Dim newGLasblk As BlockReference = Nothing
        Dim iUserVar As Integer

        ' USERi1 counts inserted panes. At 7 the name becomes "GL7_" plus a yyMMddHHmmss
        ' timestamp, and USERi1 is set to 8. The name serves both as the NAME attribute and as the
        ' group name.
        iUserVar = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("USERi1")
        basCADComDotNET.SetVariable("USERi1", (iUserVar + 1))
        Dim strGlName As String = "GL" & iUserVar & "_" & Format(Now, "yyMMddHHmmss").ToString

        ' The layers are checked before any geometry is drawn on them.
        basLayertools.CheckLayer("GL_CONT", Nothing, False)
        basLayertools.CheckLayer("GL_EDGE", Nothing, False)
        basLayertools.CheckLayer("GL_HATCH", Nothing, False)

        ' When the flag is set, it is cleared and picking and block insertion are skipped. ept1
        ' and ept2 keep their current values, and no block joins the group.
        If m_bln_Zuruck = True Then
            m_bln_Zuruck = False
        Else

            If Pp1 Is Nothing Or Pp2 Is Nothing Then

                Try
                    ' A cancelled pick (Escape or Enter) aborts; a pick at the origin is a pick.
                    ept1 = basCADComDotNET.GetPointUser(txFirstPoint, ct, picked)
                    If Not picked Then
                        Return Nothing
                    End If

                    ept2 = basCADComDotNET.GetPointUser(txSecondPoint, ept1, picked)
                    If Not picked Then
                        Return Nothing
                    End If

                Catch ezx As ZwSoft.ZwCAD.Runtime.Exception
                    MsgBox(txAcadSlow, vbCritical Or vbSystemModal, txGlazeProg)
                    Return Nothing
                End Try

                ' Picks are converted to WCS and then rounded to four decimals, so 1234.567891
                ' becomes 1234.5679.
                ept1 = basCADComDotNET.TranslatePoint3DToWCS(ept1)
                ept2 = basCADComDotNET.TranslatePoint3DToWCS(ept2)


                Dim ptTest1(2) As Double
                Dim ptTest2(2) As Double


                ptTest1(0) = Math.Round(ept1.Coordinate(0), 4)
                ptTest1(1) = Math.Round(ept1.Coordinate(1), 4)
                ptTest1(2) = Math.Round(ept1.Coordinate(2), 4)

                ptTest2(0) = Math.Round(ept2.Coordinate(0), 4)
                ptTest2(1) = Math.Round(ept2.Coordinate(1), 4)
                ptTest2(2) = Math.Round(ept2.Coordinate(2), 4)

                ept1 = basCADComDotNET.ConvertDoubleToPoint3D(ptTest1)
                ept2 = basCADComDotNET.ConvertDoubleToPoint3D(ptTest2)

            Else

                Dim PpTest1(2) As Double
                Dim PpTest2(2) As Double

                ' Passed points get the same four-decimal rounding as picked ones.
                PpTest1(0) = Math.Round(Pp1(0), 4)
                PpTest1(1) = Math.Round(Pp1(1), 4)
                PpTest1(2) = Math.Round(Pp1(2), 4)

                PpTest2(0) = Math.Round(Pp2(0), 4)
                PpTest2(1) = Math.Round(Pp2(1), 4)
                PpTest2(2) = Math.Round(Pp2(2), 4)

                ept1 = basCADComDotNET.ConvertDoubleToPoint3D(PpTest1)
                ept2 = basCADComDotNET.ConvertDoubleToPoint3D(PpTest2)

            End If

            ' The marker block sits at the first point with scale 1 and rotation 0.
            newGLasblk = basCADComDotNET.InsertBlock("telvovan_def2.dwg", ept1, "TELVOVAN_DEF", 1, 0)

            If Not newGLasblk Is Nothing Then

                Dim blkatt As New Dictionary(Of String, String)

                blkatt.Add("MAT", "GL_CONT")
                blkatt.Add("NAME", strGlName)
                blkatt.Add("THICK", abB.ToString)


                blkatt.Add("PRF", CStr(cmbGlasSelection.SelectedItem))

                ' The attributes are set by tag, and the block's attributes are then refreshed by
                ' block name.
                basCADComDotNET.UpdateAttributes(newGLasblk, blkatt)


                basCADComDotNET.DoAttUpdate(newGLasblk.Name)

            End If
        End If

        If Not Err.Number = 0 Then Err.Clear()


        ' The axis direction comes from the XY projection of ept1 to ept2. From (0,0) to (0,10),
        ' Angle is π/2 and angleD is 90.
        Dim Pt3d1 As Point2d = basCADComDotNET.ConvertPoint3DToPoint2D(ept1)
        Dim Pt3d2 As Point2d = basCADComDotNET.ConvertPoint3DToPoint2D(ept2)

        Dim xy As Vector2d = Pt3d1.GetVectorTo(Pt3d2)   'remove the "-" sign to reverse the direction
        Dim angle1 As Double = xy.Angle

        Dim strZRXVernum As String
        strZRXVernum = basCADComDotNET.GetVariable("ZRXVERNUM")
        ' ZRXVERNUM is compared as text. When it sorts before "2015.00", π is subtracted, which
        ' reverses the direction used here and in the two later angle computations.
        If strZRXVernum < "2015.00" Then
            angle1 = angle1 - Math.PI
        End If

        Dim angleD As Double = angle1 * (180 / Math.PI)    'convert to degrees
        ' The angle is kept in the form field, so the rest of the form can read it.
        angle = angle1

        Dim vToJig1(2) As Double

        ' Int truncates, so any angle from 90 up to below 91 degrees, and likewise 270 to below
        ' 271, nudges ept1 by 0.00001 in x. The later angle computations therefore run on that
        ' nudged line.
        If Int(angleD) = 90 Then
            vToJig1(0) = ept1.Coordinate(0) + 0.00001
            vToJig1(1) = ept1.Coordinate(1)
            vToJig1(2) = ept1.Coordinate(2)
            ept1 = basCADComDotNET.ConvertDoubleToPoint3D(vToJig1)
        End If

        If Int(angleD) = 270 Then
            vToJig1(0) = ept1.Coordinate(0) + 0.00001
            vToJig1(1) = ept1.Coordinate(1)
            vToJig1(2) = ept1.Coordinate(2)
            ept1 = basCADComDotNET.ConvertDoubleToPoint3D(vToJig1)
        End If


        'Abweichung in y-Richtung
        If AB > 0 Then
            Dim dblaa As Double
            Dim dblcc As Double
            Dim dblrr As Double

            Dim Pt3d03 As Point2d = basCADComDotNET.ConvertPoint3DToPoint2D(ept1)
            Dim Pt3d04 As Point2d = basCADComDotNET.ConvertPoint3DToPoint2D(ept2)

            xy = Pt3d03.GetVectorTo(Pt3d04)   'remove the "-" sign to reverse the direction
            dblaa = xy.Angle

            If strZRXVernum < "2015.00" Then
                dblaa = dblaa - Math.PI
            End If

            dblcc = AB * Math.Sin(dblaa)
            dblrr = AB * Math.Cos(dblaa)
            Console.WriteLine(dblcc)
            Console.WriteLine(dblrr)

            ptCA(0) = ept1.Coordinate(0) - dblcc
            ptCA(1) = ept1.Coordinate(1) + dblrr
            ptCA(2) = 0

            ptDA(0) = ept2.Coordinate(0) - dblcc
            ptDA(1) = ept2.Coordinate(1) + dblrr
            ptDA(2) = 0


        Else
            ' Without an offset the axis is copied unchanged, but z is forced to 0 in both cases.
            ptCA(0) = ept1.Coordinate(0)
            ptCA(1) = ept1.Coordinate(1)
            ptCA(2) = 0

            ptDA(0) = ept2.Coordinate(0)
            ptDA(1) = ept2.Coordinate(1)
            ptDA(2) = 0
        End If

        ' The branch runs when either extension is positive, and then applies both, including a
        ' negative or zero one.
        If GL > 0 Or AL > 0 Then

            Dim dblaa As Double
            Dim dblcc As Double
            Dim dbldd As Double

            Dim Pt3d05 As Point2d = basCADComDotNET.ConvertPoint3DToPoint2D(ept1)
            Dim Pt3d06 As Point2d = basCADComDotNET.ConvertPoint3DToPoint2D(ept2)

            xy = Pt3d05.GetVectorTo(Pt3d06)   'remove the "-" sign to reverse the direction
            dblaa = xy.Angle

            If strZRXVernum < "2015.00" Then
                dblaa = dblaa - Math.PI
            End If

            ' GL lengthens the axis at the start and AL at the end, moving ptCA back and ptDA
            ' forward. For an axis along +x, GL = 5 and AL = 8, ptCA.x drops by 5 and ptDA.x rises by 8.
            dblcc = GL * Math.Cos(dblaa)
            dbldd = GL * Math.Sin(dblaa)
            Console.WriteLine(dblcc)
            Console.WriteLine(dbldd)

            ptCA(0) = ptCA(0) - dblcc
            ptCA(1) = ptCA(1) - dbldd
            ptCA(2) = 0
            ptDA(0) = ptDA(0) + AL * Math.Cos(dblaa)
            ptDA(1) = ptDA(1) + AL * Math.Sin(dblaa)
            ptDA(2) = 0
        Else

            ptCA(0) = ptCA(0)
            ptCA(1) = ptCA(1)
            ptCA(2) = 0

            ptDA(0) = ptDA(0)
            ptDA(1) = ptDA(1)
            ptDA(2) = 0

        End If

        'Glasfelder    ptCA ist die linke Achse der Glasscheibe   ptDA die Rechte
        ptC(0) = ptCA(0)
        ptC(1) = ptCA(1)
        ptC(2) = ptCA(2)

        ptC(3) = ptDA(0)
        ptC(4) = ptDA(1)
        ptC(5) = ptDA(2)

        pt11(0) = ptC(0)
        pt11(1) = ptC(1)
        pt11(2) = 0

        pt22(0) = ptC(3)
        pt22(1) = ptC(4)
        pt22(2) = 0

        ' After winkel1 runs with the pane thickness, the corners are built by subtracting pt1
        ' from x and adding pt2 to y at each axis end.
        winkel1(pt11, pt22, AbstandA)

        ptC(6) = pt22(0) - pt1
        ptC(7) = pt22(1) + pt2
        ptC(8) = 0
        winkel1(pt11, pt22, AbstandA)
        ptC(9) = pt11(0) - pt1
        ptC(10) = pt11(1) + pt2
        ptC(11) = 0

        plinieCA = DrawRectangPoint3D(ptC, "GL_CONT")
        objCol.Add(plinieCA)

        ' ptH and ptG keep the outer pane's inner edge at start and end, where the first spacer
        ' profile begins.
        ptG(0) = pt22(0) - pt1
        ptG(1) = pt22(1) + pt2
        ptG(2) = 0
        ptH(0) = pt11(0) - pt1
        ptH(1) = pt11(1) + pt2
        ptH(2) = 0


        'Erste Innenscheibe
        If BreiteB1 > 0 Then

            pt11(0) = ptC(0)
            pt11(1) = ptC(1)
            pt11(2) = 0

            pt22(0) = ptC(3)
            pt22(1) = ptC(4)
            pt22(2) = 0

            winkel1(pt11, pt22, AbstandA + BreiteB1)

            ' ptCA and ptDA equal the first two ptC corners, so shifting them with the new pt1 and
            ' pt2 gives the pane's near edge.
            ptD(0) = ptCA(0) - pt1
            ptD(1) = ptCA(1) + pt2
            ptD(2) = 0
            ptD(3) = ptDA(0) - pt1
            ptD(4) = ptDA(1) + pt2
            ptD(5) = 0

            pt11(0) = ptD(0)
            pt11(1) = ptD(1)
            pt11(2) = 0

            pt22(0) = ptD(3)
            pt22(1) = ptD(4)
            pt22(2) = 0

            winkel1(pt11, pt22, AbstandC1)

            ptD(6) = pt22(0) - pt1
            ptD(7) = pt22(1) + pt2
            ptD(8) = 0

            ptD(9) = pt11(0) - pt1
            ptD(10) = pt11(1) + pt2
            ptD(11) = 0

            penP = DrawRectangPoint3D(ptD, "GL_CONT")
            objCol.Add(penP)

            ' ptH1 and ptG1 keep the first inner pane's far edge for the second spacer.
            ptG1(0) = pt22(0) - pt1
            ptG1(1) = pt22(1) + pt2
            ptG1(2) = 0
            ptH1(0) = pt11(0) - pt1
            ptH1(1) = pt11(1) + pt2
            ptH1(2) = 0

        End If

        'Zweite Innenscheibe
        If Not BreiteB2 = 0 Then

            pt11(0) = ptC(0)
            pt11(1) = ptC(1)
            pt11(2) = 0

            pt22(0) = ptC(3)
            pt22(1) = ptC(4)
            pt22(2) = 0

            winkel1(pt11, pt22, AbstandA + BreiteB1 + AbstandC1 + BreiteB2)

            ptF(0) = ptCA(0) - pt1
            ptF(1) = ptCA(1) + pt2
            ptF(2) = 0

            ptF(3) = ptDA(0) - pt1
            ptF(4) = ptDA(1) + pt2
            ptF(5) = 0

            pt11(0) = ptF(0)
            pt11(1) = ptF(1)
            pt11(2) = 0

            pt22(0) = ptF(3)
            pt22(1) = ptF(4)
            pt22(2) = 0

            winkel1(pt11, pt22, AbstandC2)

            ptF(6) = pt22(0) - pt1
            ptF(7) = pt22(1) + pt2
            ptF(8) = 0

            ptF(9) = pt11(0) - pt1
            ptF(10) = pt11(1) + pt2
            ptF(11) = 0

            penP = DrawRectangPoint3D(ptF, "GL_CONT")
            objCol.Add(penP)

        End If


        ' A gap wider than 2 gets a spacer segment at each end. It bridges the outer pane's inner
        ' edge to the first inner pane, and a copy is offset by 12, with opposite signs at the two
        ' ends. Here BreiteB1 > 2 guarantees that ptD was filled above.
        If BreiteB1 > 2 Then

            HP(0) = ptH(0)
            HP(1) = ptH(1)
            HP(2) = 0
            HP(3) = ptD(0)
            HP(4) = ptD(1)
            HP(5) = 0
            HP1 = DrawRectangPoint3D(HP, "GL_CONT")
            objCol.Add(HP1)
            Offset2 = Nothing
            Offset2 = basCADComDotNET.Offset(HP1, 12, "$$")
            objCol.Add(Offset2)

            HP2(0) = ptG(0)
            HP2(1) = ptG(1)
            HP2(2) = 0
            HP2(3) = ptD(3)
            HP2(4) = ptD(4)
            HP2(5) = 0
            HP3 = DrawRectangPoint3D(HP2, "GL_CONT")
            objCol.Add(HP3)
            Offset2 = Nothing
            Offset2 = basCADComDotNET.Offset(HP3, -12, "$$")
            objCol.Add(Offset2)
        End If
        If BreiteB2 > 2 Then

            ' ptH1 and ptG1 are set only when the first inner pane exists, so the second spacer
            ' needs that pane as well.
            If BreiteB1 > 0 Then

                HP(0) = ptH1(0)
                HP(1) = ptH1(1)
                HP(2) = 0
                HP(3) = ptF(0)
                HP(4) = ptF(1)
                HP(5) = 0
                HP1 = DrawRectangPoint3D(HP, "GL_CONT")
                objCol.Add(HP1)
                Offset2 = Nothing
                Offset2 = basCADComDotNET.Offset(HP1, 12, "$$")
                objCol.Add(Offset2)

                HP2(0) = ptG1(0)
                HP2(1) = ptG1(1)
                HP2(2) = 0
                HP2(3) = ptF(3)
                HP2(4) = ptF(4)
                HP2(5) = 0
                HP3 = DrawRectangPoint3D(HP2, "GL_CONT")
                objCol.Add(HP3)
                Offset2 = Nothing
                Offset2 = basCADComDotNET.Offset(HP3, -12, "$$")
                objCol.Add(Offset2)
            End If
        End If

        ' The hatch starts as a line along the axis on GL_HATCH. It is then copied at offsets 1 up
        ' to AbstandA - 1: for AbstandA = 4 that gives three lines at -1, -2 and -3. With AbstandA
        ' of 1 or less the loop does not run.
        Dim HHHP(5) As Double
        HHHP(0) = ptC(0)
        HHHP(1) = ptC(1)
        HHHP(2) = 0
        HHHP(3) = ptC(3)
        HHHP(4) = ptC(4)
        HHHP(5) = 0
        Polyline2 = DrawRectangPoint3D(HHHP, "GL_HATCH")
        objCol.Add(Polyline2)
        'Schraffur Abstand Aussen
        Dim HatchOffset As Long

        For HatchOffset = 1 To (AbstandA - 1)
            Offset2 = basCADComDotNET.Offset(Polyline2, HatchOffset * -1, "$$")
            objCol.Add(Offset2)

        Next
        ' The base line is removed from the collection before it is deleted, so the erased entity
        ' does not enter the group.
        objCol.Remove(Polyline2)
        basCADComDotNET.Delete(Polyline2)

        ' The first inner pane is hatched the same way from its near edge across AbstandC1.
        If BreiteB1 > 0 Then
        HHHP(0) = ptD(0)
        HHHP(1) = ptD(1)
        HHHP(2) = 0
        HHHP(3) = ptD(3)
        HHHP(4) = ptD(4)
        HHHP(5) = 0
        Polyline3 = DrawRectangPoint3D(HHHP, "GL_HATCH")
        objCol.Add(Polyline3)
        Offset2 = Nothing
        'Schraffur Abstand Innen 1

        For HatchOffset = 1 To (AbstandC1 - 1)
            Offset2 = basCADComDotNET.Offset(Polyline3, HatchOffset * -1, "$$")
            objCol.Add(Offset2)

        Next
        objCol.Remove(Polyline3)
        basCADComDotNET.Delete(Polyline3)
        End If

        ' The second inner pane is hatched from its near edge across AbstandC2, and its base line
        ' is discarded.
        If Not BreiteB2 = 0 Then

            HHHP(0) = ptF(0)
            HHHP(1) = ptF(1)
            HHHP(2) = 0
            HHHP(3) = ptF(3)
            HHHP(4) = ptF(4)
            HHHP(5) = 0

            Polyline3 = DrawRectangPoint3D(HHHP, "GL_HATCH")
            objCol.Add(Polyline3)
            Offset2 = Nothing
            'Schraffur Abstand Innen 2

            For HatchOffset = 1 To (AbstandC2 - 1)
                Offset2 = basCADComDotNET.Offset(Polyline3, HatchOffset * -1, "$$")
                objCol.Add(Offset2)

            Next
            objCol.Remove(Polyline3)
            basCADComDotNET.Delete(Polyline3)
        End If

        ' The block is added last, only when it was inserted in this call.
        If Not newGLasblk Is Nothing Then objCol.Add(newGLasblk)

        ' A point on TELVOVAN_DEF marks the second pick and is grouped with the pane.
        Dim PointEnd As DBPoint = basCADComDotNET.AddPoint(ept2, "TELVOVAN_DEF")

        objCol.Add(PointEnd)

        ' All collected entities become one named group, and the same collection is returned to
        ' the caller.
        basCADComDotNET.CreateGroup(strGlName, objCol)

        Return (objCol)

    End Function

    ''' <summary>
    ''' GlasAnsichtEinf collects boundaries until the user ends the picks, then draws a glazing view
    ''' on GL_HIDD inside each boundary.
    ''' </summary>
    Private Sub GlasAnsichtEinf()

        Dim objCol As DBObjectCollection
        Dim intI As Integer
        Dim strStringCt As String

        intI = 0
        objCol = New DBObjectCollection
        strStringCt = ""

        Dim plineTmp As Polyline

        Dim Lgth As Double
        Dim SegNumA As String
        Dim SegNumB As String
        Dim SegNumC As String
        Dim SegNumD As String
        Dim SegNumE As String

        Try

            SegNumA = nmrAussen.Value.ToString
            SegNumB = nmrLZR1.Value.ToString
            SegNumC = nmrInnen1.Value.ToString
            SegNumD = nmrLZR2.Value.ToString
            SegNumE = nmrInnen2.Value.ToString

            ' This builds the same five-field semicolon string that GlasEinf parses, for example
            ' "4;16;4;0;0".
            strStringCt = SegNumA & ";" & SegNumB & ";" & SegNumC & ";" & SegNumD & ";" & SegNumE

            Dim dblPtX(2) As Double

            dblPtX(0) = 0.0
            dblPtX(1) = 0.0
            dblPtX(2) = 0.0

            AcInit()
            AcFocus()
            ' Each pass asks for one point inside an area.
            Do

                intI += 1

                Dim ptInput As Point3d
                Dim picked As Boolean
                ptInput = basCADComDotNET.GetPointUser(txBoundSelect, Nothing, picked)
                ' An empty pick ends the loop; a pick at the origin does not.
                If Not picked Then Exit Do

                Dim curLayer As String
                curLayer = CStr(ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CLAYER"))

                ' Leaving 018_POINT as the current layer keeps a new boundary off the marker
                ' layer, which the check after the command relies on.
                If curLayer = "018_POINT" Then
                    basLayertools.SetCurrentLayer("0")
                End If

                'Layer überprüfen!
                If basLayertools.CheckLayer("018_POINT", Nothing, False) = False Then Exit Sub
                'Zunächst Punkt setzen
                Dim ptIn01 As Point3d = basCADComDotNET.ConvertDoubleToPoint3D(dblPtX)

                ' A marker point at the origin becomes the last object. If it is still last after
                ' the command, no boundary was created.
                Dim ptout01 As DBPoint = basCADComDotNET.AddPoint(ptIn01, "018_POINT")

                AcInit()
                If Not Common.Acad Is Nothing Then

                    With Common.Acad.ActiveDocument
                        ' Commas are replaced with dots, so the coordinates read correctly in a
                        ' locale with a decimal comma: 12,5 becomes 12.5. The two carriage returns
                        ' finish the pick and the command.
                        .SendCommand("_-Boundary " & Replace((ptInput.Coordinate(0)).ToString, ",", ".") & "," & Replace((ptInput.Coordinate(1)).ToString, ",", ".") & vbCr & vbCr)

                    End With

                Else
                    Exit Sub
                End If

                Dim letzterObj As Entity
                letzterObj = basCADComDotNET.GetLastObject

                ' When the marker is still last, it is deleted and the pick is ignored.
                If letzterObj.Layer = "018_POINT" Then
                    basCADComDotNET.Delete(ptout01)
                Else

                    Bound1 = Nothing
                    ' Only an entity whose type name is Polyline is accepted as the boundary.
                    ' Anything else skips to the next pick.
                    If letzterObj.ToString = "ZwSoft.ZwCAD.DatabaseServices.Polyline" Then
                        Bound1 = letzterObj
                    End If

                    basCADComDotNET.Delete(ptout01)

                    If Bound1 Is Nothing Then GoTo Diskard01

                    ' A numeric, non-zero value in txtLinksA replaces the boundary with an offset
                    ' copy at that distance and deletes the original. Otherwise the boundary is
                    ' used as it is.
                    If IsNumeric((txtLinksA.Text)) Then
                        Lgth = Convert.ToDouble(txtLinksA.Text)

                        If Lgth <> 0 Then
                            plineTmp = basCADComDotNET.Offset(Bound1, Lgth, "$$")
                            basCADComDotNET.Delete(Bound1)

                        Else
                            plineTmp = Bound1
                        End If
                    Else
                        Lgth = 0
                        plineTmp = Bound1
                    End If

                    objCol.Add(plineTmp)
                End If
' This label only ends the current pass, so the loop asks for the next point.
Diskard01:
            Loop

        Catch ezx As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox(txAcadSlow, vbCritical Or vbSystemModal, txGlazeProg)
        End Try

        Try

            ' Each boundary is drawn in its own Try block. A ZwCAD error on one boundary shows a
            ' message and the loop moves on to the rest.
            For Each acEnt As Polyline In objCol


                Try
                    DrawGlazeView(cmbGlasSelection.Text, strStringCt, acEnt, "GL_HIDD")
                Catch ezx As ZwSoft.ZwCAD.Runtime.Exception
                    MsgBox(txAcadSlow, vbCritical Or vbSystemModal, txGlazeProg)
                End Try
            Next

        Catch ezx As ZwSoft.ZwCAD.Runtime.Exception

        End Try
    End Sub

End Class
