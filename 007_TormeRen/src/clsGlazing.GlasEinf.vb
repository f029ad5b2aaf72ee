' Draws a glazing cross-section as CAD entities and gathers them into one named group, and also
' places glazing views inside boundaries the user picks. GlasEinf takes two base points, either
' picked by the user or passed in, and up to five layer thicknesses, taken from the numeric
' controls or from a semicolon string. It inserts an attributed marker block at the first point,
' then builds each pane as an outline rectangle filled with parallel hatch lines one unit apart,
' and draws boundary lines across gaps wider than 2. GlasAnsichtEinf collects the boundaries the
' user clicks into and passes each one to DrawGlazeView, with the thicknesses packed in the same
' semicolon layout that GlasEinf parses. GlasEinf relies on shared fields such as ept1, ept2,
' angle and m_bln_Zuruck, and it reads pt1 and pt2 after each winkel1 call to get the
' perpendicular shift for the current layer.
Partial Public Class clsGlazing
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns Nothing if the user cancels a point pick. Otherwise it returns the collection of
    ''' drawn objects, which has also been made into a group.
    ''' </summary>
    Public Function GlasEinf(Optional Pp1() As Double = Nothing, Optional Pp2() As Double = Nothing, Optional GlDim As String = "", Optional GL As Double = 0, Optional AB As Double = 0) As Teigha.DatabaseServices.DBObjectCollection

        Dim Rect1 As Teigha.DatabaseServices.Polyline
        Dim RotRectHatch1 As Teigha.DatabaseServices.Polyline
        Dim GLBlockID As Teigha.DatabaseServices.ObjectId

        Dim DrLinksPl() As Double
        Dim BdryVert As Teigha.DatabaseServices.Polyline
        Dim DrRechtsPl() As Double
        Dim BdryVertH As Teigha.DatabaseServices.Polyline

        Dim RectOffset As Object

        Dim GLTemp As Integer
        Dim GLZeit As String = Format(Now, "yyMMddHHmmss")
        Dim picked As Boolean

        Dim BMeter As Long = 0

        Dim Rect2 As Teigha.DatabaseServices.Polyline
        Dim RotRectHatch2 As Teigha.DatabaseServices.Polyline

        Dim PktUn() As Double
        Dim MPk1() As Double
        Dim PktNam() As Double
        Dim MPk2() As Double

        Dim GLEinfDBObj As Teigha.DatabaseServices.DBObjectCollection

        Dim DimP1BdDE() As Double
        Dim DimP2BdDE() As Double

        Dim GLMidP1 As Teigha.Geometry.Point2d
        Dim GLMidP2 As Teigha.Geometry.Point2d

        Dim MPkt As Teigha.DatabaseServices.DBPoint

        Dim ConvDrnPkt() As Double
        Dim objEckpunkte() As Double

        Dim DrHM1 As Double = 0
        Dim DrHM2 As Double = 0
        Dim GL1_M As Double = 0
        Dim GL_Lf As Double = 0
        Dim GL2_M As Double = 0
        ' GR starts out equal to GL, so a caller that passes both points always gets the same
        ' extension at both ends. Only the text-box path can set a different right-hand value.
        Dim GR As Double = GL

        Dim MFl1Re() As Double
        Dim MFl1Kr() As Double
        Dim MFl1Li() As Double

        Dim summe_GL As Double
        Dim GlAngle3D As Double
        Dim GlAngle As Double

        Dim PktLi() As Double
        Dim PktRe() As Double

        Dim cbdGLDic As Dictionary(Of String, String)

        Dim SelVectr As Teigha.Geometry.Vector2d

        Dim varx As Boolean

        ' GL, GR and AB are read from the text boxes only when a point is missing. A caller that
        ' supplies both points sets GL and AB through the arguments instead.
        varx = (Pp1 Is Nothing Or Pp2 Is Nothing)

        If varx = True Then
            ' Variablenwerte einlesen

            GL = ParseLocalDouble(txtLinksA.Text)
            GR = ParseLocalDouble(txtRechtsB.Text)
            AB = ParseLocalDouble(txtHöheC.Text)

        End If

        ' An empty GlDim means the thicknesses come from the five numeric controls. Their order
        ' matches the order in which GlasAnsichtEinf packs its string.
        varx = (GlDim = "")
        If varx = True Then
            DrHM1 = Convert.ToDouble(nmrAussen.Value)
            DrHM2 = Convert.ToDouble(nmrLZR1.Value)
            GL1_M = Convert.ToDouble(nmrInnen1.Value)
            GL_Lf = Convert.ToDouble(nmrLZR2.Value)
            GL2_M = Convert.ToDouble(nmrInnen2.Value)

        Else

            'auslesen der string GLDim

            Dim subStr As String

            subStr = ""
            ' Mid counts from 1 while IndexOf counts from 0. So Mid(s, 1, IndexOf) is the text
            ' before the first semicolon, and Mid(s, IndexOf + 2) is the text after it. For
            ' "4;16;4;0;0" the first field is "4" and the rest is "16;4;0;0". A non-numeric field
            ' leaves its value at 0. With fewer than four semicolons IndexOf returns -1, and Mid
            ' throws on the negative length.
            subStr = Mid(GlDim, 1, GlDim.IndexOf(";"))
            If IsNumeric(subStr) = True Then
                DrHM1 = Convert.ToDouble(subStr)
            End If

            Dim m_Rest As String
            m_Rest = Mid(GlDim, GlDim.IndexOf(";") + 2)
            subStr = Mid(m_Rest, 1, m_Rest.IndexOf(";"))
            If IsNumeric(subStr) = True Then
                DrHM2 = Convert.ToDouble(subStr)
            End If

            m_Rest = Mid(m_Rest, m_Rest.IndexOf(";") + 2)
            subStr = Mid(m_Rest, 1, m_Rest.IndexOf(";"))
            If IsNumeric(subStr) = True Then
                GL1_M = Convert.ToDouble(subStr)
            End If

            m_Rest = Mid(m_Rest, m_Rest.IndexOf(";") + 2)
            subStr = Mid(m_Rest, 1, m_Rest.IndexOf(";"))
            If IsNumeric(subStr) = True Then
                GL_Lf = Convert.ToDouble(subStr)
            End If

            m_Rest = Mid(m_Rest, m_Rest.IndexOf(";") + 2)
            ' The fifth field is whatever remains after the fourth semicolon, so it needs no
            ' terminating semicolon.
            subStr = m_Rest
            If IsNumeric(subStr) = True Then
                GL2_M = Convert.ToDouble(subStr)
            End If

        End If

        ' Total build-up thickness, written later to the THICK attribute. For "4;16;4;0;0" it is
        ' 24.
        summe_GL = DrHM1 + DrHM2 + GL1_M + GL_Lf + GL2_M

        ReDim DimP1BdDE(2)
        ReDim DimP2BdDE(2)
        ReDim MFl1Re(11)
        ReDim MFl1Kr(11)
        ReDim MFl1Li(11)
        ReDim DrLinksPl(5)
        ReDim DrRechtsPl(5)

        Rect1 = Nothing
        Rect2 = Nothing
        BdryVert = Nothing
        BdryVertH = Nothing
        RotRectHatch1 = Nothing
        RotRectHatch2 = Nothing

        ReDim PktLi(2)
        ReDim PktRe(2)
        ReDim PktUn(2)
        ReDim PktNam(2)
        ReDim MPk1(2)
        ReDim MPk2(2)

        GLEinfDBObj = New Teigha.DatabaseServices.DBObjectCollection()
        GLBlockID = New Teigha.DatabaseServices.ObjectId()

        ' USERi1 serves as a running counter. The value read here numbers this glazing, and the
        ' variable is raised by one so the next call gets the following number.
        GLTemp = Bricscad.ApplicationServices.Application.GetSystemVariable("USERi1")

        basCADComDotNET.SetVariable("USERi1", CStr(GLTemp + 1))

        ' Funktion zur Kontrolle und Ermittlugng der Layer
        basLayertools.CheckLayer("GL_CONT", Nothing, False)
        basLayertools.CheckLayer("GL_EDGE", Nothing, False)
        basLayertools.CheckLayer("GL_HATCH", Nothing, False)

        ' When m_bln_Zuruck is set, the flag is cleared and both point picking and block insertion
        ' are skipped. The geometry below then uses the ept1 and ept2 already held in the fields,
        ' and GLBlockID stays an empty ObjectId.
        If m_bln_Zuruck = True Then
            m_bln_Zuruck = False
        Else

            If Pp1 Is Nothing Or Pp2 Is Nothing Then

                Try

                    ' Cancelling either pick returns Nothing before any geometry is drawn. By then
                    ' the layers have already been checked and USERi1 has already been
                    ' incremented.
                    ept1 = basCADComDotNET.GetPointUser(txFirstPoint, Nothing, picked)
                    If Not picked Then
                        Return Nothing
                    End If

                    ept2 = basCADComDotNET.GetPointUser(txSecondPoint, ept1, picked)
                    If Not picked Then
                        Return Nothing
                    End If

                Catch ex As System.Exception
                    MsgBox(txAcadSlow, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txGlazeProg)

                End Try

                ' Picked points are converted to WCS and rounded to four decimals. Passed-in
                ' points get the same rounding, so both paths feed the same precision into the
                ' geometry.
                ept1 = basCADComDotNET.TranslatePoint3DToWCS(ept1)
                ept2 = basCADComDotNET.TranslatePoint3DToWCS(ept2)

                Dim mPkt1(2) As Double
                Dim mPkt2(2) As Double

                mPkt1(0) = Math.Round(ept1.Coordinate(0), 4)
                mPkt1(1) = Math.Round(ept1.Coordinate(1), 4)
                mPkt1(2) = Math.Round(ept1.Coordinate(2), 4)

                mPkt2(0) = Math.Round(ept2.Coordinate(0), 4)
                mPkt2(1) = Math.Round(ept2.Coordinate(1), 4)
                mPkt2(2) = Math.Round(ept2.Coordinate(2), 4)

                ept1 = basCADComDotNET.ConvertDoubleToPoint3D(mPkt1)
                ept2 = basCADComDotNET.ConvertDoubleToPoint3D(mPkt2)


            Else

                Dim mPkt1(2) As Double
                Dim mPkt2(2) As Double

                mPkt1(0) = Math.Round(Pp1(0), 4)
                mPkt1(1) = Math.Round(Pp1(1), 4)
                mPkt1(2) = Math.Round(Pp1(2), 4)

                mPkt2(0) = Math.Round(Pp2(0), 4)
                mPkt2(1) = Math.Round(Pp2(1), 4)
                mPkt2(2) = Math.Round(Pp2(2), 4)

                ept1 = basCADComDotNET.ConvertDoubleToPoint3D(mPkt1)
                ept2 = basCADComDotNET.ConvertDoubleToPoint3D(mPkt2)

            End If

            GLBlockID = basCADComDotNET.InsertBlock("telvovan_def2.dwg", ept1, "TELVOVAN_DEF", 1, 0)

            ' Attributes are written only when the insert returned a non-null id.
            If GLBlockID <> Nothing Then

                cbdGLDic = New Dictionary(Of String, String)

                cbdGLDic.Add("MAT", "GL_CONT")
                ' NAME is "GL", the counter, "_" and a yyMMddHHmmss timestamp. The group created
                ' at the end uses the same name.
                cbdGLDic.Add("NAME", "GL" & GLTemp & "_" & GLZeit)
                cbdGLDic.Add("THICK", summe_GL.ToString())
                ' PRF takes the selected entry of cmbGlasSelection as a string.
                cbdGLDic.Add("PRF", CType(cmbGlasSelection.SelectedItem, String))
                basCADComDotNET.UpdateAttributes(GLBlockID, cbdGLDic)
                basCADComDotNET.DoAttUpdate(basCADComDotNET.GetBlockNameFromID(GLBlockID))

            End If

        End If

        ' Clears any leftover legacy Err state so it does not carry past this point.
        If Err.Number <> 0 Then
            Err.Clear()
        End If

        GLMidP1 = basCADComDotNET.ConvertPoint3DToPoint2D(ept1)
        GLMidP2 = basCADComDotNET.ConvertPoint3DToPoint2D(ept2)

        ' Vector2d.Angle is measured counter-clockwise from the X axis, in radians from 0 to 2π.
        ' The radian value is also stored in the angle field. The degree value is used only for
        ' the vertical test below.
        SelVectr = GLMidP1.GetVectorTo(GLMidP2)
        GlAngle3D = SelVectr.Angle

        GlAngle = GlAngle3D * (180 / Math.PI)

        angle = GlAngle3D

        ReDim ConvDrnPkt(2)

        ' Int truncates, so any direction from 90° up to just under 91° triggers this test, and
        ' likewise around 270°. It moves ept1 by 0.00001 in X, so the base line is never exactly
        ' vertical there. The direction used later is recomputed from the moved point.
        If Int(GlAngle) = 90 Then
            ConvDrnPkt(0) = ept1.Coordinate(0) + 0.00001
            ConvDrnPkt(1) = ept1.Coordinate(1)
            ConvDrnPkt(2) = ept1.Coordinate(2)

            ept1 = basCADComDotNET.ConvertDoubleToPoint3D(ConvDrnPkt)
        End If

        If Int(GlAngle) = 270 Then
            ConvDrnPkt(0) = ept1.Coordinate(0) + 0.00001
            ConvDrnPkt(1) = ept1.Coordinate(1)
            ConvDrnPkt(2) = ept1.Coordinate(2)

            ept1 = basCADComDotNET.ConvertDoubleToPoint3D(ConvDrnPkt)
        End If


        ' AB moves both base points sideways by AB along the left-hand normal (-sinθ, cosθ). For θ
        ' = 0 and AB = 5, (0,0)-(100,0) becomes (0,5)-(100,5). For θ = 90° the same shift is 5 in
        ' negative X.
        If AB > 0 Then


            'Bestimmen der Vektoradresse
            Dim GLMidP11 As Teigha.Geometry.Point2d
            Dim GLMidP22 As Teigha.Geometry.Point2d
            Dim AbstSel_M2 As Double


            GLMidP11 = basCADComDotNET.ConvertPoint3DToPoint2D(ept1)
            GLMidP22 = basCADComDotNET.ConvertPoint3DToPoint2D(ept2)


            SelVectr = GLMidP11.GetVectorTo(GLMidP22)
            AbstSel_M2 = SelVectr.Angle

            Dim Abstand_x As Double
            Dim Abstand_y As Double

            ' abstand berechnen von Grundlinienverlauf
            Abstand_x = AB * Math.Sin(AbstSel_M2)
            Abstand_y = AB * Math.Cos(AbstSel_M2)

            Console.WriteLine(Abstand_x)
            Console.WriteLine(Abstand_y)

            DimP1BdDE(0) = ept1.Coordinate(0) - Abstand_x
            DimP1BdDE(1) = ept1.Coordinate(1) + Abstand_y
            DimP1BdDE(2) = 0

            DimP2BdDE(0) = ept2.Coordinate(0) - Abstand_x
            DimP2BdDE(1) = ept2.Coordinate(1) + Abstand_y
            DimP2BdDE(2) = 0


        Else


            ' Without AB, the base is the picked line itself, flattened to Z = 0.
            DimP1BdDE(0) = ept1.Coordinate(0)
            DimP1BdDE(1) = ept1.Coordinate(1)
            DimP1BdDE(2) = 0

            DimP2BdDE(0) = ept2.Coordinate(0)
            DimP2BdDE(1) = ept2.Coordinate(1)
            DimP2BdDE(2) = 0


        End If

        ' The start is pushed outward along the line by GL and the end by GR. With θ = 0 and
        ' GL = GR = 10, the base (0,0)-(100,0) becomes (-10,0)-(110,0).
        If GL > 0 Or GR > 0 Then

            'Bestimmen der Vektoradresse
            Dim GLMidP11 As Teigha.Geometry.Point2d
            Dim GLMidP22 As Teigha.Geometry.Point2d
            Dim AbstSel_M2 As Double
            Dim sel_Abstand_x, sel_Abstand_y As Double


            GLMidP11 = basCADComDotNET.ConvertPoint3DToPoint2D(ept1)
            GLMidP22 = basCADComDotNET.ConvertPoint3DToPoint2D(ept2)


            SelVectr = GLMidP11.GetVectorTo(GLMidP22)
            AbstSel_M2 = SelVectr.Angle

            ' abstand berechnen von Grundlinienverlauf
            sel_Abstand_x = GL * Math.Cos(AbstSel_M2)
            sel_Abstand_y = GL * Math.Sin(AbstSel_M2)

            Console.WriteLine(sel_Abstand_x)
            Console.WriteLine(sel_Abstand_y)

            DimP1BdDE(0) = DimP1BdDE(0) - sel_Abstand_x
            DimP1BdDE(1) = DimP1BdDE(1) - sel_Abstand_y
            DimP1BdDE(2) = 0

            DimP2BdDE(0) = DimP2BdDE(0) + GR * Math.Cos(AbstSel_M2)
            DimP2BdDE(1) = DimP2BdDE(1) + GR * Math.Sin(AbstSel_M2)
            DimP2BdDE(2) = 0

        End If

        'punkte von Pline berechnen
        MFl1Re(0) = DimP1BdDE(0)
        MFl1Re(1) = DimP1BdDE(1)
        MFl1Re(2) = DimP1BdDE(2)
        MFl1Re(3) = DimP2BdDE(0)
        MFl1Re(4) = DimP2BdDE(1)
        MFl1Re(5) = DimP2BdDE(2)

        PktLi(0) = MFl1Re(0)
        PktLi(1) = MFl1Re(1)
        PktLi(2) = 0
        PktRe(0) = MFl1Re(3)
        PktRe(1) = MFl1Re(4)
        PktRe(2) = 0


        ' After winkel1(PktLi, PktRe, DrHM1), the fields pt1 and pt2 are used as the X and Y parts
        ' of the shift for that thickness. pt1 is subtracted from X and pt2 added to Y, the same
        ' sign pattern as the AB shift.
        winkel1(PktLi, PktRe, DrHM1)

        MFl1Re(6) = PktRe(0) - pt1
        MFl1Re(7) = PktRe(1) + pt2
        MFl1Re(8) = 0
        ' winkel1 runs again with the same arguments. The start-side corner uses the pt1 and pt2
        ' values present after this second call.
        winkel1(PktLi, PktRe, DrHM1)

        MFl1Re(9) = PktLi(0) - pt1
        MFl1Re(10) = PktLi(1) + pt2
        MFl1Re(11) = 0

        Rect1 = DrawRectangPoint3DPlObj(MFl1Re, "GL_CONT")

        GLEinfDBObj.Add(Rect1)

        ' PktUn and PktNam keep the far corners of the first pane, on the end side and the start
        ' side. The first set of gap lines below starts from them.
        PktUn(0) = PktRe(0) - pt1
        PktUn(1) = PktRe(1) + pt2
        PktUn(2) = 0

        PktNam(0) = PktLi(0) - pt1
        PktNam(1) = PktLi(1) + pt2
        PktNam(2) = 0

        ' The second pane's near edge is the base shifted by DrHM1 + DrHM2, and its far edge lies
        ' a further GL1_M beyond that. With DrHM2 = 0, this pane and its hatching are skipped even
        ' when GL1_M is non-zero.
        If DrHM2 > 0 Then

            PktLi(0) = MFl1Re(0)
            PktLi(1) = MFl1Re(1)
            PktLi(2) = 0
            PktRe(0) = MFl1Re(3)
            PktRe(1) = MFl1Re(4)
            PktRe(2) = 0

            winkel1(PktLi, PktRe, DrHM1 + DrHM2)

            'Neuen Bezugspunkt berechnen und Blockeinfügung eintragen
            MFl1Kr(0) = DimP1BdDE(0) - pt1
            MFl1Kr(1) = DimP1BdDE(1) + pt2
            MFl1Kr(2) = 0
            MFl1Kr(3) = DimP2BdDE(0) - pt1
            MFl1Kr(4) = DimP2BdDE(1) + pt2
            MFl1Kr(5) = 0

            PktLi(0) = MFl1Kr(0)
            PktLi(1) = MFl1Kr(1)
            PktLi(2) = 0
            PktRe(0) = MFl1Kr(3)
            PktRe(1) = MFl1Kr(4)
            PktRe(2) = 0


            ' The shift is now taken from the second pane's near edge, so pt1 and pt2 here reflect
            ' only GL1_M.
            winkel1(PktLi, PktRe, GL1_M)

            MFl1Kr(6) = PktRe(0) - pt1
            MFl1Kr(7) = PktRe(1) + pt2
            MFl1Kr(8) = 0
            MFl1Kr(9) = PktLi(0) - pt1
            MFl1Kr(10) = PktLi(1) + pt2
            MFl1Kr(11) = 0

            Rect2 = DrawRectangPoint3DPlObj(MFl1Kr, "GL_CONT")
            GLEinfDBObj.Add(Rect2)

            ' MPk1 and MPk2 are the far corners of the second pane. They stay at zero when DrHM2
            ' is 0, which is why the second set of gap lines also requires DrHM2 > 0.
            MPk1(0) = PktRe(0) - pt1
            MPk1(1) = PktRe(1) + pt2
            MPk1(2) = 0
            MPk2(0) = PktLi(0) - pt1
            MPk2(1) = PktLi(1) + pt2
            MPk2(2) = 0

        End If


        ' The third pane starts at DrHM1 + DrHM2 + GL1_M + GL_Lf from the base and is GL2_M deep.
        ' It is tested on GL_Lf alone, so it is drawn even when the second pane is skipped. With
        ' "4;16;4;12;4" its near edge is 36 from the base and its far edge 40.
        If GL_Lf <> 0 Then

            'punkte von Pline berechnen
            PktLi(0) = MFl1Re(0)
            PktLi(1) = MFl1Re(1)
            PktLi(2) = 0
            PktRe(0) = MFl1Re(3)
            PktRe(1) = MFl1Re(4)
            PktRe(2) = 0


            winkel1(PktLi, PktRe, DrHM1 + DrHM2 + GL1_M + GL_Lf)

            MFl1Li(0) = DimP1BdDE(0) - pt1
            MFl1Li(1) = DimP1BdDE(1) + pt2
            MFl1Li(2) = 0

            MFl1Li(3) = DimP2BdDE(0) - pt1
            MFl1Li(4) = DimP2BdDE(1) + pt2
            MFl1Li(5) = 0

            PktLi(0) = MFl1Li(0)
            PktLi(1) = MFl1Li(1)
            PktLi(2) = 0
            PktRe(0) = MFl1Li(3)
            PktRe(1) = MFl1Li(4)
            PktRe(2) = 0

            winkel1(PktLi, PktRe, GL2_M)
            MFl1Li(6) = PktRe(0) - pt1
            MFl1Li(7) = PktRe(1) + pt2
            MFl1Li(8) = 0

            MFl1Li(9) = PktLi(0) - pt1
            MFl1Li(10) = PktLi(1) + pt2
            MFl1Li(11) = 0

            Rect2 = DrawRectangPoint3DPlObj(MFl1Li, "GL_CONT")
            GLEinfDBObj.Add(Rect2)

        End If


        ' Start BZ Linie
        If DrHM2 > 2 Then

            ' For a first gap wider than 2, a line joins the first pane's far corner to the second
            ' pane's near corner on each end. DrawRectangPoint3DPlObj gets only two vertices here.
            ' Each line is followed by an offset copy at distance 12, with opposite signs on the
            ' start and end sides.
            DrLinksPl(0) = PktNam(0)
            DrLinksPl(1) = PktNam(1)
            DrLinksPl(2) = 0
            DrLinksPl(3) = MFl1Kr(0)
            DrLinksPl(4) = MFl1Kr(1)
            DrLinksPl(5) = 0

            BdryVert = DrawRectangPoint3DPlObj(DrLinksPl, "GL_CONT")

            GLEinfDBObj.Add(BdryVert)

            ' Offsetobj

            RectOffset = Nothing
            RectOffset = basCADComDotNET.Offset(BdryVert, 12, "$$")
            GLEinfDBObj.Add(RectOffset)

            ' Start BZ Linie

            DrRechtsPl(0) = PktUn(0)
            DrRechtsPl(1) = PktUn(1)
            DrRechtsPl(2) = 0
            DrRechtsPl(3) = MFl1Kr(3)
            DrRechtsPl(4) = MFl1Kr(4)
            DrRechtsPl(5) = 0

            BdryVertH = DrawRectangPoint3DPlObj(DrRechtsPl, "GL_CONT")

            GLEinfDBObj.Add(BdryVertH)

            ' Offsetobj

            RectOffset = Nothing
            RectOffset = basCADComDotNET.Offset(BdryVertH, -12, "$$")
            GLEinfDBObj.Add(RectOffset)

        End If

        ' The same pair of lines is drawn across the second gap, from MPk2 and MPk1 to the third
        ' pane's near corners.
        If GL_Lf > 2 Then

            If DrHM2 > 0 Then

                DrLinksPl(0) = MPk2(0)
                DrLinksPl(1) = MPk2(1)
                DrLinksPl(2) = 0
                DrLinksPl(3) = MFl1Li(0)
                DrLinksPl(4) = MFl1Li(1)
                DrLinksPl(5) = 0

                BdryVert = DrawRectangPoint3DPlObj(DrLinksPl, "GL_CONT")

                GLEinfDBObj.Add(BdryVert)

                ' Offsetobj

                RectOffset = Nothing
                RectOffset = basCADComDotNET.Offset(BdryVert, 12, "$$")
                GLEinfDBObj.Add(RectOffset)

                ' Start BZ Linie

                DrRechtsPl(0) = MPk1(0)
                DrRechtsPl(1) = MPk1(1)
                DrRechtsPl(2) = 0
                DrRechtsPl(3) = MFl1Li(3)
                DrRechtsPl(4) = MFl1Li(4)
                DrRechtsPl(5) = 0

                BdryVertH = DrawRectangPoint3DPlObj(DrRechtsPl, "GL_CONT")

                GLEinfDBObj.Add(BdryVertH)

                ' Offsetobj

                RectOffset = Nothing
                RectOffset = basCADComDotNET.Offset(BdryVertH, -12, "$$")
                GLEinfDBObj.Add(RectOffset)
            End If

        End If

        ' Start Schraffur

        ReDim objEckpunkte(5)

        ' The hatch template is a two-point polyline along the first pane's near edge, placed on
        ' GL_HATCH.
        objEckpunkte(0) = MFl1Re(0)
        objEckpunkte(1) = MFl1Re(1)
        objEckpunkte(2) = 0
        objEckpunkte(3) = MFl1Re(3)
        objEckpunkte(4) = MFl1Re(4)
        objEckpunkte(5) = 0

        RotRectHatch1 = DrawRectangPoint3DPlObj(objEckpunkte, "GL_HATCH")

        GLEinfDBObj.Add(RotRectHatch1)

        ' Offsets of -1, -2, and so on up to DrHM1 - 1 give hatch lines one unit apart. DrHM1 = 4
        ' gives three lines, and DrHM1 of 1 or less gives none.
        For BMeter = 1 To DrHM1 - 1


            RectOffset = basCADComDotNET.Offset(RotRectHatch1, BMeter * -1, "$$")
            GLEinfDBObj.Add(RectOffset)

        Next

        ' After the loop, only the offset copies remain in the drawing as hatch lines.
        basCADComDotNET.Delete(RotRectHatch1)

        ' nächste schraffur

        If DrHM2 > 0 Then
        ' The second pane's hatching starts from its near edge in MFl1Kr.
        objEckpunkte(0) = MFl1Kr(0)
        objEckpunkte(1) = MFl1Kr(1)
        objEckpunkte(2) = 0
        objEckpunkte(3) = MFl1Kr(3)
        objEckpunkte(4) = MFl1Kr(4)
        objEckpunkte(5) = 0


        RotRectHatch2 = DrawRectangPoint3DPlObj(objEckpunkte, "GL_HATCH")

        GLEinfDBObj.Add(RotRectHatch2)

        RectOffset = Nothing

        ' This loop draws GL1_M - 1 lines, by the same rule as the first pane.
        For BMeter = 1 To GL1_M - 1


            RectOffset = basCADComDotNET.Offset(RotRectHatch2, BMeter * -1, "$$")
            GLEinfDBObj.Add(RectOffset)

        Next

        basCADComDotNET.Delete(RotRectHatch2)
        End If

        ' nächste schraffur

        If GL_Lf <> 0 Then

            ' The third pane's hatching starts from MFl1Li and draws GL2_M - 1 lines.
            objEckpunkte(0) = MFl1Li(0)
            objEckpunkte(1) = MFl1Li(1)
            objEckpunkte(2) = 0
            objEckpunkte(3) = MFl1Li(3)
            objEckpunkte(4) = MFl1Li(4)
            objEckpunkte(5) = 0

            RotRectHatch2 = DrawRectangPoint3DPlObj(objEckpunkte, "GL_HATCH")

            GLEinfDBObj.Add(RotRectHatch2)

            RectOffset = Nothing

            For BMeter = 1 To GL2_M - 1


                RectOffset = basCADComDotNET.Offset(RotRectHatch2, BMeter * -1, "$$")
                GLEinfDBObj.Add(RectOffset)

            Next

            basCADComDotNET.Delete(RotRectHatch2)

        End If

        ' Ende Schraffur

        GLEinfDBObj.Add(basCADComDotNET.GetBlockRefFromID(GLBlockID))

        ' A point is added at the end of the base line. The whole collection, including the block
        ' reference, is then grouped under the same name as the NAME attribute.
        MPkt = basCADComDotNET.AddPoint(ept2, "TELVOVAN_DEF")

        GLEinfDBObj.Add(MPkt)

        basCADComDotNET.CreateGroup("GL" & GLTemp & "_" & GLZeit, GLEinfDBObj)

        Return GLEinfDBObj

    End Function

    ''' <summary>
    ''' Asks the user for points inside closed areas until a pick is cancelled, building a boundary
    ''' on GL_HIDD for each one. Afterwards it draws a glazing view into every collected boundary.
    ''' Any exception is caught and ends the routine with no message.
    ''' </summary>
    Private Sub GlasAnsichtEinf()

        ' Variablen 

        Dim AbstLinks As Double = 0
        Dim colBd As New Teigha.DatabaseServices.DBObjectCollection
        Dim m_RsBd As String = ""

        Dim Rect1 As Teigha.DatabaseServices.Polyline
        Dim BoundSelPt As Teigha.Geometry.Point3d
        Dim picked As Boolean

        Dim MndstLinks As String
        Dim MndstRechts As String
        Dim MndstHoch As String
        Dim MndstHoch2 As String
        Dim MndstHoch3 As String

        Try

            MndstLinks = Me.nmrAussen.Value.ToString
            MndstRechts = Me.nmrLZR1.Value.ToString
            MndstHoch = Me.nmrInnen1.Value.ToString
            MndstHoch2 = Me.nmrLZR2.Value.ToString
            MndstHoch3 = Me.nmrInnen2.Value.ToString

            ' Uses the same field order and separator that GlasEinf parses from GlDim. Each value
            ' is written with the current culture's ToString.
            m_RsBd = MndstLinks & ";" & MndstRechts & ";" & MndstHoch & ";" & MndstHoch2 & ";" & MndstHoch3

            AcInit()
            AcFocus()
            ' Reading of varibles and location

            Do

                ' The loop's only exit is a cancelled pick, so the views are drawn only after the
                ' user has finished selecting.
                BoundSelPt = basCADComDotNET.GetPointUser(txBoundSelect, Nothing, picked)

                If Not picked Then
                    Exit Do
                End If

                ' Setting boundary
                Bound1 = basCADComDotNET.DrawSingleBoundary(BoundSelPt, "GL_HIDD")

                ' A pick that yields no boundary is ignored, and the loop asks again.
                If Bound1 Is Nothing Then
                Else

                    ' Drawing the different views

                    If IsNumeric(Me.txtLinksA.Text) = True Then

                        ' A numeric, non-zero txtLinksA replaces the boundary with an offset copy
                        ' and deletes the original, so one outline per pick reaches colBd. Any
                        ' other value keeps the boundary as it is.
                        AbstLinks = Convert.ToDouble(Me.txtLinksA.Text)

                        If AbstLinks <> 0 Then
                            Rect1 = basCADComDotNET.Offset(Bound1, AbstLinks, "$$")
                            basCADComDotNET.Delete(Bound1)
                        Else
                            Rect1 = Bound1
                        End If

                    Else
                        AbstLinks = 0
                        Rect1 = Bound1
                    End If

                    colBd.Add(Rect1)

                End If

            Loop


            For Each m_Bd As Teigha.DatabaseServices.Polyline In colBd

                ' Each collected boundary gets the profile text, the packed thickness string and
                ' the GL_HIDD layer.
                DrawGlazeView(Me.cmbGlasSelection.Text, m_RsBd, m_Bd, "GL_HIDD")

            Next

        Catch ex As System.Exception

        End Try

    End Sub

End Class
