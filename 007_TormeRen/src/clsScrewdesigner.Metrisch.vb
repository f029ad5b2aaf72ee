' Draws a metric screw as a new block definition in the active BricsCAD document, then places one
' reference to it in model space. Metrisch reads the head type from Text_Kopf and the stack
' heights D1 to D6 from the form, and names the block from the standard, the Matrix dimensions,
' material, surface, the timer and Nummer. It then chooses one of two line-drawing branches by
' standard key. In each branch a side line is drawn once and mirrored across the axis Pt1–Pt2, so
' the outline is symmetric about that axis. Head drawings from Blocksource are inserted into the
' block, attributes are filled by Attribute_Zuweisen, and any runtime error ends at Fehler with a
' message box.
Imports TormeRen.Common
Imports Bricscad.ApplicationServices
Imports BricscadDb
Imports BricscadGeometry

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The work is done through side effects: the block definition, its model-space reference in
    ''' SchraubeBlock, and Matrix(19), which is rewritten in the caller's array because Matrix is
    ''' ByRef. W is an angle in radians, as its use with Math.Cos and Math.Sin shows. Matrix is read
    ''' at indices 2, 3, 4, 10, 11, 13 to 20, 41, 109, 139 and 140. The sign of Ueberstand chooses
    ''' where the thread line begins. Verd decides whether the head is drawn as separate segments or
    ''' as one outer line.
    ''' </summary>
    Public Function Metrisch(ByRef Pt1, ByRef Pt2, ByRef W As Double, ByRef Verd As Boolean,
                             ByRef Ueberstand As Double,
                             ByRef Matrix)
        Dim ll As Short
        Dim L1 As AcadLine
        Dim D(6) As Double
        Dim Pt00
        Dim Tast As Short
        Dim i As Short
        Dim SB As AcadBlockReference
        Dim L2 As AcadLine, L3 As AcadLine, L4 As AcadLine, L5 As AcadLine, L6 As AcadLine, L7 As AcadLine
        Dim L8 As AcadLine, L10 As AcadLine, L11 As AcadLine, L12 As AcadLine, L12m As AcadLine, L13 As AcadLine
        Dim L14 As AcadLine, L15 As AcadLine, Lm As AcadLine
        Dim Layer_Empty As Object = Nothing
        Dim Kennung As Object = Nothing
        Dim Pt111, Pt8, Pt9, Pt10, ptd11, Ptd, Pt3, Pt4, Pt5, Pt6, Pt7
        Dim Pt22 As Object = Nothing
        Dim Pt0(2) As Double
        Dim Pg(2) As Double
        Dim Pd11(2) As Double
        Dim Pd(2) As Double
        Dim P22(2) As Double
        Dim P3(2) As Double
        Dim P4(2) As Double
        Dim P5(2) As Double
        Dim P6(2) As Double
        Dim P7(2) As Double
        Dim P8(2) As Double
        Dim P9(2) As Double
        Dim P10(2) As Double
        Dim schraube_block_dwg As String
        Dim sDef As New Scdef
        Dim SC As AcadBlock = Nothing
        Dim SchNam As String
        Dim TabTxt As String
        Dim Txt1 As String

        ' Tast becomes 0 when neither text field contains "utmutter", 5 for Text_M_1 and 6 for
        ' Text_M_2; when both match, the later test wins and the value is 6.
        Tast = 0
        ' Normal completion also falls through to the Fehler label, where Err.Number is 0 and
        ' nothing is shown. An error anywhere jumps there and skips every later drawing step.
        On Error GoTo Fehler
        ' Only the layer names are used here: schl, sch and hcha for contour and inner lines, and
        ' cha for the centre line L1.
        Dim schl As BricscadDb.AcadLayer = Layer("S", "E", 0)
        Dim sch As BricscadDb.AcadLayer = Layer("S", "HI", 0)
        Dim hch As BricscadDb.AcadLayer = Layer("S", "C", 0)
        Dim hcha As BricscadDb.AcadLayer = Layer("S", "HA", 0)
        Dim cha As Object = Layer("S", "Ce", 0)
        ' Because Matrix is passed ByRef, this change stays in the caller's array, so a "GT/St"
        ' material also gets "Stahl " & Matrix(11) below.
        If Matrix(19) = "GT/St" Then Matrix(19) = "St"
        Txt1 = Text_Kopf.Text
        ' These two display names are mapped to the keys that the later Select Case blocks compare
        ' against. Any other header text is kept as it is.
        Select Case Txt1
            Case "Becherschrauben"
                Txt1 = "DIN Becher"
            Case "Linsenschrauben mit Innensechskant ISO 7380"
                Txt1 = "DIN 7380"
        End Select
        sDef.sTxt = Txt1
        ' Mid keeps the text from "DIN" onwards, so "Sechskantschrauben DIN 933" becomes "DIN
        ' 933". If "DIN" is absent, ll is 0 and Mid with start 0 throws, which ends at Fehler.
        ll = InStr(1, Txt1, "DIN")

        Txt1 = Mid(Txt1, ll)
        If InStr(1, Text_M_1.Text, "utmutter") > 0 Then Tast = 5
        If InStr(1, Text_M_2.Text, "utmutter") > 0 Then Tast = 6
        D(1) = Convert.ToDouble(D1.Text)
        D(2) = Convert.ToDouble(D2.Text)
        D(3) = Convert.ToDouble(D3.Text)
        D(4) = Convert.ToDouble(D4.Text)
        D(5) = Convert.ToDouble(D5.Text)
        D(6) = Convert.ToDouble(D6.Text)
        ' The nut's own height is zeroed here so that it is not added into the Pt22 distance
        ' below.
        If InStr(1, Text_M_1.Text, "utmutter") > 0 Then D(5) = 0.0
        If InStr(1, Text_M_2.Text, "utmutter") > 0 Then D(6) = 0.0
        ' Pt0 is Pt1 moved back along W by D(1)+D(2). For example, Pt1=(100,50,0), W=0, D1=10 and
        ' D2=5 give Pt0=(85,50,0). Pt0 is both the block base point and its insertion point.
        Pt0(0) = Pt1(0) - (Math.Cos(W) * (D(1) + D(2)))
        Pt0(1) = Pt1(1) - (Math.Sin(W) * (D(1) + D(2)))
        Pt0(2) = Pt1(2)
        TabTxt = Tab_SC.Text
        sDef.sTab = TabTxt
        sDef.sDIN = Txt1
        sDef.sü = Ueberstand
        sDef.sBN = Matrix(2)
        sDef.sD = Matrix(3)
        sDef.sL = Matrix(14)
        If Matrix(19) = "St" Then
            sDef.sMat = "Stahl " & Matrix(11)
        Else
            sDef.sMat = Matrix(19)
        End If
        sDef.sOberf = Matrix(20)
        sDef.SNR = 0
        ' Except for DIN 603, a Matrix(15) above 6 adds "mS" to the key, which moves the standard
        ' into the second geometry branch. For example, DIN 912 with Matrix(15)=20 becomes "DIN
        ' 912mS", while 6 or an empty or missing value keeps "DIN 912".
        If Txt1 <> "DIN 603" Then
            If Not IsNothing(Matrix(15)) Then
                If Matrix(15).ToString <> "" Then
                    If Matrix(15) > 6 Then Txt1 = Txt1 & "mS"
                End If
            End If
        End If
        ' Whole seconds from DateAndTime.Timer plus Nummer make the block name differ between
        ' calls with the same screw data.
        SchNam = "SC_SC_" & Txt1 & "_" & Matrix(3) & "_" & Matrix(14) & "_" & sDef.sMat & "_" & sDef.sOberf & "_" & Fix(DateAndTime.Timer) & "_" & Nummer
        sDef.sName = SchNam

        ' In the first branch, the shank line runs from Ptd to P22 and the tip chamfer ends at the
        ' screw length Matrix(14).
        Select Case Txt1
            Case "DIN 933", "DIN 912", "DIN 7984", "DIN 85 A", "DIN 84 A", "DIN 7985 A", "DIN Becher", "DIN 316mS", "DIN 580mS", "DIN 7380"
                SC = AcDoc.Blocks.Add(Pt0, SchNam)
                ' Pt111 is Pt0 shifted Matrix(13)/2 to the left of direction W. Pt00 is Pt111
                ' advanced by the length Matrix(14), and ptd11 is Pt1 shifted sideways by the same
                ' amount.
                Pt111 = AcDoc.Utility.PolarPoint(Pt0, W + (Math.PI / 2), Matrix(13) / 2)
                Pt00 = AcDoc.Utility.PolarPoint(Pt111, W, Matrix(14))
                ptd11 = AcDoc.Utility.PolarPoint(Pt1, W + (Math.PI / 2), Matrix(13) / 2)
                ' With a negative Ueberstand, Ptd coincides with Pt3, Matrix(13)/8 short of the
                ' end. Otherwise Ptd lies D(1)+D(2)+Abstand(Pt1,Pt2) past Pt111. For example, with
                ' Matrix(14)=40, D1=10, D2=5 and a distance of 20, Ptd is 5 back from Pt00, which
                ' is 35 past Pt111 and 20 past ptd11.
                If Ueberstand < 0 Then
                    Ptd = AcDoc.Utility.PolarPoint(Pt111, W, Matrix(14) - Matrix(13) / 8)
                Else
                    Ptd = AcDoc.Utility.PolarPoint(Pt00, W - Math.PI, Matrix(14) - D(1) - D(2) - Abstand(Pt1, Pt2))
                End If
                ' Tast can only be 0, 5 or 6, so Pt22 is always set. For 6, D(6) is left out of
                ' the sum, and it has already been zeroed in that case.
                Select Case Tast
                    Case 0, 5
                        Pt22 = AcDoc.Utility.PolarPoint(Ptd, W, D(3) + D(4) + D(5) + D(6))
                    Case 6
                        Pt22 = AcDoc.Utility.PolarPoint(Ptd, W, D(3) + D(4) + D(5))
                End Select
                ' Pt3 and Pt7 are the tip chamfer ends. Pt7 moves inward by
                ' (Matrix(13)-Matrix(4))/2 and then forward by Matrix(13)/8. With Matrix(13)=8 and
                ' Matrix(14)=40, Pt3 is 39 along and Pt7 is 40 along.
                Pt3 = AcDoc.Utility.PolarPoint(Pt111, W, Matrix(14) - Matrix(13) / 8)
                ' Pt4, Pt5 and Pt6 sit inward by (Matrix(13)-Matrix(4))/2, which puts them half of
                ' Matrix(4) from the axis.
                Pt4 = AcDoc.Utility.PolarPoint(ptd11, W - (Math.PI / 2), (Matrix(13) - Matrix(4)) / 2)
                Pt5 = AcDoc.Utility.PolarPoint(Ptd, W - (Math.PI / 2), (Matrix(13) - Matrix(4)) / 2)
                Pt6 = AcDoc.Utility.PolarPoint(Pt22, W - (Math.PI / 2), (Matrix(13) - Matrix(4)) / 2)
                Pt7 = AcDoc.Utility.PolarPoint(Pt3, W - (Math.PI / 2), (Matrix(13) - Matrix(4)) / 2)
                Pt7 = AcDoc.Utility.PolarPoint(Pt7, W, Matrix(13) / 8)
                ' The PolarPoint results are copied into the fixed Double(2) arrays that are
                ' passed to AddLine, one X, Y, Z component per pass.
                For i = 0 To 2
                    Pg(i) = Pt111(i)
                    Pd11(i) = ptd11(i)
                    Pd(i) = Ptd(i)
                    P22(i) = Pt22(i)
                    P3(i) = Pt3(i)
                    P4(i) = Pt4(i)
                    P5(i) = Pt5(i)
                    P6(i) = Pt6(i)
                    P7(i) = Pt7(i)
                Next
                'Schraubenkopf
                If Verd = False Then
                    ' Each segment takes its opposite-side partner from the endpoints of its
                    ' mirror across the line Pt1–Pt2. That partner is added to the block on the
                    ' same layer.
                    L2 = AcDoc.Blocks.Item(SC.Name).AddLine(Pg, Pd11)
                    L2.Layer = sch.Name
                    Lm = L2.Mirror(Pt1, Pt2)
                    Lm = AcDoc.Blocks.Item(SC.Name).AddLine(Lm.StartPoint, Lm.EndPoint)
                    Lm.Layer = sch.Name
                    L11 = AcDoc.Blocks.Item(SC.Name).AddLine(Pd11, Pd)
                    L11.Layer = schl.Name
                    Lm = L11.Mirror(Pt1, Pt2)
                    Lm = AcDoc.Blocks.Item(SC.Name).AddLine(Lm.StartPoint, Lm.EndPoint)
                    Lm.Layer = schl.Name
                    L13 = AcDoc.Blocks.Item(SC.Name).AddLine(P4, P5)
                    L13.Layer = hcha.Name
                    Lm = L13.Mirror(Pt1, Pt2)
                    Lm = AcDoc.Blocks.Item(SC.Name).AddLine(Lm.StartPoint, Lm.EndPoint)
                    Lm.Layer = hcha.Name
                    'Schraubengewinde
                    If Tast > 0 Then
                        L12 = AcDoc.Blocks.Item(SC.Name).AddLine(P3, P7)
                        L12.Layer = sch.Name
                        L12m = L12.Mirror(Pt1, Pt2)
                        Lm = AcDoc.Blocks.Item(SC.Name).AddLine(L12m.StartPoint, L12m.EndPoint)
                        Lm.Layer = sch.Name
                        L3 = AcDoc.Blocks.Item(SC.Name).AddLine(P7, L12m.EndPoint)
                        L3.Layer = sch.Name
                    Else
                        L15 = AcDoc.Blocks.Item(SC.Name).AddLine(P6, P7)
                        L15.Layer = hcha.Name
                        Lm = L15.Mirror(Pt1, Pt2)
                        Lm = AcDoc.Blocks.Item(SC.Name).AddLine(Lm.StartPoint, Lm.EndPoint)
                        Lm.Layer = hcha.Name
                        L12 = AcDoc.Blocks.Item(SC.Name).AddLine(P3, P7)
                        L12.Layer = schl.Name
                        L12m = L12.Mirror(Pt1, Pt2)
                        Lm = AcDoc.Blocks.Item(SC.Name).AddLine(L12m.StartPoint, L12m.EndPoint)
                        Lm.Layer = schl.Name
                        L3 = AcDoc.Blocks.Item(SC.Name).AddLine(P7, L12m.EndPoint)
                        L3.Layer = schl.Name
                    End If

                Else
                    ' With Verd set, one outer line from Pg to P22 replaces the head segments, and
                    ' the inner lines from P4 to P5 are not drawn.
                    L2 = AcDoc.Blocks.Item(SC.Name).AddLine(Pg, P22)
                    L2.Layer = sch.Name
                    Lm = L2.Mirror(Pt1, Pt2)
                    Lm = AcDoc.Blocks.Item(SC.Name).AddLine(Lm.StartPoint, Lm.EndPoint)
                    Lm.Layer = sch.Name
                    L12 = AcDoc.Blocks.Item(SC.Name).AddLine(P3, P7)
                    L12.Layer = sch.Name
                    L12m = L12.Mirror(Pt1, Pt2)
                    L3 = AcDoc.Blocks.Item(SC.Name).AddLine(P7, L12m.EndPoint)
                    L3.Layer = sch.Name
                    ' When Ueberstand is 0 or negative, these tip lines stay on sch. Only a
                    ' positive Ueberstand moves them according to Tast.
                    If Ueberstand > 0 Then
                        If Tast > 0 Then
                            L12.Layer = sch.Name
                            L12m.Layer = sch.Name
                            L3.Layer = sch.Name
                        Else
                            L12.Layer = schl.Name
                            L12m.Layer = schl.Name
                            L15 = AcDoc.Blocks.Item(SC.Name).AddLine(P6, P7)
                            L15.Layer = hcha.Name
                            Lm = L15.Mirror(Pt1, Pt2)
                            Lm = AcDoc.Blocks.Item(SC.Name).AddLine(Lm.StartPoint, Lm.EndPoint)
                            Lm.Layer = hcha.Name
                            L3.Layer = schl.Name
                        End If
                    End If
                End If
                ' This shank line from Pd to P22 and its mirror are drawn whatever Verd is, and
                ' always on sch.
                L10 = AcDoc.Blocks.Item(SC.Name).AddLine(Pd, P22)
                L10.Layer = sch.Name
                Lm = L10.Mirror(Pt1, Pt2)
                Lm = AcDoc.Blocks.Item(SC.Name).AddLine(Lm.StartPoint, Lm.EndPoint)
                Lm.Layer = sch.Name
                ' L5 closes the tip by joining P3 to the mirrored end of L8 across the axis. Later
                ' steps change L5's layer without redrawing it.
                If Tast > 0 Then
                    L8 = AcDoc.Blocks.Item(SC.Name).AddLine(P22, P3)
                    L8.Layer = sch.Name
                    L4 = L8.Mirror(Pt1, Pt2)
                    L5 = AcDoc.Blocks.Item(SC.Name).AddLine(P3, L4.EndPoint)
                    L5.Layer = sch.Name
                Else
                    L8 = AcDoc.Blocks.Item(SC.Name).AddLine(P22, P3)
                    L8.Layer = schl.Name
                    L4 = L8.Mirror(Pt1, Pt2)
                    L5 = AcDoc.Blocks.Item(SC.Name).AddLine(P3, L4.EndPoint)
                    L5.Layer = hcha.Name
                End If
                'Ende Schraubenkopf und Gewinde
                If Ueberstand < 0 And Verd Then
                    L5.Layer = sch.Name
                End If
            ' In the second branch the thread has length Matrix(15), measured back from the screw
            ' end, and extra lines mark where the thread starts.
            Case "DIN 931mS", "DIN 912mS", "DIN 7984mS", "DIN 7380mS", "DIN 603", "DIN 6914mS"
                SC = AcDoc.Blocks.Add(Pt0, SchNam)

                Pt111 = AcDoc.Utility.PolarPoint(Pt0, W + (Math.PI / 2), Matrix(13) / 2)
                Pt00 = AcDoc.Utility.PolarPoint(Pt111, W, Matrix(14))

                ptd11 = AcDoc.Utility.PolarPoint(Pt1, W + (Math.PI / 2), Matrix(13) / 2)

                If Ueberstand < 0 Then
                    Ptd = AcDoc.Utility.PolarPoint(Pt111, W, Matrix(14) - Matrix(13) / 8)
                Else
                    Ptd = AcDoc.Utility.PolarPoint(Pt00, W - Math.PI, Matrix(14) - D(1) - D(2) - Abstand(Pt1, Pt2))
                End If

                Select Case Tast
                    Case 0, 5

                        Pt22 = AcDoc.Utility.PolarPoint(Ptd, W, D(3) + D(4) + D(5) + D(6))
                    Case 6

                        Pt22 = AcDoc.Utility.PolarPoint(Ptd, W, D(3) + D(4) + D(5))
                End Select
                Pt3 = AcDoc.Utility.PolarPoint(Pt111, W, Matrix(14) - Matrix(13) / 8)
                ' Pt5 marks the start of the thread. For example, Matrix(14)=40 and Matrix(15)=20
                ' put it 20 past Pt111.
                Pt5 = AcDoc.Utility.PolarPoint(Pt111, W, Matrix(14) - Matrix(15))


                ' Direction W-π combined with a negative distance moves Pt4 forward along W by
                ' (Matrix(13)-Matrix(4))/2 from Pt5. Pt10 is Matrix(13) inward from Pt5, which
                ' places it on the opposite outer edge.
                Pt4 = AcDoc.Utility.PolarPoint(Pt5, W - Math.PI, -(Matrix(13) - Matrix(4)) / 2)
                Pt6 = AcDoc.Utility.PolarPoint(Pt5, W - (Math.PI / 2), (Matrix(13) - Matrix(4)) / 2)
                Pt7 = AcDoc.Utility.PolarPoint(Pt3, W - (Math.PI / 2), (Matrix(13) - Matrix(4)) / 2)
                Pt7 = AcDoc.Utility.PolarPoint(Pt7, W, Matrix(13) / 8)
                Pt8 = AcDoc.Utility.PolarPoint(Ptd, W - (Math.PI / 2), (Matrix(13) - Matrix(4)) / 2)
                Pt9 = AcDoc.Utility.PolarPoint(Pt22, W - (Math.PI / 2), (Matrix(13) - Matrix(4)) / 2)
                Pt10 = AcDoc.Utility.PolarPoint(Pt5, W - (Math.PI / 2), Matrix(13))
                ' These shifts come after Pt3, Pt5 and the other points are computed, so for DIN
                ' 603 only the head lines that start at Pg and Pd11 begin Matrix(139) further
                ' along W.
                If Txt1 = "DIN 603" Then
                    Pt111 = AcDoc.Utility.PolarPoint(Pt111, W, Matrix(139))
                    ptd11 = AcDoc.Utility.PolarPoint(ptd11, W, Matrix(139))
                End If
                For i = 0 To 2
                    Pg(i) = Pt111(i)
                    Pd11(i) = ptd11(i)
                    Pd(i) = Ptd(i)
                    P22(i) = Pt22(i)
                    P3(i) = Pt3(i)
                    P4(i) = Pt4(i)
                    P5(i) = Pt5(i)
                    P6(i) = Pt6(i)
                    P7(i) = Pt7(i)
                    P8(i) = Pt8(i)
                    P9(i) = Pt9(i)
                    P10(i) = Pt10(i)
                Next
                'Schraubenkopf
                If Verd = False Then
                    L2 = AcDoc.Blocks.Item(SC.Name).AddLine(Pg, Pd11)
                    L2.Layer = sch.Name
                    Lm = L2.Mirror(Pt1, Pt2)
                    Lm = AcDoc.Blocks.Item(SC.Name).AddLine(Lm.StartPoint, Lm.EndPoint)
                    Lm.Layer = sch.Name
                    L11 = AcDoc.Blocks.Item(SC.Name).AddLine(Pd11, Pd)
                    L11.Layer = schl.Name
                    Lm = L11.Mirror(Pt1, Pt2)
                    Lm = AcDoc.Blocks.Item(SC.Name).AddLine(Lm.StartPoint, Lm.EndPoint)
                    Lm.Layer = schl.Name
                Else
                    L2 = AcDoc.Blocks.Item(SC.Name).AddLine(Pg, P22)
                    L2.Layer = sch.Name
                    Lm = L2.Mirror(Pt1, Pt2)
                    Lm = AcDoc.Blocks.Item(SC.Name).AddLine(Lm.StartPoint, Lm.EndPoint)
                    Lm.Layer = sch.Name
                End If
                L10 = AcDoc.Blocks.Item(SC.Name).AddLine(Pd, P22)
                L10.Layer = sch.Name
                Lm = L10.Mirror(Pt1, Pt2)
                Lm = AcDoc.Blocks.Item(SC.Name).AddLine(Lm.StartPoint, Lm.EndPoint)
                Lm.Layer = sch.Name
                'Schraubengewinde
                If Tast > 0 Then
                    L8 = AcDoc.Blocks.Item(SC.Name).AddLine(P22, P3)
                    L8.Layer = sch.Name
                    L4 = L8.Mirror(Pt1, Pt2)
                    Lm = AcDoc.Blocks.Item(SC.Name).AddLine(L4.StartPoint, L4.EndPoint)
                    Lm.Layer = sch.Name
                    L12 = AcDoc.Blocks.Item(SC.Name).AddLine(P3, P7)
                    L12.Layer = sch.Name
                    L12m = L12.Mirror(Pt1, Pt2)
                    Lm = AcDoc.Blocks.Item(SC.Name).AddLine(L12m.StartPoint, L12m.EndPoint)
                    Lm.Layer = sch.Name
                    L3 = AcDoc.Blocks.Item(SC.Name).AddLine(P7, L12m.EndPoint)
                    L3.Layer = sch.Name
                    L5 = AcDoc.Blocks.Item(SC.Name).AddLine(P3, L4.EndPoint)
                    L5.Layer = sch.Name
                Else
                    L8 = AcDoc.Blocks.Item(SC.Name).AddLine(P22, P3)
                    L8.Layer = schl.Name
                    L4 = L8.Mirror(Pt1, Pt2)
                    Lm = AcDoc.Blocks.Item(SC.Name).AddLine(L4.StartPoint, L4.EndPoint)
                    Lm.Layer = schl.Name
                    L15 = AcDoc.Blocks.Item(SC.Name).AddLine(P9, P7)
                    L15.Layer = hcha.Name
                    Lm = L15.Mirror(Pt1, Pt2)
                    Lm = AcDoc.Blocks.Item(SC.Name).AddLine(Lm.StartPoint, Lm.EndPoint)
                    Lm.Layer = hcha.Name
                    L12 = AcDoc.Blocks.Item(SC.Name).AddLine(P3, P7)
                    L12.Layer = schl.Name
                    L12m = L12.Mirror(Pt1, Pt2)
                    Lm = AcDoc.Blocks.Item(SC.Name).AddLine(L12m.StartPoint, L12m.EndPoint)
                    Lm.Layer = schl.Name
                    L3 = AcDoc.Blocks.Item(SC.Name).AddLine(P7, L12m.EndPoint)
                    L3.Layer = schl.Name
                    L5 = AcDoc.Blocks.Item(SC.Name).AddLine(P3, L4.EndPoint)
                    L5.Layer = hcha.Name
                End If
                'Ende Schraubenkopf und Gewinde
                If Verd And Ueberstand < 0 Then
                    L12.Layer = sch.Name
                    L12m.Layer = sch.Name
                    L3.Layer = sch.Name
                End If
                ' The thread-start lines are drawn only when Pd lies farther from Pg than the
                ' thread start P5, and only when Verd is not set. L14 spans the full width from P5
                ' to P10, and L6 and L7 form the inner step from P4 through P6 to P8.
                If Abstand(Pd, Pg) > Abstand(Pg, P5) And Not Verd Then
                    L14 = AcDoc.Blocks.Item(SC.Name).AddLine(P5, P10)
                    L14.Layer = hcha.Name
                    L6 = AcDoc.Blocks.Item(SC.Name).AddLine(P4, P6)
                    L6.Layer = hcha.Name
                    L7 = AcDoc.Blocks.Item(SC.Name).AddLine(P6, P8)
                    L7.Layer = hcha.Name
                    Lm = L6.Mirror(Pt1, Pt2)
                    Lm = AcDoc.Blocks.Item(SC.Name).AddLine(Lm.StartPoint, Lm.EndPoint)
                    Lm.Layer = hcha.Name
                    Lm = L7.Mirror(Pt1, Pt2)
                    Lm = AcDoc.Blocks.Item(SC.Name).AddLine(Lm.StartPoint, Lm.EndPoint)
                    Lm.Layer = hcha.Name
                End If
        End Select
        ' The DIN 316 centre line uses Matrix(41) when that field has text, else Matrix(109),
        ' as the insert below does.
        If Txt1 = "DIN 316mS" Then
            If Matrix(41).ToString <> "" Then
                L1 = AcDoc.Blocks.Item(SC.Name).AddLine(AcDoc.Utility.PolarPoint(Pt0, W + Math.PI, Matrix(41) + 3), AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) + 3))
            Else
                L1 = AcDoc.Blocks.Item(SC.Name).AddLine(AcDoc.Utility.PolarPoint(Pt0, W + Math.PI, Matrix(109) + 3), AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) + 3))
            End If
        Else
            ' The centre line runs from Matrix(18)+3 behind Pt0 to Matrix(14)+3 beyond Pt1. For
            ' example, Matrix(18)=5 and Matrix(14)=40 give 8 behind and 43 beyond.
            L1 = AcDoc.Blocks.Item(SC.Name).AddLine(AcDoc.Utility.PolarPoint(Pt0, W + Math.PI, Matrix(18) + 3), AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) + 3))
        End If
        ' Only sDef is renamed, and its name is rebuilt without the timer part. The block keeps
        ' the name it was created with.
        If sDef.sTxt = "DIN 7380" Then
            sDef.sDIN = "ISO 7380"
            sDef.sTxt = "ISO 7380"
            SchNam = "SC_SC_" & sDef.sTxt & "_" & Matrix(3) & "_" & Matrix(14) & "_" & sDef.sMat & "_" & sDef.sOberf & "_" & Nummer
            sDef.sName = SchNam
        End If
        ' cha is declared Object, so its name is read by late binding.
        L1.Layer = cha.name
        ' Removing "mS" lets the insert selection match the base standard. "DIN 912mS" has "mS" at
        ' position 8, so Mid(1, 7) gives "DIN 912". The test for a position above 2 leaves keys
        ' without the suffix unchanged.
        If InStr(1, Txt1, "mS") > 2 Then Txt1 = Mid(Txt1, 1, InStr(1, Txt1, "mS") - 1)

        ' Each head drawing is inserted into the block at Pt0, rotated by W, on the layer made
        ' active just before. Its X and Y scales come from the listed Matrix values and divisors.
        ' DIN 931 and DIN 6914 share the DIN 933 drawing.
        Select Case Txt1
            Case "DIN 933", "DIN 931", "DIN 6914"
                AcDoc.ActiveLayer = schl
                schraube_block_dwg = Blocksource & "DIN 933.dwg"
                SB = AcDoc.Blocks.Item(SC.Name).InsertBlock(Pt0, schraube_block_dwg, Matrix(18), Matrix(10) / (2.95), 1, W)
            Case "DIN 912", "DIN 7984"
                AcDoc.ActiveLayer = schl
                schraube_block_dwg = Blocksource & "DIN 912_1.dwg"
                ' The second drawing is placed Matrix(18) behind Pt0 along W, on sch.
                SB = AcDoc.Blocks.Item(SC.Name).InsertBlock(Pt0, schraube_block_dwg, Matrix(18) / (5 / 8), Matrix(17), 1, W)
                AcDoc.ActiveLayer = sch
                schraube_block_dwg = Blocksource & "DIN 912_2.dwg"
                SB = AcDoc.Blocks.Item(SC.Name).InsertBlock(AcDoc.Utility.PolarPoint(Pt0, W + Math.PI, Matrix(18)), schraube_block_dwg, Matrix(8) / (0.2625), Matrix(10) / (0.58), 1, W)
            Case "DIN 85 A"
                AcDoc.ActiveLayer = schl
                schraube_block_dwg = Blocksource & "DIN 85 A.dwg"
                SB = AcDoc.Blocks.Item(SC.Name).InsertBlock(Pt0, schraube_block_dwg, Matrix(18) / (0.3), Matrix(17), 1, W)
            Case "DIN 84 A"
                AcDoc.ActiveLayer = schl
                schraube_block_dwg = Blocksource & "DIN 84 A.dwg"
                SB = AcDoc.Blocks.Item(SC.Name).InsertBlock(Pt0, schraube_block_dwg, Matrix(18), Matrix(17), 1, W)
            Case "DIN 7985 A"
                AcDoc.ActiveLayer = schl
                schraube_block_dwg = Blocksource & "DIN 7985 A.dwg"
                SB = AcDoc.Blocks.Item(SC.Name).InsertBlock(Pt0, schraube_block_dwg, Matrix(18), Matrix(17), 1, W)
                AcDoc.ActiveLayer = sch
                schraube_block_dwg = Blocksource & "DIN 7985 A Gew.dwg"
                SB = AcDoc.Blocks.Item(SC.Name).InsertBlock(Pt0, schraube_block_dwg, Matrix(18), Matrix(17), 1, W)
            Case "DIN Becher"
                AcDoc.ActiveLayer = schl
                schraube_block_dwg = Blocksource & "Becher.dwg"
                SB = AcDoc.Blocks.Item(SC.Name).InsertBlock(Pt0, schraube_block_dwg, Matrix(18), Matrix(17), 1, W)
            ' DIN 316 scales along X by Matrix(41) when that field has text, and by Matrix(109)
            ' otherwise, in the same way as its centre line above.
            Case "DIN 316"
                AcDoc.ActiveLayer = schl
                schraube_block_dwg = Blocksource & "DIN 316.dwg"
                If Matrix(41).ToString <> "" Then
                    SB = AcDoc.Blocks.Item(SC.Name).InsertBlock(Pt0, schraube_block_dwg, Matrix(41), Matrix(13), 1, W)
                Else
                    SB = AcDoc.Blocks.Item(SC.Name).InsertBlock(Pt0, schraube_block_dwg, Matrix(109), Matrix(13), 1, W)
                End If
            Case "DIN 580"
                AcDoc.ActiveLayer = schl
                schraube_block_dwg = Blocksource & "DIN 580.dwg"
                SB = AcDoc.Blocks.Item(SC.Name).InsertBlock(Pt0, schraube_block_dwg, Matrix(18), Matrix(17), 1, W)

            Case "DIN 7380"
                AcDoc.ActiveLayer = schl
                schraube_block_dwg = Blocksource & "ISO 7380.dwg"
                SB = AcDoc.Blocks.Item(SC.Name).InsertBlock(Pt0, schraube_block_dwg, Matrix(18), Matrix(17), 1, W)
                AcDoc.ActiveLayer = sch
                schraube_block_dwg = Blocksource & "I6kant.dwg"
                SB = AcDoc.Blocks.Item(SC.Name).InsertBlock(AcDoc.Utility.PolarPoint(Pt0, W + Math.PI, Matrix(18)), schraube_block_dwg, Matrix(16), Matrix(16), 1, W)
            Case "DIN 603"
                AcDoc.ActiveLayer = schl
                schraube_block_dwg = Blocksource & "DIN 603 Head.dwg"
                SB = AcDoc.Blocks.Item(SC.Name).InsertBlock(Pt0, schraube_block_dwg, Matrix(18), Matrix(17), 1, W)
                If Kennung = True Then AcDoc.ActiveLayer = sch
                ' The square-neck drawing goes on sch when Check1 is ticked and on schl otherwise.
                If Check1.CheckState = CheckState.Checked Then
                    AcDoc.ActiveLayer = sch
                Else
                    AcDoc.ActiveLayer = schl
                End If
                schraube_block_dwg = Blocksource & "DIN 603 4kant.dwg"
                SB = AcDoc.Blocks.Item(SC.Name).InsertBlock(Pt0, schraube_block_dwg, Matrix(139), Matrix(140), 1, W)
        End Select
        ' Attributes are filled from sDef before the block is placed once in model space at Pt0,
        ' at unit scale and zero rotation, because the rotation is already built into the block's
        ' contents.
        Attribute_Zuweisen(sDef, SC)
        SchraubeBlock = AcDoc.ModelSpace.InsertBlock(Pt0, SC.Name, 1, 1, 1, 0.0)
Fehler:
        ' Err.Clear resets the error state after the message, so the caller does not see the
        ' error.
        If Err.Number Then
            MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal, txScrewdesigner & " - Metrisch")
            Err.Clear()
        End If
    End Function

End Class
