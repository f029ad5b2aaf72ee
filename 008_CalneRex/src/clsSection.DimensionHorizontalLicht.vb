' Draws the horizontal dimensions of a section into model space and collects them in the shared
' group AcGrpSection. Profile records are string arrays read from shared fields (Profil1, Profil2,
' the entries of ObjDimList) and from bData. In each record, field 10 is compared against the
' ranges 50–130 and 230–310 to choose a case, field 13 is read as an x coordinate, and field 2 as
' a width that is added or subtracted. From these the method derives the outer points cP1 and cP3
' for an overall dimension on an outer line through cP5, plus partial dimensions on an inner line
' through cP7. Points are computed in the UCS and, unless bksw is set, translated to world
' coordinates before use. BKSWinkel must hold degrees on entry, because each dimension converts
' it, and the method overwrites it with radians at the end.
Option Strict Off
Option Explicit On

Imports System.Math
Imports GcadVbaLib
Imports GVL = GcadVbaLib


Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Bemassung horizontal für die Widerstandsmoment und AUsnutzungs Listen Variante Licht
    ''' </summary>
    ''' <param name="bData">Profildaten Liste</param>
    ''' <param name="Px">Koordinate Start/Mittelpunkt Beschriftung</param>
    ''' <param name="bL">Array länge </param>
    ''' <param name="BemLayer">Bemassungs Layer</param>
    ''' <remarks></remarks>
    Private Sub DimensionHorizontal_Licht(bData() As String, Px() As Double, bL As Integer, BemLayer As String)
        ' hB is the scale factor for every dimension line offset; hB1 and hB2 are the two x
        ' extents whose difference becomes Laenge.
        Dim hB, hB1, hB2 As Double
        Dim Dim1 As GVL.GcadDimension = Nothing
        Dim Dim1_1 As GVL.GcadDimension = Nothing
        Dim Dim1_2 As GVL.GcadDimension = Nothing
        Dim Dim2 As GVL.GcadDimension = Nothing
        Dim Dim2_2 As GVL.GcadDimension = Nothing
        Dim Dim3 As GVL.GcadDimension = Nothing
        Dim acObject() As GVL.GcadEntity
        Dim ObjList As ArrayList
        Dim DimList As ArrayList
        Dim cP1, cP2, cP3, cP4, cP5, cP6, cP7, cP8, wP9 As Double()
        Dim uP2, uP3 As Double()
        Dim tB1, tB2, tB3 As Double
        Dim b1, b3 As Double
        ' Every point is a three-element (x, y, z) array, the form taken by AddDimRotated and
        ' TranslateCoordinates; ReDim with 2 gives indices 0 to 2.
        ReDim cP1(2), cP2(2), cP3(2), cP4(2), cP5(2), cP6(2), cP7(2), cP8(2), wP9(2)
        ReDim uP2(2), uP3(2)
        Dim eins, zwei As Double()
        ReDim eins(2), zwei(2)
        Dim Laenge As Double
        Dim ND As Boolean
        Dim ii As Integer

        ReDim acObject(0)
        ' ObjList gathers every dimension created here so that all of them can be appended to the
        ' section group in one call at the end.
        ObjList = New ArrayList

        'Kontrolle der übergebenen vertikalen Bemaßung
        Dim hBem1 As String = Pa4(0)
        ' Pa4(0) and Pa5(0) carry the vertical dimension values; an empty string leaves the
        ' matching height at 0, which makes hS 0 and adds no extra offset.
        Dim hBem2 As String = Pa5(0)

        Dim h1, h2, hS As Double
        Dim sTyp As String = Profil1(7)

        h1 = 0
        h2 = 0

        ' DimList refers to the shared ObjDimList, and its Count selects the partial dimensions:
        ' exactly 2 gives the three-part chain in the Try block, more than 2 gives the per-entry
        ' and pairwise dimensions.
        DimList = ObjDimList

        If hBem1 <> "" Then h1 = Convert.ToDouble(hBem1)
        If hBem2 <> "" Then h2 = Convert.ToDouble(hBem2)

        hS = 0
        ' For type "1" half of the second height is used, otherwise half of the first; for example
        ' h1 = 300 gives hS = 150, which is later added to the dimension line offset when
        ' CentreAlign is set.
        If sTyp = "1" Then
            hS = h2 / 2
        Else
            hS = h1 / 2
        End If
        '***********************************
        ' Überklebung oben
        If (Convert.ToDouble(Profil1(10)) >= 230) And (Convert.ToDouble(Profil1(10)) <= 310) Then
            hB1 = Convert.ToDouble(Replace(Profil1(13), ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, , , vbBinaryCompare))
            hB1 = Math.Round(hB1, 4)
        End If

        'Breite
        If (Convert.ToDouble(Profil1(10)) >= 50) And (Convert.ToDouble(Profil1(10)) <= 130) Then
            Dim punkt As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim tP As String = Profil1(13)
            tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
            tB1 = Convert.ToDouble(tP)
            tP = Profil1(2)
            tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
            tB2 = Convert.ToDouble(tP)
            tB1 = Math.Round(tB1, 4)
            tB2 = Math.Round(tB2, 4)
            ' For a code between 50 and 130 the start is the position minus the width, e.g.
            ' position 500 and width 120 give hB1 = 380.
            hB1 = tB1 - tB2
        End If

        '******************************************
        ' Überklebung unten
        If (Convert.ToDouble(Profil2(10)) >= 50) And (Convert.ToDouble(Profil2(10)) <= 130) Then
            hB2 = Convert.ToDouble(Replace(Profil2(13), ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, , , vbBinaryCompare))
            hB2 = Math.Round(hB2, 4)
            ' ND records which lower case matched and later selects how cP1 is placed; if neither
            ' range matches, ND stays False and hB2 stays 0.
            ND = True
        End If
        If (Convert.ToDouble(Profil2(10)) >= 230) And (Convert.ToDouble(Profil2(10)) <= 310) Then
            Dim punkt As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim tP As String = Profil2(13)
            tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
            tB1 = Convert.ToDouble(tP)
            tP = Profil2(2)
            tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
            tB2 = Convert.ToDouble(tP)
            tB1 = Math.Round(tB1, 4)
            tB2 = Math.Round(tB2, 4)
            ' For a code between 230 and 310 the end is the position plus the width, e.g. 800 +
            ' 120 gives hB2 = 920.
            hB2 = tB1 + tB2
            ND = False
        End If

        ' Laenge is the overall covered length and fixes the distance between cP1 and cP3; hB1 =
        ' 380 and hB2 = 920 give 540.
        Laenge = hB2 - hB1

        'autocadversion
        If Val(CStr(myDoc.GetVariable("ACADVER"))) > 17.0 Then
            ' Val reads the leading number of the ACADVER string. Above 17.0 the factor is the
            ' reciprocal of the annotation scale (CANNOSCALEVALUE 0.02 gives hB = 50); otherwise
            ' DIMSCALE is used directly.
            hB = 1.0 / myDoc.GetVariable("CANNOSCALEVALUE")
        Else
            hB = 1.0 * myDoc.GetVariable("DIMSCALE")
        End If

        ' Both branches place cP1 and cP3 at height Px(1), exactly Laenge apart. They differ only
        ' in cP1's x: bData's position when ND is set, otherwise Profil2's position plus bData's
        ' width.
        If ND Then
            Dim punkt As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim tP As String = bData(13)
            tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
            b1 = Convert.ToDouble(tP)
            cP1(0) = b1
            cP1(1) = Px(1)
            cP1(2) = 0
            cP1(1) = Math.Round(cP1(1), 4)
            cP3(0) = b1 - Laenge
            cP3(1) = Px(1)
            cP3(2) = 0
            cP3(1) = Math.Round(cP3(1), 4)
        Else
            Dim punkt As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim tP As String = Profil2(13)
            tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
            tB1 = Convert.ToDouble(tP)
            tP = bData(2)
            tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
            tB2 = Convert.ToDouble(tP)
            tB1 = Math.Round(tB1, 4)
            tB2 = Math.Round(tB2, 4)
            ' For example, position 700 and width 50 give cP1 x = 750; with Laenge 540, cP3 x =
            ' 210.
            cP1(0) = tB1 + tB2
            cP1(1) = Px(1)
            cP1(2) = 0
            cP1(1) = Math.Round(cP1(1), 4)
            cP3(0) = cP1(0) - Laenge
            cP3(1) = Px(1)
            cP3(2) = 0
            cP3(1) = Math.Round(cP3(1), 4)
        End If

        ' With SLDirections the dimension lines go below Px(1), otherwise above. cP5, the outer
        ' line, sits 42 scale units away (63 with sect, through the 1.5 factor) plus hS, and cP7,
        ' the inner line, sits 7 units (10.5) back towards Px. For example, hB = 50, sect False,
        ' hS = 0 and Px(1) = 1000 give cP5 y = -1100 and cP7 y = -750.
        If SLDirections Then
            Dim punkt As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim tP As String = bData(13)
            tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
            b1 = Convert.ToDouble(tP)
            b1 = Math.Round(b1, 4)
            ' Without CentreAlign the half height is dropped, so the offset is measured from Px(1)
            ' alone.
            If CentreAlign = False Then hS = 0
            cP5(0) = b1
            If sect = False Then
                cP5(1) = Px(1) - 42 * hB - hS
            Else
                cP5(1) = Px(1) - 42 * (hB * 1.5) - hS
            End If
            cP5(2) = 0
            cP5(0) = Math.Round(cP5(0), 4)
            cP5(1) = Math.Round(cP5(1), 4)
            cP7(0) = cP5(0)
            If sect = False Then
                cP7(1) = cP5(1) + 7 * hB
            Else
                cP7(1) = cP5(1) + 7 * (hB * 1.5)
            End If
            cP7(2) = cP5(2)
            If bksw = False Then
                ' cP7 is converted to world coordinates right away because the partial dimensions
                ' in the loops use it before the Try block converts the other points; cP5 is
                ' converted only there.
                cP7 = myDoc.Utility.TranslateCoordinates(cP7, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                cP7(0) = Math.Round(cP7(0), 4)
                cP7(1) = Math.Round(cP7(1), 4)
            End If
        Else
            Dim punkt As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim tP As String = bData(13)
            tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
            b1 = Convert.ToDouble(tP)
            If CentreAlign = False Then hS = 0
            cP5(0) = b1
            If sect = False Then
                ' This mirrors the branch above with the offsets added, so the outer line lies
                ' above Px(1) and cP7 below it; here cP5 is not rounded.
                cP5(1) = Px(1) + 42 * hB + hS
            Else
                cP5(1) = Px(1) + 42 * (hB * 1.5) + hS
            End If
            cP5(2) = 0
            cP7(0) = cP5(0)
            If sect = False Then
                cP7(1) = cP5(1) - 7 * hB
            Else
                cP7(1) = cP5(1) - 7 * (hB * 1.5)
            End If
            cP7(2) = cP5(2)
            If bksw = False Then
                cP7 = myDoc.Utility.TranslateCoordinates(cP7, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                cP7(0) = Math.Round(cP7(0), 4)
                cP7(1) = Math.Round(cP7(1), 4)
            End If
        End If

        ' eins and zwei are the inner points of the three-part chain: eins is cP3's x plus
        ' Profil1's width, and zwei is cP1's x minus Profil2's width. With Option Strict Off the
        ' string field is compared numerically. If Profil1(10) lies in neither range, both points
        ' keep their initial zeros.
        If Profil1(10) >= 230 And Profil1(10) <= 310 Then
            Dim punkt As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim tP As String = Profil1(2)
            tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
            tB1 = Convert.ToDouble(tP)
            Dim tP1 As String = Profil2(2)
            tP1 = Replace(tP1, ".", punkt, , , vbBinaryCompare)
            tB2 = Convert.ToDouble(tP1)
            tB1 = Math.Round(tB1, 4)
            tB2 = Math.Round(tB2, 4)
            eins(0) = cP3(0) + tB1
            eins(1) = cP3(1)
            eins(2) = cP3(2)
            zwei(0) = cP1(0) - tB2
            zwei(1) = cP1(1)
            zwei(2) = cP1(2)
        ElseIf Profil1(10) >= 50 And Profil1(10) <= 130 Then
            Dim punkt As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim tP As String = Profil1(2)
            tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
            tB1 = Convert.ToDouble(tP)
            Dim tP1 As String = Profil2(2)
            tP1 = Replace(tP1, ".", punkt, , , vbBinaryCompare)
            tB2 = Convert.ToDouble(tP1)
            tB1 = Math.Round(tB1, 4)
            tB2 = Math.Round(tB2, 4)
            eins(0) = cP3(0) + tB1
            eins(1) = cP3(1)
            eins(2) = cP3(2)

            zwei(0) = cP1(0) - tB2
            zwei(1) = cP1(1)
            zwei(2) = cP1(2)
            zwei(1) = Math.Round(zwei(1), 4)
        End If

        '***************************************************************************
        ' Teilüberklebungen auf Tiefe 3 und 5
        For ii = 0 To DimList.Count - 1
            ' The count check sits inside the loop, so with two or fewer entries the loop runs
            ' without drawing anything.
            If DimList.Count > 2 Then
                ' Each entry yields one dimension on the cP7 line starting at its position. For a
                ' 50–130 code the second point lies one width before it, otherwise one width after
                ' it; position 600 and width 100 give 600 to 500 or 600 to 700. uP2 takes cP1's y
                ' and uP3 takes cP3's y, which are equal.
                If Convert.ToDouble(DimList(ii)(10)) >= 50 And Convert.ToDouble(DimList(ii)(10)) <= 130 Then
                    Dim punkt As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    Dim tP As String = DimList(ii)(13)
                    tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
                    tB1 = Convert.ToDouble(tP)
                    Dim tP1 As String = DimList(ii)(2)
                    tP1 = Replace(tP1, ".", punkt, , , vbBinaryCompare)
                    tB2 = Convert.ToDouble(tP1)
                    tB1 = Math.Round(tB1, 4)
                    tB2 = Math.Round(tB2, 4)
                    uP2(0) = tB1
                    uP2(1) = cP1(1)
                    uP2(2) = cP1(2)
                    uP3(0) = uP2(0) - tB2
                    uP3(1) = cP3(1)
                    uP3(2) = cP3(2)
                    If bksw = False Then
                        uP2 = myDoc.Utility.TranslateCoordinates(uP2, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                        uP3 = myDoc.Utility.TranslateCoordinates(uP3, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                        uP2(0) = Math.Round(uP2(0), 4)
                        uP2(1) = Math.Round(uP2(1), 4)
                        uP3(0) = Math.Round(uP3(0), 4)
                        uP3(1) = Math.Round(uP3(1), 4)
                    End If
                    ' AddDimRotated takes the two measured points, the dimension line location and
                    ' a rotation in radians, so BKSWinkel is converted on each call while the
                    ' field stays in degrees.
                    Dim1_1 = myDoc.ModelSpace.AddDimRotated(uP2, uP3, cP7, Trigo.DegToRad(BKSWinkel))
                    Dim1_1.Layer = BemLayer
                    Dim1_1.Update()
                    ObjList.Add(Dim1_1)
                Else
                    Dim punkt As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    Dim tP As String = DimList(ii)(13)
                    tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
                    tB1 = Convert.ToDouble(tP)
                    Dim tP1 As String = DimList(ii)(2)
                    tP1 = Replace(tP1, ".", punkt, , , vbBinaryCompare)
                    tB2 = Convert.ToDouble(tP1)
                    uP2(0) = tB1
                    uP2(1) = cP1(1)
                    uP2(2) = cP1(2)
                    uP3(0) = uP2(0) + tB2
                    uP3(1) = cP3(1)
                    uP3(2) = cP3(2)
                    If bksw = False Then
                        uP2 = myDoc.Utility.TranslateCoordinates(uP2, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                        uP3 = myDoc.Utility.TranslateCoordinates(uP3, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                        uP2(0) = Math.Round(uP2(0), 4)
                        uP2(1) = Math.Round(uP2(1), 4)
                        uP3(0) = Math.Round(uP3(0), 4)
                        uP3(1) = Math.Round(uP3(1), 4)
                    End If
                    Dim1_1 = myDoc.ModelSpace.AddDimRotated(uP2, uP3, cP7, Trigo.DegToRad(BKSWinkel))
                    Dim1_1.Layer = BemLayer
                    Dim1_1.Update()
                    ObjList.Add(Dim1_1)
                End If
            End If
        Next
        '***************************************************************************
        'Teilüberklebungen unten

        If ii > 2 Then
            ' After the first loop ii equals DimList.Count (0 for an empty list), so the test
            ' above repeats the Count > 2 condition. Each neighbouring pair of entries yields one
            ' dimension between them on the cP7 line.
            For ii = 0 To DimList.Count - 2
                If Convert.ToDouble(DimList(ii)(10)) >= 50 And Convert.ToDouble(DimList(ii)(10)) <= 130 Then
                    ' When both neighbours have a 50–130 code, the dimension spans from the next
                    ' entry's position minus its width to the current entry's position.
                    If Convert.ToDouble(DimList(ii + 1)(10)) >= 50 And Convert.ToDouble(DimList(ii + 1)(10)) <= 130 Then
                        Dim punkt As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        Dim tP As String = DimList(ii + 1)(13)
                        tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
                        tB1 = Convert.ToDouble(tP)
                        tP = DimList(ii + 1)(2)
                        tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
                        tB2 = Convert.ToDouble(tP)
                        tP = DimList(ii)(13)
                        tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
                        b3 = Convert.ToDouble(tP)
                        tB1 = Math.Round(tB1, 4)
                        tB2 = Math.Round(tB2, 4)
                        b3 = Math.Round(b3, 4)
                        wP9(0) = tB1 - tB2
                        wP9(1) = cP1(1)
                        wP9(2) = cP1(2)
                        cP8(0) = b3
                        cP8(1) = cP1(1)
                        cP8(2) = cP1(2)
                        If bksw = False Then
                            wP9 = myDoc.Utility.TranslateCoordinates(wP9, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                            cP8 = myDoc.Utility.TranslateCoordinates(cP8, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                            wP9(0) = Math.Round(wP9(0), 4)
                            wP9(1) = Math.Round(wP9(1), 4)
                            cP8(0) = Math.Round(cP8(0), 4)
                            cP8(1) = Math.Round(cP8(1), 4)
                        End If
                        Dim1_2 = myDoc.ModelSpace.AddDimRotated(wP9, cP8, cP7, Trigo.DegToRad(BKSWinkel))
                        Dim1_2.Layer = BemLayer
                        Dim1_2.Update()
                        ObjList.Add(Dim1_2)
                    Else
                        ' When only the current entry has a 50–130 code, the x values are read
                        ' from field bL - 1 of each record instead of fields 13 and 2, without
                        ' separator replacement or rounding.
                        wP9(0) = Convert.ToDouble(DimList(ii + 1)(bL - 1))
                        wP9(1) = cP1(1)
                        wP9(2) = cP1(2)
                        cP8(0) = Convert.ToDouble(DimList(ii)(bL - 1))
                        cP8(1) = cP1(1)
                        cP8(2) = cP1(2)
                        If bksw = False Then
                            wP9 = myDoc.Utility.TranslateCoordinates(wP9, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                            cP8 = myDoc.Utility.TranslateCoordinates(cP8, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                            wP9(0) = Math.Round(wP9(0), 4)
                            wP9(1) = Math.Round(wP9(1), 4)
                            cP8(0) = Math.Round(cP8(0), 4)
                            cP8(1) = Math.Round(cP8(1), 4)
                        End If
                        Dim1_2 = myDoc.ModelSpace.AddDimRotated(wP9, cP8, cP7, Trigo.DegToRad(BKSWinkel))
                        Dim1_2.Layer = BemLayer
                        Dim1_2.Update()
                        ObjList.Add(Dim1_2)
                    End If
                Else
                    ' For a current code outside 50–130, the next code is tested for lying within
                    ' 40 of it: 270 and 250 match, while 270 and 200 do not. With Option Strict
                    ' Off, the string field minus 40 is evaluated numerically. A match measures
                    ' from the next position to the current position plus its width.
                    If Convert.ToDouble(DimList(ii + 1)(10)) >= Convert.ToDouble(DimList(ii)(10) - 40) _
                     And Convert.ToDouble(DimList(ii + 1)(10)) <= Convert.ToDouble(DimList(ii)(10) + 40) Then
                        Dim punkt As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        Dim tP As String = DimList(ii + 1)(13)
                        tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
                        tB1 = Convert.ToDouble(tP)
                        Dim tP1 As String = DimList(ii)(13)
                        tP1 = Replace(tP1, ".", punkt, , , vbBinaryCompare)
                        b3 = Convert.ToDouble(tP1)
                        Dim tP2 As String = DimList(ii)(2)
                        tP2 = Replace(tP2, ".", punkt, , , vbBinaryCompare)
                        tB2 = Convert.ToDouble(tP2)
                        wP9(0) = tB1
                        wP9(1) = cP1(1)
                        wP9(2) = cP1(2)
                        cP8(0) = b3 + tB2
                        cP8(1) = cP1(1)
                        cP8(2) = cP1(2)
                        If bksw = False Then
                            wP9 = myDoc.Utility.TranslateCoordinates(wP9, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                            cP8 = myDoc.Utility.TranslateCoordinates(cP8, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                            wP9(0) = Math.Round(wP9(0), 4)
                            wP9(1) = Math.Round(wP9(1), 4)
                            cP8(0) = Math.Round(cP8(0), 4)
                            cP8(1) = Math.Round(cP8(1), 4)
                        End If
                        Dim1_2 = myDoc.ModelSpace.AddDimRotated(wP9, cP8, cP7, Trigo.DegToRad(BKSWinkel))
                        Dim1_2.Layer = BemLayer
                        Dim1_2.Update()
                        ObjList.Add(Dim1_2)
                    Else
                        Dim punkt As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        Dim tP As String = DimList(ii + 1)(13)
                        tP = Replace(tP, ".", punkt, , , vbBinaryCompare)
                        tB1 = Convert.ToDouble(tP)
                        Dim tP1 As String = DimList(ii)(13)
                        tP1 = Replace(tP1, ".", punkt, , , vbBinaryCompare)
                        b3 = Convert.ToDouble(tP1)
                        Dim tP2 As String = DimList(ii)(2)
                        tP2 = Replace(tP2, ".", punkt, , , vbBinaryCompare)
                        tB2 = Convert.ToDouble(tP2)
                        Dim tP3 As String = DimList(ii + 1)(2)
                        tP3 = Replace(tP3, ".", punkt, , , vbBinaryCompare)
                        tB3 = Convert.ToDouble(tP3)
                        ' Without a match, the next entry's width is also subtracted. Next
                        ' position 900 with width 80 and current position 500 with width 120 give
                        ' a dimension from 820 to 620.
                        wP9(0) = tB1 - tB3
                        wP9(1) = cP1(1)
                        wP9(2) = cP1(2)
                        cP8(0) = b3 + tB2
                        cP8(1) = cP1(1)
                        cP8(2) = cP1(2)
                        If bksw = False Then
                            wP9 = myDoc.Utility.TranslateCoordinates(wP9, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                            cP8 = myDoc.Utility.TranslateCoordinates(cP8, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                            wP9(0) = Math.Round(wP9(0), 4)
                            wP9(1) = Math.Round(wP9(1), 4)
                            cP8(0) = Math.Round(cP8(0), 4)
                            cP8(1) = Math.Round(cP8(1), 4)

                        End If
                        Dim1_2 = myDoc.ModelSpace.AddDimRotated(wP9, cP8, cP7, Trigo.DegToRad(BKSWinkel))
                        Dim1_2.Layer = BemLayer
                        Dim1_2.Update()
                        ObjList.Add(Dim1_2)

                    End If
                End If

            Next
        End If

        ' Errors while converting points or adding dimensions are shown in a message box;
        ' dimensions created before the failure remain in ObjList and are still grouped below.
        Try
            If bksw = False Then
                ' cP7 was converted earlier, so only the remaining points are translated here,
                ' from the UCS to world coordinates as points (last argument 0).
                cP1 = myDoc.Utility.TranslateCoordinates(cP1, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                cP3 = myDoc.Utility.TranslateCoordinates(cP3, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                cP5 = myDoc.Utility.TranslateCoordinates(cP5, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                eins = myDoc.Utility.TranslateCoordinates(eins, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                zwei = myDoc.Utility.TranslateCoordinates(zwei, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
                cP1(0) = Math.Round(cP1(0), 4)
                cP1(1) = Math.Round(cP1(1), 4)
                cP3(0) = Math.Round(cP3(0), 4)
                cP3(1) = Math.Round(cP3(1), 4)
                cP5(0) = Math.Round(cP5(0), 4)
                cP5(1) = Math.Round(cP5(1), 4)
                eins(0) = Math.Round(eins(0), 4)
                eins(1) = Math.Round(eins(1), 4)
                zwei(0) = Math.Round(zwei(0), 4)
                zwei(1) = Math.Round(zwei(1), 4)
            End If

            ' The overall dimension measures from cP1 to cP3, that is Laenge, on the outer line
            ' through cP5.
            Dim1 = myDoc.ModelSpace.AddDimRotated(cP1, cP3, cP5, Trigo.DegToRad(BKSWinkel))
            Dim1.Layer = BemLayer

            Dim1.Update()
            ObjList.Add(Dim1)

            ' With exactly two entries in ObjDimList, the overall length is split into three
            ' chained parts on the cP7 line: cP1 to zwei, zwei to eins, and eins to cP3.
            If DimList.Count = 2 Then
                Dim3 = myDoc.ModelSpace.AddDimRotated(zwei, eins, cP7, Trigo.DegToRad(BKSWinkel))
                Dim3.Layer = BemLayer
                Dim3.Update()
                ObjList.Add(Dim3)
                Dim2 = myDoc.ModelSpace.AddDimRotated(cP1, zwei, cP7, Trigo.DegToRad(BKSWinkel))
                Dim2.Layer = BemLayer
                Dim2.Update()
                ObjList.Add(Dim2)

                Dim2_2 = myDoc.ModelSpace.AddDimRotated(eins, cP3, cP7, Trigo.DegToRad(BKSWinkel))
                Dim2_2.Layer = BemLayer
                Dim2_2.Update()
                ObjList.Add(Dim2_2)

            End If

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try

        ' AppendItems is given a GcadEntity array, so the ArrayList is copied into it element by
        ' element.
        ReDim acObject(0 To ObjList.Count - 1)
        For ni As Integer = 0 To ObjList.Count - 1
            acObject(ni) = ObjList(ni)
        Next
        ' Appending to the shared group AcGrpSection makes the new dimensions members of that
        ' group; Update then refreshes it.
        AcGrpSection.AppendItems(acObject)
        AcGrpSection.Update()
        ' BKSWinkel was passed in degrees to each AddDimRotated call above; after this line the
        ' shared field holds radians, so any code reading it afterwards gets radians.
        BKSWinkel = Trigo.DegToRad(BKSWinkel)

    End Sub

End Class
