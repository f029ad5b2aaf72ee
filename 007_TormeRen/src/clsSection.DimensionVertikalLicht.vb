' Draws a set of rotated linear dimensions for one section into the active document's model space
' and appends them to the section group. DimensionVertikal_Licht reads string fields from Profil1,
' Profil2, the bData row and each entry of ObjDimList. It replaces "." with the current culture's
' decimal separator, parses each field and rounds it to four places. From these it builds UCS
' points H1, BB1, H2 and BB2, plus two dimension-line positions: AA1 for the outer line and
' myResBuffer_1 for the inner line. When bksw is False each point is translated from UCS to world
' just before use, and every dimension gets BemLayer and a rotation of 90 degrees plus BKSWinkel.
Imports Bricscad.Interop
Imports BricscadApp
Imports BricscadDb
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports A = Teigha.DatabaseServices
Imports ANTLib.Dimension
Imports ANTLib.Layerstandards
Imports ANTLib.Intersection
Imports ANTLib.Trigonometrie
Imports LIMLib.Coords
Imports LIMLib.Fonts
Imports ANTLib.Vectors


Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Builds the whole dimension set for one call. Px(0) gives the x of every measured point, bL
    ''' selects the field read from bData and from each list entry, and BemLayer is the layer given
    ''' to every dimension. Which dimensions appear depends on how many entries ObjDimList holds.
    ''' With more than two, each entry gets one dimension and each adjacent pair gets one more. With
    ''' exactly two, four fixed dimensions are drawn. With fewer, only the main one is drawn.
    ''' </summary>
    Private Sub DimensionVertikal_Licht(ByVal bData() As String, ByVal Px() As Double, ByVal bL As Integer, ByVal BemLayer As String)

        Dim myDimension As AcadDimension
        Dim myDimension_change_1 As AcadDimension = Nothing
        Dim myDimension_change_2 As AcadDimension = Nothing
        Dim myDimension_1 As AcadDimension = Nothing
        Dim myDimension_2 As AcadDimension = Nothing
        Dim myDimension_3 As AcadDimension = Nothing
        Dim myDimension_4 As AcadDimension = Nothing
        Dim myDim_new As AcadDimension = Nothing
        Dim myResBuffer As Double() = New Double() {0, 0, 0}
        Dim myResBuffer_L1 As Double()
        Dim myResBuffer_L2 As Double()
        ' H1 and BB1 are the two ends of the main dimension. H2 and BB2 are the extra points used
        ' only when the list has exactly two entries. AA1 and myResBuffer_1 hold only where the
        ' dimension lines are placed, not measured points.
        Dim myResBuffer_H1 As Double() = New Double() {0, 0, 0}
        Dim myResBuffer_H2 As Double() = New Double() {0, 0, 0}
        Dim myResBuffer_BB1 As Double() = New Double() {0, 0, 0}
        Dim myResBuffer_BB2 As Double() = New Double() {0, 0, 0}
        Dim myResBuffer_AA1 As Double() = New Double() {0, 0, 0}
        Dim myResBuffer_AA2 As Double() = New Double() {0, 0, 0}
        ' LChange1/LChange2 are refilled for each list entry in the first loop, and L1/L2 are
        ' refilled for each adjacent pair in the second loop.
        Dim myResBuffer_LChange1 As Double() = New Double() {0, 0, 0}
        Dim myResBuffer_LChange2 As Double() = New Double() {0, 0, 0}
        myResBuffer_L1 = New Double() {0, 0, 0}
        myResBuffer_L2 = New Double() {0, 0, 0}
        Dim Profil7 As String
        Dim Height As Double
        Dim myObjList As ArrayList
        Dim path_height As Double
        Dim Toleranz As Double
        Dim myNewPart As Boolean
        Dim myResBuffer_0 As Double() = New Double() {0, 0, 0}
        Dim myResBuffer_1 As Double() = New Double() {0, 0, 0}

        'Zugriff auf den ObjektListe
        myObjList = ObjDimList
        ' Above version 17.0 the factor is the reciprocal of the annotation scale; otherwise it is
        ' DIMSCALE. Val reads the leading number of the ACADVER string. For example, a
        ' CANNOSCALEVALUE of 0.02 gives MyFaktor 50, so the 42-unit offset below becomes 2100
        ' drawing units.
        Dim MyFaktor As Double
        If Val(CStr(myDoc.GetVariable("ACADVER"))) > 17.0 Then
            MyFaktor = 1 / myDoc.GetVariable("CANNOSCALEVALUE")
        Else
            MyFaktor = 1 * myDoc.GetVariable("DIMSCALE")
        End If

        ' Sized to the real count only after all dimensions exist, then handed to the group.
        Dim myEnts(0) As AcadEntity

        ' Collects every dimension in creation order so they can be appended to the group together
        ' at the end.
        Dim myList As New ArrayList

        'Berechnung des Punktes Höhe
        'Berechnung des Punktes Licht
        Toleranz = Profil1(bL) - Profil2(bL)

        Dim PKewP5 As String
        Dim PKewP6 As String

        PKewP5 = Pa4(0)
        PKewP6 = Pa5(0)
        Profil7 = Profil1(7)

        Dim PKewP5_Nr As Double = 0
        Dim PKewP6_Nr As Double = 0

        If PKewP5 <> "" Then
            PKewP5_Nr = Convert.ToDouble(PKewP5)
        End If
        If PKewP6 <> "" Then
            PKewP6_Nr = Convert.ToDouble(PKewP6)
        End If


        ' LBig is half of the Pa5 value when Profil1(7) is "1", otherwise half of the Pa4 value.
        ' For example, 240 gives an LBig of 120. It only widens the sideways offset of the outer
        ' dimension line.
        Dim LBig As Double = 0
        If Profil7 = "1" Then
            LBig = PKewP6_Nr / 2
        Else
            LBig = PKewP5_Nr / 2
        End If

        ' Height depends on which band Profil1's field 10 falls in. From 140 to 220 it is field 14
        ' alone. From 320 to 360, or from 0 to 40, it is field 14 plus field 2. In any other case
        ' Height stays 0.
        If Convert.ToDouble(Profil1(10)) >= 140 And Convert.ToDouble(Profil1(10)) <= 220 Then

            ' Swapping "." for the culture's separator lets point-written values parse under
            ' cultures that use a comma.
            Height = Convert.ToDouble(Replace(Profil1(14), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
        End If
        ' In VB, And binds tighter than Or, so this reads as (320–360) Or (0–40). And does not
        ' short-circuit, so all four conversions run and field 10 must always parse.
        If Convert.ToDouble(Profil1(10)) >= 320 And Convert.ToDouble(Profil1(10)) <= 360 Or (Convert.ToDouble(Profil1(10)) >= 0 And Convert.ToDouble(Profil1(10)) <= 40) Then
            Dim ch As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim d1Text As String = Profil1(14)
            d1Text = Replace(d1Text, ".", ch)
            Dim d1 As Double = Convert.ToDouble(d1Text)
            Dim d2Text As String = Profil1(2)
            d2Text = Replace(d2Text, ".", ch)
            Dim d2 As Double = Convert.ToDouble(d2Text)
            d1 = Math.Round(d1, 4)
            d2 = Math.Round(d2, 4)
            Height = d1 + d2
        End If
        ' Profil2's band decides path_height and myNewPart. In 320–360 or 0–40, path_height is
        ' field 14 and myNewPart is True. In 140–220 it is the rounded field 14 and myNewPart is
        ' False. Otherwise both keep their defaults of 0 and False.
        If Convert.ToDouble(Profil2(10)) >= 320 And Convert.ToDouble(Profil2(10)) <= 360 Or (Convert.ToDouble(Profil2(10)) >= 0 And Convert.ToDouble(Profil2(10)) <= 40) Then
            path_height = Convert.ToDouble(Replace(Profil2(14), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            myNewPart = True
        End If
        If Convert.ToDouble(Profil2(10)) >= 140 And Convert.ToDouble(Profil2(10)) <= 220 Then
            Dim ch As String
            ch = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim d1Text As String = Profil2(14)
            d1Text = Replace(d1Text, ".", ch)
            Dim d1 As Double = Convert.ToDouble(d1Text)
            Dim d2Text As String = Profil2(2)
            d2Text = Replace(d2Text, ".", ch)
            Dim d2 As Double = Convert.ToDouble(d2Text)
            d1 = Math.Round(d1, 4)
            d2 = Math.Round(d2, 4)
            path_height = d1
            myNewPart = False
        End If

        ' Example: Profil2 is in 140–220 with field 14 = 2.5, and Profil1 is in 320–360 with field
        ' 14 = 1.0 and field 2 = 0.3. Then Height is 1.3 and Toleranz is 2.5 − 1.3 = 1.2.
        Toleranz = path_height - Height
        ' Both branches put H1 and BB1 at the same x, Px(0) rounded, so the main dimension
        ' measures only along y. They differ only in whether Profil2(2) is added to H1's y.
        If myNewPart Then
            myResBuffer_H1(0) = Px(0)
            myResBuffer_H1(0) = Math.Round(myResBuffer_H1(0), 4)
            Dim ch As String
            ch = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim d2_Text As String = bData(bL)
            d2_Text = Replace(d2_Text, ".", ch)
            Dim d2 As Double = Convert.ToDouble(d2_Text)
            Dim d1_Text As String = Profil2(2)
            d1_Text = Replace(d1_Text, ".", ch)
            Dim d1 As Double = Convert.ToDouble(d1_Text)
            Dim d0_Text As String = Profil1(2)
            d0_Text = Replace(d0_Text, ".", ch)
            Dim d0 As Double = Convert.ToDouble(d0_Text)

            d2 = Math.Round(d2, 4)
            d1 = Math.Round(d1, 4)
            d0 = Math.Round(d0, 4)
            myResBuffer_H1(1) = d2 + d1
            myResBuffer_H1(2) = 0

            myResBuffer_BB1(0) = Px(0)
            myResBuffer_BB1(0) = Math.Round(myResBuffer_BB1(0), 4)
            ' Example: bData(bL) = 10, Profil2(2) = 0.2, Profil1(2) = 0.3 and Toleranz = 1.2. This
            ' gives H1.y = 10.2 and BB1.y = 10 − 1.2 − 0.3 = 8.5.
            myResBuffer_BB1(1) = d2 - Toleranz - d0
            myResBuffer_BB1(2) = 0

        Else

            ' Here H1 sits directly at bData(bL), while BB1 uses the same formula as in the other
            ' branch.
            myResBuffer_H1(0) = Px(0)
            myResBuffer_H1(0) = Math.Round(myResBuffer_H1(0), 4)
            Dim ch As String
            ch = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim d5_Text As String = bData(bL)
            d5_Text = Replace(d5_Text, ".", ch)
            Dim d4 As Double = Convert.ToDouble(d5_Text)
            Dim d3_Text As String = Profil2(2)
            d3_Text = Replace(d3_Text, ".", ch)
            Dim d3 As Double = Convert.ToDouble(d3_Text)

            Dim d2_Text As String = Profil1(2)
            d2_Text = Replace(d2_Text, ".", ch)
            Dim d2 As Double = Convert.ToDouble(d2_Text)

            d4 = Math.Round(d4, 4)
            d3 = Math.Round(d3, 4)
            d2 = Math.Round(d2, 4)

            myResBuffer_H1(1) = d4

            myResBuffer_H1(2) = 0

            myResBuffer_BB1(0) = Px(0)
            myResBuffer_BB1(0) = Math.Round(myResBuffer_BB1(0), 4)
            myResBuffer_BB1(1) = d4 - Toleranz - d2
            myResBuffer_BB1(2) = 0

        End If


        'Berechnung des Punktes Licht

        'Parameter für die gespiegelte Maßlinie
        If SLDirections Then
            ' With SLDirections set, both dimension lines go on the negative-x side of Px(0). The
            ' Else branch mirrors this with the signs flipped. In both, the y of the outer line
            ' comes from bData(14).
            Dim ch As String
            ch = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim d As String = bData(14)
            d = Replace(d, ".", ch)
            Dim d2 As Double = Convert.ToDouble(d)

            d2 = Math.Round(d2, 4)

            ' Without CentreAlign the extra half-width is dropped, so the offset is only 42 scaled
            ' units.
            If CentreAlign = False Then
                LBig = 0
            End If

            ' Example: Px(0) = 500, MyFaktor = 50 and LBig = 100. Then AA1.x = 500 − 2100 − 100 =
            ' −1700 and myResBuffer_1.x = −1700 + 350 = −1350, so the inner line sits 7 scaled
            ' units nearer the measured points.
            myResBuffer_AA1(0) = Px(0) - (42 * MyFaktor) - LBig
            myResBuffer_AA1(0) = Math.Round(myResBuffer_AA1(0), 4)
            myResBuffer_AA1(1) = d2
            myResBuffer_AA1(2) = 0

            myResBuffer_1(0) = myResBuffer_AA1(0) + (7 * MyFaktor)
            myResBuffer_1(0) = Math.Round(myResBuffer_1(0), 4)
            myResBuffer_1(1) = myResBuffer_AA1(1)
            myResBuffer_1(2) = myResBuffer_AA1(2)

            ' myResBuffer_1 is translated here, before the loops, because they pass it straight to
            ' AddDimRotated. AA1 is translated only later in the Try block, and translating either
            ' one twice would shift it.
            If bksw = False Then
                myResBuffer_1 = myDoc.Utility.TranslateCoordinates(myResBuffer_1, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                myResBuffer_1(0) = Math.Round(myResBuffer_1(0), 4)
                myResBuffer_1(1) = Math.Round(myResBuffer_1(1), 4)
            End If
        Else
            Dim ch As String
            ch = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim d As String = bData(14)
            d = Replace(d, ".", ch)
            Dim d2 As Double = Convert.ToDouble(d)

            d2 = Math.Round(d2, 4)

            If CentreAlign = False Then
                LBig = 0
            End If

            ' Mirrored case: with the same inputs, AA1.x = 500 + 2100 + 100 = 2700 and
            ' myResBuffer_1.x = 2700 − 350 = 2350.
            myResBuffer_AA1(0) = Px(0) + (42 * MyFaktor) + LBig
            myResBuffer_AA1(0) = Math.Round(myResBuffer_AA1(0), 4)
            myResBuffer_AA1(1) = d2
            myResBuffer_AA1(2) = 0

            myResBuffer_1(0) = myResBuffer_AA1(0) - (7 * MyFaktor)
            myResBuffer_1(0) = Math.Round(myResBuffer_1(0), 4)
            myResBuffer_1(1) = myResBuffer_AA1(1)
            myResBuffer_1(2) = myResBuffer_AA1(2)
            If bksw = False Then
                myResBuffer_1 = myDoc.Utility.TranslateCoordinates(myResBuffer_1, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                myResBuffer_1(0) = Math.Round(myResBuffer_1(0), 4)
                myResBuffer_1(1) = Math.Round(myResBuffer_1(1), 4)
            End If
        End If

        ' BB2 is BB1 shifted by Profil1(2). In band 140–220 the shift is subtracted when the list
        ' has more than two entries and added otherwise. In 320–360 or 0–40 it is added. In any
        ' other band BB2 stays at the origin. BB2 is used only when the list holds exactly two
        ' entries.
        If Profil1(10) >= 140 And Profil1(10) <= 220 Then
            If myObjList.Count > 2 Then
                Dim ch As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim d1Text As String = Profil1(2)
                d1Text = Replace(d1Text, ".", ch)
                Dim d1 As Double = Convert.ToDouble(d1Text)
                d1 = Math.Round(d1, 4)
                myResBuffer_BB2(0) = myResBuffer_BB1(0)
                myResBuffer_BB2(1) = myResBuffer_BB1(1) - d1
                myResBuffer_BB2(2) = myResBuffer_BB1(2)
            Else

                Dim ch As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim d1Text As String = Profil1(2)
                d1Text = Replace(d1Text, ".", ch)
                Dim d1 As Double = Convert.ToDouble(d1Text)
                d1 = Math.Round(d1, 4)
                myResBuffer_BB2(0) = myResBuffer_BB1(0)
                myResBuffer_BB2(1) = myResBuffer_BB1(1) + d1
                myResBuffer_BB2(2) = myResBuffer_BB1(2)
            End If
        ElseIf (Profil1(10) >= 320 And Profil1(10) <= 360) Or (Profil1(10) >= 0 And Profil1(10) <= 40) Then
            'Berechnung des Punktes Höhe

            'Berechnung des Punktes Licht
            Dim ch As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim d1Text As String = Profil1(2)
            d1Text = Replace(d1Text, ".", ch)
            Dim d1 As Double = Convert.ToDouble(d1Text)
            d1 = Math.Round(d1, 4)
            myResBuffer_BB2(0) = myResBuffer_BB1(0)
            myResBuffer_BB2(1) = myResBuffer_BB1(1) + d1
            myResBuffer_BB2(2) = myResBuffer_BB1(2)
        End If

        ' H2 is H1 shifted along y. In band 140–220, Profil2(2) is added when the list has more
        ' than two entries and subtracted otherwise. In 320–360 or 0–40, bData(2) from the row is
        ' subtracted instead of a Profil2 field. In any other band H2 stays at the origin.
        If Profil2(10) >= 140 And Profil2(10) <= 220 Then
            If myObjList.Count > 2 Then
                Dim ch As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim d1Text As String = Profil2(2)
                d1Text = Replace(d1Text, ".", ch)
                Dim d1 As Double = Convert.ToDouble(d1Text)
                d1 = Math.Round(d1, 4)
                myResBuffer_H2(0) = myResBuffer_H1(0)
                myResBuffer_H2(1) = myResBuffer_H1(1) + d1
                myResBuffer_H2(2) = myResBuffer_H1(2)
            Else

                Dim ch As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim d1Text As String = Profil2(2)
                d1Text = Replace(d1Text, ".", ch)
                Dim d1 As Double = Convert.ToDouble(d1Text)
                d1 = Math.Round(d1, 4)
                myResBuffer_H2(0) = myResBuffer_H1(0)
                myResBuffer_H2(1) = myResBuffer_H1(1) - d1
                myResBuffer_H2(2) = myResBuffer_H1(2)
            End If
        ElseIf (Profil2(10) >= 320 And Profil2(10) <= 360) Or (Profil2(10) >= 0 And Profil2(10) <= 40) Then
            'Berechnung des Punktes Höhe

            'Berechnung des Punktes Licht
            If True Then
                Dim ch As String
                ch = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim d1_Text As String = bData(2)
                d1_Text = Replace(d1_Text, ".", ch)
                Dim d1 As Double = Convert.ToDouble(d1_Text)
                d1 = Math.Round(d1, 4)
                myResBuffer_H2(0) = myResBuffer_H1(0)
                myResBuffer_H2(1) = myResBuffer_H1(1) - d1
                myResBuffer_H2(2) = myResBuffer_H1(2)
            End If
        End If


        Dim i As Integer
        ' This loop does work only when the list has more than two entries, and then it adds one
        ' dimension per entry on the inner line. An entry in band 320–360 or 0–40 spans from field
        ' bL up to field bL plus field 2; for example, 4 and 0.3 give a span from 4 to 4.3. Any
        ' other entry spans from field 14 down to field 14 minus field 2.
        For i = 0 To myObjList.Count - 1


            If myObjList.Count > 2 Then
                If Convert.ToDouble(myObjList(i)(10)) >= 320 And Convert.ToDouble(myObjList(i)(10)) <= 360 Or (Convert.ToDouble(myObjList(i)(10)) >= 0 And Convert.ToDouble(myObjList(i)(10)) <= 40) Then
                    'Berechnung des Punktes Licht
                    'Maßlinie 1
                    Dim ch As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    ' Each entry is indexed late-bound by field number, the same way Profil1 and
                    ' Profil2 are read.
                    Dim d1_Text As String = myObjList(i)(2)
                    d1_Text = Replace(d1_Text, ".", ch)
                    Dim d1 As Double = Convert.ToDouble(d1_Text)
                    Dim d11_Text As String = myObjList(i)(bL)
                    d11_Text = Replace(d11_Text, ".", ch)
                    Dim d11 As Double = Convert.ToDouble(d11_Text)

                    d1 = Math.Round(d1, 4)
                    d11 = Math.Round(d11, 4)
                    ' H1 and BB1 still hold UCS values here. Only their x and z are read, and both
                    ' x values equal Px(0) rounded.
                    myResBuffer_LChange1(0) = myResBuffer_H1(0)
                    myResBuffer_LChange1(1) = d11
                    myResBuffer_LChange1(2) = myResBuffer_H1(2)
                    myResBuffer_LChange2(0) = myResBuffer_BB1(0)
                    myResBuffer_LChange2(1) = myResBuffer_LChange1(1) + d1
                    myResBuffer_LChange2(2) = myResBuffer_BB1(2)

                    ' TranslateCoordinates returns new arrays that replace the buffers. Each
                    ' iteration writes all three elements again, so no world values carry over
                    ' into the next entry's UCS input.
                    If bksw = False Then
                        myResBuffer_LChange1 = myDoc.Utility.TranslateCoordinates(myResBuffer_LChange1, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                        myResBuffer_LChange2 = myDoc.Utility.TranslateCoordinates(myResBuffer_LChange2, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                        myResBuffer_LChange1(0) = Math.Round(myResBuffer_LChange1(0), 4)
                        myResBuffer_LChange1(1) = Math.Round(myResBuffer_LChange1(1), 4)
                        myResBuffer_LChange2(0) = Math.Round(myResBuffer_LChange2(0), 4)
                        myResBuffer_LChange2(1) = Math.Round(myResBuffer_LChange2(1), 4)

                    End If
                    ' Every dimension is placed on the inner line through myResBuffer_1 and
                    ' rotated by 90 degrees plus BKSWinkel, converted to radians for the call.
                    myDimension_change_1 = myDoc.ModelSpace.AddDimRotated(myResBuffer_LChange1, myResBuffer_LChange2, myResBuffer_1, Trigo.DegToRad(90 + BKSWinkel))
                    myDimension_change_1.Layer = BemLayer
                    myList.Add(myDimension_change_1)
                Else
                    Dim ch As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    Dim d1_Text As String = myObjList(i)(14)
                    d1_Text = Replace(d1_Text, ".", ch)
                    Dim d1 As Double = Convert.ToDouble(d1_Text)
                    Dim d11_Text As String = myObjList(i)(2)
                    d11_Text = Replace(d11_Text, ".", ch)
                    Dim d11 As Double = Convert.ToDouble(d11_Text)

                    d1 = Math.Round(d1, 4)
                    d11 = Math.Round(d11, 4)
                    myResBuffer_LChange1(0) = myResBuffer_H1(0)
                    myResBuffer_LChange1(1) = d1
                    myResBuffer_LChange1(2) = myResBuffer_H1(2)
                    myResBuffer_LChange2(0) = myResBuffer_BB1(0)
                    myResBuffer_LChange2(1) = myResBuffer_LChange1(1) - d11
                    myResBuffer_LChange2(2) = myResBuffer_BB1(2)

                    If bksw = False Then
                        myResBuffer_LChange1 = myDoc.Utility.TranslateCoordinates(myResBuffer_LChange1, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                        myResBuffer_LChange2 = myDoc.Utility.TranslateCoordinates(myResBuffer_LChange2, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                        myResBuffer_LChange1(0) = Math.Round(myResBuffer_LChange1(0), 4)
                        myResBuffer_LChange1(1) = Math.Round(myResBuffer_LChange1(1), 4)
                        myResBuffer_LChange2(0) = Math.Round(myResBuffer_LChange2(0), 4)
                        myResBuffer_LChange2(1) = Math.Round(myResBuffer_LChange2(1), 4)
                    End If
                    myDimension_change_1 = myDoc.ModelSpace.AddDimRotated(myResBuffer_LChange1, myResBuffer_LChange2, myResBuffer_1, Trigo.DegToRad(90 + BKSWinkel))
                    myDimension_change_1.Layer = BemLayer
                    myList.Add(myDimension_change_1)
                End If
            End If
        Next

        ' After a For loop the counter holds one past its end value: Count, or 0 for an empty
        ' list. So i > 2 here means exactly that the list has more than two entries. For example,
        ' with four entries the first loop ends at i = 4 and this loop adds three pair dimensions.
        If i > 2 Then
            ' Each adjacent pair (i, i + 1) adds one dimension that measures the gap between the
            ' two entries. The rule depends on the bands of both entries.
            For i = 0 To myObjList.Count - 2
                If Convert.ToDouble(myObjList(i)(10)) >= 320 And Convert.ToDouble(myObjList(i)(10)) <= 360 Or (Convert.ToDouble(myObjList(i)(10)) >= 0 And Convert.ToDouble(myObjList(i)(10)) <= 40) Then
                    ' When both entries are in band 320–360 or 0–40, the gap runs from the next
                    ' entry's field 14 to the current entry's field 14 plus field 2.
                    If Convert.ToDouble(myObjList(i + 1)(10)) >= 320 And Convert.ToDouble(myObjList(i + 1)(10)) <= 360 Or (Convert.ToDouble(myObjList(i + 1)(10)) >= 0 And Convert.ToDouble(myObjList(i + 1)(10)) <= 40) Then
                        Dim ch As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        Dim d1_Text As String = myObjList(i + 1)(14)
                        d1_Text = Replace(d1_Text, ".", ch)
                        Dim d1 As Double = Convert.ToDouble(d1_Text)
                        Dim d0_Text As String = myObjList(i)(14)
                        d0_Text = Replace(d0_Text, ".", ch)
                        Dim d0 As Double = Convert.ToDouble(d0_Text)
                        Dim d00_Text As String = myObjList(i)(2)
                        d00_Text = Replace(d00_Text, ".", ch)
                        Dim d00 As Double = Convert.ToDouble(d00_Text)
                        d1 = Math.Round(d1, 4)
                        d0 = Math.Round(d0, 4)
                        d00 = Math.Round(d00, 4)
                        myResBuffer_L1(0) = myResBuffer_H1(0)
                        myResBuffer_L1(1) = d1
                        myResBuffer_L1(2) = myResBuffer_H1(2)
                        myResBuffer_L2(0) = myResBuffer_H1(0)
                        myResBuffer_L2(1) = d0 + d00
                        myResBuffer_L2(2) = myResBuffer_H1(2)


                        If bksw = False Then
                            myResBuffer_L1 = myDoc.Utility.TranslateCoordinates(myResBuffer_L1, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            myResBuffer_L2 = myDoc.Utility.TranslateCoordinates(myResBuffer_L2, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            myResBuffer_L1(0) = Math.Round(myResBuffer_L1(0), 4)
                            myResBuffer_L1(1) = Math.Round(myResBuffer_L1(1), 4)
                            myResBuffer_L2(0) = Math.Round(myResBuffer_L2(0), 4)
                            myResBuffer_L2(1) = Math.Round(myResBuffer_L2(1), 4)
                        End If
                        myDimension_change_2 = myDoc.ModelSpace.AddDimRotated(myResBuffer_L1, myResBuffer_L2, myResBuffer_1, Trigo.DegToRad(90 + BKSWinkel))
                        myDimension_change_2.Layer = BemLayer
                        myList.Add(myDimension_change_2)
                    Else
                        ' Current entry in band 320–360 or 0–40 but the next one not: the gap runs
                        ' from the next entry's field 14 minus its field 2 to the current entry's
                        ' field 14 plus field 2.
                        Dim ch As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        Dim d1_Text As String = myObjList(i + 1)(14)
                        d1_Text = Replace(d1_Text, ".", ch)
                        Dim d1 As Double = Convert.ToDouble(d1_Text)
                        Dim d11_Text As String = myObjList(i + 1)(2)
                        d11_Text = Replace(d11_Text, ".", ch)
                        Dim d11 As Double = Convert.ToDouble(d11_Text)
                        Dim d0_Text As String = myObjList(i)(14)
                        d0_Text = Replace(d0_Text, ".", ch)
                        Dim d0 As Double = Convert.ToDouble(d0_Text)
                        Dim d00_Text As String = myObjList(i)(2)
                        d00_Text = Replace(d00_Text, ".", ch)
                        Dim d00 As Double = Convert.ToDouble(d00_Text)

                        d1 = Math.Round(d1, 4)
                        d11 = Math.Round(d11, 4)
                        d0 = Math.Round(d0, 4)
                        d00 = Math.Round(d00, 4)
                        myResBuffer_L1(0) = myResBuffer_H1(0)
                        myResBuffer_L1(1) = d1 - d11
                        myResBuffer_L1(2) = myResBuffer_H1(2)
                        myResBuffer_L2(0) = myResBuffer_H1(0)
                        myResBuffer_L2(1) = d0 + d00
                        myResBuffer_L2(2) = myResBuffer_H1(2)

                        If bksw = False Then
                            myResBuffer_L1 = myDoc.Utility.TranslateCoordinates(myResBuffer_L1, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            myResBuffer_L2 = myDoc.Utility.TranslateCoordinates(myResBuffer_L2, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            myResBuffer_L1(0) = Math.Round(myResBuffer_L1(0), 4)
                            myResBuffer_L1(1) = Math.Round(myResBuffer_L1(1), 4)
                            myResBuffer_L2(0) = Math.Round(myResBuffer_L2(0), 4)
                            myResBuffer_L2(1) = Math.Round(myResBuffer_L2(1), 4)
                        End If
                        myDimension_change_2 = myDoc.ModelSpace.AddDimRotated(myResBuffer_L1, myResBuffer_L2, myResBuffer_1, Trigo.DegToRad(90 + BKSWinkel))
                        myDimension_change_2.Layer = BemLayer
                        myList.Add(myDimension_change_2)
                    End If
                Else
                    ' The current entry is outside band 320–360 or 0–40. If the next entry's field
                    ' 10 equals the current one's, the gap runs from the next entry's field bL
                    ' minus field 2 to the current entry's field bL. The values are compared as
                    ' stored, not parsed.
                    If myObjList(i + 1)(10) = myObjList(i)(10) Then
                        Dim ch As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        Dim d1_Text As String = myObjList(i + 1)(bL)
                        d1_Text = Replace(d1_Text, ".", ch)
                        Dim d1 As Double = Convert.ToDouble(d1_Text)
                        Dim d2_Text As String = myObjList(i + 1)(2)
                        d2_Text = Replace(d2_Text, ".", ch)
                        Dim d2 As Double = Convert.ToDouble(d2_Text)
                        Dim d11_Text As String = myObjList(i)(bL)
                        d11_Text = Replace(d11_Text, ".", ch)
                        Dim d11 As Double = Convert.ToDouble(d11_Text)
                        Dim d22_Text As String = myObjList(i)(2)
                        d22_Text = Replace(d22_Text, ".", ch)
                        Dim d22 As Double = Convert.ToDouble(d22_Text)

                        d1 = Math.Round(d1, 4)
                        d2 = Math.Round(d2, 4)
                        d11 = Math.Round(d11, 4)
                        d22 = Math.Round(d22, 4)

                        myResBuffer_L1(0) = myResBuffer_H1(0)
                        myResBuffer_L1(1) = d1 - d2
                        myResBuffer_L1(2) = myResBuffer_H1(2)
                        myResBuffer_L2(0) = myResBuffer_H1(0)
                        myResBuffer_L2(1) = d11
                        myResBuffer_L2(2) = myResBuffer_H1(2)

                        If bksw = False Then
                            myResBuffer_L1 = myDoc.Utility.TranslateCoordinates(myResBuffer_L1, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            myResBuffer_L2 = myDoc.Utility.TranslateCoordinates(myResBuffer_L2, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            myResBuffer_L1(0) = Math.Round(myResBuffer_L1(0), 4)
                            myResBuffer_L1(1) = Math.Round(myResBuffer_L1(1), 4)
                            myResBuffer_L2(0) = Math.Round(myResBuffer_L2(0), 4)
                            myResBuffer_L2(1) = Math.Round(myResBuffer_L2(1), 4)
                        End If
                        myDimension_change_2 = myDoc.ModelSpace.AddDimRotated(myResBuffer_L1, myResBuffer_L2, myResBuffer_1, Trigo.DegToRad(90 + BKSWinkel))
                        myDimension_change_2.Layer = BemLayer
                        myList.Add(myDimension_change_2)
                    Else
                        ' Field 10 values differ: the gap runs straight from the next entry's
                        ' field bL to the current entry's field bL.
                        Dim ch As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        Dim d1_Text As String = myObjList(i + 1)(bL)
                        d1_Text = Replace(d1_Text, ".", ch)
                        Dim d1 As Double = Convert.ToDouble(d1_Text)
                        Dim d11_Text As String = myObjList(i)(bL)
                        d11_Text = Replace(d11_Text, ".", ch)
                        Dim d11 As Double = Convert.ToDouble(d11_Text)

                        d1 = Math.Round(d1, 4)
                        d11 = Math.Round(d11, 4)

                        myResBuffer_L1(0) = myResBuffer_H1(0)
                        myResBuffer_L1(1) = d1
                        myResBuffer_L1(2) = myResBuffer_H1(2)
                        myResBuffer_L2(0) = myResBuffer_H1(0)
                        myResBuffer_L2(1) = d11
                        myResBuffer_L2(2) = myResBuffer_H1(2)

                        If bksw = False Then
                            myResBuffer_L1 = myDoc.Utility.TranslateCoordinates(myResBuffer_L1, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            myResBuffer_L2 = myDoc.Utility.TranslateCoordinates(myResBuffer_L2, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            myResBuffer_L1(0) = Math.Round(myResBuffer_L1(0), 4)
                            myResBuffer_L1(1) = Math.Round(myResBuffer_L1(1), 4)
                            myResBuffer_L2(0) = Math.Round(myResBuffer_L2(0), 4)
                            myResBuffer_L2(1) = Math.Round(myResBuffer_L2(1), 4)
                        End If
                        myDimension_change_2 = myDoc.ModelSpace.AddDimRotated(myResBuffer_L1, myResBuffer_L2, myResBuffer_1, Trigo.DegToRad(90 + BKSWinkel))
                        myDimension_change_2.Layer = BemLayer
                        myList.Add(myDimension_change_2)
                    End If
                End If
            Next
        End If

        ' Only the final translations and dimensions are guarded. An exception in the loops above
        ' leaves the method before anything is grouped.
        Try
            If bksw = False Then
                ' These points are translated only now, after the loops have read H1 and BB1 in
                ' UCS. Doing it earlier would pass world coordinates through a second translation.
                myResBuffer_H1 = myDoc.Utility.TranslateCoordinates(myResBuffer_H1, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                myResBuffer_BB1 = myDoc.Utility.TranslateCoordinates(myResBuffer_BB1, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                myResBuffer_AA1 = myDoc.Utility.TranslateCoordinates(myResBuffer_AA1, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                myResBuffer_BB2 = myDoc.Utility.TranslateCoordinates(myResBuffer_BB2, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                myResBuffer_H2 = myDoc.Utility.TranslateCoordinates(myResBuffer_H2, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                myResBuffer_H1(0) = Math.Round(myResBuffer_H1(0), 4)
                myResBuffer_H1(1) = Math.Round(myResBuffer_H1(1), 4)
                myResBuffer_BB1(0) = Math.Round(myResBuffer_BB1(0), 4)
                myResBuffer_BB1(1) = Math.Round(myResBuffer_BB1(1), 4)
                myResBuffer_AA1(0) = Math.Round(myResBuffer_AA1(0), 4)
                myResBuffer_AA1(1) = Math.Round(myResBuffer_AA1(1), 4)
                myResBuffer_BB2(0) = Math.Round(myResBuffer_BB2(0), 4)
                myResBuffer_BB2(1) = Math.Round(myResBuffer_BB2(1), 4)
                myResBuffer_H2(0) = Math.Round(myResBuffer_H2(0), 4)
                myResBuffer_H2(1) = Math.Round(myResBuffer_H2(1), 4)
            End If

            ' The main dimension from H1 to BB1 on the outer line at AA1 is created whatever the
            ' list count.
            myDimension = myDoc.ModelSpace.AddDimRotated(myResBuffer_H1, myResBuffer_BB1, myResBuffer_AA1, Trigo.DegToRad(90 + BKSWinkel))
            myDimension.Layer = BemLayer
            myList.Add(myDimension)

            ' With exactly two entries, three dimensions are added on the inner line: H2 to BB2,
            ' H1 to H2, and BB2 to BB1. With fewer entries only the main dimension exists, and
            ' with more than two the loop dimensions take their place.
            If myObjList.Count = 2 Then
                myDimension_2 = myDoc.ModelSpace.AddDimRotated(myResBuffer_H2, myResBuffer_BB2, myResBuffer_1, Trigo.DegToRad(90 + BKSWinkel))
                myDimension_2.Layer = BemLayer
                myList.Add(myDimension_2)

                myDimension_1 = myDoc.ModelSpace.AddDimRotated(myResBuffer_H1, myResBuffer_H2, myResBuffer_1, Trigo.DegToRad(90 + BKSWinkel))
                myDimension_1.Layer = BemLayer
                myList.Add(myDimension_1)

                myDimension_3 = myDoc.ModelSpace.AddDimRotated(myResBuffer_BB2, myResBuffer_BB1, myResBuffer_1, Trigo.DegToRad(90 + BKSWinkel))
                myDimension_3.Layer = BemLayer
                myList.Add(myDimension_3)
            End If
        Catch ex As System.Exception
            ' The error is shown in a system-modal box and execution carries on. Dimensions
            ' already in myList are still grouped below.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try

        ' If myList is empty, ReDim to −1 yields a zero-length array.
        ReDim myEnts(myList.Count - 1)
        Dim j As Integer
        For j = 0 To myList.Count - 1
            myEnts(j) = myList.Item(j)
        Next
        ' Appends all new dimensions to the section group in one call, then refreshes it.
        AcGrpSection.AppendItems(myEnts)
        AcGrpSection.Update()
        ' The shared BKSWinkel field is overwritten with its radian value. Any code that reads it
        ' after this call gets radians, not the degrees used above.
        BKSWinkel = Trigo.DegToRad(BKSWinkel)
    End Sub

End Class
