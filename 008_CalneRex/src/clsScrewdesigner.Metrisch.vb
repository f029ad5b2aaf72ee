' Builds a CAD block that draws one metric screw in side view along the axis from Pt1 toward Pt2
' at angle W, then inserts that block into model space. Metrisch reads the norm title from
' Text_Kopf, lengths from D1 to D6 and the two nut text fields, and per-size values from the
' Matrix array. It also fills an Scdef record that is handed to Attribute_Zuweisen. The shank
' outline is built on one side of the axis from PolarPoint offsets, and each edge is mirrored
' across Pt1–Pt2 to form the other side; layers depend on Verd, Ueberstand and the nut case. A
' second pass strips any "mS" suffix and inserts the head symbol from a .dwg file under
' Blocksource.
Imports ANT_Trans
Imports GTR
Imports GTools
Imports gls
Imports System.Math
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Pt1 and Pt2 define the axis that every mirrored edge reflects across. W is the axis angle in
    ''' radians, used by Cos, Sin and PolarPoint. The sign of Ueberstand decides where the point ss
    ''' sits, Verd selects the contour variant, and Matrix supplies per-size values read by index.
    ''' Matrix(19) is rewritten in place.
    ''' </summary>
    Function Metrisch(ByRef Pt1, ByRef Pt2, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix) As Object
        Dim sName As String
        Dim i As Short
        Dim oldlayer As Object = Nothing
        Dim Kopf_Flach As Object = Nothing
        Dim pt11(2) As Double
        ' Only indices 1 to 6 are filled, one for each D text box.
        Dim m() As Double = {0, 0, 0, 0, 0, 0, 0}
        Dim Pm As Object = Nothing
        Dim pt10, p0, pt15, ss, p1, p2, p3, cir1, p7, M1, M2, M3 As Object
        Dim strDINkurz As String
        Dim Polyline1, Polyline2, Polyline3, Polyline4, Polyline5, Polyline6, Polyline7, Polyline8, Polyline9, Polyline10 As GcadVbaLib.GcadLine
        Dim Polyline11, Polyline12, Polyline13, Polyline15 As GcadVbaLib.GcadLine
        Dim st, line1 As GcadVbaLib.GcadLine
        Dim Sch As GcadVbaLib.GcadBlockReference
        ' ym stays 0 unless a nut text contains "utmutter": 5 for Text_M_1, 6 for Text_M_2. The
        ' second test runs last, so 6 wins when both match.
        Dim ym, kant As Short

        Dim lay, layh, layHI, layA As GcadVbaLib.GcadLayer
        Dim layE As Object

        ''Punkte
        Dim P1h(2), P2h(2), P3h(2), P4h(2), P5h(2), P6h(2), P2a(2), P3a(2), P6a(2), Pkop1(2), Pkop2(2), Pkop3(2) As Double

        Dim DIN_Norm As String
        Dim DINName As String
        Dim Schraube As Scdef
        Dim blo As GcadVbaLib.GcadBlock : blo = Nothing

        Schraube = New Scdef
        ym = 0
        ' From here on, any runtime error jumps to Fehler, and the remaining drawing steps are
        ' skipped.
        On Error GoTo Fehler

        ''  Layer einschalten
        lay = Layer("S", "E")
        ' The layer objects are fetched once and then assigned by name to every edge; layE is an
        ' Object and is used only for the axis line.
        layHI = Layer("S", "HI")
        layh = Layer("S", "C")
        layA = Layer("S", "HA")
        layE = Layer("S", "Ce")

        ' Normalizing "GT/St" to "St" means the material test below builds the "Stahl " label from
        ' Matrix(11) for both spellings.
        If Matrix(19) = "GT/St" Then Matrix(19) = "St"

        DIN_Norm = Text_Kopf.Text
        ' Two catalog titles are mapped to short "DIN ..." forms, so the search for "DIN" below
        ' finds them. The mapped text goes into sTxt and is checked again near the end.
        Select Case DIN_Norm
            Case "Becherschrauben" : DIN_Norm = "DIN Becher"
            Case "Linsenschrauben mit Innensechskant ISO 7380" : DIN_Norm = "DIN 7380"
        End Select
        Schraube.sTxt = DIN_Norm

        ' Everything before the first "DIN" is cut off, so a title ending in "DIN 933" becomes
        ' "DIN 933". Without "DIN", InStr returns 0 and Mid raises an error, which ends the call
        ' at Fehler.
        kant = InStr(1, DIN_Norm, "DIN")
        DIN_Norm = Mid(DIN_Norm, kant)

        If InStr(1, Text_M_1.Text, "utmutter") > 0 Then ym = 5
        If InStr(1, Text_M_2.Text, "utmutter") > 0 Then ym = 6

        m(1) = Convert.ToDouble(D1.Text)
        m(2) = Convert.ToDouble(D2.Text)
        m(3) = Convert.ToDouble(D3.Text)
        m(4) = Convert.ToDouble(D4.Text)
        m(5) = Convert.ToDouble(D5.Text)
        m(6) = Convert.ToDouble(D6.Text)

        ' Zeroing m(5) or m(6) removes that length from the distance to Pm below.
        If InStr(1, Text_M_1.Text, "utmutter") > 0 Then
            m(5) = 0
        End If
        If InStr(1, Text_M_2.Text, "utmutter") > 0 Then
            m(6) = 0
        End If

        ' pt11 is Pt1 moved backwards along the axis by m(1)+m(2). It becomes the block base point
        ' and the head insertion point. Example: Pt1=(100,0,0), W=0, m(1)=10 and m(2)=5 give
        ' pt11=(85,0,0).
        pt11(0) = Pt1(0) - (Cos(W) * (m(1) + m(2)))
        pt11(1) = Pt1(1) - (Sin(W) * (m(1) + m(2)))
        pt11(2) = Pt1(2)


        DINName = Tab_SC.Text
        Schraube.sTab = DINName
        Schraube.sDIN = DIN_Norm

        Schraube.sü = Ueberstand
        Schraube.sBN = CStr(Matrix(2))
        Schraube.sD = CStr(Matrix(3))
        Schraube.sL = Matrix(14)

        If Matrix(19) = "St" Then
            Schraube.sMat = "Stahl " & Matrix(11)
        Else
            Schraube.sMat = Matrix(19)
        End If
        Schraube.sOberf = Matrix(20)
        Schraube.SNR = 0

        ' The "mS" suffix routes the norm into the second drawing branch when Matrix(15) holds a
        ' number above 6; DIN 603 keeps its own label. Example: "DIN 931" with Matrix(15)=12
        ' becomes "DIN 931mS". A Nothing or empty Matrix(15) leaves the norm unchanged.
        If DIN_Norm <> "DIN 603" Then
            If Not IsNothing(Matrix(15)) Then
                If Matrix(15).ToString <> "" Then
                    If CDbl(Matrix(15)) > 6 Then 'wenn Innensechskant dann
                        DIN_Norm = DIN_Norm & "mS"
                    End If
                End If
            End If
        End If
        ' Fix(Timer), the whole seconds since midnight, is part of the block name, so identical
        ' screws drawn in different seconds get distinct names.
        sName = "SC_SC_" & DIN_Norm & "_" & Matrix(3) & "_" & Matrix(14) & "_" & Schraube.sMat & "_" & Schraube.sOberf & "_" & Fix(Timer) & "_" & Nummer
        Schraube.sName = sName

        ' A norm found in neither list leaves blo as Nothing. The first blo.Name access after this
        ' Select then raises an error, which is handled at Fehler.
        Select Case DIN_Norm
            Case "DIN 933", "DIN 912", "DIN 7984", "DIN 85 A", "DIN 84 A", "DIN 7985 A", "DIN Becher", "DIN 316mS", "DIN 580mS", "DIN 7380"
                ''Kopf und Test mit gesamter Länge zeichnen
                blo = AcDoc.Blocks.Add(pt11, sName)
                pt10 = AcDoc.Utility.PolarPoint(pt11, W + PI / 2, Matrix(13) / 2)
                p0 = AcDoc.Utility.PolarPoint(pt10, W, Matrix(14))
                pt15 = AcDoc.Utility.PolarPoint(Pt1, W + PI / 2, Matrix(13) / 2)
                ' With a negative Ueberstand, ss sits Matrix(13)/8 short of the full length.
                ' Otherwise ss sits m(1)+m(2)+Abstand(Pt1,Pt2) along W from pt10. Example:
                ' Matrix(14)=40, m(1)+m(2)=15 and Abstand=20 give a step back of 5 from p0, so ss
                ' lies 35 from pt10.
                If Ueberstand < 0 Then
                    ss = AcDoc.Utility.PolarPoint(pt10, W, Matrix(14) - (Matrix(13) / 8))
                Else
                    ss = AcDoc.Utility.PolarPoint(p0, W - PI, Matrix(14) - m(1) - m(2) - Abstand(Pt1, Pt2))
                End If

                ' Pm lies beyond ss by the stacked lengths m(3) to m(6); for ym=6, m(6) is left
                ' out. Example: m(3)=2, m(4)=10, m(5)=8 and m(6)=0 place Pm 20 beyond ss.
                Select Case ym
                    Case 0, 5
                        Pm = AcDoc.Utility.PolarPoint(ss, W, m(3) + m(4) + m(5) + m(6))
                    Case 6
                        Pm = AcDoc.Utility.PolarPoint(ss, W, m(3) + m(4) + m(5))
                End Select

                p1 = AcDoc.Utility.PolarPoint(pt10, W, Matrix(14) - (Matrix(13) / 8))
                ' pt10 and pt15 lie Matrix(13)/2 left of the axis. Stepping back toward the axis
                ' by (Matrix(13)-Matrix(4))/2 puts these points Matrix(4)/2 from it. Example:
                ' Matrix(13)=10 and Matrix(4)=8.2 give a step of 0.9, so the points sit 4.1 off
                ' the axis.
                p2 = AcDoc.Utility.PolarPoint(pt15, W - PI / 2, (Matrix(13) - Matrix(4)) / 2)
                p3 = AcDoc.Utility.PolarPoint(ss, W - PI / 2, (Matrix(13) - Matrix(4)) / 2)
                cir1 = AcDoc.Utility.PolarPoint(Pm, W - PI / 2, (Matrix(13) - Matrix(4)) / 2)
                ' p7 is p1 moved inward and then forward by Matrix(13)/8. This makes P5h–P6a a
                ' slanted end edge, with P6a at the full Matrix(14) from pt10. Example:
                ' Matrix(13)=10 gives 1.25 for both the backoff and the forward step.
                p7 = AcDoc.Utility.PolarPoint(p1, W - PI / 2, (Matrix(13) - Matrix(4)) / 2)
                p7 = AcDoc.Utility.PolarPoint(p7, W, Matrix(13) / 8)

                For i = 0 To 2
                    P1h(i) = pt10(i)
                    P2h(i) = pt15(i)
                    P3h(i) = ss(i)
                    P4h(i) = Pm(i)
                    P5h(i) = p1(i)
                    P6h(i) = p2(i)
                    P2a(i) = p3(i)
                    P3a(i) = cir1(i)
                    P6a(i) = p7(i)
                Next i

                ' Verd = Not True means Verd is False. In that case pt10–pt15 and pt15–ss are
                ' drawn as separate lines. When Verd is True, a single layHI line from pt10 to Pm
                ' replaces them.
                If Verd = Not True Then
                    Polyline1 = AcDoc.Blocks.Item(blo.Name).AddLine(P1h, P2h)
                    Polyline1.Layer = layHI.Name
                    ' Mirror across Pt1–Pt2 gives the matching edge on the other side of the
                    ' screw; a line is then added from its end points on the same layer.
                    st = Polyline1.Mirror(Pt1, Pt2)
                    st = AcDoc.Blocks.Item(blo.Name).AddLine(st.StartPoint, st.EndPoint)
                    st.Layer = layHI.Name
                    Polyline2 = AcDoc.Blocks.Item(blo.Name).AddLine(P2h, P3h)
                    Polyline2.Layer = lay.Name
                    st = Polyline2.Mirror(Pt1, Pt2)
                    st = AcDoc.Blocks.Item(blo.Name).AddLine(st.StartPoint, st.EndPoint)
                    st.Layer = lay.Name
                    Polyline15 = AcDoc.Blocks.Item(blo.Name).AddLine(P6h, P2a)
                    Polyline15.Layer = layA.Name
                    st = Polyline15.Mirror(Pt1, Pt2)
                    st = AcDoc.Blocks.Item(blo.Name).AddLine(st.StartPoint, st.EndPoint)
                    st.Layer = layA.Name
                    ' With a nut (ym>0), the end edge and its closing line go on layHI. Without a
                    ' nut they go on lay, and the P3a–P6a edge plus its mirror go on layA.
                    If ym > 0 Then
                        Polyline3 = AcDoc.Blocks.Item(blo.Name).AddLine(P5h, P6a)
                        Polyline3.Layer = layHI.Name
                        Polyline4 = Polyline3.Mirror(Pt1, Pt2)
                        st = AcDoc.Blocks.Item(blo.Name).AddLine(Polyline4.StartPoint, Polyline4.EndPoint)
                        st.Layer = layHI.Name
                        ' Polyline4 is the mirror of P5h–P6a, so P6a to Polyline4.EndPoint is the
                        ' cross line at the tip.
                        Polyline8 = AcDoc.Blocks.Item(blo.Name).AddLine(P6a, Polyline4.EndPoint)
                        Polyline8.Layer = layHI.Name
                    Else
                        Polyline6 = AcDoc.Blocks.Item(blo.Name).AddLine(P3a, P6a)
                        Polyline6.Layer = layA.Name
                        st = Polyline6.Mirror(Pt1, Pt2)
                        st = AcDoc.Blocks.Item(blo.Name).AddLine(st.StartPoint, st.EndPoint)
                        st.Layer = layA.Name

                        Polyline3 = AcDoc.Blocks.Item(blo.Name).AddLine(P5h, P6a)
                        Polyline3.Layer = lay.Name
                        Polyline4 = Polyline3.Mirror(Pt1, Pt2)
                        st = AcDoc.Blocks.Item(blo.Name).AddLine(Polyline4.StartPoint, Polyline4.EndPoint)
                        st.Layer = lay.Name
                        Polyline8 = AcDoc.Blocks.Item(blo.Name).AddLine(P6a, Polyline4.EndPoint)
                        Polyline8.Layer = lay.Name
                    End If
                Else
                    ''Kontur
                    Polyline1 = AcDoc.Blocks.Item(blo.Name).AddLine(P1h, P4h)
                    Polyline1.Layer = layHI.Name
                    st = Polyline1.Mirror(Pt1, Pt2)
                    st = AcDoc.Blocks.Item(blo.Name).AddLine(st.StartPoint, st.EndPoint)
                    st.Layer = layHI.Name

                    Polyline3 = AcDoc.Blocks.Item(blo.Name).AddLine(P5h, P6a)
                    Polyline3.Layer = layHI.Name
                    ' Here the mirrored copy Polyline4 is used directly as the other side's edge
                    ' and as the tip end point. All three lines are relayered below only when
                    ' Ueberstand is positive.
                    Polyline4 = Polyline3.Mirror(Pt1, Pt2)
                    Polyline8 = AcDoc.Blocks.Item(blo.Name).AddLine(P6a, Polyline4.EndPoint)
                    Polyline8.Layer = layHI.Name
                    If Ueberstand > 0 Then
                        If ym > 0 Then
                            Polyline3.Layer = layHI.Name
                            Polyline4.Layer = layHI.Name
                            Polyline8.Layer = layHI.Name
                        Else
                            Polyline3.Layer = lay.Name
                            Polyline4.Layer = lay.Name
                            Polyline6 = AcDoc.Blocks.Item(blo.Name).AddLine(P3a, P6a)
                            Polyline6.Layer = layA.Name
                            st = Polyline6.Mirror(Pt1, Pt2)
                            st = AcDoc.Blocks.Item(blo.Name).AddLine(st.StartPoint, st.EndPoint)
                            st.Layer = layA.Name
                            Polyline8.Layer = lay.Name
                        End If
                    End If
                End If

                ' ss to Pm and its mirror always go on layHI in this branch, whatever the value of
                ' Verd.
                Polyline5 = AcDoc.Blocks.Item(blo.Name).AddLine(P3h, P4h)
                Polyline5.Layer = layHI.Name
                st = Polyline5.Mirror(Pt1, Pt2)
                st = AcDoc.Blocks.Item(blo.Name).AddLine(st.StartPoint, st.EndPoint)
                st.Layer = layHI.Name

                ' Polyline7 joins p1 to its own mirror image, taken as the end point of
                ' Polyline10. It goes on layHI in nut cases and on layA otherwise.
                If ym > 0 Then
                    Polyline9 = AcDoc.Blocks.Item(blo.Name).AddLine(P4h, P5h)
                    Polyline9.Layer = layHI.Name
                    Polyline10 = Polyline9.Mirror(Pt1, Pt2)
                    Polyline7 = AcDoc.Blocks.Item(blo.Name).AddLine(P5h, Polyline10.EndPoint)
                    Polyline7.Layer = layHI.Name
                Else
                    Polyline9 = AcDoc.Blocks.Item(blo.Name).AddLine(P4h, P5h)
                    Polyline9.Layer = lay.Name
                    Polyline10 = Polyline9.Mirror(Pt1, Pt2)
                    Polyline7 = AcDoc.Blocks.Item(blo.Name).AddLine(P5h, Polyline10.EndPoint)
                    Polyline7.Layer = layA.Name
                End If
                ' When Verd is set and Ueberstand is negative, that cross line also moves to
                ' layHI.
                If Ueberstand < 0 And Verd = True Then
                    Polyline7.Layer = layHI.Name
                End If

            ' The construction matches the first branch, with these differences. p3 stays on the
            ' outer line, Matrix(14)-Matrix(15) from pt10, and p2 sits (Matrix(13)-Matrix(4))/2
            ' further along W, because a negative distance toward W-PI points forward. M1 to M3
            ' are points used for the extra edges at the end of this branch.
            Case "DIN 931mS", "DIN 912mS", "DIN 7984mS", "DIN 7380mS", "DIN 603", "DIN 6914mS"
                blo = AcDoc.Blocks.Add(pt11, sName)
                pt10 = AcDoc.Utility.PolarPoint(pt11, W + PI / 2, Matrix(13) / 2)
                p0 = AcDoc.Utility.PolarPoint(pt10, W, Matrix(14))
                pt15 = AcDoc.Utility.PolarPoint(Pt1, W + PI / 2, Matrix(13) / 2)
                If Ueberstand < 0 Then
                    ss = AcDoc.Utility.PolarPoint(pt10, W, Matrix(14) - (Matrix(13) / 8))
                Else
                    ss = AcDoc.Utility.PolarPoint(p0, W - PI, Matrix(14) - m(1) - m(2) - Abstand(Pt1, Pt2))
                End If

                Select Case ym
                    Case 0, 5
                        Pm = AcDoc.Utility.PolarPoint(ss, W, m(3) + m(4) + m(5) + m(6))
                    Case 6
                        Pm = AcDoc.Utility.PolarPoint(ss, W, m(3) + m(4) + m(5))
                End Select

                p1 = AcDoc.Utility.PolarPoint(pt10, W, Matrix(14) - (Matrix(13) / 8))
                p3 = AcDoc.Utility.PolarPoint(pt10, W, Matrix(14) - Matrix(15))
                p2 = AcDoc.Utility.PolarPoint(p3, W - PI, -(Matrix(13) - Matrix(4)) / 2)
                cir1 = AcDoc.Utility.PolarPoint(p3, W - PI / 2, (Matrix(13) - Matrix(4)) / 2)
                p7 = AcDoc.Utility.PolarPoint(p1, W - PI / 2, (Matrix(13) - Matrix(4)) / 2)
                p7 = AcDoc.Utility.PolarPoint(p7, W, Matrix(13) / 8)

                M1 = AcDoc.Utility.PolarPoint(ss, W - PI / 2, (Matrix(13) - Matrix(4)) / 2)
                M2 = AcDoc.Utility.PolarPoint(Pm, W - PI / 2, (Matrix(13) - Matrix(4)) / 2)
                ' M3 lies the full Matrix(13) across from p3, which places it on the outer line on
                ' the opposite side.
                M3 = AcDoc.Utility.PolarPoint(p3, W - PI / 2, Matrix(13))

                ' DIN 603 moves only the start points pt10 and pt15 forward by Matrix(139). Every
                ' other point was already computed from the unshifted pt10.
                If DIN_Norm = "DIN 603" Then
                    pt10 = AcDoc.Utility.PolarPoint(pt10, W, Matrix(139))
                    pt15 = AcDoc.Utility.PolarPoint(pt15, W, Matrix(139))
                End If
                For i = 0 To 2
                    P1h(i) = pt10(i)
                    P2h(i) = pt15(i)
                    P3h(i) = ss(i)
                    P4h(i) = Pm(i)
                    P5h(i) = p1(i)
                    P6h(i) = p2(i)
                    P2a(i) = p3(i)
                    P3a(i) = cir1(i)
                    P6a(i) = p7(i)
                    Pkop1(i) = M1(i)
                    Pkop2(i) = M2(i)
                    Pkop3(i) = M3(i)
                Next i

                If Verd = Not True Then       'Kontur
                    Polyline1 = AcDoc.Blocks.Item(blo.Name).AddLine(P1h, P2h)   '1.Linie
                    Polyline1.Layer = layHI.Name
                    st = Polyline1.Mirror(Pt1, Pt2)
                    st = AcDoc.Blocks.Item(blo.Name).AddLine(st.StartPoint, st.EndPoint)
                    st.Layer = layHI.Name

                    Polyline2 = AcDoc.Blocks.Item(blo.Name).AddLine(P2h, P3h)     '2.Linie
                    Polyline2.Layer = lay.Name
                    st = Polyline2.Mirror(Pt1, Pt2)
                    st = AcDoc.Blocks.Item(blo.Name).AddLine(st.StartPoint, st.EndPoint)
                    st.Layer = lay.Name
                Else
                    Polyline1 = AcDoc.Blocks.Item(blo.Name).AddLine(P1h, P4h)  '1.Linie
                    Polyline1.Layer = layHI.Name
                    st = Polyline1.Mirror(Pt1, Pt2)
                    st = AcDoc.Blocks.Item(blo.Name).AddLine(st.StartPoint, st.EndPoint)
                    st.Layer = layHI.Name
                End If
                Polyline5 = AcDoc.Blocks.Item(blo.Name).AddLine(P3h, P4h)
                Polyline5.Layer = layHI.Name
                st = Polyline5.Mirror(Pt1, Pt2)
                st = AcDoc.Blocks.Item(blo.Name).AddLine(st.StartPoint, st.EndPoint)
                st.Layer = layHI.Name

                ' Unlike the first branch, the mirror of P4h–P5h gets its own added line here, and
                ' Polyline7 is drawn in both cases. Without a nut, the edge from Pkop2 (Pm moved
                ' inward) to P6a is added on layA.
                If ym > 0 Then
                    Polyline9 = AcDoc.Blocks.Item(blo.Name).AddLine(P4h, P5h)
                    Polyline9.Layer = layHI.Name
                    Polyline10 = Polyline9.Mirror(Pt1, Pt2)
                    st = AcDoc.Blocks.Item(blo.Name).AddLine(Polyline10.StartPoint, Polyline10.EndPoint)
                    st.Layer = layHI.Name
                    Polyline3 = AcDoc.Blocks.Item(blo.Name).AddLine(P5h, P6a)
                    Polyline3.Layer = layHI.Name
                    Polyline4 = Polyline3.Mirror(Pt1, Pt2)
                    st = AcDoc.Blocks.Item(blo.Name).AddLine(Polyline4.StartPoint, Polyline4.EndPoint)
                    st.Layer = layHI.Name
                    Polyline8 = AcDoc.Blocks.Item(blo.Name).AddLine(P6a, Polyline4.EndPoint)
                    Polyline8.Layer = layHI.Name
                    Polyline7 = AcDoc.Blocks.Item(blo.Name).AddLine(P5h, Polyline10.EndPoint)
                    Polyline7.Layer = layHI.Name
                Else
                    Polyline9 = AcDoc.Blocks.Item(blo.Name).AddLine(P4h, P5h)
                    Polyline9.Layer = lay.Name
                    Polyline10 = Polyline9.Mirror(Pt1, Pt2)
                    st = AcDoc.Blocks.Item(blo.Name).AddLine(Polyline10.StartPoint, Polyline10.EndPoint)
                    st.Layer = lay.Name
                    Polyline6 = AcDoc.Blocks.Item(blo.Name).AddLine(Pkop2, P6a)
                    Polyline6.Layer = layA.Name
                    st = Polyline6.Mirror(Pt1, Pt2)
                    st = AcDoc.Blocks.Item(blo.Name).AddLine(st.StartPoint, st.EndPoint)
                    st.Layer = layA.Name
                    Polyline3 = AcDoc.Blocks.Item(blo.Name).AddLine(P5h, P6a)
                    Polyline3.Layer = lay.Name
                    Polyline4 = Polyline3.Mirror(Pt1, Pt2)
                    st = AcDoc.Blocks.Item(blo.Name).AddLine(Polyline4.StartPoint, Polyline4.EndPoint)
                    st.Layer = layA.Name
                    Polyline8 = AcDoc.Blocks.Item(blo.Name).AddLine(P6a, Polyline4.EndPoint)
                    Polyline8.Layer = lay.Name
                    Polyline7 = AcDoc.Blocks.Item(blo.Name).AddLine(P5h, Polyline10.EndPoint)
                    Polyline7.Layer = layA.Name
                End If

                ' This overrides the nut-dependent layers chosen above for the three end-edge
                ' lines.
                If Verd And Ueberstand < 0 Then
                    Polyline3.Layer = layHI.Name
                    Polyline4.Layer = layHI.Name
                    Polyline8.Layer = layHI.Name
                End If

                ' Extra edges are drawn only when Verd is off and Abstand(P3h,P1h) exceeds
                ' Abstand(P1h,P2a). They are the line p3–Pkop3, and p2–cir1 and cir1–Pkop1, the
                ' last two each with a mirror.
                If Abstand(P3h, P1h) > Abstand(P1h, P2a) And Not Verd Then
                    Polyline11 = AcDoc.Blocks.Item(blo.Name).AddLine(P2a, Pkop3)
                    Polyline11.Layer = layA.Name
                    Polyline12 = AcDoc.Blocks.Item(blo.Name).AddLine(P6h, P3a)
                    Polyline12.Layer = layA.Name
                    Polyline13 = AcDoc.Blocks.Item(blo.Name).AddLine(P3a, Pkop1)
                    Polyline13.Layer = layA.Name
                    st = Polyline12.Mirror(Pt1, Pt2)
                    st = AcDoc.Blocks.Item(blo.Name).AddLine(st.StartPoint, st.EndPoint)
                    st.Layer = layA.Name
                    st = Polyline13.Mirror(Pt1, Pt2)
                    st = AcDoc.Blocks.Item(blo.Name).AddLine(st.StartPoint, st.EndPoint)
                    st.Layer = layA.Name
                End If
        End Select

        ' The axis line runs from a point Matrix(...)+3 behind pt11 to a point Matrix(14)+3 past
        ' Pt1. For DIN 316mS the value is Matrix(109), or Matrix(41) when Matrix(109) is blank.
        ' Example: Matrix(18)=6, Matrix(14)=40, W=0, pt11=(85,0,0) and Pt1=(100,0,0) give a line
        ' from (76,0,0) to (143,0,0).
        If DIN_Norm = "DIN 316mS" Then
            If Matrix(109).ToString = "" Then
                line1 = AcDoc.Blocks.Item(blo.Name).AddLine(AcDoc.Utility.PolarPoint(pt11, W + PI, Matrix(41) + 3), AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) + 3))
            Else
                line1 = AcDoc.Blocks.Item(blo.Name).AddLine(AcDoc.Utility.PolarPoint(pt11, W + PI, Matrix(109) + 3), AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) + 3))
            End If
        Else
            line1 = AcDoc.Blocks.Item(blo.Name).AddLine(AcDoc.Utility.PolarPoint(pt11, W + PI, Matrix(18) + 3), AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) + 3))
        End If

        ' Only the label fields change to ISO 7380. DIN_Norm keeps "DIN 7380" for the head
        ' selection, and the rebuilt name follows the earlier pattern but has no Timer part.
        If Schraube.sTxt = "DIN 7380" Then
            Schraube.sDIN = "ISO 7380"
            Schraube.sTxt = "ISO 7380"
            sName = "SC_SC_" & Schraube.sTxt & "_" & Matrix(3) & "_" & Matrix(14) & "_" & Schraube.sMat & "_" & Schraube.sOberf & "_" & Nummer
            Schraube.sName = sName
        End If

        line1.Layer = layE.name
        ' Removing "mS" lets the head selection match the base norm. Example: in "DIN 931mS", "mS"
        ' is found at position 8, so Mid keeps the first 7 characters, "DIN 931", which is drawn
        ' with DIN 933.dwg.
        If InStr(1, DIN_Norm, "mS") > 2 Then
            DIN_Norm = Mid(DIN_Norm, 1, (InStr(1, DIN_Norm, "mS") - 1))
        End If


        ' Each case sets the active layer before InsertBlock, and every symbol is inserted into
        ' the screw block rotated by W, with scales taken from Matrix. A norm not listed here gets
        ' no head symbol.
        Select Case DIN_Norm
            Case "DIN 933", "DIN 931", "DIN 6914"  ''Schraubenkopf zeichnen
                AcDoc.ActiveLayer = lay
                strDINkurz = Blocksource & "DIN 933.dwg"
                Sch = AcDoc.Blocks.Item(blo.Name).InsertBlock(pt11, strDINkurz, Matrix(18), Matrix(10) / 2.95, 1, W)

            Case "DIN 912", "DIN 7984"
                AcDoc.ActiveLayer = lay
                strDINkurz = Blocksource & "DIN 912_1.dwg"
                Sch = AcDoc.Blocks.Item(blo.Name).InsertBlock(pt11, strDINkurz, Matrix(18) / 0.625, Matrix(17), 1, W)
                AcDoc.ActiveLayer = layHI
                ' Inbus zeichnen
                strDINkurz = Blocksource & "DIN 912_2.dwg"
                ' This second symbol is placed Matrix(18) back from pt11 along the axis, on layHI.
                Sch = AcDoc.Blocks.Item(blo.Name).InsertBlock(AcDoc.Utility.PolarPoint(pt11, W + PI, Matrix(18)), strDINkurz, Matrix(8) / 0.2625, Matrix(10) / 0.58, 1, W)
            Case "DIN 85 A"
                AcDoc.ActiveLayer = lay
                strDINkurz = Blocksource & "DIN 85 A.dwg"
                Sch = AcDoc.Blocks.Item(blo.Name).InsertBlock(pt11, strDINkurz, Matrix(18) / 0.3, Matrix(17), 1, W)
            Case "DIN 84 A"
                AcDoc.ActiveLayer = lay
                strDINkurz = Blocksource & "DIN 84 A.dwg"
                Sch = AcDoc.Blocks.Item(blo.Name).InsertBlock(pt11, strDINkurz, Matrix(18), Matrix(17), 1, W)
            Case "DIN 7985 A"
                AcDoc.ActiveLayer = lay
                strDINkurz = Blocksource & "DIN 7985 A.dwg"
                Sch = AcDoc.Blocks.Item(blo.Name).InsertBlock(pt11, strDINkurz, Matrix(18), Matrix(17), 1, W)

                AcDoc.ActiveLayer = layHI
                strDINkurz = Blocksource & "DIN 7985 A Gew.dwg"
                Sch = AcDoc.Blocks.Item(blo.Name).InsertBlock(pt11, strDINkurz, Matrix(18), Matrix(17), 1, W)

            Case "DIN Becher"
                AcDoc.ActiveLayer = lay
                strDINkurz = Blocksource & "Becher.dwg"
                Sch = AcDoc.Blocks.Item(blo.Name).InsertBlock(pt11, strDINkurz, Matrix(18), Matrix(17), 1, W)

            Case "DIN 316"

                AcDoc.ActiveLayer = lay
                strDINkurz = Blocksource & "DIN 316.dwg"
                ' Matrix(41) serves as the X scale when it is filled; otherwise Matrix(109) is
                ' used.
                If Matrix(41).ToString <> "" Then
                    Sch = AcDoc.Blocks.Item(blo.Name).InsertBlock(pt11, strDINkurz, Matrix(41), Matrix(13), 1, W)
                Else
                    Sch = AcDoc.Blocks.Item(blo.Name).InsertBlock(pt11, strDINkurz, Matrix(109), Matrix(13), 1, W)
                End If

            Case "DIN 580"
                AcDoc.ActiveLayer = lay
                strDINkurz = Blocksource & "DIN 580.dwg"
                Sch = AcDoc.Blocks.Item(blo.Name).InsertBlock(pt11, strDINkurz, Matrix(18), Matrix(17), 1, W)
            Case "DIN 7380"
                AcDoc.ActiveLayer = lay
                strDINkurz = Blocksource & "ISO 7380.dwg"
                Sch = AcDoc.Blocks.Item(blo.Name).InsertBlock(pt11, strDINkurz, Matrix(18), Matrix(17), 1, W)
                AcDoc.ActiveLayer = layHI

                strDINkurz = Blocksource & "I6kant.dwg"
                Sch = AcDoc.Blocks.Item(blo.Name).InsertBlock(AcDoc.Utility.PolarPoint(pt11, W + PI, Matrix(18)), strDINkurz, Matrix(16), Matrix(16), 1, W)

            Case "DIN 603"
                AcDoc.ActiveLayer = lay
                strDINkurz = Blocksource & "DIN 603 Head.dwg"
                Sch = AcDoc.Blocks.Item(blo.Name).InsertBlock(pt11, strDINkurz, Matrix(18), Matrix(17), 1, W)

                If Kopf_Flach = True Then AcDoc.ActiveLayer = layHI

                ' The checkbox sets the layer of the second DIN 603 symbol, layHI when checked and
                ' layh otherwise, overriding the line above.
                If Check1.CheckState = CheckState.Checked Then
                    AcDoc.ActiveLayer = layHI
                Else
                    AcDoc.ActiveLayer = layh
                End If
                strDINkurz = Blocksource & "DIN 603 4kant.dwg"
                Sch = AcDoc.Blocks.Item(blo.Name).InsertBlock(pt11, strDINkurz, Matrix(139), Matrix(140), 1, W)
        End Select

        ' Attribute_Zuweisen receives the filled Scdef record and the block definition before any
        ' reference to the block is placed.
        Attribute_Zuweisen(Schraube, blo)

        ' The reference is kept in SchraubeBlock, and its placement takes no extra rotation, since
        ' the block content already carries the position and angle W.
        SchraubeBlock = AcDoc.ModelSpace.InsertBlock(pt11, blo.Name, 1, 1, 1, 0)
' Fehler is reached by falling through after success, when Err.Number is 0 and no message appears,
' and by the On Error jump. An error shows its number and description in a system-modal box and is
' cleared before the function exits.
Fehler:
        Select Case Err.Number
            Case 0
            Case Else
                MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txScrewdesigner & " - Metrisch")
                Err.Clear()
                Exit Function
        End Select

    End Function
End Class
