' Adds horizontal dimensions for one cross-section to the ZWCAD model space and appends them to
' the AcGrpSection group. DimensionHorizontal_Achse reads several inputs: the two end profiles
' Profil1 and Profil2, the part rows in ObjDimList, the spacings in Pa4 and Pa5, and an angle code
' in m_str_Parameters. From these it builds one overall dimension plus edge and chain dimensions
' between neighbouring parts. Points are computed in UCS coordinates and moved to world
' coordinates only when bksw is False. Every dimension gets the given layer and the rotation
' BKSWinkel. Text fields are parsed after their dots become the current culture's decimal
' separator. The method ends by passing BKSWinkel itself through Trigo.DegToRad, so it relies on
' BKSWinkel holding its unconverted value on entry.
Imports System.Globalization
Imports System.Data.OleDb

Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' bData is one part row whose fields 2, 10, 13 and bL - 1 are read as text, and bL is that
    ''' row's length, so bData(bL - 1) is its last field. Only Px(1) is used: it is the Y of the
    ''' measured points and the base from which both dimension lines are offset. BemLayer is
    ''' assigned to every dimension created here.
    ''' </summary>
    Private Sub DimensionHorizontal_Achse(ByVal bData() As String, ByVal Px() As Double, ByVal bL As Integer, ByVal BemLayer As String)

        ' depth and tiefe are scratch values reused by several blocks below. Each block sets them
        ' before reading them, so no value carries from one block to the next.
        Dim depth As System.Double
        Dim tiefe As System.Double
        Dim myhoehedummy1 As System.Double
        Dim myhoehedummy2 As System.Double
        ' True only when Profil2's field 10 lies in 50–130. It makes the main points come from
        ' Profil2 alone, before BottomAlign or CentreAlign are looked at.
        Dim exitFlag As System.Boolean
        ' Length of the overall dimension in X. Whenever the main points are set, the second
        ' point's X is the first point's X minus this value.
        Dim myhoehedummy As System.Double

        ' myDimObj is the overall dimension. bkh and bks4 measure from each main point to its edge
        ' point, and bks1 and bks9 are the extra edge dimensions for listed Winkel values. bks5 is
        ' reused for every chain dimension.
        Dim myDimObj As ZWCAD.ZcadDimension = Nothing
        Dim bkh As ZWCAD.ZcadDimension = Nothing
        Dim bks1 As ZWCAD.ZcadDimension = Nothing
        Dim bks9 As ZWCAD.ZcadDimension = Nothing
        Dim bks4 As ZWCAD.ZcadDimension = Nothing
        Dim bks5 As ZWCAD.ZcadDimension = Nothing

        ' Filled from DimensionCollection at the end and handed to AcGrpSection.AppendItems.
        Dim myDimObjn As ZWCAD.ZcadEntity()
        ' Collects every dimension created in this call, in creation order, so they can be grouped
        ' together at the end.
        Dim DimensionCollection As ArrayList
        Dim myNo As Integer

        ' myPnt52Real and myPnt51Real are the two ends of the overall dimension. They stay in UCS
        ' until the final block, because the edge and chain points copy their Y and Z first.
        Dim myPnt52Real(2) As Double
        Dim myPnt51Real(2) As Double
        ' Location of the overall dimension's line, 42 scaled units from Px(1).
        Dim myPnt2(2) As Double
        ' Edge point measured against myPnt51Real by bks4, and against myPnt1Real by bks1.
        Dim myPntBKS2Real(2) As Double
        ' Set when the bks1 block has already moved myPntBKS2Real to world coordinates, so the
        ' final block does not translate it a second time.
        Dim bks2Welt As Boolean = False
        ' Edge point measured against myPnt52Real by bkh, and against myPnt11Real by bks9.
        Dim myPnt52p1Real(2) As Double
        ' Line location shared by every dimension except the overall one. It sits 7 scaled units
        ' (10.5 with sect) closer to Px(1) than myPnt2.
        Dim myPnt52(2) As Double
        ' myPnt1Real and myPnt11Real are the outer ends of bks1 and bks9.
        Dim myPnt1Real(2) As Double
        Dim myPnt11Real(2) As Double
        ' myPnt51p2Real and myPnt52p2Real are the two ends of each chain dimension and are rebuilt
        ' on every loop pass.
        Dim myPnt51p2Real(2) As Double
        Dim myPnt52p2Real(2) As Double

        Dim ZwDimensionen As ArrayList
        ' Refers to the same ArrayList object as ObjDimList, so ObjDimList.Count in the final
        ' block equals ZwDimensionen.Count. Each element is indexed again by field number, as in
        ' ZwDimensionen(i)(13).
        ZwDimensionen = ObjDimList

        Dim myScaleFactor As Double
        ' Read once from the drawing. The 42 and 7 unit offsets of the dimension lines are
        ' multiplied by it, and by a further 1.5 when sect is True.
        myScaleFactor = 1 * myDoc.GetVariable("DIMSCALE")

        ' Starts with one slot; it is resized to the real count just before grouping.
        ReDim myDimObjn(0)
        DimensionCollection = New ArrayList

        Dim Ein1 As String
        Dim Ein2 As String
        Dim Aust As String
        Dim Abst1 As Double
        Dim Abst2 As Double
        ' Two spacing values; an empty string leaves 0. These are parsed without the dot
        ' replacement used elsewhere, so their text has to use the current culture's separator
        ' already.
        Ein1 = Pa4(0)
        Ein2 = Pa5(0)
        Aust = Profil1(7)
        Abst1 = 0
        Abst2 = 0
        If Ein1 <> "" Then
            Abst1 = Convert.ToDouble(Ein1)
        End If
        If Ein2 <> "" Then
            Abst2 = Convert.ToDouble(Ein2)
        End If

        Dim bB As Double
        bB = 0
        ' bB is half of one spacing: Abst2 when Profil1 field 7 is "1", otherwise Abst1. Example:
        ' Abst1 = 30, Abst2 = 50 and field 7 = "1" give bB = 25. It widens the dimension line
        ' offset, but only when CentreAlign is True.
        If Aust = "1" Then
            bB = Abst2 / 2
        Else
            bB = Abst1 / 2
        End If

        ' Profil1 field 10 in 230–310 takes field 13 directly, converted without the dot
        ' replacement. In 50–130 it takes field 13 minus field 2. Any other value leaves
        ' myhoehedummy1 at 0.
        If Convert.ToDouble(Profil1(10)) >= 230 And Convert.ToDouble(Profil1(10)) <= 310 Then
            myhoehedummy1 = Profil1(13)
        End If

        If Convert.ToDouble(Profil1(10)) >= 50 And Convert.ToDouble(Profil1(10)) <= 130 Then
            Dim depthD As String
            Dim depthST As String
            Dim tiefeST As String

            depthD = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            depthST = Profil1(13)
            depthST = Replace(depthST, ".", depthD)
            depth = Convert.ToDouble(depthST)
            tiefeST = Profil1(2)
            tiefeST = Replace(tiefeST, ".", depthD)
            tiefe = Convert.ToDouble(tiefeST)
            depth = System.Math.Round(depth, 4)
            tiefe = System.Math.Round(tiefe, 4)
            ' Example: field 13 = 500 and field 2 = 20 give myhoehedummy1 = 480.
            myhoehedummy1 = depth - tiefe
        End If

        ' Profil2 field 10 in 50–130 takes field 13 directly and sets exitFlag. In 230–310 it
        ' takes field 13 plus field 2 and clears the flag. Other values leave myhoehedummy2 at 0
        ' and exitFlag False.
        If Convert.ToDouble(Profil2(10)) >= 50 And Convert.ToDouble(Profil2(10)) <= 130 Then
            myhoehedummy2 = Profil2(13)
            exitFlag = True
        End If

        If Convert.ToDouble(Profil2(10)) >= 230 And Convert.ToDouble(Profil2(10)) <= 310 Then
            Dim depthD As String
            Dim depthST As String
            Dim tiefeST As String

            depthD = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            depthST = Profil2(13)
            depthST = Replace(depthST, ".", depthD)
            depth = Convert.ToDouble(depthST)
            tiefeST = Profil2(2)
            tiefeST = Replace(tiefeST, ".", depthD)
            tiefe = Convert.ToDouble(tiefeST)
            depth = System.Math.Round(depth, 4)
            tiefe = System.Math.Round(tiefe, 4)
            ' Example: field 13 = 800 and field 2 = 20 give myhoehedummy2 = 820.
            myhoehedummy2 = depth + tiefe
            exitFlag = False
        End If

        ' Example: myhoehedummy1 = 480 and myhoehedummy2 = 820 give 340. The order of subtraction
        ' fixes the sign, so a larger myhoehedummy1 gives a negative span.
        myhoehedummy = myhoehedummy2 - myhoehedummy1

        Dim Winkel As Integer
        Dim parWinkel As String
        ' Angle code from parameter row 0, column 8; an empty string means 0. Text that is not a
        ' whole number makes Convert.ToInt32 throw before anything is drawn.
        parWinkel = m_str_Parameters(0, 8)
        Winkel = 0
        If parWinkel <> "" Then
            Winkel = Convert.ToInt32(parWinkel)
        End If
        ' Winkel values found in this table change three things below. The edge points come from
        ' the first and last elements instead of elements 1 and Count - 2. The chain dimensions
        ' use each element's own width. The extra bks1 and bks9 dimensions are drawn.
        Dim verschobeneWinkel(12) As Integer
        verschobeneWinkel(0) = 0
        verschobeneWinkel(1) = 10
        verschobeneWinkel(2) = 11
        verschobeneWinkel(3) = 20
        verschobeneWinkel(4) = 21
        verschobeneWinkel(5) = 30
        verschobeneWinkel(6) = 32
        verschobeneWinkel(7) = 33
        verschobeneWinkel(8) = 41
        verschobeneWinkel(9) = 51
        verschobeneWinkel(10) = 80
        verschobeneWinkel(11) = 90
        verschobeneWinkel(12) = 91

        ' With exitFlag set, the main points come from Profil2 only. The first X is its field 13,
        ' the second is that minus myhoehedummy, and both have Y = Px(1). Example: 800 - 340 gives
        ' 460.
        If exitFlag = True Then

            Dim depth12 As System.Double
            Dim tiefe1 As System.Double
            Dim depthD12 As String
            Dim depthST12 As String
            Dim tiefeST1 As String

            depthD12 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            depthST12 = Profil2(13)
            depthST12 = Replace(depthST12, ".", depthD12)
            depth12 = Convert.ToDouble(depthST12)

            tiefeST1 = Profil2(2)
            tiefeST1 = Replace(tiefeST1, ".", depthD12)
            tiefe1 = Convert.ToDouble(tiefeST1)

            depth12 = System.Math.Round(depth12, 4)
            tiefe1 = System.Math.Round(tiefe1, 4)

            myPnt52Real(0) = depth12
            myPnt52Real(1) = Px(1)

            myPnt52Real(2) = 0
            myPnt52Real(1) = System.Math.Round(myPnt52Real(1), 4)

            myPnt51Real(0) = myPnt52Real(0) - myhoehedummy
            myPnt51Real(1) = Px(1)
            myPnt51Real(2) = 0

            myPnt51Real(1) = System.Math.Round(myPnt51Real(1), 4)

        Else
            ' BottomAlign puts the first X at Profil2 field 13 plus field 2, the same sum used for
            ' myhoehedummy2 in the 230–310 case. Example: 800 + 20 = 820, and 820 - 340 = 480,
            ' which equals myhoehedummy1.
            If BottomAlign = True Then

                Dim depth3 As System.Double
                Dim tiefe2 As System.Double
                Dim depthD3 As String
                Dim depthST3 As String
                Dim tiefeST2 As String

                depthD3 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                depthST3 = Profil2(13)
                depthST3 = Replace(depthST3, ".", depthD3)
                depth3 = Convert.ToDouble(depthST3)

                tiefeST2 = Profil2(2)
                tiefeST2 = Replace(tiefeST2, ".", depthD3)
                tiefe2 = Convert.ToDouble(tiefeST2)

                depth3 = System.Math.Round(depth3, 4)
                tiefe2 = System.Math.Round(tiefe2, 4)

                myPnt52Real(0) = depth3 + tiefe2
                myPnt52Real(0) = System.Math.Round(myPnt52Real(0), 4)

                myPnt52Real(1) = Px(1)

                myPnt52Real(2) = 0
                myPnt52Real(1) = System.Math.Round(myPnt52Real(1), 4)

                myPnt51Real(0) = myPnt52Real(0) - myhoehedummy
                myPnt51Real(0) = System.Math.Round(myPnt51Real(0), 4)
                myPnt51Real(1) = Px(1)
                myPnt51Real(2) = 0

                myPnt51Real(1) = System.Math.Round(myPnt51Real(1), 4)

            ElseIf CentreAlign = True Then

                ' CentreAlign measures from bData instead of Profil2 and lowers both points by
                ' half a spacing. The field 10 ranges here and in the next block do not overlap,
                ' so at most one block sets the points. A value in the gaps (such as 45), a BlkIns
                ' outside 1–8, or neither alignment flag leaves both points at 0,0,0.
                If (bData(10) >= 230 And bData(10) <= 310) Or (bData(10) >= 320 And bData(10) <= 360) Or (bData(10) >= 0 And bData(10) <= 40) Then

                    ' BlkIns 1–4 takes X from field bL - 1 and offsets Y by Abst1. BlkIns 5–8
                    ' takes X from field 13 and offsets Y by Abst2.
                    If BlkIns = 1 Or BlkIns = 2 Or BlkIns = 3 Or BlkIns = 4 Then

                        Dim depth5 As System.Double
                        Dim tiefe3 As System.Double
                        Dim depthD5 As String
                        Dim depthST5 As String
                        Dim tiefeST3 As String

                        depthD5 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        depthST5 = bData(bL - 1)
                        depthST5 = Replace(depthST5, ".", depthD5)
                        depth5 = Convert.ToDouble(depthST5)

                        tiefeST3 = bData(2)
                        tiefeST3 = Replace(tiefeST3, ".", depthD5)
                        tiefe3 = Convert.ToDouble(tiefeST3)

                        depth5 = System.Math.Round(depth5, 4)
                        tiefe3 = System.Math.Round(tiefe3, 4)

                        ' Example: field bL - 1 = 300, field 2 = 20, Px(1) = 100 and Abst1 = 30
                        ' give a first point of 320, 85. The second point has the same Y.
                        myPnt52Real(0) = depth5 + tiefe3
                        myPnt52Real(1) = Px(1) - (Abst1 / 2)
                        myPnt52Real(1) = System.Math.Round(myPnt52Real(1), 4)

                        myPnt52Real(2) = 0
                        myPnt51Real(0) = myPnt52Real(0) - myhoehedummy
                        myPnt51Real(1) = Px(1) - (Abst1 / 2)
                        myPnt51Real(1) = System.Math.Round(myPnt51Real(1), 4)
                        myPnt51Real(2) = 0
                    ElseIf BlkIns = 5 Or BlkIns = 6 Or BlkIns = 7 Or BlkIns = 8 Then

                        Dim depth7 As System.Double
                        Dim tiefe5 As System.Double
                        Dim depthD7 As String
                        Dim depthST7 As String
                        Dim tiefeST5 As String

                        depthD7 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        depthST7 = bData(13)
                        depthST7 = Replace(depthST7, ".", depthD7)
                        depth7 = Convert.ToDouble(depthST7)
                        tiefeST5 = bData(2)
                        tiefeST5 = Replace(tiefeST5, ".", depthD7)
                        tiefe5 = Convert.ToDouble(tiefeST5)

                        depth7 = System.Math.Round(depth7, 4)
                        tiefe5 = System.Math.Round(tiefe5, 4)

                        myPnt52Real(0) = depth7 + tiefe5
                        myPnt52Real(1) = Px(1) - (Abst2 / 2)

                        myPnt52Real(2) = 0
                        myPnt52Real(1) = System.Math.Round(myPnt52Real(1), 4)
                        myPnt51Real(0) = myPnt52Real(0) - myhoehedummy
                        myPnt51Real(1) = Px(1) - (Abst2 / 2)
                        myPnt51Real(2) = 0
                        myPnt51Real(1) = System.Math.Round(myPnt51Real(1), 4)

                    End If

                End If

                ' The same choice is driven by BlkIns2 for the other field 10 ranges. Both sets
                ' take X from field bL - 1, and the values are parsed inline and not rounded.
                If (bData(10) >= 50 And bData(10) <= 130) Or (bData(10) >= 140 And bData(10) <= 220) Then
                    If BlkIns2 = 1 Or BlkIns2 = 2 Or BlkIns2 = 3 Or BlkIns2 = 4 Then

                        myPnt52Real(0) = Convert.ToDouble(Replace(bData(bL - 1), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) + Convert.ToDouble(Replace(bData(2), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
                        myPnt52Real(1) = Px(1) - (Abst1 / 2)
                        myPnt52Real(2) = 0

                        myPnt51Real(0) = myPnt52Real(0) - myhoehedummy
                        myPnt51Real(1) = Px(1) - (Abst1 / 2)
                        myPnt51Real(2) = 0

                    ElseIf BlkIns2 = 5 Or BlkIns2 = 6 Or BlkIns2 = 7 Or BlkIns2 = 8 Then

                        myPnt52Real(0) = Convert.ToDouble(Replace(bData(bL - 1), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) + Convert.ToDouble(Replace(bData(2), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
                        myPnt52Real(1) = Px(1) - (Abst2 / 2)
                        myPnt52Real(2) = 0

                        myPnt51Real(0) = myPnt52Real(0) - myhoehedummy
                        myPnt51Real(1) = Px(1) - (Abst2 / 2)
                        myPnt51Real(2) = 0

                    End If

                End If

            End If
        End If

        ' SLDirections puts both dimension lines at smaller Y than Px(1); otherwise they go to
        ' larger Y. bB only widens the offset when CentreAlign is True.
        If SLDirections = True Then

            Dim depth13 As System.Double
            Dim depthD13 As String
            Dim depthST13 As String

            depthD13 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            depthST13 = bData(13)
            depthST13 = Replace(depthST13, ".", depthD13)
            depth13 = Convert.ToDouble(depthST13)
            depth13 = System.Math.Round(depth13, 4)
            If (CentreAlign = False) Then
                bB = 0

            End If

            myPnt2(0) = depth13
            If sect = False Then

                ' Example: DIMSCALE 1, sect False, Px(1) = 100 and bB = 0 give Y = 58. With sect
                ' True the offset becomes 63, giving Y = 37.
                myPnt2(1) = Px(1) - (42 * myScaleFactor) - (bB)
                myPnt2(1) = System.Math.Round(myPnt2(1), 4)
            Else

                myPnt2(1) = Px(1) - (42 * (myScaleFactor * 1.5)) - (bB)

                myPnt2(1) = System.Math.Round(myPnt2(1), 4)
            End If

            myPnt2(2) = 0

            myPnt52(0) = myPnt2(0)

            If sect = False Then

                ' myPnt52 moves 7 scaled units back toward Px(1). That is 58 + 7 = 65 in the
                ' example, or 37 + 10.5 = 47.5 with sect.
                myPnt52(1) = myPnt2(1) + (7 * myScaleFactor)
                myPnt52(1) = System.Math.Round(myPnt52(1), 4)
            Else
                myPnt52(1) = myPnt2(1) + (7 * (myScaleFactor * 1.5))
                myPnt52(1) = System.Math.Round(myPnt52(1), 4)
            End If

            myPnt52(2) = myPnt2(2)

            ' myPnt52 is moved to world coordinates here, before any dimension uses it, while
            ' myPnt2 waits for the final block. The trailing 0 tells TranslateCoordinates the
            ' array is a point, not a displacement.
            If bksw = False Then
                myPnt52 = myDoc.Utility.TranslateCoordinates(myPnt52, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)

                myPnt52(0) = System.Math.Round(myPnt52(0), 4)
                myPnt52(1) = System.Math.Round(myPnt52(1), 4)
            End If
        Else

            Dim depth11 As System.Double
            Dim depthD11 As String
            Dim depthST11 As String

            depthD11 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            depthST11 = bData(13)
            depthST11 = Replace(depthST11, ".", depthD11)
            depth11 = Convert.ToDouble(depthST11)

            If (CentreAlign = False) Then
                bB = 0
            End If

            ' Mirror of the branch above, with the offsets added instead. The same example gives Y
            ' = 142 for myPnt2 and 135 for myPnt52, and nothing is rounded before the translation.
            myPnt2(0) = depth11

            If sect = False Then

                myPnt2(1) = Px(1) + (42 * myScaleFactor) + (bB)
            Else

                myPnt2(1) = Px(1) + (42 * (myScaleFactor * 1.5)) + (bB)

            End If

            myPnt2(2) = 0

            myPnt52(0) = myPnt2(0)

            If sect = False Then
                myPnt52(1) = myPnt2(1) - (7 * myScaleFactor)
            Else
                myPnt52(1) = myPnt2(1) - (7 * (myScaleFactor * 1.5))
            End If

            myPnt52(2) = myPnt2(2)

            If bksw = False Then
                myPnt52 = myDoc.Utility.TranslateCoordinates(myPnt52, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)

                myPnt52(0) = System.Math.Round(myPnt52(0), 4)
                myPnt52(1) = System.Math.Round(myPnt52(1), 4)
            End If

        End If

        ' Edge points outside the listed Winkel values come from ZwDimensionen(1) and
        ' ZwDimensionen(Count - 2). Each uses field 13 minus half of field 2 if its field 10 lies
        ' in 50–130, and plus half otherwise. A single part has no element 1 and draws no edge
        ' dimension, so it takes the branch below, which reads element 0 only. Example: field
        ' 13 = 300, field 2 = 20, field 10 = 90 gives X = 290.
        If Not verschobeneWinkel.Contains(Winkel) And ZwDimensionen.Count >= 2 Then

            If Convert.ToDouble(ZwDimensionen(1)(10)) >= 50 And Convert.ToDouble(ZwDimensionen(1)(10)) <= 130 Then
                Dim Ein21 As String
                Dim Ein31 As String
                Dim Ein41 As String
                Dim Abst21 As Double
                Dim Abst31 As Double
                Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Ein31 = ZwDimensionen(1)(13)
                Ein31 = Replace(Ein31, ".", Ein21)
                Abst21 = Convert.ToDouble(Ein31)
                Ein41 = ZwDimensionen(1)(2)
                Ein41 = Replace(Ein41, ".", Ein21)
                Abst31 = Convert.ToDouble(Ein41)
                myPntBKS2Real(0) = Abst21 - (Abst31 / 2)
                ' Y and Z are copied from the main points while those are still in UCS, so the
                ' edge points share their measured line.
                myPntBKS2Real(1) = myPnt51Real(1)
                myPntBKS2Real(2) = myPnt51Real(2)
            Else
                Dim Ein21 As String
                Dim Ein31 As String
                Dim Ein41 As String
                Dim Abst21 As Double
                Dim Abst31 As Double
                Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Ein31 = ZwDimensionen(1)(13)
                Ein31 = Replace(Ein31, ".", Ein21)
                Abst21 = Convert.ToDouble(Ein31)
                Ein41 = ZwDimensionen(1)(2)
                Ein41 = Replace(Ein41, ".", Ein21)
                Abst31 = Convert.ToDouble(Ein41)
                myPntBKS2Real(0) = Abst21 + (Abst31 / 2)
                myPntBKS2Real(1) = myPnt51Real(1)
                myPntBKS2Real(2) = myPnt51Real(2)
            End If
            ' The chain loop's last element. With exactly two elements this is element 0, so bkh
            ' and bks4 then measure against different elements.
            myNo = ZwDimensionen.Count - 2
            If Convert.ToDouble(ZwDimensionen(myNo)(10)) >= 50 And Convert.ToDouble(ZwDimensionen(myNo)(10)) <= 130 Then
                Dim Ein21 As String
                Dim Ein31 As String
                Dim Ein41 As String
                Dim Abst21 As Double
                Dim Abst31 As Double
                Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Ein31 = ZwDimensionen(myNo)(13)
                Ein31 = Replace(Ein31, ".", Ein21)
                Abst21 = Convert.ToDouble(Ein31)
                Ein41 = ZwDimensionen(myNo)(2)
                Ein41 = Replace(Ein41, ".", Ein21)
                Abst31 = Convert.ToDouble(Ein41)
                myPnt52p1Real(0) = Abst21 - (Abst31 / 2)
                myPnt52p1Real(1) = myPnt52Real(1)
                myPnt52p1Real(2) = myPnt52Real(2)
            Else
                Dim Ein21 As String
                Dim Ein31 As String
                Dim Ein41 As String
                Dim Abst21 As Double
                Dim Abst31 As Double
                Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Ein31 = ZwDimensionen(myNo)(13)
                Ein31 = Replace(Ein31, ".", Ein21)
                Abst21 = Convert.ToDouble(Ein31)
                Ein41 = ZwDimensionen(myNo)(2)
                Ein41 = Replace(Ein41, ".", Ein21)
                Abst31 = Convert.ToDouble(Ein41)
                myPnt52p1Real(0) = Abst21 + (Abst31 / 2)
                myPnt52p1Real(1) = myPnt52Real(1)
                myPnt52p1Real(2) = myPnt52Real(2)
            End If

        Else
            ' Reached for a listed Winkel or for fewer than two elements. Both branches offset by
            ' half of element 0's field 2 from myPnt51Real. Example: 480 + 20 / 2 = 490. With an
            ' empty list, reading element 0 throws here, outside any Try, and nothing is drawn.
            If Convert.ToDouble(ZwDimensionen(0)(10)) >= 50 And Convert.ToDouble(ZwDimensionen(0)(10)) <= 130 Then
                Dim Ein21 As String
                Dim Ein31 As String
                Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Ein31 = ZwDimensionen(0)(2)
                Ein31 = Replace(Ein31, ".", Ein21)
                depth = Convert.ToDouble(Ein31)
                depth = System.Math.Round(depth, 4)
                myPntBKS2Real(0) = myPnt51Real(0) + (depth / 2)
                myPntBKS2Real(1) = myPnt51Real(1)
                myPntBKS2Real(2) = myPnt51Real(2)
            Else
                Dim Ein21 As String
                Dim Ein31 As String
                Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Ein31 = ZwDimensionen(0)(2)
                Ein31 = Replace(Ein31, ".", Ein21)
                depth = Convert.ToDouble(Ein31)
                depth = System.Math.Round(depth, 4)
                myPntBKS2Real(0) = myPnt51Real(0) + (depth / 2)
                myPntBKS2Real(1) = myPnt51Real(1)
                myPntBKS2Real(2) = myPnt51Real(2)
            End If

            ' The last element here, unlike the Count - 2 used above. Both branches set
            ' myPnt52p1Real at half its field 2 below myPnt52Real's X.
            myNo = ZwDimensionen.Count - 1
            If Convert.ToDouble(ZwDimensionen(myNo)(10)) >= 50 And Convert.ToDouble(ZwDimensionen(myNo)(10)) <= 130 Then
                Dim Ein21 As String
                Dim Ein31 As String
                Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Ein31 = ZwDimensionen(myNo)(2)
                Ein31 = Replace(Ein31, ".", Ein21)
                depth = Convert.ToDouble(Ein31)
                depth = System.Math.Round(depth, 4)
                myPnt52p1Real(0) = myPnt52Real(0) - (depth / 2)
                myPnt52p1Real(1) = myPnt52Real(1)
                myPnt52p1Real(2) = myPnt52Real(2)
            Else
                Dim Ein21 As String
                Dim Ein31 As String
                Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Ein31 = ZwDimensionen(myNo)(2)
                Ein31 = Replace(Ein31, ".", Ein21)
                depth = Convert.ToDouble(Ein31)
                depth = System.Math.Round(depth, 4)
                myPnt52p1Real(0) = myPnt52Real(0) - (depth / 2)
                myPnt52p1Real(1) = myPnt52Real(1)
                myPnt52p1Real(2) = myPnt52Real(2)
            End If

        End If

        ' Chain dimensions between neighbours i and i + 1. The loop runs i from 1 to Count - 3, so
        ' the first and last elements are never paired, and fewer than four elements draw no chain
        ' dimension. Example: Count = 5 pairs 1-2 and 2-3.
        If verschobeneWinkel.Contains(Winkel) Then

            Dim i As Integer
            i = ZwDimensionen.Count - 1
            If i >= 1 Then
                For i = 1 To ZwDimensionen.Count - 3
                    ' For listed Winkel values each end uses its own element's field 2 as the
                    ' width. When both elements are in 50–130, both ends take field 13 minus half
                    ' the width. Example: i + 1 has field 13 = 600 and field 2 = 20, and i has 400
                    ' and 30; the ends are 590 and 385.
                    If Convert.ToDouble(ZwDimensionen(i)(10)) >= 50 And Convert.ToDouble(ZwDimensionen(i)(10)) <= 130 Then
                        If Convert.ToDouble(ZwDimensionen(i + 1)(10)) >= 50 And Convert.ToDouble(ZwDimensionen(i + 1)(10)) <= 130 Then
                            Dim Ein21 As String
                            Dim Ein31 As String
                            Dim Ein41 As String
                            Dim Abst4 As String
                            Dim Abst5 As String
                            Dim Abst21 As Double
                            Dim Abst31 As Double
                            Dim Abst41 As Double
                            Dim Abst51 As Double
                            Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Ein31 = ZwDimensionen(i + 1)(13)
                            Ein31 = Replace(Ein31, ".", Ein21)
                            Abst21 = Convert.ToDouble(Ein31)
                            Ein41 = ZwDimensionen(i)(13)
                            Ein41 = Replace(Ein41, ".", Ein21)
                            Abst31 = Convert.ToDouble(Ein41)
                            Abst5 = ZwDimensionen(i)(2)
                            Abst5 = Replace(Abst5, ".", Ein21)
                            Abst51 = Convert.ToDouble(Abst5)
                            Abst4 = ZwDimensionen(i + 1)(2)
                            Abst4 = Replace(Abst4, ".", Ein21)
                            Abst41 = Convert.ToDouble(Abst4)

                            myPnt51p2Real(0) = Abst21 - (Abst41 / 2)
                            myPnt51p2Real(1) = myPnt52Real(1)
                            myPnt51p2Real(2) = myPnt52Real(2)

                            myPnt52p2Real(0) = Abst31 - (Abst51 / 2)
                            myPnt52p2Real(1) = myPnt52Real(1)
                            myPnt52p2Real(2) = myPnt52Real(2)

                            ' The ends are rebuilt from UCS values on every pass, so each pass
                            ' translates them again before drawing.
                            If bksw = False Then
                                myPnt51p2Real = myDoc.Utility.TranslateCoordinates(myPnt51p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                                myPnt52p2Real = myDoc.Utility.TranslateCoordinates(myPnt52p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)

                                myPnt51p2Real(0) = System.Math.Round(myPnt51p2Real(0), 4)
                                myPnt51p2Real(1) = System.Math.Round(myPnt51p2Real(1), 4)
                                myPnt52p2Real(0) = System.Math.Round(myPnt52p2Real(0), 4)
                                myPnt52p2Real(1) = System.Math.Round(myPnt52p2Real(1), 4)

                            End If

                            ' Measures the two chain ends along BKSWinkel, with the line through
                            ' myPnt52 shared by the edge dimensions.
                            bks5 = myDoc.ModelSpace.AddDimRotated(myPnt51p2Real, myPnt52p2Real, myPnt52, Trigo.DegToRad(BKSWinkel))
                            bks5.Layer = BemLayer
                            bks5.Update()
                            DimensionCollection.Add(bks5)

                        Else
                            ' Element i in 50–130 but i + 1 outside: the i + 1 end moves to the
                            ' plus side of its field 13. Element i's end stays on the minus side.
                            Dim Ein21 As String
                            Dim Ein31 As String
                            Dim Ein41 As String
                            Dim Abst4 As String
                            Dim Abst5 As String
                            Dim Abst21 As Double
                            Dim Abst31 As Double
                            Dim Abst41 As Double
                            Dim Abst51 As Double
                            Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Ein31 = ZwDimensionen(i + 1)(13)
                            Ein31 = Replace(Ein31, ".", Ein21)
                            Abst21 = Convert.ToDouble(Ein31)
                            Ein41 = ZwDimensionen(i)(13)
                            Ein41 = Replace(Ein41, ".", Ein21)
                            Abst31 = Convert.ToDouble(Ein41)
                            Abst5 = ZwDimensionen(i)(2)
                            Abst5 = Replace(Abst5, ".", Ein21)
                            Abst51 = Convert.ToDouble(Abst5)
                            Abst4 = ZwDimensionen(i + 1)(2)
                            Abst4 = Replace(Abst4, ".", Ein21)
                            Abst41 = Convert.ToDouble(Abst4)

                            myPnt51p2Real(0) = Abst21 + (Abst41 / 2)
                            myPnt51p2Real(1) = myPnt52Real(1)
                            myPnt51p2Real(2) = myPnt52Real(2)

                            myPnt52p2Real(0) = Abst31 - (Abst51 / 2)
                            myPnt52p2Real(1) = myPnt52Real(1)
                            myPnt52p2Real(2) = myPnt52Real(2)

                            If bksw = False Then
                                myPnt51p2Real = myDoc.Utility.TranslateCoordinates(myPnt51p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                                myPnt52p2Real = myDoc.Utility.TranslateCoordinates(myPnt52p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                                myPnt51p2Real(0) = System.Math.Round(myPnt51p2Real(0), 4)
                                myPnt51p2Real(1) = System.Math.Round(myPnt51p2Real(1), 4)
                                myPnt52p2Real(0) = System.Math.Round(myPnt52p2Real(0), 4)
                                myPnt52p2Real(1) = System.Math.Round(myPnt52p2Real(1), 4)

                            End If

                            bks5 = myDoc.ModelSpace.AddDimRotated(myPnt51p2Real, myPnt52p2Real, myPnt52, Trigo.DegToRad(BKSWinkel))
                            bks5.Layer = BemLayer
                            bks5.Update()
                            DimensionCollection.Add(bks5)
                        End If

                    Else

                        ' Element i outside 50–130: both ends take the plus side when i + 1's
                        ' field 10 lies within 40 of element i's. Example: 270 and 300 qualify;
                        ' 270 and 90 do not.
                        If Convert.ToDouble(ZwDimensionen(i + 1)(10)) >= Convert.ToDouble(ZwDimensionen(i)(10) - 40) And Convert.ToDouble(ZwDimensionen(i + 1)(10)) <= Convert.ToDouble(ZwDimensionen(i)(10) + 40) Then

                            Dim Ein21 As String
                            Dim Ein31 As String
                            Dim Ein41 As String
                            Dim Abst4 As String
                            Dim Abst5 As String
                            Dim Abst21 As Double
                            Dim Abst31 As Double
                            Dim Abst41 As Double
                            Dim Abst51 As Double
                            Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Ein31 = ZwDimensionen(i + 1)(13)
                            Ein31 = Replace(Ein31, ".", Ein21)
                            Abst21 = Convert.ToDouble(Ein31)
                            Ein41 = ZwDimensionen(i)(13)
                            Ein41 = Replace(Ein41, ".", Ein21)
                            Abst31 = Convert.ToDouble(Ein41)
                            Abst5 = ZwDimensionen(i)(2)
                            Abst5 = Replace(Abst5, ".", Ein21)
                            Abst51 = Convert.ToDouble(Abst5)
                            Abst4 = ZwDimensionen(i + 1)(2)
                            Abst4 = Replace(Abst4, ".", Ein21)
                            Abst41 = Convert.ToDouble(Abst4)

                            myPnt51p2Real(0) = Abst21 + (Abst41 / 2)
                            myPnt51p2Real(1) = myPnt52Real(1)
                            myPnt51p2Real(2) = myPnt52Real(2)

                            myPnt52p2Real(0) = Abst31 + (Abst51 / 2)
                            myPnt52p2Real(1) = myPnt52Real(1)
                            myPnt52p2Real(2) = myPnt52Real(2)

                            If bksw = False Then
                                myPnt51p2Real = myDoc.Utility.TranslateCoordinates(myPnt51p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                                myPnt52p2Real = myDoc.Utility.TranslateCoordinates(myPnt52p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)

                                myPnt51p2Real(0) = System.Math.Round(myPnt51p2Real(0), 4)
                                myPnt51p2Real(1) = System.Math.Round(myPnt51p2Real(1), 4)
                                myPnt52p2Real(0) = System.Math.Round(myPnt52p2Real(0), 4)
                                myPnt52p2Real(1) = System.Math.Round(myPnt52p2Real(1), 4)

                            End If

                            bks5 = myDoc.ModelSpace.AddDimRotated(myPnt51p2Real, myPnt52p2Real, myPnt52, Trigo.DegToRad(BKSWinkel))
                            bks5.Layer = BemLayer
                            bks5.Update()
                            DimensionCollection.Add(bks5)

                        Else
                            ' Otherwise the i + 1 end takes the minus side and element i's end the
                            ' plus side.
                            Dim Ein21 As String
                            Dim Ein31 As String
                            Dim Ein41 As String
                            Dim Abst4 As String
                            Dim Abst5 As String
                            Dim Abst21 As Double
                            Dim Abst31 As Double
                            Dim Abst41 As Double
                            Dim Abst51 As Double
                            Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Ein31 = ZwDimensionen(i + 1)(13)
                            Ein31 = Replace(Ein31, ".", Ein21)
                            Abst21 = Convert.ToDouble(Ein31)
                            Ein41 = ZwDimensionen(i)(13)
                            Ein41 = Replace(Ein41, ".", Ein21)
                            Abst31 = Convert.ToDouble(Ein41)
                            Abst5 = ZwDimensionen(i)(2)
                            Abst5 = Replace(Abst5, ".", Ein21)
                            Abst51 = Convert.ToDouble(Abst5)
                            Abst4 = ZwDimensionen(i + 1)(2)
                            Abst4 = Replace(Abst4, ".", Ein21)
                            Abst41 = Convert.ToDouble(Abst4)

                            myPnt51p2Real(0) = Abst21 - (Abst41 / 2)
                            myPnt51p2Real(1) = myPnt52Real(1)
                            myPnt51p2Real(2) = myPnt52Real(2)

                            myPnt52p2Real(0) = Abst31 + (Abst51 / 2)
                            myPnt52p2Real(1) = myPnt52Real(1)
                            myPnt52p2Real(2) = myPnt52Real(2)

                            If bksw = False Then
                                myPnt51p2Real = myDoc.Utility.TranslateCoordinates(myPnt51p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                                myPnt52p2Real = myDoc.Utility.TranslateCoordinates(myPnt52p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)

                                myPnt51p2Real(0) = System.Math.Round(myPnt51p2Real(0), 4)
                                myPnt51p2Real(1) = System.Math.Round(myPnt51p2Real(1), 4)
                                myPnt52p2Real(0) = System.Math.Round(myPnt52p2Real(0), 4)
                                myPnt52p2Real(1) = System.Math.Round(myPnt52p2Real(1), 4)

                            End If

                            bks5 = myDoc.ModelSpace.AddDimRotated(myPnt51p2Real, myPnt52p2Real, myPnt52, Trigo.DegToRad(BKSWinkel))
                            bks5.Layer = BemLayer
                            bks5.Update()
                            DimensionCollection.Add(bks5)
                        End If
                    End If

                Next

            End If

        Else
            Dim i As Integer
            i = ZwDimensionen.Count - 1
            If i >= 1 Then
                ' For other Winkel values both ends use element i + 1's field 2 as the width, with
                ' the same four-way split on field 10.
                For i = 1 To ZwDimensionen.Count - 3
                    If Convert.ToDouble(ZwDimensionen(i)(10)) >= 50 And Convert.ToDouble(ZwDimensionen(i)(10)) <= 130 Then
                        ' Both in 50–130: both ends are at field 13 minus half of i + 1's width.
                        ' Example: field 13 values of 600 and 400 with width 20 give 590 and 390.
                        If Convert.ToDouble(ZwDimensionen(i + 1)(10)) >= 50 And Convert.ToDouble(ZwDimensionen(i + 1)(10)) <= 130 Then
                            Dim Ein21 As String
                            Dim Ein31 As String
                            Dim Ein41 As String
                            Dim Abst4 As String
                            Dim Abst21 As Double
                            Dim Abst31 As Double
                            Dim Abst41 As Double
                            Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Ein31 = ZwDimensionen(i + 1)(13)
                            Ein31 = Replace(Ein31, ".", Ein21)
                            Abst21 = Convert.ToDouble(Ein31)
                            Ein41 = ZwDimensionen(i)(13)
                            Ein41 = Replace(Ein41, ".", Ein21)
                            Abst31 = Convert.ToDouble(Ein41)
                            Abst4 = ZwDimensionen(i + 1)(2)
                            Abst4 = Replace(Abst4, ".", Ein21)
                            Abst41 = Convert.ToDouble(Abst4)

                            myPnt51p2Real(0) = Abst21 - (Abst41 / 2)
                            myPnt51p2Real(1) = myPnt52Real(1)
                            myPnt51p2Real(2) = myPnt52Real(2)

                            myPnt52p2Real(0) = Abst31 - (Abst41 / 2)
                            myPnt52p2Real(1) = myPnt52Real(1)
                            myPnt52p2Real(2) = myPnt52Real(2)

                            If bksw = False Then
                                myPnt51p2Real = myDoc.Utility.TranslateCoordinates(myPnt51p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                                myPnt52p2Real = myDoc.Utility.TranslateCoordinates(myPnt52p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)

                                myPnt51p2Real(0) = System.Math.Round(myPnt51p2Real(0), 4)
                                myPnt51p2Real(1) = System.Math.Round(myPnt51p2Real(1), 4)
                                myPnt52p2Real(0) = System.Math.Round(myPnt52p2Real(0), 4)
                                myPnt52p2Real(1) = System.Math.Round(myPnt52p2Real(1), 4)

                            End If

                            bks5 = myDoc.ModelSpace.AddDimRotated(myPnt51p2Real, myPnt52p2Real, myPnt52, Trigo.DegToRad(BKSWinkel))
                            bks5.Layer = BemLayer
                            DimensionCollection.Add(bks5)

                        Else
                            ' Element i + 1 outside 50–130: its end moves to the plus side, while
                            ' element i's end stays on the minus side.
                            Dim Ein21 As String
                            Dim Ein31 As String
                            Dim Ein41 As String
                            Dim Abst4 As String
                            Dim Abst21 As Double
                            Dim Abst31 As Double
                            Dim Abst41 As Double
                            Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Ein31 = ZwDimensionen(i + 1)(13)
                            Ein31 = Replace(Ein31, ".", Ein21)
                            Abst21 = Convert.ToDouble(Ein31)
                            Ein41 = ZwDimensionen(i)(13)
                            Ein41 = Replace(Ein41, ".", Ein21)
                            Abst31 = Convert.ToDouble(Ein41)
                            Abst4 = ZwDimensionen(i + 1)(2)
                            Abst4 = Replace(Abst4, ".", Ein21)
                            Abst41 = Convert.ToDouble(Abst4)

                            myPnt51p2Real(0) = Abst21 + (Abst41 / 2)
                            myPnt51p2Real(1) = myPnt52Real(1)
                            myPnt51p2Real(2) = myPnt52Real(2)

                            myPnt52p2Real(0) = Abst31 - (Abst41 / 2)
                            myPnt52p2Real(1) = myPnt52Real(1)
                            myPnt52p2Real(2) = myPnt52Real(2)

                            If bksw = False Then
                                myPnt51p2Real = myDoc.Utility.TranslateCoordinates(myPnt51p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                                myPnt52p2Real = myDoc.Utility.TranslateCoordinates(myPnt52p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                                myPnt51p2Real(0) = System.Math.Round(myPnt51p2Real(0), 4)
                                myPnt51p2Real(1) = System.Math.Round(myPnt51p2Real(1), 4)
                                myPnt52p2Real(0) = System.Math.Round(myPnt52p2Real(0), 4)
                                myPnt52p2Real(1) = System.Math.Round(myPnt52p2Real(1), 4)
                            End If

                            bks5 = myDoc.ModelSpace.AddDimRotated(myPnt51p2Real, myPnt52p2Real, myPnt52, Trigo.DegToRad(BKSWinkel))
                            bks5.Layer = BemLayer

                            DimensionCollection.Add(bks5)

                        End If
                    Else
                        If (ZwDimensionen(i + 1)(10) = ZwDimensionen(i)(10)) Then

                            Dim Ein21 As String
                            Dim Ein31 As String
                            Dim Ein41 As String
                            Dim Abst4 As String
                            Dim Abst21 As Double
                            Dim Abst31 As Double
                            Dim Abst41 As Double
                            Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Ein31 = ZwDimensionen(i + 1)(13)
                            Ein31 = Replace(Ein31, ".", Ein21)
                            Abst21 = Convert.ToDouble(Ein31)
                            Ein41 = ZwDimensionen(i)(13)
                            Ein41 = Replace(Ein41, ".", Ein21)
                            Abst31 = Convert.ToDouble(Ein41)
                            Abst4 = ZwDimensionen(i + 1)(2)
                            Abst4 = Replace(Abst4, ".", Ein21)
                            Abst41 = Convert.ToDouble(Abst4)

                            myPnt51p2Real(0) = Abst21 + (Abst41 / 2)
                            myPnt51p2Real(1) = myPnt52Real(1)
                            myPnt51p2Real(2) = myPnt52Real(2)

                            myPnt52p2Real(0) = Abst31 + (Abst41 / 2)
                            myPnt52p2Real(1) = myPnt52Real(1)
                            myPnt52p2Real(2) = myPnt52Real(2)

                            If bksw = False Then
                                myPnt51p2Real = myDoc.Utility.TranslateCoordinates(myPnt51p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                                myPnt52p2Real = myDoc.Utility.TranslateCoordinates(myPnt52p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)

                                myPnt51p2Real(0) = System.Math.Round(myPnt51p2Real(0), 4)
                                myPnt51p2Real(1) = System.Math.Round(myPnt51p2Real(1), 4)
                                myPnt52p2Real(0) = System.Math.Round(myPnt52p2Real(0), 4)
                                myPnt52p2Real(1) = System.Math.Round(myPnt52p2Real(1), 4)

                            End If

                            bks5 = myDoc.ModelSpace.AddDimRotated(myPnt51p2Real, myPnt52p2Real, myPnt52, Trigo.DegToRad(BKSWinkel))
                            bks5.Layer = BemLayer
                            DimensionCollection.Add(bks5)

                        Else
                            Dim Ein21 As String
                            Dim Ein31 As String
                            Dim Ein41 As String
                            Dim Abst4 As String
                            Dim Abst21 As Double
                            Dim Abst31 As Double
                            Dim Abst41 As Double
                            Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Ein31 = ZwDimensionen(i + 1)(13)
                            Ein31 = Replace(Ein31, ".", Ein21)
                            Abst21 = Convert.ToDouble(Ein31)
                            Ein41 = ZwDimensionen(i)(13)
                            Ein41 = Replace(Ein41, ".", Ein21)
                            Abst31 = Convert.ToDouble(Ein41)
                            Abst4 = ZwDimensionen(i + 1)(2)
                            Abst4 = Replace(Abst4, ".", Ein21)
                            Abst41 = Convert.ToDouble(Abst4)

                            ' This case reads the position from field bL - 1 instead of field 13,
                            ' without the dot replacement. The i + 1 end goes to the minus side
                            ' and element i's end to the plus side, both by half of i + 1's width.
                            myPnt51p2Real(0) = Convert.ToDouble(ZwDimensionen(i + 1)(bL - 1)) - Convert.ToDouble(ZwDimensionen(i + 1)(2) / 2)
                            myPnt51p2Real(1) = myPnt52Real(1)
                            myPnt51p2Real(2) = myPnt52Real(2)

                            myPnt52p2Real(0) = Convert.ToDouble(ZwDimensionen(i)(bL - 1)) + Convert.ToDouble(ZwDimensionen(i + 1)(2) / 2)
                            myPnt52p2Real(1) = myPnt52Real(1)
                            myPnt52p2Real(2) = myPnt52Real(2)

                            If bksw = False Then
                                myPnt51p2Real = myDoc.Utility.TranslateCoordinates(myPnt51p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                                myPnt52p2Real = myDoc.Utility.TranslateCoordinates(myPnt52p2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)

                                myPnt51p2Real(0) = System.Math.Round(myPnt51p2Real(0), 4)
                                myPnt51p2Real(1) = System.Math.Round(myPnt51p2Real(1), 4)
                                myPnt52p2Real(0) = System.Math.Round(myPnt52p2Real(0), 4)
                                myPnt52p2Real(1) = System.Math.Round(myPnt52p2Real(1), 4)

                            End If

                            bks5 = myDoc.ModelSpace.AddDimRotated(myPnt51p2Real, myPnt52p2Real, myPnt52, Trigo.DegToRad(BKSWinkel))
                            bks5.Layer = BemLayer
                            DimensionCollection.Add(bks5)

                        End If

                    End If

                Next i

            End If
        End If

        ' Extra outer edge dimensions, drawn only for the listed Winkel values. An unreadable
        ' field or a missing element ends this block with a system-modal message. Dimensions
        ' made before the failure stay in the drawing and in DimensionCollection, and the main
        ' dimensions below are still drawn.
        If verschobeneWinkel.Contains(Winkel) Then

            ' Count - 1. The guard needs at least two elements, and myAnz - 1 (Count - 2) names
            ' the element used for bks9.
            Dim myAnz As Integer
            myAnz = ZwDimensionen.Count - 1
            If myAnz >= 1 Then
                Try
                    ' bks1 uses element 1's plus side when elements 0 and 1 are both in 230–310,
                    ' or when element 0 is in 50–130 and element 1 is in 230–310. Otherwise it
                    ' uses the minus side, but only when element 1 is in 50–130.
                    If (ZwDimensionen(0)(10) >= 230 And ZwDimensionen(0)(10) <= 310 And ZwDimensionen(1)(10) >= 230 And ZwDimensionen(1)(10) <= 310) Or (ZwDimensionen(0)(10) >= 50 And ZwDimensionen(0)(10) <= 130 And ZwDimensionen(1)(10) >= 230 And ZwDimensionen(1)(10) <= 310) Then

                        Dim Ein21 As String
                        Dim Ein31 As String
                        Dim Ein41 As String
                        Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        Ein31 = ZwDimensionen(1)(13)
                        Ein31 = Replace(Ein31, ".", Ein21)
                        depth = Convert.ToDouble(Ein31)
                        Ein41 = ZwDimensionen(1)(2)
                        Ein41 = Replace(Ein41, ".", Ein21)
                        tiefe = Convert.ToDouble(Ein41)
                        depth = System.Math.Round(depth, 4)
                        tiefe = System.Math.Round(tiefe, 4)

                        myPnt1Real(0) = depth + (tiefe / 2)
                        myPnt1Real(1) = myPnt52Real(1)
                        myPnt1Real(2) = myPnt52Real(2)

                        ' Both ends of bks1 are moved to world coordinates here. bks2Welt records
                        ' that myPntBKS2Real is done, so the final block leaves it alone.
                        If bksw = False Then
                            myPnt1Real = myDoc.Utility.TranslateCoordinates(myPnt1Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                            myPntBKS2Real = myDoc.Utility.TranslateCoordinates(myPntBKS2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                            bks2Welt = True
                            myPnt1Real(0) = System.Math.Round(myPnt1Real(0), 4)
                            myPnt1Real(1) = System.Math.Round(myPnt1Real(1), 4)
                            myPntBKS2Real(0) = System.Math.Round(myPntBKS2Real(0), 4)
                            myPntBKS2Real(1) = System.Math.Round(myPntBKS2Real(1), 4)
                        End If

                        bks1 = myDoc.ModelSpace.AddDimRotated(myPnt1Real, myPntBKS2Real, myPnt52, Trigo.DegToRad(BKSWinkel))

                        bks1.Layer = BemLayer
                        bks1.Update()
                        DimensionCollection.Add(bks1)

                    Else
                        ' When element 1 is in neither case, no bks1 is drawn.
                        If ZwDimensionen(1)(10) >= 50 And ZwDimensionen(1)(10) <= 130 Then

                            Dim Ein21 As String
                            Dim Ein31 As String
                            Dim Ein41 As String
                            Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Ein31 = ZwDimensionen(1)(13)
                            Ein31 = Replace(Ein31, ".", Ein21)
                            depth = Convert.ToDouble(Ein31)
                            Ein41 = ZwDimensionen(1)(2)
                            Ein41 = Replace(Ein41, ".", Ein21)
                            tiefe = Convert.ToDouble(Ein41)
                            depth = System.Math.Round(depth, 4)
                            tiefe = System.Math.Round(tiefe, 4)

                            myPnt1Real(0) = depth - (tiefe / 2)
                            myPnt1Real(1) = myPnt52Real(1)
                            myPnt1Real(2) = myPnt52Real(2)

                            If bksw = False Then
                                myPnt1Real = myDoc.Utility.TranslateCoordinates(myPnt1Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                                myPntBKS2Real = myDoc.Utility.TranslateCoordinates(myPntBKS2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                                bks2Welt = True
                                myPnt1Real(0) = System.Math.Round(myPnt1Real(0), 4)
                                myPnt1Real(1) = System.Math.Round(myPnt1Real(1), 4)
                                myPntBKS2Real(0) = System.Math.Round(myPntBKS2Real(0), 4)
                                myPntBKS2Real(1) = System.Math.Round(myPntBKS2Real(1), 4)
                            End If

                            bks1 = myDoc.ModelSpace.AddDimRotated(myPnt1Real, myPntBKS2Real, myPnt52, Trigo.DegToRad(BKSWinkel))

                            bks1.Layer = BemLayer
                            bks1.Update()
                            DimensionCollection.Add(bks1)

                        End If

                    End If

                    ' bks9 pairs myPnt52p1Real, taken from the last element, with element Count -
                    ' 2. Field 10 in 230–310 uses plus half width, 50–130 uses minus half width,
                    ' and other values draw nothing. Example: field 13 = 700, field 2 = 20 and
                    ' field 10 = 270 give X = 710.
                    If ZwDimensionen(myAnz - 1)(10) >= 230 And ZwDimensionen(myAnz - 1)(10) <= 310 Then

                        Dim Ein21 As String
                        Dim Ein31 As String
                        Dim Ein41 As String
                        Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        Ein31 = ZwDimensionen(myAnz - 1)(13)
                        Ein31 = Replace(Ein31, ".", Ein21)
                        depth = Convert.ToDouble(Ein31)
                        Ein41 = ZwDimensionen(myAnz - 1)(2)
                        Ein41 = Replace(Ein41, ".", Ein21)
                        tiefe = Convert.ToDouble(Ein41)
                        depth = System.Math.Round(depth, 4)
                        tiefe = System.Math.Round(tiefe, 4)

                        myPnt11Real(0) = depth + (tiefe / 2)
                        myPnt11Real(1) = myPnt52Real(1)
                        myPnt11Real(2) = myPnt52Real(2)

                        If bksw = False Then
                            ' myPnt52p1Real is translated here, and bkh later uses it as it then
                            ' stands.
                            myPnt52p1Real = myDoc.Utility.TranslateCoordinates(myPnt52p1Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                            myPnt11Real = myDoc.Utility.TranslateCoordinates(myPnt11Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                            myPnt52p1Real(0) = System.Math.Round(myPnt52p1Real(0), 4)
                            myPnt52p1Real(1) = System.Math.Round(myPnt52p1Real(1), 4)
                            myPnt11Real(0) = System.Math.Round(myPnt11Real(0), 4)
                            myPnt11Real(1) = System.Math.Round(myPnt11Real(1), 4)
                        End If

                        bks9 = myDoc.ModelSpace.AddDimRotated(myPnt52p1Real, myPnt11Real, myPnt52, Trigo.DegToRad(BKSWinkel))

                        bks9.Layer = BemLayer
                        bks9.Update()
                        DimensionCollection.Add(bks9)
                    Else
                        If ZwDimensionen(myAnz - 1)(10) >= 50 And ZwDimensionen(myAnz - 1)(10) <= 130 Then

                            Dim Ein21 As String
                            Dim Ein31 As String
                            Dim Ein41 As String
                            Ein21 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Ein31 = ZwDimensionen(myAnz - 1)(13)
                            Ein31 = Replace(Ein31, ".", Ein21)
                            depth = Convert.ToDouble(Ein31)
                            Ein41 = ZwDimensionen(myAnz - 1)(2)
                            Ein41 = Replace(Ein41, ".", Ein21)
                            tiefe = Convert.ToDouble(Ein41)
                            depth = System.Math.Round(depth, 4)
                            tiefe = System.Math.Round(tiefe, 4)

                            myPnt11Real(0) = depth - (tiefe / 2)
                            myPnt11Real(1) = myPnt52Real(1)
                            myPnt11Real(2) = myPnt52Real(2)

                            If bksw = False Then
                                myPnt52p1Real = myDoc.Utility.TranslateCoordinates(myPnt52p1Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                                myPnt11Real = myDoc.Utility.TranslateCoordinates(myPnt11Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                                myPnt52p1Real(0) = System.Math.Round(myPnt52p1Real(0), 4)
                                myPnt52p1Real(1) = System.Math.Round(myPnt52p1Real(1), 4)
                                myPnt11Real(0) = System.Math.Round(myPnt11Real(0), 4)
                                myPnt11Real(1) = System.Math.Round(myPnt11Real(1), 4)
                            End If

                            bks9 = myDoc.ModelSpace.AddDimRotated(myPnt52p1Real, myPnt11Real, myPnt52, Trigo.DegToRad(BKSWinkel))

                            bks9.Layer = BemLayer
                            bks9.Update()
                            DimensionCollection.Add(bks9)

                        End If

                    End If

                Catch ex As Exception
                    ' Err.Description holds the caught exception's message. The system-modal box
                    ' blocks until it is dismissed, and execution then continues with the main
                    ' dimensions.
                    MsgBox(Err.Description, MsgBoxStyle.SystemModal)
                End Try

            End If
        End If

        Try

            ' The main points and myPnt2 are translated only now, after every edge and chain point
            ' has copied its Y and Z from them in UCS.
            If bksw = False Then
                myPnt52Real = myDoc.Utility.TranslateCoordinates(myPnt52Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                myPnt51Real = myDoc.Utility.TranslateCoordinates(myPnt51Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                myPnt2 = myDoc.Utility.TranslateCoordinates(myPnt2, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)

                myPnt52Real(0) = System.Math.Round(myPnt52Real(0), 4)
                myPnt52Real(1) = System.Math.Round(myPnt52Real(1), 4)
                myPnt51Real(0) = System.Math.Round(myPnt51Real(0), 4)
                myPnt51Real(1) = System.Math.Round(myPnt51Real(1), 4)
                myPnt2(0) = System.Math.Round(myPnt2(0), 4)
                myPnt2(1) = System.Math.Round(myPnt2(1), 4)

                ' With exactly two elements, myPntBKS2Real is translated here unless the bks1
                ' block already did it. bks2Welt stops the UCS-to-world transform from being
                ' applied twice.
                If ObjDimList.Count = 2 And Not bks2Welt Then

                    myPntBKS2Real = myDoc.Utility.TranslateCoordinates(myPntBKS2Real, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
                    myPntBKS2Real(0) = System.Math.Round(myPntBKS2Real(0), 4)
                    myPntBKS2Real(1) = System.Math.Round(myPntBKS2Real(1), 4)
                End If

            End If

            ' Overall dimension between the two main points, on the outer line myPnt2.
            myDimObj = myDoc.ModelSpace.AddDimRotated(myPnt52Real, myPnt51Real, myPnt2, Trigo.DegToRad(BKSWinkel))
            myDimObj.Layer = BemLayer
            myDimObj.Update()
            DimensionCollection.Add(myDimObj)
            ' With two or more elements, bkh and bks4 measure from each main point to its edge
            ' point on the inner line myPnt52. With DIMSCALE 1 and sect False, that line is 35
            ' units from Px(1) against the overall line's 42.
            If ZwDimensionen.Count >= 2 Then

                bkh = myDoc.ModelSpace.AddDimRotated(myPnt52Real, myPnt52p1Real, myPnt52, Trigo.DegToRad(BKSWinkel))
                bkh.Layer = BemLayer
                bkh.Update()
                DimensionCollection.Add(bkh)

                bks4 = myDoc.ModelSpace.AddDimRotated(myPntBKS2Real, myPnt51Real, myPnt52, Trigo.DegToRad(BKSWinkel))
                bks4.Layer = BemLayer
                bks4.Update()
                DimensionCollection.Add(bks4)

            End If
        Catch ex As Exception
            ' A failure here skips the rest of this block. Whatever was created is still grouped
            ' below.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try
        ' Copies the collected entities into the entity array AppendItems takes. An empty
        ' collection gives ReDim (-1), which is a zero-length array.
        ReDim myDimObjn(DimensionCollection.Count - 1)
        For i As Integer = 0 To DimensionCollection.Count - 1

            myDimObjn(i) = DimensionCollection(i)
        Next
        ' Every dimension made in this call joins the group, including those made before a caught
        ' error.
        AcGrpSection.AppendItems(myDimObjn)
        AcGrpSection.Update()
        ' The same Trigo.DegToRad applied to each dimension angle above is applied to BKSWinkel
        ' itself. Afterwards the field no longer holds the value the dimensions used, so a
        ' repeated call without resetting it applies the function twice.
        BKSWinkel = Trigo.DegToRad(BKSWinkel)

    End Sub

End Class
