' Builds the horizontal chain of rotated dimensions for a section in ZWCAD model space and adds
' them to the section group AcGrpSection. It reads values from the profile rows Profil1 and
' Profil2, from the passed row bData and from each row of ObjDimList, which all share one layout:
' index 10 holds a numeric code, index 13 a position and index 2 a width, stored as strings with
' "." as decimal mark. The code ranges 50–130 and 230–310 choose the formula for each point. From
' these it derives the overall points Px3 and Px4 and the two dimension-line points Px1 and P1,
' then dimensions each row and each pair of neighbouring rows. Points are built in UCS, moved to
' world only when bksw is False, and every dimension is measured along BKSWinkel.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ZWDatabaseMgd
Imports ZwManaged.CommandClass
Imports ZwManaged
Imports ZwSoft.ZwCAD
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Windows
Imports ZwSoft.ZwCAD.EditorInput


Imports ZwSoft.ZwCAD.Geometry
Imports System.Math


Imports ZWCAD
Imports ZWCADHOST
Imports ZWCADMGD
Imports System.Data.OleDb


Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' bData is read at indices 2 and 13 and Px only for its y value. For mixed neighbour pairs, bL
    ''' - 1 is the column read from ObjDim rows. BemLayer is put on every dimension this method
    ''' creates. Besides adding entities, the method rewrites the shared field BKSWinkel at its end.
    ''' </summary>
    Private Sub DimensionHorizontal_Licht(ByVal bData() As String, ByVal Px() As Double, ByVal bL As Integer, ByVal BemLayer As String)

        Dim Dim1, Dim2 As ZWCAD.ZcadDimension
        Dim Dim3, Dim4, Dim5 As ZWCAD.ZcadDimension
        Dim Dim9 As ZWCAD.ZcadDimension

        Dim Sec As ZWCAD.ZcadEntity()

        Dim Px1(2), Px2(2) As Double, P1(2), P2(2) As Double
        Dim i As Integer

        Dim Px3(2) As Double, Px4(2) As Double
        Dim P3(2), P4(2), P5(2), P6(2) As Double
        Dim P7(2), P8(2), P9(2), P10(2) As Double

        ' Each created dimension is collected here, so all of them can be handed to AcGrpSection
        ' in a single AppendItems call at the end.
        Dim Dimensions As ArrayList
        Dim PxN(2) As Double

        Dim BemMass As Double

        Dim DimSLPa4, DimSLPa5, DimSLPr7 As String

        ' Empty strings skip the parse below, so LichtMass and GesMass stay 0 and BemMass then
        ' becomes 0.
        DimSLPa4 = Pa4(0) ' DimLichtLinks
        DimSLPa5 = Pa5(0) ' DimLichtRechts
        ReDim Sec(0)

        Dimensions = New ArrayList

        DimSLPr7 = Profil1(7)
        Dim LichtMass, GesMass As Double
        Dim LichtMassR, GesMassR As Double
        Dim dvMass As Double
        Dim SLPax(2) As Object

        LichtMass = 0 : GesMass = 0

        Dim ObjDim As ArrayList

        ObjDim = ObjDimList


        Dim P1_w1 As Double, P1_w2 As Double
        Dim P1_w3 As Double
        Dim Dim1_w1, Dim1_w2, Dim1_w3 As Double
        Dim Dim3_w1, Dim3_w2, Dim3_w3, Dim3_w4 As Double
        Dim scct, decSep As String
        Dim DLZ As Boolean

        Dim myMt1, myMt2, myMt3, myMt4, myMt5, myMt6 As String

        Dim lvarDist1 As Double

        If DimSLPa4 <> "" Then
            LichtMass = System.Convert.ToDouble(DimSLPa4)
        End If

        If DimSLPa5 <> "" Then
            GesMass = System.Convert.ToDouble(DimSLPa5)
        End If

        BemMass = 0

        ' BemMass is half of one of the two values and pushes the dimension line further from the
        ' section. For example, Profil1(7) = "1" and GesMass = 24 give BemMass = 12. It is dropped
        ' again later when CentreAlign is False.
        If DimSLPr7 = "1" Then
            BemMass = GesMass / 2
        Else
            BemMass = LichtMass / 2
        End If


        'Linke Seite
        'wenn Profil >=230 und <=310

        If System.Convert.ToDouble(Profil1(10)) >= 230 And System.Convert.ToDouble(Profil1(10)) <= 310 Then

            'EmpfaengerAbmessung linke Seite
            LichtMassR = System.Convert.ToDouble(Replace(Profil1(13), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            LichtMassR = Math.Round(LichtMassR, 4)
        End If

        'wenn Profil >=50 und <=130

        If System.Convert.ToDouble(Profil1(10)) >= 50 And System.Convert.ToDouble(Profil1(10)) <= 130 Then

            ' For codes 50–130 the left reference is position minus width, e.g. "100.5" and "20"
            ' give LichtMassR = 80.5. The two ranges do not overlap, so at most one branch sets
            ' LichtMassR. With a code in neither range it stays 0.
            myMt1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            myMt2 = Profil1(13)
            myMt2 = Replace(myMt2, ".", myMt1)
            P1_w1 = System.Convert.ToDouble(myMt2)
            myMt3 = Profil1(2)
            myMt3 = Replace(myMt3, ".", myMt1)
            P1_w2 = System.Convert.ToDouble(myMt3)
            P1_w1 = Math.Round(P1_w1, 4)
            P1_w2 = Math.Round(P1_w2, 4)
            LichtMassR = P1_w1 - P1_w2
        End If

        'Rechte Seite 


        'wenn Profil >=50 und <=130
        If System.Convert.ToDouble(Profil2(10)) >= 50 And System.Convert.ToDouble(Profil2(10)) <= 130 Then

            'EmpfaengerAbmessung rechte Seite
            GesMassR = System.Convert.ToDouble(Replace(Profil2(13), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            ' For codes 50–130 the right reference is the position alone. DLZ = True later places
            ' Px3 at bData's position.
            GesMassR = Math.Round(GesMassR, 4)
            DLZ = True
        End If

        'wenn Profil >=230 und <=310
        If System.Convert.ToDouble(Profil2(10)) >= 230 And System.Convert.ToDouble(Profil2(10)) <= 310 Then

            ' For codes 230–310 the right reference is position plus width, e.g. 300 + 15 = 315.
            ' If Profil2's code is in neither range, GesMassR stays 0 and DLZ stays False, so the
            ' else branch below is taken.
            myMt1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            myMt2 = Profil2(13)
            myMt2 = Replace(myMt2, ".", myMt1)
            P1_w1 = System.Convert.ToDouble(myMt2)
            myMt3 = Profil2(2)
            myMt3 = Replace(myMt3, ".", myMt1)
            P1_w2 = System.Convert.ToDouble(myMt3)
            P1_w1 = Math.Round(P1_w1, 4)
            P1_w2 = Math.Round(P1_w2, 4)
            GesMassR = P1_w1 + P1_w2
            DLZ = False
        End If

        ' Overall length between the two references, e.g. 315 - 80.5 = 234.5. Px4 is always placed
        ' exactly this far left of Px3.
        lvarDist1 = GesMassR - LichtMassR
        ' DIMSCALE scales the fixed offsets 42 and 7 used for the dimension-line positions, so
        ' those offsets follow the drawing's dimension scale.
        dvMass = 1.0 * myDoc.GetVariable("DIMSCALE")
        ' Px3 and Px4 are the overall dimension's end points on the section height Px(1). In this
        ' branch Px3 sits at bData's position.
        If DLZ = True Then

            myMt6 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            myMt1 = bData(13)
            myMt1 = Replace(myMt1, ".", myMt6)
            P1_w1 = System.Convert.ToDouble(myMt1)
            Px3(0) = P1_w1
            Px3(1) = Px(1)
            Px3(2) = 0


            Px3(1) = Math.Round(Px3(1), 4)

            Px4(0) = P1_w1 - lvarDist1
            Px4(1) = Px(1)
            Px4(2) = 0

            Px4(1) = Math.Round(Px4(1), 4)

        Else 'auslösen, falls Lichtmaß

            ' Without DLZ, Px3 is Profil2's position plus bData's width. For example, 300 + 10 =
            ' 310 gives Px4 = 310 - 234.5 = 75.5.
            myMt6 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            myMt2 = Profil2(13)
            myMt2 = Replace(myMt2, ".", myMt6)
            P1_w2 = System.Convert.ToDouble(myMt2)
            myMt4 = bData(2)
            myMt4 = Replace(myMt4, ".", myMt6)
            P1_w1 = System.Convert.ToDouble(myMt4)
            P1_w2 = Math.Round(P1_w2, 4)
            P1_w1 = Math.Round(P1_w1, 4)
            Px3(0) = P1_w2 + P1_w1

            Px3(1) = Px(1)
            Px3(2) = 0

            Px3(1) = Math.Round(Px3(1), 4)

            Px4(0) = Px3(0) - lvarDist1

            Px4(1) = Px(1)
            Px4(2) = 0

            Px4(1) = Math.Round(Px4(1), 4)
        End If

        'Bemassung

        If SLDirections = True Then ' Wenn SLRichtungen = 1 also eingstellt

            'Bemassungstext Rechts
            myMt1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            ' With SLDirections True the dimension lines go below Px(1) (y decreasing). The else
            ' branch mirrors this above Px(1).
            myMt2 = bData(13)
            myMt2 = Replace(myMt2, ".", myMt1)
            P1_w1 = System.Convert.ToDouble(myMt2)
            P1_w1 = Math.Round(P1_w1, 4)

            'wenn CentreAllign = 0 dann wird Abstand BemMass = 0
            If CentreAlign = False Then
                ' Without centre alignment only the scaled fixed offset remains.
                BemMass = 0
            End If

            Px1(0) = P1_w1

            'Punkt 1 der ausgerichtet wird (oberer Punkt)
            If sect = False Then
                ' Px1 carries the overall dimension. With Px(1) = 1000, dvMass = 1 and BemMass =
                ' 0, Px1.y = 958. When sect is True the offset grows by 1.5, giving 1000 - 63 =
                ' 937.
                Px1(1) = Px(1) - (42 * dvMass) - BemMass
            Else
                Px1(1) = Px(1) - (42 * (dvMass * 1.5)) - BemMass
            End If
            Px1(2) = 0
            Px1(0) = Math.Round(Px1(0), 4)
            Px1(1) = Math.Round(Px1(1), 4)

            'Stopptasten für die Bemassungsgröße --------------------
            P1(0) = Px1(0)

            If sect = False Then
                ' P1 lies 7 scaled units back toward the section, e.g. 965, so the chain
                ' dimensions sit between the section and the overall dimension. P1 is the line
                ' location for every dimension except the overall one.
                P1(1) = Px1(1) + (7 * dvMass)
            Else
                P1(1) = Px1(1) + (7 * (dvMass * 1.5))
            End If

            P1(2) = Px1(2)

            If bksw = False Then
                ' P1 is translated here because the loops below pass it straight to AddDimRotated.
                ' Px1 is translated only in the Try block.
                P1 = myDoc.Utility.TranslateCoordinates(P1, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                P1(0) = Math.Round(P1(0), 4)
                P1(1) = Math.Round(P1(1), 4)
            End If
            '------------------------------------------------------------
        Else
            'Bemassungstext Links
            myMt1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            myMt2 = bData(13)
            myMt2 = Replace(myMt2, ".", myMt1)
            P1_w1 = System.Convert.ToDouble(myMt2)
            'wenn CentreAllign = 0 dann wird Abstand BemMass = 0
            If CentreAlign = False Then
                BemMass = 0
            End If

            Px1(0) = P1_w1

            'Punkt 1 der ausgerichtet wird (unterer Punkt)
            If sect = False Then
                ' Mirror of the case above: with the same numbers Px1.y = 1042, and P1 below it at
                ' 1035.
                Px1(1) = Px(1) + (42 * dvMass) + BemMass
            Else
                Px1(1) = Px(1) + (42 * (dvMass * 1.5)) + BemMass
            End If

            Px1(2) = 0

            'Stopptasten für die Bemassungsgröße --------------------
            P1(0) = Px1(0)

            If sect = False Then
                P1(1) = Px1(1) - (7 * dvMass)
            Else
                P1(1) = Px1(1) - (7 * (dvMass * 1.5))
            End If

            P1(2) = Px1(2)

            If bksw = False Then
                P1 = myDoc.Utility.TranslateCoordinates(P1, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                P1(0) = Math.Round(P1(0), 4)
                P1(1) = Math.Round(P1(1), 4)
            End If

            '--------------------------------------------------------
        End If


        'für linke Seite
        '----------------

        If Profil1(10) >= 230 And Profil1(10) <= 310 Then

            ' P3 and P4 are inset from the overall ends by the profile widths: P3.x = Px4.x +
            ' Profil1(2) and P4.x = Px3.x - Profil2(2). For example, 75.5 + 20 = 95.5 and 310 - 15
            ' = 295. Px3 and Px4 are still in UCS at this point.
            myMt1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            myMt2 = Profil1(2)
            myMt2 = Replace(myMt2, ".", myMt1)
            P1_w1 = System.Convert.ToDouble(myMt2)

            myMt3 = Profil2(2)

            myMt3 = Replace(myMt3, ".", myMt1)
            P1_w2 = System.Convert.ToDouble(myMt3)
            P1_w1 = Math.Round(P1_w1, 4)
            P1_w2 = Math.Round(P1_w2, 4)

            P3(0) = Px4(0) + P1_w1
            P3(1) = Px4(1)
            P3(2) = Px4(2)

            P4(0) = Px3(0) - P1_w2
            P4(1) = Px3(1)
            P4(2) = Px3(2)

        Else 'Falls kein Maß, dann auslösen

            ' Both code ranges compute P3 and P4 the same way. If Profil1's code is in neither
            ' range, P3 and P4 keep their initial zeros. The string-to-number comparison relies on
            ' Option Strict Off.
            If Profil1(10) >= 50 And Profil1(10) <= 130 Then

                myMt1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                myMt2 = Profil1(2)
                myMt2 = Replace(myMt2, ".", myMt1)
                P1_w1 = System.Convert.ToDouble(myMt2)
                myMt3 = Profil2(2)
                myMt3 = Replace(myMt3, ".", myMt1)
                P1_w2 = System.Convert.ToDouble(myMt3)
                P1_w1 = Math.Round(P1_w1, 4)
                P1_w2 = Math.Round(P1_w2, 4)

                P3(0) = Px4(0) + P1_w1
                P3(1) = Px4(1)
                P3(2) = Px4(2)

                P4(0) = Px3(0) - P1_w2
                P4(1) = Px3(1)
                P4(2) = Px3(2)

                P4(1) = Math.Round(P4(1), 4)


            End If

        End If

        ' The body runs only when ObjDim holds more than two rows, giving one dimension per row
        ' from its position across its width. With two rows or fewer, the P3/P4 dimensions in the
        ' Try block are used instead.
        For i = 0 To ObjDim.Count - 1

            If ObjDim.Count > 2 Then

                ' Rows coded 50–130 are measured leftwards from their position, e.g. 200 and 20
                ' give 200 to 180.
                If System.Convert.ToDouble(ObjDim(i)(10)) >= 50 And System.Convert.ToDouble(ObjDim(i)(10)) <= 130 Then
                    'Lichtmaßabgrenzung, Abstand Lichtmaß

                    myMt1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    myMt2 = ObjDim(i)(13)
                    myMt2 = Replace(myMt2, ".", myMt1)
                    P1_w1 = System.Convert.ToDouble(myMt2)
                    myMt3 = ObjDim(i)(2)
                    myMt3 = Replace(myMt3, ".", myMt1)
                    P1_w2 = System.Convert.ToDouble(myMt3)
                    P1_w1 = Math.Round(P1_w1, 4)
                    P1_w2 = Math.Round(P1_w2, 4)

                    P9(0) = P1_w1
                    ' The y values come from Px3 and Px4 while these are still in UCS. That is why
                    ' their own translation is deferred until after the loops.
                    P9(1) = Px3(1)
                    P9(2) = Px3(2)

                    P10(0) = P9(0) - P1_w2
                    P10(1) = Px4(1)
                    P10(2) = Px4(2)

                    If bksw = False Then
                        P9 = myDoc.Utility.TranslateCoordinates(P9, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                        P10 = myDoc.Utility.TranslateCoordinates(P10, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                        P9(0) = Math.Round(P9(0), 4)
                        P9(1) = Math.Round(P9(1), 4)
                        P10(0) = Math.Round(P10(0), 4)
                        P10(1) = Math.Round(P10(1), 4)

                    End If

                    ' AddDimRotated takes the two extension-line origins, the dimension-line
                    ' location P1 and the rotation in radians. The stored BKSWinkel is converted
                    ' from degrees for each call.
                    Dim1 = myDoc.ModelSpace.AddDimRotated(P9, P10, P1, Trigo.DegToRad(BKSWinkel))
                    Dim1.Layer = BemLayer
                    Dim1.Update()
                    Dimensions.Add(Dim1)

                Else
                    'Reduzierung Begrenzung zu Konstruktion einspringend.

                    myMt1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    ' Other codes are measured rightwards, position plus width. These values are
                    ' used unrounded.
                    myMt2 = ObjDim(i)(13)
                    myMt2 = Replace(myMt2, ".", myMt1)
                    P1_w1 = System.Convert.ToDouble(myMt2)
                    myMt3 = ObjDim(i)(2)
                    myMt3 = Replace(myMt3, ".", myMt1)
                    P1_w2 = System.Convert.ToDouble(myMt3)

                    P9(0) = P1_w1
                    P9(1) = Px3(1)
                    P9(2) = Px3(2)

                    P10(0) = P9(0) + P1_w2
                    P10(1) = Px4(1)
                    P10(2) = Px4(2)

                    If bksw = False Then
                        P9 = myDoc.Utility.TranslateCoordinates(P9, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                        P10 = myDoc.Utility.TranslateCoordinates(P10, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)

                        P9(0) = Math.Round(P9(0), 4)
                        P9(1) = Math.Round(P9(1), 4)
                        P10(0) = Math.Round(P10(0), 4)
                        P10(1) = Math.Round(P10(1), 4)
                    End If

                    Dim1 = myDoc.ModelSpace.AddDimRotated(P9, P10, P1, Trigo.DegToRad(BKSWinkel))
                    Dim1.Layer = BemLayer
                    Dim1.Update()
                    Dimensions.Add(Dim1)

                End If

            End If

        Next i

        ' Pairs each row with its successor, so n rows give n - 1 gap dimensions, e.g. four rows
        ' give three.
        If ObjDim.Count > 2 Then
            For i = 0 To ObjDim.Count - 2

                If System.Convert.ToDouble(ObjDim(i)(10)) >= 50 And System.Convert.ToDouble(ObjDim(i)(10)) <= 130 Then

                    If System.Convert.ToDouble(ObjDim(i + 1)(10)) >= 50 And System.Convert.ToDouble(ObjDim(i + 1)(10)) <= 130 Then

                        'LichtmassAbmessung, Abstand Lichtmaß

                        myMt1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        ' Both neighbours coded 50–130: the gap runs from the next row's left edge
                        ' (position minus width) to the current position. For example, next 200/20
                        ' and current 150 give 150 to 180.
                        myMt2 = ObjDim(i + 1)(13)
                        myMt2 = Replace(myMt2, ".", myMt1)
                        P1_w1 = System.Convert.ToDouble(myMt2)

                        myMt3 = ObjDim(i + 1)(2)
                        myMt3 = Replace(myMt3, ".", myMt1)
                        P1_w2 = System.Convert.ToDouble(myMt3)

                        myMt4 = ObjDim(i)(13)
                        myMt4 = Replace(myMt4, ".", myMt1)
                        P1_w3 = System.Convert.ToDouble(myMt4)

                        P1_w1 = Math.Round(P1_w1, 4)
                        P1_w2 = Math.Round(P1_w2, 4)
                        P1_w3 = Math.Round(P1_w3, 4)

                        P5(0) = P1_w1 - P1_w2
                        P5(1) = Px3(1)
                        P5(2) = Px3(2)

                        P6(0) = P1_w3
                        P6(1) = Px3(1)
                        P6(2) = Px3(2)

                        If bksw = False Then
                            '// transform points to WCS before dimension creation
                            P5 = myDoc.Utility.TranslateCoordinates(P5, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            P6 = myDoc.Utility.TranslateCoordinates(P6, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            P5(0) = Math.Round(P5(0), 4)
                            P5(1) = Math.Round(P5(1), 4)
                            P6(0) = Math.Round(P6(0), 4)
                            P6(1) = Math.Round(P6(1), 4)

                        End If

                        Dim2 = myDoc.ModelSpace.AddDimRotated(P5, P6, P1, Trigo.DegToRad(BKSWinkel))
                        Dim2.Layer = BemLayer
                        Dim2.Update()
                        Dimensions.Add(Dim2)

                    Else

                        ' Mixed pair: both ends come from column bL - 1. This raw value is parsed
                        ' without the decimal-separator swap used elsewhere.
                        P5(0) = System.Convert.ToDouble(ObjDim(i + 1)(bL - 1))

                        P5(1) = Px3(1)
                        P5(2) = Px3(2)

                        P6(0) = System.Convert.ToDouble(ObjDim(i)(bL - 1))

                        P6(1) = Px3(1)
                        P6(2) = Px3(2)

                        If bksw = False Then
                            '// transform points to WCS before dimension creation
                            P5 = myDoc.Utility.TranslateCoordinates(P5, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            P6 = myDoc.Utility.TranslateCoordinates(P6, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            P5(0) = Math.Round(P5(0), 4)
                            P5(1) = Math.Round(P5(1), 4)
                            P6(0) = Math.Round(P6(0), 4)
                            P6(1) = Math.Round(P6(1), 4)
                        End If

                        Dim2 = myDoc.ModelSpace.AddDimRotated(P5, P6, P1, Trigo.DegToRad(BKSWinkel))
                        Dim2.Layer = BemLayer

                        Dim2.Update()
                        Dimensions.Add(Dim2)

                    End If

                Else

                    ' Codes within ±40 of each other count as alike, e.g. current 270 accepts
                    ' 230–310, so 250 qualifies. ObjDim(i)(10) - 40 converts the string implicitly
                    ' under Option Strict Off.
                    If System.Convert.ToDouble(ObjDim(i + 1)(10)) >= System.Convert.ToDouble(ObjDim(i)(10) - 40) And System.Convert.ToDouble(ObjDim(i + 1)(10)) <= System.Convert.ToDouble(ObjDim(i)(10) + 40) Then

                        'Bemassung in CenterAlign der jeweiligen Maße // 

                        scct = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                        ' Alike codes: the gap runs from the next row's position to the current
                        ' position plus width.
                        myMt6 = ObjDim(i + 1)(13)
                        myMt6 = Replace(myMt6, ".", scct)
                        Dim1_w1 = System.Convert.ToDouble(myMt6)


                        myMt1 = ObjDim(i)(13)
                        myMt1 = Replace(myMt1, ".", scct)
                        Dim1_w2 = System.Convert.ToDouble(myMt1)


                        myMt2 = ObjDim(i)(2)
                        myMt2 = Replace(myMt2, ".", scct)
                        Dim1_w3 = System.Convert.ToDouble(myMt2)

                        P7(0) = Dim1_w1
                        P7(1) = Px3(1)
                        P7(2) = Px3(2)

                        P8(0) = Dim1_w2 + Dim1_w3
                        P8(1) = Px3(1)
                        P8(2) = Px3(2)

                        If bksw = False Then
                            '// transform points to WCS before dimension creation
                            P7 = myDoc.Utility.TranslateCoordinates(P7, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            P8 = myDoc.Utility.TranslateCoordinates(P8, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            P7(0) = Math.Round(P7(0), 4)
                            P7(1) = Math.Round(P7(1), 4)
                            P8(0) = Math.Round(P8(0), 4)
                            P8(1) = Math.Round(P8(1), 4)
                        End If

                        Dim9 = myDoc.ModelSpace.AddDimRotated(P7, P8, P1, Trigo.DegToRad(BKSWinkel))
                        Dim9.Layer = BemLayer
                        Dim9.Update()
                        Dimensions.Add(Dim9)

                    Else

                        'Bemassung Lichtmaß bis Rohbaumaße (springt ein)
                        decSep = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                        ' Differing codes: the gap runs from the next row's position minus its
                        ' width to the current position plus its width.
                        myMt1 = ObjDim(i + 1)(13)
                        myMt1 = Replace(myMt1, ".", decSep)
                        Dim3_w1 = System.Convert.ToDouble(myMt1)

                        myMt2 = ObjDim(i)(13)
                        myMt2 = Replace(myMt2, ".", decSep)
                        Dim3_w2 = System.Convert.ToDouble(myMt2)

                        myMt3 = ObjDim(i)(2)
                        myMt3 = Replace(myMt3, ".", decSep)
                        Dim3_w3 = System.Convert.ToDouble(myMt3)

                        myMt4 = ObjDim(i + 1)(2)
                        myMt4 = Replace(myMt4, ".", decSep)
                        Dim3_w4 = System.Convert.ToDouble(myMt4)

                        P7(0) = Dim3_w1 - Dim3_w4
                        P7(1) = Px3(1)
                        P7(2) = Px3(2)

                        P8(0) = Dim3_w2 + Dim3_w3
                        P8(1) = Px3(1)
                        P8(2) = Px3(2)

                        If bksw = False Then
                            '// transform points to WCS before dimension creation
                            P7 = myDoc.Utility.TranslateCoordinates(P7, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            P8 = myDoc.Utility.TranslateCoordinates(P8, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            P7(0) = Math.Round(P7(0), 4)
                            P7(1) = Math.Round(P7(1), 4)
                            P8(0) = Math.Round(P8(0), 4)
                            P8(1) = Math.Round(P8(1), 4)
                        End If

                        Dim9 = myDoc.ModelSpace.AddDimRotated(P7, P8, P1, Trigo.DegToRad(BKSWinkel))
                        Dim9.Layer = BemLayer
                        Dim9.Update()
                        Dimensions.Add(Dim9)

                    End If

                End If
            Next i
        End If

        ' An exception inside this block shows Err.Description in a system-modal box and skips the
        ' rest of the block. Dimensions already added stay in the collection and are still grouped
        ' below.
        Try

            ' Translated only now, because the loops above needed the UCS y values of Px3 and Px4.
            If bksw = False Then
                Px3 = myDoc.Utility.TranslateCoordinates(Px3, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                Px4 = myDoc.Utility.TranslateCoordinates(Px4, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                Px1 = myDoc.Utility.TranslateCoordinates(Px1, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                P3 = myDoc.Utility.TranslateCoordinates(P3, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                P4 = myDoc.Utility.TranslateCoordinates(P4, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)

                Px3(0) = Math.Round(Px3(0), 4)
                Px3(1) = Math.Round(Px3(1), 4)
                Px4(0) = Math.Round(Px4(0), 4)
                Px4(1) = Math.Round(Px4(1), 4)
                Px1(0) = Math.Round(Px1(0), 4)
                Px1(1) = Math.Round(Px1(1), 4)
                P3(0) = Math.Round(P3(0), 4)
                P3(1) = Math.Round(P3(1), 4)
                P4(0) = Math.Round(P4(0), 4)
                P4(1) = Math.Round(P4(1), 4)
            End If

            ' The overall dimension is the only one placed on the outer line Px1.
            Dim1 = myDoc.ModelSpace.AddDimRotated(Px3, Px4, Px1, Trigo.DegToRad(BKSWinkel))
            Dim1.Layer = BemLayer
            Dim1.Update()
            Dimensions.Add(Dim1)

            ' With exactly two rows the chain is split at P3 and P4. The middle is P4–P3, the
            ' right part Px3–P4 and the left part P3–Px4. With the example numbers these are 95.5
            ' to 295, 295 to 310 and 75.5 to 95.5.
            If ObjDim.Count = 2 Then
                Dim3 = myDoc.ModelSpace.AddDimRotated(P4, P3, P1, Trigo.DegToRad(BKSWinkel))
                Dim3.Layer = BemLayer
                Dim3.Update()
                Dimensions.Add(Dim3)


                Dim4 = myDoc.ModelSpace.AddDimRotated(Px3, P4, P1, Trigo.DegToRad(BKSWinkel))
                Dim4.Layer = BemLayer
                Dim4.Update()
                Dimensions.Add(Dim4)


                Dim5 = myDoc.ModelSpace.AddDimRotated(P3, Px4, P1, Trigo.DegToRad(BKSWinkel))
                Dim5.Layer = BemLayer
                Dim5.Update()
                Dimensions.Add(Dim5)
            End If

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try

        ' The array is sized to the exact number collected. With nothing collected, Sec(-1) yields
        ' an empty array.
        ReDim Sec(Dimensions.Count - 1)

        For i = 0 To Dimensions.Count - 1
            Sec(i) = Dimensions.Item(i)
        Next

        ' All dimensions join the section group in one call, and Update redraws the group.
        AcGrpSection.AppendItems(Sec)
        AcGrpSection.Update()

        ' The radian value is written back into the shared BKSWinkel field. Any code that reads
        ' BKSWinkel after this call gets radians rather than degrees.
        BKSWinkel = Trigo.DegToRad(BKSWinkel)
    End Sub

End Class
