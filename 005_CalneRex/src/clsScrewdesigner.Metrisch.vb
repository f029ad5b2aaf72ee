' Builds a named ZWCAD block that draws a metric screw from two points, an angle W and a parameter
' array, then inserts that block into model space. It reads six lengths and several texts from the
' form's controls, reduces the head text to a designation such as "DIN 912", and lets that
' designation choose one of two outline layouts. Each outline point is a polar offset from a base
' point, FixPoint. One half of the outline is drawn, and lines are added from copies mirrored
' across Pt1–Pt2. A centre line and head drawings from Blocksource follow, then Attribute_Zuweisen
' is called and the block is inserted. The form, AcDoc, Blocksource, Nummer and SchraubeBlock are
' shared with the rest of the class, and every error goes to the MetrischError handler.
Imports System.Math
Imports ZWCAD

Partial Public Class clsScrewdesigner
    Inherits UserControl

    ''' <summary>
    ''' Pt1 and Pt2 are indexed 0 to 2 as coordinates, and they also form the mirror axis. W is an
    ''' angle in radians, used by Cos, Sin and PolarPoint. Verd chooses between the two outline
    ''' variants. The sign of Ueberstand chooses how PtM2 is placed. Matrix is indexed late-bound,
    ''' so its elements are converted wherever they are used. The inserted reference is stored in
    ''' SchraubeBlock.
    ''' </summary>
    Function Metrisch(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix As Object) As Object
        ' Stays 0 unless a nut text box contains "utmutter": 5 for Text_M_1, 6 for Text_M_2. It
        ' controls the length to PtH3 and which layers the end lines get.
        Dim Zaehler As Short
        Dim MyDXFCode As Short
        Dim myLine As ZcadLine
        Dim PtEnde As Object
        Dim AnzPts As Short
        Dim BlockRef As ZcadBlockReference
        Dim myHeadLine As ZcadLine
        Dim myLine10 As ZcadLine
        Dim myNutLine As ZcadLine
        Dim myLine4 As ZcadLine
        Dim myLine1 As ZcadLine
        Dim myLine2 As ZcadLine
        Dim myLine3 As ZcadLine
        Dim myLine5 As ZcadLine
        Dim myNutLine2 As ZcadLine
        Dim myNutLine3 As ZcadLine
        Dim myKopfLine1 As ZcadLine
        Dim myKopfLine2 As ZcadLine
        Dim HeadLines As ZcadLine
        Dim myKernLine As ZcadLine
        Dim myMirrorLine As ZcadLine
        Dim SL3Layer As Object
        Dim HeadLayer As ZcadLayer
        Dim NutLayer As ZcadLayer
        Dim Kopflinien As Object = Nothing
        Dim aktLayer As Object = Nothing
        Dim SL2Layer As ZcadLayer
        Dim SL1Layer As ZcadLayer
        Dim PtH1 As Object
        Dim PtKant4 As Object
        Dim PtKant5 As Object
        Dim PtKant8 As Object
        Dim PtH2 As Object
        Dim PtM2 As Object
        Dim PtM3 As Object
        Dim PtS As Object
        Dim PtKant1 As Object
        Dim PtKant2 As Object
        Dim PtKant3 As Object
        ' Base point of the new block definition, and the start of the shank outline. Only indexes
        ' 1 to 6 of DWert are filled.
        Dim FixPoint(2) As Double
        Dim DWert(6) As Double
        Dim PtH3 As Object = Nothing
        ' These are typed Double copies of the Object points that PolarPoint returns. The AddLine
        ' calls below take these copies.
        Dim nPtH1(2) As Double
        Dim nPtH2(2) As Double
        Dim nPtM2(2) As Double
        Dim nPtH3(2) As Double
        Dim nPtM3(2) As Double
        Dim nPtS(2) As Double
        Dim Pt1kant(2) As Double
        Dim Pt2kant(2) As Double
        Dim Pt3kant(2) As Double
        Dim Pt4kant(2) As Double
        Dim Pt5kant(2) As Double
        Dim Pt8kant(2) As Double
        Dim DINKurz As String
        ' Collects the values that are handed to Attribute_Zuweisen at the end.
        Dim SDef As Scdef
        Dim myBlock As ZcadBlock = Nothing
        Dim DZ As String
        Dim TabArt As String
        Dim DI As String
        SDef = Nothing
        Zaehler = 0
        ' From here on, every runtime error jumps to MetrischError, including text parsing and CAD
        ' calls.
        On Error GoTo MetrischError
        ' The layers are fetched once, and their Name values are assigned to the lines drawn
        ' below.
        NutLayer = Layer("S", "E", 0)
        SL1Layer = Layer("S", "HI", 0)
        HeadLayer = Layer("S", "C", 0)
        SL2Layer = Layer("S", "HA", 0)
        SL3Layer = Layer("S", "Ce", 0)
        ' Matrix is the caller's array, so the caller also sees this change. It makes "GT/St" take
        ' the "Stahl" material branch below.
        If Matrix(19) = "GT/St" Then Matrix(19) = "St"
        '--------------------Blocknameberechnung---------------------------------
        DI = Text_Kopf.Text
        ' Maps two descriptive head texts to designations. Every other text passes through
        ' unchanged.
        Select Case DI
            Case "Becherschrauben"
                DI = "DIN Becher" ' 14.8.08
            Case "Linsenschrauben mit Innensechskant ISO 7380" ' 10.10.08
                DI = "DIN 7380" ' 10.10.08
        End Select
        ' sTxt keeps the mapped text before it is trimmed. It is compared with "DIN 7380" near the
        ' end.
        SDef.sTxt = DI
        '-----------------------------nur zur zeit-------------------------------
        MyDXFCode = InStr(1, DI, "DIN")
        DI = Mid(DI, MyDXFCode)
        '------------------------------------------------------------------------
        If InStr(1, Text_M_1.Text, ("utmutter")) > 0 Then Zaehler = 5
        If InStr(1, Text_M_2.Text, ("utmutter")) > 0 Then Zaehler = 6
        DWert(1) = Convert.ToDouble(D1.Text)
        DWert(2) = Convert.ToDouble(D2.Text)
        DWert(3) = Convert.ToDouble(D3.Text)
        DWert(4) = Convert.ToDouble(D4.Text)
        DWert(5) = Convert.ToDouble(D5.Text)
        DWert(6) = Convert.ToDouble(D6.Text)
        '-------------------------Variabelbelegung--------------------------------
        If InStr(1, Text_M_1.Text, ("utmutter")) > 0 Then DWert(5) = 0
        If InStr(1, Text_M_2.Text, ("utmutter")) > 0 Then DWert(6) = 0
        ' FixPoint lies D1+D2 behind Pt1 along W. For example, Pt1=(100,50,0), W=0, D1=10 and D2=5
        ' give FixPoint=(85,50,0).
        FixPoint(0) = Pt1(0) - Cos(W) * (DWert(1) + DWert(2))
        FixPoint(1) = Pt1(1) - Sin(W) * (DWert(1) + DWert(2))
        FixPoint(2) = Pt1(2)
        '------------------Blockberechnung DIN---------------------------------

        TabArt = Tab_SC.Text
        ' The SDef fields are only stored here. Their use is in Attribute_Zuweisen.
        SDef.sTab = TabArt
        SDef.sDIN = DI
        SDef.sü = Ueberstand
        SDef.sBN = Matrix(2)
        SDef.sD = Matrix(3)
        SDef.sL = Matrix(14)
        ' "St" (including a former "GT/St") becomes "Stahl " followed by Matrix(11). Any other
        ' value is stored as it is.
        If Matrix(19) = "St" Then
            SDef.sMat = "Stahl " & Matrix(11)
        Else
            SDef.sMat = Matrix(19)
        End If
        SDef.sOberf = Matrix(20)
        SDef.SNR = 0
        '-----------------Sonderblockname--------------------------------------
        If DI <> "DIN 603" Then
            If IsNothing(Matrix(15)) = False Then
                If Matrix(15).ToString <> "" Then
                    ' Late-bound comparison: a Matrix(15) text that cannot be read as a number
                    ' raises a conversion error.
                    If Matrix(15) > 6 Then
                        DI = DI & "mS" '14.8.08
                    End If
                End If
            End If
        End If
        ' The name joins the designation, Matrix(3), Matrix(14), material, surface, the whole
        ' seconds of Timer since midnight, and Nummer. The Timer part makes names built in
        ' different seconds differ.
        DZ = "SC_SC_" & DI & "_" & Matrix(3) & "_" & Matrix(14) _
        & "_" & SDef.sMat & "_" & SDef.sOberf & "_" & Fix(DateAndTime.Timer) & "_" & Nummer
        SDef.sName = DZ
        '----------------------------------------------------------------------
        Select Case DI
            ' The first list is drawn with the shank outline starting at FixPoint. Any designation
            ' outside both lists leaves myBlock as Nothing, and the centre-line step then raises
            ' an error that ends in the handler.
            Case "DIN 933", "DIN 912", "DIN 7984", "DIN 85 A", "DIN 84 A", "DIN 7985 A", "DIN Becher", "DIN 316mS", "DIN 580mS", "DIN 7380" 'DIN 7380 '09.10.08
                '--------------------------------------------------------------------------------------------------------------------
                myBlock = AcDoc.Blocks.Add(FixPoint, DZ)
                ' PtH1 and PtH2 lie Matrix(13)/2 to the left of the axis, at FixPoint and at Pt1.
                ' PtEnde is Matrix(14) further along from PtH1. Example: Matrix(13)=10 and W=0
                ' place PtH1 5 units above FixPoint.
                PtH1 = AcDoc.Utility.PolarPoint(FixPoint, W + Pi / 2, Matrix(13) / 2)
                PtEnde = AcDoc.Utility.PolarPoint(PtH1, W, Matrix(14))
                PtH2 = AcDoc.Utility.PolarPoint(Pt1, W + Pi / 2, Matrix(13) / 2)
                ' If Ueberstand is negative, PtM2 sits Matrix(13)/8 short of the end. Otherwise,
                ' going back from PtEnde places PtM2 at D1+D2+Abstand(Pt1,Pt2) from PtH1. For
                ' example, D1=10, D2=5 and Abstand=12 give 27.
                If Ueberstand < 0 Then
                    PtM2 = AcDoc.Utility.PolarPoint(PtH1, W, Matrix(14) - Matrix(13) / 8)
                Else
                    PtM2 = AcDoc.Utility.PolarPoint(PtEnde, W - Pi, Matrix(14) - DWert(1) - DWert(2) - Abstand(Pt1, Pt2))
                End If
                '--------------------------Kernlinierung----------------------------------
                Select Case Zaehler
                    Case 0, 5
                        PtH3 = AcDoc.Utility.PolarPoint(PtM2, W, DWert(3) + DWert(4) + DWert(5) + DWert(6))
                    Case 6
                        PtH3 = AcDoc.Utility.PolarPoint(PtM2, W, DWert(3) + DWert(4) + DWert(5))
                End Select
                ' PtM3 lies Matrix(14)−Matrix(13)/8 along from PtH1. Moving Pt3kant forward by
                ' Matrix(13)/8 brings it to the full length Matrix(14), e.g. 40−1.25+1.25=40 with
                ' Matrix(13)=10.
                PtM3 = AcDoc.Utility.PolarPoint(PtH1, W, Matrix(14) - Matrix(13) / 8)
                ' Stepping right by (Matrix(13)−Matrix(4))/2 from the Matrix(13)/2 line leaves
                ' these points Matrix(4)/2 from the axis. For example, 10 and 8 give an offset of
                ' 4 instead of 5.
                PtS = AcDoc.Utility.PolarPoint(PtH2, W - Pi / 2, (Matrix(13) - Matrix(4)) / 2)
                PtKant1 = AcDoc.Utility.PolarPoint(PtM2, W - Pi / 2, (Matrix(13) - Matrix(4)) / 2)
                PtKant2 = AcDoc.Utility.PolarPoint(PtH3, W - Pi / 2, (Matrix(13) - Matrix(4)) / 2)
                PtKant3 = AcDoc.Utility.PolarPoint(PtM3, W - Pi / 2, (Matrix(13) - Matrix(4)) / 2)
                PtKant3 = AcDoc.Utility.PolarPoint(PtKant3, W, Matrix(13) / 8)
                ' PolarPoint results are Objects, so each coordinate is copied into the typed
                ' arrays before AddLine uses them.
                For AnzPts = 0 To 2
                    nPtH1(AnzPts) = PtH1(AnzPts)
                    nPtH2(AnzPts) = PtH2(AnzPts)
                    nPtM2(AnzPts) = PtM2(AnzPts)
                    nPtH3(AnzPts) = PtH3(AnzPts)
                    nPtM3(AnzPts) = PtM3(AnzPts)
                    nPtS(AnzPts) = PtS(AnzPts)
                    Pt1kant(AnzPts) = PtKant1(AnzPts)
                    Pt2kant(AnzPts) = PtKant2(AnzPts)
                    Pt3kant(AnzPts) = PtKant3(AnzPts)
                Next AnzPts
                ' Without Verd, the outer line stops at PtH2 and continues from PtH2 to PtM2 on
                ' NutLayer. The inner line from PtS to Pt1kant is drawn as well.
                If Verd = False Then
                    myHeadLine = AcDoc.Blocks(myBlock.Name).AddLine(nPtH1, nPtH2)
                    myHeadLine.Layer = SL1Layer.Name
                    ' Each line is mirrored across the line through Pt1 and Pt2, and a line with
                    ' the mirror's endpoints is added to the block. This gives the opposite half
                    ' only when Pt2 lies on the axis through FixPoint at angle W.
                    HeadLines = CType(myHeadLine.Mirror(Pt1, Pt2), ZcadLine)
                    HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(HeadLines.StartPoint, HeadLines.EndPoint)
                    HeadLines.Layer = SL1Layer.Name
                    '--------------------------------------------------------
                    myLine5 = AcDoc.Blocks(myBlock.Name).AddLine(nPtH2, nPtM2)
                    myLine5.Layer = NutLayer.Name
                    HeadLines = CType(myLine5.Mirror(Pt1, Pt2), ZcadLine)
                    HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(HeadLines.StartPoint, HeadLines.EndPoint)
                    HeadLines.Layer = NutLayer.Name
                    '--------------------------------------------------------
                    myKopfLine1 = AcDoc.Blocks(myBlock.Name).AddLine(nPtS, Pt1kant)
                    myKopfLine1.Layer = SL2Layer.Name
                    HeadLines = CType(myKopfLine1.Mirror(Pt1, Pt2), ZcadLine)
                    HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(HeadLines.StartPoint,
                                                                   HeadLines.EndPoint)
                    HeadLines.Layer = SL2Layer.Name
                    ' With a nut (Zaehler 5 or 6), the end lines use SL1Layer. Without one, they
                    ' are split between SL2Layer and NutLayer, and the Pt2kant–Pt3kant line is
                    ' added.
                    If Zaehler > 0 Then
                        myKernLine = AcDoc.Blocks(myBlock.Name).AddLine(nPtM3, Pt3kant)
                        myKernLine.Layer = SL1Layer.Name
                        myMirrorLine = CType(myKernLine.Mirror(Pt1, Pt2), ZcadLine)
                        HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(myMirrorLine.StartPoint, myMirrorLine.EndPoint)
                        HeadLines.Layer = SL1Layer.Name
                        ' Closes the outline across the end, from Pt3kant to the mirrored end of
                        ' the line from PtM3 to Pt3kant.
                        myLine10 = AcDoc.Blocks(myBlock.Name).AddLine(Pt3kant, myMirrorLine.EndPoint)
                        myLine10.Layer = SL1Layer.Name
                    Else
                        myKopfLine2 = AcDoc.Blocks(myBlock.Name).AddLine(Pt2kant, Pt3kant)
                        myKopfLine2.Layer = SL2Layer.Name
                        HeadLines = CType(myKopfLine2.Mirror(Pt1, Pt2), ZcadLine)
                        HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(HeadLines.StartPoint, HeadLines.EndPoint)
                        HeadLines.Layer = SL2Layer.Name
                        myKernLine = AcDoc.Blocks(myBlock.Name).AddLine(nPtM3, Pt3kant)
                        myKernLine.Layer = NutLayer.Name
                        myMirrorLine = CType(myKernLine.Mirror(Pt1, Pt2), ZcadLine)
                        HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(myMirrorLine.StartPoint, myMirrorLine.EndPoint)
                        HeadLines.Layer = NutLayer.Name
                        myLine10 = AcDoc.Blocks(myBlock.Name).AddLine(Pt3kant, myMirrorLine.EndPoint)
                        myLine10.Layer = NutLayer.Name
                    End If
                Else
                    ' With Verd, one outer line runs straight from PtH1 to PtH3. The end lines
                    ' start on SL1Layer.
                    myHeadLine = AcDoc.Blocks(myBlock.Name).AddLine(nPtH1, nPtH3)
                    myHeadLine.Layer = SL1Layer.Name

                    HeadLines = CType(myHeadLine.Mirror(Pt1, Pt2), ZcadLine)
                    HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(HeadLines.StartPoint, HeadLines.EndPoint)
                    HeadLines.Layer = SL1Layer.Name
                    myKernLine = AcDoc.Blocks(myBlock.Name).AddLine(nPtM3, Pt3kant)
                    myKernLine.Layer = SL1Layer.Name
                    myMirrorLine = CType(myKernLine.Mirror(Pt1, Pt2), ZcadLine)
                    myLine10 = AcDoc.Blocks(myBlock.Name).AddLine(Pt3kant, myMirrorLine.EndPoint)
                    myLine10.Layer = SL1Layer.Name
                    '-----------------------------------------------------------
                    If Ueberstand > 0 Then
                        If Zaehler > 0 Then
                            myKernLine.Layer = SL1Layer.Name
                            myMirrorLine.Layer = SL1Layer.Name
                            myLine10.Layer = SL1Layer.Name
                        Else
                            myKernLine.Layer = NutLayer.Name
                            myMirrorLine.Layer = NutLayer.Name
                            myKopfLine2 = AcDoc.Blocks(myBlock.Name).AddLine(Pt2kant, Pt3kant)
                            myKopfLine2.Layer = SL2Layer.Name
                            HeadLines = CType(myKopfLine2.Mirror(Pt1, Pt2), ZcadLine)
                            HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(HeadLines.StartPoint, HeadLines.EndPoint)
                            HeadLines.Layer = SL2Layer.Name
                            myLine10.Layer = NutLayer.Name
                        End If
                    End If

                End If
                ' These lines are drawn in every case of this layout: PtM2 to PtH3 is mirrored,
                ' and PtH3 to PtM3 is joined across to its mirror's end.
                myNutLine2 = AcDoc.Blocks(myBlock.Name).AddLine(nPtM2, nPtH3)
                myNutLine2.Layer = SL1Layer.Name
                HeadLines = CType(myNutLine2.Mirror(Pt1, Pt2), ZcadLine)
                HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(HeadLines.StartPoint, HeadLines.EndPoint)
                HeadLines.Layer = SL1Layer.Name
                If Zaehler > 0 Then
                    myNutLine3 = AcDoc.Blocks(myBlock.Name).AddLine(nPtH3, nPtM3)
                    myNutLine3.Layer = SL1Layer.Name
                    myLine4 = CType(myNutLine3.Mirror(Pt1, Pt2), ZcadLine)
                    myNutLine = AcDoc.Blocks(myBlock.Name).AddLine(nPtM3, myLine4.EndPoint)
                    myNutLine.Layer = SL1Layer.Name
                Else
                    myNutLine3 = AcDoc.Blocks(myBlock.Name).AddLine(nPtH3, nPtM3)
                    myNutLine3.Layer = NutLayer.Name
                    myLine4 = CType(myNutLine3.Mirror(Pt1, Pt2), ZcadLine)
                    myNutLine = AcDoc.Blocks(myBlock.Name).AddLine(nPtM3, myLine4.EndPoint)
                    myNutLine.Layer = SL2Layer.Name
                End If
                ' And evaluates both operands. Only a negative Ueberstand together with Verd moves
                ' the cross line to SL1Layer.
                If Ueberstand < 0 And Verd Then
                    myNutLine.Layer = SL1Layer.Name
                End If

            ' This layout covers the suffixed designations and DIN 603. Here Matrix(15) places an
            ' extra Pt1kant set of points along the shank.
            Case "DIN 931mS", "DIN 912mS", "DIN 7984mS", "DIN 7380mS", "DIN 603", "DIN 6914mS"
                myBlock = AcDoc.Blocks.Add(FixPoint, DZ)
                PtH1 = AcDoc.Utility.PolarPoint(FixPoint, W + Pi / 2, Matrix(13) / 2)
                PtEnde = AcDoc.Utility.PolarPoint(PtH1, W, Matrix(14))
                PtH2 = AcDoc.Utility.PolarPoint(Pt1, W + Pi / 2, Matrix(13) / 2)
                ' Same PtM2 and PtH3 rules as in the first layout.
                If Ueberstand < 0 Then
                    PtM2 = AcDoc.Utility.PolarPoint(PtH1, W, Matrix(14) - Matrix(13) / 8)
                Else
                    PtM2 = AcDoc.Utility.PolarPoint(PtEnde, W - Pi, Matrix(14) - DWert(1) - DWert(2) - Abstand(Pt1, Pt2))
                End If
                Select Case Zaehler
                    Case 0, 5
                        PtH3 = AcDoc.Utility.PolarPoint(PtM2, W, DWert(3) + DWert(4) + DWert(5) + DWert(6))
                    Case 6
                        PtH3 = AcDoc.Utility.PolarPoint(PtM2, W, DWert(3) + DWert(4) + DWert(5))
                End Select
                PtM3 = AcDoc.Utility.PolarPoint(PtH1, W, Matrix(14) - Matrix(13) / 8)
                ' Pt1kant lies Matrix(14)−Matrix(15) along from PtH1, on the outer line. For
                ' example, 40−20 gives 20.
                PtKant1 = AcDoc.Utility.PolarPoint(PtH1, W, Matrix(14) - Matrix(15))
                ' A negative distance towards W−Pi moves forward along W. PtS is therefore
                ' (Matrix(13)−Matrix(4))/2 ahead of Pt1kant, still on the outer line.
                PtS = AcDoc.Utility.PolarPoint(PtKant1, W - Pi, -(Matrix(13) - Matrix(4)) / 2)
                PtKant2 = AcDoc.Utility.PolarPoint(PtKant1, W - Pi / 2, (Matrix(13) - Matrix(4)) / 2)
                PtKant3 = AcDoc.Utility.PolarPoint(PtM3, W - Pi / 2, (Matrix(13) - Matrix(4)) / 2)
                PtKant3 = AcDoc.Utility.PolarPoint(PtKant3, W, Matrix(13) / 8)
                PtKant4 = AcDoc.Utility.PolarPoint(PtM2, W - Pi / 2, (Matrix(13) - Matrix(4)) / 2)
                PtKant5 = AcDoc.Utility.PolarPoint(PtH3, W - Pi / 2, (Matrix(13) - Matrix(4)) / 2)
                ' Stepping right by the full Matrix(13) from +Matrix(13)/2 reaches −Matrix(13)/2.
                ' Pt8kant is the matching point on the opposite outer line, e.g. from +5 to −5.
                PtKant8 = AcDoc.Utility.PolarPoint(PtKant1, W - Pi / 2, Matrix(13))
                ' Only the head-line points are moved by Matrix(139). PtEnde, PtM3 and the Kant
                ' points were already derived from the unshifted PtH1, so moving this step earlier
                ' would shift them too.
                If DI = "DIN 603" Then
                    PtH1 = AcDoc.Utility.PolarPoint(PtH1, W, Matrix(139))
                    PtH2 = AcDoc.Utility.PolarPoint(PtH2, W, Matrix(139))
                End If
                For AnzPts = 0 To 2
                    nPtH1(AnzPts) = PtH1(AnzPts)
                    nPtH2(AnzPts) = PtH2(AnzPts)
                    nPtM2(AnzPts) = PtM2(AnzPts)
                    nPtH3(AnzPts) = PtH3(AnzPts)
                    nPtM3(AnzPts) = PtM3(AnzPts)
                    nPtS(AnzPts) = PtS(AnzPts)
                    Pt1kant(AnzPts) = PtKant1(AnzPts)
                    Pt2kant(AnzPts) = PtKant2(AnzPts)
                    Pt3kant(AnzPts) = PtKant3(AnzPts)
                    Pt4kant(AnzPts) = PtKant4(AnzPts)
                    Pt5kant(AnzPts) = PtKant5(AnzPts)
                    Pt8kant(AnzPts) = PtKant8(AnzPts)
                Next AnzPts
                ' This branch draws the same outer lines as the first layout but omits the PtS
                ' line, which is drawn by the Abstand check below.
                If Verd = False Then
                    myHeadLine = AcDoc.Blocks(myBlock.Name).AddLine(nPtH1, nPtH2)
                    myHeadLine.Layer = SL1Layer.Name
                    HeadLines = CType(myHeadLine.Mirror(Pt1, Pt2), ZcadLine)
                    HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(HeadLines.StartPoint, HeadLines.EndPoint)
                    HeadLines.Layer = SL1Layer.Name
                    myLine5 = AcDoc.Blocks(myBlock.Name).AddLine(nPtH2, nPtM2)
                    myLine5.Layer = NutLayer.Name
                    HeadLines = CType(myLine5.Mirror(Pt1, Pt2), ZcadLine)
                    HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(HeadLines.StartPoint, HeadLines.EndPoint)
                    HeadLines.Layer = NutLayer.Name
                Else
                    myHeadLine = AcDoc.Blocks(myBlock.Name).AddLine(nPtH1, nPtH3)
                    myHeadLine.Layer = SL1Layer.Name
                    HeadLines = CType(myHeadLine.Mirror(Pt1, Pt2), ZcadLine)
                    HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(HeadLines.StartPoint, HeadLines.EndPoint)
                    HeadLines.Layer = SL1Layer.Name
                End If
                myNutLine2 = AcDoc.Blocks(myBlock.Name).AddLine(nPtM2, nPtH3)
                myNutLine2.Layer = SL1Layer.Name
                HeadLines = CType(myNutLine2.Mirror(Pt1, Pt2), ZcadLine)
                HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(HeadLines.StartPoint, HeadLines.EndPoint)
                HeadLines.Layer = SL1Layer.Name
                ' With a nut, all end lines use SL1Layer. Without one, the line from Pt5kant to
                ' Pt3kant is used instead of the line from Pt2kant.
                If Zaehler > 0 Then
                    myNutLine3 = AcDoc.Blocks(myBlock.Name).AddLine(nPtH3, nPtM3)
                    myNutLine3.Layer = SL1Layer.Name
                    myLine4 = CType(myNutLine3.Mirror(Pt1, Pt2), ZcadLine)
                    HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(myLine4.StartPoint, myLine4.EndPoint)
                    HeadLines.Layer = SL1Layer.Name
                    myKernLine = AcDoc.Blocks(myBlock.Name).AddLine(nPtM3, Pt3kant)
                    myKernLine.Layer = SL1Layer.Name
                    myMirrorLine = CType(myKernLine.Mirror(Pt1, Pt2), ZcadLine)
                    HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(myMirrorLine.StartPoint, myMirrorLine.EndPoint)
                    HeadLines.Layer = SL1Layer.Name
                    myLine10 = AcDoc.Blocks(myBlock.Name).AddLine(Pt3kant, myMirrorLine.EndPoint)
                    myLine10.Layer = SL1Layer.Name
                    myNutLine = AcDoc.Blocks(myBlock.Name).AddLine(nPtM3, myLine4.EndPoint)
                    myNutLine.Layer = SL1Layer.Name
                Else
                    myNutLine3 = AcDoc.Blocks(myBlock.Name).AddLine(nPtH3, nPtM3)
                    myNutLine3.Layer = NutLayer.Name
                    myLine4 = CType(myNutLine3.Mirror(Pt1, Pt2), ZcadLine)
                    HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(myLine4.StartPoint, myLine4.EndPoint)
                    HeadLines.Layer = NutLayer.Name
                    myKopfLine2 = AcDoc.Blocks(myBlock.Name).AddLine(Pt5kant, Pt3kant)
                    myKopfLine2.Layer = SL2Layer.Name
                    HeadLines = CType(myKopfLine2.Mirror(Pt1, Pt2), ZcadLine)
                    HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(HeadLines.StartPoint, HeadLines.EndPoint)
                    HeadLines.Layer = SL2Layer.Name
                    myKernLine = AcDoc.Blocks(myBlock.Name).AddLine(nPtM3, Pt3kant)
                    myKernLine.Layer = NutLayer.Name
                    myMirrorLine = CType(myKernLine.Mirror(Pt1, Pt2), ZcadLine)
                    HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(myMirrorLine.StartPoint, myMirrorLine.EndPoint)
                    HeadLines.Layer = NutLayer.Name
                    myLine10 = AcDoc.Blocks(myBlock.Name).AddLine(Pt3kant, myMirrorLine.EndPoint)
                    myLine10.Layer = NutLayer.Name
                    myNutLine = AcDoc.Blocks(myBlock.Name).AddLine(nPtM3, myLine4.EndPoint)
                    myNutLine.Layer = SL2Layer.Name
                End If
                ' With Verd and a negative Ueberstand, the end lines are moved back to SL1Layer
                ' regardless of Zaehler.
                If Verd And Ueberstand < 0 Then
                    myKernLine.Layer = SL1Layer.Name
                    myMirrorLine.Layer = SL1Layer.Name
                    myLine10.Layer = SL1Layer.Name
                End If
                ' The extra lines are drawn only without Verd, and only when the Abstand from PtH1
                ' to PtM2 exceeds the Abstand from PtH1 to Pt1kant.
                If Abstand(nPtM2, nPtH1) > Abstand(nPtH1, Pt1kant) And Not Verd Then
                    ' This line already runs from one outer line to the other, so unlike the next
                    ' two it is not mirrored.
                    myLine1 = AcDoc.Blocks(myBlock.Name).AddLine(Pt1kant, Pt8kant)
                    myLine1.Layer = SL2Layer.Name
                    myLine2 = AcDoc.Blocks(myBlock.Name).AddLine(nPtS, Pt2kant)
                    myLine2.Layer = SL2Layer.Name
                    myLine3 = AcDoc.Blocks(myBlock.Name).AddLine(Pt2kant, Pt4kant)
                    myLine3.Layer = SL2Layer.Name
                    HeadLines = CType(myLine2.Mirror(Pt1, Pt2), ZcadLine)
                    HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(HeadLines.StartPoint, HeadLines.EndPoint)
                    HeadLines.Layer = SL2Layer.Name
                    HeadLines = CType(myLine3.Mirror(Pt1, Pt2), ZcadLine)
                    HeadLines = AcDoc.Blocks(myBlock.Name).AddLine(HeadLines.StartPoint, HeadLines.EndPoint)
                    HeadLines.Layer = SL2Layer.Name
                End If
        End Select
        ' The centre line reaches 3 units past both ends: from Matrix(18)+3 before FixPoint to
        ' Matrix(14)+3 beyond FixPoint. For DIN 316mS, Matrix(41) is used unless it is empty, in which
        ' case Matrix(109) is used, as for the insert below.
        If DI = "DIN 316mS" Then
            If Matrix(41).ToString <> "" Then
                myLine = AcDoc.Blocks(myBlock.Name).AddLine(AcDoc.Utility. _
                PolarPoint(FixPoint, W + Pi, Matrix(41) + 3), AcDoc.Utility.PolarPoint(FixPoint, W, Matrix(14) + 3))

            Else
                myLine = AcDoc.Blocks(myBlock.Name).AddLine(AcDoc.Utility. _
                PolarPoint(FixPoint, W + Pi, Matrix(109) + 3), AcDoc.Utility.PolarPoint(FixPoint, W, Matrix(14) + 3))

            End If
        Else
            myLine = AcDoc.Blocks(myBlock.Name).AddLine(AcDoc.Utility. _
            PolarPoint(FixPoint, W + Pi, Matrix(18) + 3), AcDoc.Utility.PolarPoint(FixPoint, W, Matrix(14) + 3))
        End If
        '11.7.08
        If SDef.sTxt = "DIN 7380" Then
            SDef.sDIN = "ISO 7380"
            SDef.sTxt = "ISO 7380"
            DZ = "SC_SC_" & SDef.sTxt & "_" & Matrix(3) _
            & "_" & Matrix(14) & "_" & SDef.sMat & "_" & SDef.sOberf & "_" & Nummer
            SDef.sName = DZ
        End If
        ' SL3Layer is typed Object, so the lower-case "name" is resolved late-bound.
        myLine.Layer = SL3Layer.name
        '----Sondernummer Kurz ----------------------------
        If InStr(1, DI, "mS") > 2 Then
            DI = Mid(DI, 1, InStr(1, DI, "mS") - 1)
        End If
        '-----------------------------------------------
        Select Case DI
            Case "DIN 933", "DIN 931", "DIN 6914" 'DIN 6914 '09.10.08
                '-----------------------------------------Standartblockname------------------------------------
                AcDoc.ActiveLayer = NutLayer
                DINKurz = Blocksource & "DIN 933.dwg"
                BlockRef = AcDoc.Blocks(myBlock.Name).InsertBlock( _
                FixPoint, DINKurz, Matrix(18), Matrix(10) / 2.95, 1, W)

            Case "DIN 912", "DIN 7984"
                AcDoc.ActiveLayer = NutLayer
                DINKurz = Blocksource & "DIN 912_1.dwg"
                ' Two drawings: the second is placed Matrix(18) back from FixPoint, against W.
                BlockRef = AcDoc.Blocks(myBlock.Name).InsertBlock(FixPoint, DINKurz, Matrix(18) / 0.625, Matrix(17), 1, W)
                AcDoc.ActiveLayer = SL1Layer
                DINKurz = Blocksource & "DIN 912_2.dwg"
                BlockRef = AcDoc.Blocks(myBlock.Name).InsertBlock(AcDoc.Utility. _
                PolarPoint(FixPoint, W + Pi, Matrix(18)), DINKurz, Matrix(8) / 0.2625, Matrix(10) / 0.58, 1, W)
            Case "DIN 85 A"
                AcDoc.ActiveLayer = NutLayer
                DINKurz = Blocksource & "DIN 85 A.dwg"
                BlockRef = AcDoc.Blocks(myBlock.Name).InsertBlock(FixPoint, DINKurz, Matrix(18) / 0.3, Matrix(17), 1, W)
            Case "DIN 84 A"
                AcDoc.ActiveLayer = NutLayer
                DINKurz = Blocksource & "DIN 84 A.dwg"
                BlockRef = AcDoc.Blocks(myBlock.Name).InsertBlock(FixPoint, DINKurz, Matrix(18), Matrix(17), 1, W)
            Case "DIN 7985 A"
                AcDoc.ActiveLayer = NutLayer
                DINKurz = Blocksource & "DIN 7985 A.dwg"
                BlockRef = AcDoc.Blocks(myBlock.Name).InsertBlock(FixPoint, DINKurz, Matrix(18), Matrix(17), 1, W)
                AcDoc.ActiveLayer = SL1Layer
                DINKurz = Blocksource & "DIN 7985 A Gew.dwg"
                BlockRef = AcDoc.Blocks(myBlock.Name).InsertBlock(FixPoint, DINKurz, Matrix(18), Matrix(17), 1, W)
            Case "DIN Becher"
                AcDoc.ActiveLayer = NutLayer
                DINKurz = Blocksource & "Becher.dwg"
                BlockRef = AcDoc.Blocks(myBlock.Name).InsertBlock(FixPoint, DINKurz, Matrix(18), Matrix(17), 1, W)
            Case "DIN 316"
                AcDoc.ActiveLayer = NutLayer
                DINKurz = Blocksource & "DIN 316.dwg"
                ' Same choice as the DIN 316mS centre line: Matrix(41) unless its text is empty,
                ' then Matrix(109).
                If Matrix(41).ToString <> "" Then
                    BlockRef = AcDoc.Blocks(myBlock.Name).InsertBlock _
                                (FixPoint, DINKurz, Matrix(41), Matrix(13), 1, W)
                Else
                    BlockRef = AcDoc.Blocks(myBlock.Name).InsertBlock _
                                (FixPoint, DINKurz, Matrix(109), Matrix(13), 1, W)
                End If
                '----------------------09.10.08-------------------------------------
            Case "DIN 580"
                AcDoc.ActiveLayer = NutLayer
                DINKurz = Blocksource & "DIN 580.dwg"
                BlockRef = AcDoc.Blocks(myBlock.Name).InsertBlock(FixPoint, DINKurz, Matrix(18), Matrix(17), 1, W)
                '-------------------------------------09.10.08--------------------------------------------
            Case "DIN 7380"
                AcDoc.ActiveLayer = NutLayer
                DINKurz = Blocksource & "ISO 7380.dwg"
                BlockRef = AcDoc.Blocks(myBlock.Name).InsertBlock(FixPoint, DINKurz, Matrix(18), Matrix(17), 1, W)
                AcDoc.ActiveLayer = SL1Layer
                DINKurz = Blocksource & "I6kant.dwg"
                ' This drawing is scaled uniformly by Matrix(16), at the same offset back from
                ' FixPoint as the DIN 912 second drawing.
                BlockRef = AcDoc.Blocks(myBlock.Name).InsertBlock(AcDoc.Utility.PolarPoint(FixPoint, W + Pi, Matrix(18)), DINKurz, Matrix(16), Matrix(16), 1, W)
            Case "DIN 603" '9.7.08
                AcDoc.ActiveLayer = NutLayer
                DINKurz = Blocksource & "DIN 603 Head.dwg"
                BlockRef = AcDoc.Blocks(myBlock.Name).InsertBlock(FixPoint, DINKurz, Matrix(18), Matrix(17), 1, W)
                If aktLayer = True Then
                    AcDoc.ActiveLayer = SL1Layer
                End If
                ' The checkbox alone decides whether the second DIN 603 drawing is on SL1Layer or
                ' HeadLayer, because this step runs after any earlier setting.
                If Check1.CheckState = CheckState.Checked Then
                    AcDoc.ActiveLayer = SL1Layer
                Else
                    AcDoc.ActiveLayer = HeadLayer
                End If
                DINKurz = Blocksource & "DIN 603 4kant.dwg"
                ' Uses Matrix(139) and Matrix(140) as X and Y scale, Matrix(139) being the same
                ' value that shifted PtH1 and PtH2.
                BlockRef = AcDoc.Blocks(myBlock.Name).InsertBlock(FixPoint, DINKurz, Matrix(139), Matrix(140), 1, W)
        End Select
        ' Runs after all geometry is in place and after sName has its final value.
        Call Attribute_Zuweisen(SDef, myBlock)
        ' The block is inserted at its own base point with scale 1 and rotation 0, since the
        ' geometry inside is already positioned and turned by W.
        SchraubeBlock = AcDoc.ModelSpace. _
        InsertBlock(FixPoint, myBlock.Name, 1, 1, 1, 0)
' Normal flow also reaches this label. Err.Number 0 then simply leaves the function.
MetrischError:
        Select Case Err.Number
            Case 0
                Exit Function
            Case Else
                ' Shows the error number and description, then clears the error. Blocks and lines
                ' added before the error are not removed here.
                MsgBox(Err.Number & Space(1) & Err.Description, vbSystemModal + vbCritical, txScrewdesigner & " - Metrisch")
                Err.Clear()
        End Select
    End Function
End Class
