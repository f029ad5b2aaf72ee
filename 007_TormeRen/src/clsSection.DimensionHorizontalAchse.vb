Imports System.Globalization
Imports System.Math
Imports BricscadApp
Imports BricscadDb
Imports MBS_Utilities

Partial Class clsSection
    Inherits System.Windows.Forms.UserControl

#Region "Dimensionen"

    ''' <summary>
    ''' Draws the horizontal dimension chain for one section. It places an overall dimension between
    ''' pt1P and pt1 on the outer line pt1Dez, and chain dimensions on the inner line DimZeich. All
    ''' of them go on BemLayer and into AcGrpSection. bData entries are read at fields 2, 10, 13 and
    ''' bL - 1, and Px(1) is the base Y of the chain.
    ''' </summary>
    Private Sub DimensionHorizontal_Achse(ByVal bData As String(), ByVal Px() As Double, ByVal bL As Integer, ByVal BemLayer As String)
        ' B2 and C2 are scratch values for the two profile width calculations. Each block that
        ' uses them assigns both before reading them, so nothing carries over from the Profil1
        ' block to the Profil2 block.
        Dim B2 As Double
        Dim C2 As Double
        ' BreiteGes comes from Profil2 and BreiteSW from Profil1. A Double starts at 0, so a
        ' profile whose field 10 matches neither range adds a width of 0 to BreiteDif.
        Dim BreiteGes As Double
        Dim BreiteDif As Double
        Dim BreiteSW As Double
        ' ChkS picks the first branch of the point setup below. True means Profil2 field 10 lay in
        ' 50..130, and then BottomAlign and CentreAlign are not consulted at all.
        Dim ChkS As Boolean
        ' Each of these holds only the most recent dimension of its kind. col is what keeps every
        ' created dimension until they are added to the group at the end.
        Dim DimL, DimLV, DimG, DimlG, DimU, DimUUT As AcadDimension
        DimL = Nothing
        DimLV = Nothing
        DimG = Nothing
        DimlG = Nothing
        DimU = Nothing
        DimUUT = Nothing
        ' objects is the typed array handed to AppendItems at the end. It is resized to match col
        ' once all dimensions exist.
        Dim objects() As AcadEntity
        ' col gathers every dimension in creation order. It is filled outside and inside both Try
        ' blocks, so dimensions created before an exception are still grouped.
        Dim col As ArrayList
        col = New ArrayList
        Dim k As Integer
        ' Every point is a three-element X, Y, Z array starting at 0. A point that no branch sets
        ' stays at the origin, and dimensions are still drawn from it.
        Dim pt1(2), pt1P(2), pt1Dez(2), DimPt2(2), DimPt3(2), DimPt31(2), DimPt32(2), DimZeich(2) As Double
        ' pt1PO and pt1PUTO are the inner ends of the two offset dimensions that start at DimPt2
        ' and DimPt3.
        Dim pt1PO(2), pt1PUTO(2) As Double
        ' These flags record that DimPt2 or DimPt3 was already turned into world coordinates in
        ' the offset block, so the final block does not convert the same point a second time.
        Dim DimPt2W, DimPt3W As Boolean

        Dim DL As ArrayList
        ' DL is the same ArrayList object as ObjDimList, not a copy. Every entry is indexed by the
        ' same field numbers as bData.
        DL = ObjDimList

        ' DLL holds the index of the entry that gives DimPt3: Count - 2 outside SecTy and Count -
        ' 1 inside it.
        Dim DLL As Integer

        ' Sas holds DL.Count - 1. The offset block reads DL(Sas - 1), the second-to-last entry.
        Dim Sas As Integer

        'Einheiten anpassen
        Dim DimScaleLocal As Double
        ' ACADVER is compared as a number here. Newer versions take the factor from the annotation
        ' scale, so CANNOSCALEVALUE 0.02 gives DimScaleLocal 50. Older ones use DIMSCALE directly.
        ' The offsets 42 and 7 below are multiplied by this factor.
        If Val(CStr(myDoc.GetVariable("ACADVER"))) > 17.0 Then
            ' GetVariable returns an Object, so this division is resolved at run time.
            ' CANNOSCALEVALUE 0.01 gives a factor of 100, turning the offsets 42 and 7 into 4200
            ' and 700 drawing units.
            DimScaleLocal = 1.0 / myDoc.GetVariable("CANNOSCALEVALUE")
        Else
            ' With DIMSCALE 20 the factor is 20, giving offsets of 840 and 140.
            DimScaleLocal = 1.0 * myDoc.GetVariable("DIMSCALE")
        End If

        ' TSec is the raw section type text. It is only used to fill Typ, which decides between
        ' the SecTy logic and the other chain logic.
        Dim TSec As String
        ' Txt1 to Txt4 and TxtS1 to TxtS4 are reused scratch values. Each branch parses its fields
        ' into them right before building a point, so earlier contents do not matter.
        Dim Txt1 As Double
        Dim Txt2 As Double
        Dim Txt3 As Double
        Dim Txt4 As Double
        Dim TxtS1 As String
        Dim TxtS2 As String
        Dim TxtS3 As String
        Dim TxtS4 As String

        ' This single-slot array is replaced by the ReDim near the end.
        objects = New AcadEntity(0) {}

        Dim Str1 As String
        Dim Str2 As String
        Dim Str3 As String
        Dim TxtA1 As Double
        Dim TxtA2 As Double
        Dim C8 As Double

        Dim Txt1A As String

        '---------------------------------------------------------------Bemaßungsoberseite----------------------------
        Str1 = Pa4(0)
        ' Pa4(0) and Pa5(0) feed TxtA1 and TxtA2, which lower the chain under centre alignment,
        ' and C8, which pushes the dimension lines outward.
        Str2 = Pa5(0)
        Str3 = Profil1(7)
        TxtA1 = 0.0
        TxtA2 = 0.0
        ' An empty string keeps the value at 0, so the related downward shift and C8 drop out.
        If Str1 <> "" Then TxtA1 = Convert.ToDouble(Str1)
        If Str2 <> "" Then TxtA2 = Convert.ToDouble(Str2)
        C8 = 0.0
        ' C8 is half of Pa5(0) when Profil1(7) is "1", otherwise half of Pa4(0); Pa4(0) = "40"
        ' gives 20. It pushes both dimension lines further out and is only kept when CentreAlign
        ' is set.
        If Str3 = "1" Then
            C8 = TxtA2 / 2
        Else
            C8 = TxtA1 / 2
        End If

        ' Field 10 of Profil1 decides how BreiteSW is built. The two ranges do not overlap, so at
        ' most one of the two blocks assigns it.
        If Convert.ToDouble(Profil1(10)) >= 230 And Convert.ToDouble(Profil1(10)) <= 310 Then
            BreiteSW = Convert.ToDouble(Replace(Profil1(13), ".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
        End If

        ' In this range the width is field 13 minus field 2 of Profil1. In the 230..310 range
        ' above it is field 13 alone.
        If Convert.ToDouble(Profil1(10)) >= 50 And Convert.ToDouble(Profil1(10)) <= 130 Then
            Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            TxtS1 = Profil1(13)
            TxtS1 = Replace(TxtS1, ".", Txt1A)
            B2 = Convert.ToDouble(TxtS1)

            TxtS2 = Profil1(2)
            TxtS2 = Replace(TxtS2, ".", Txt1A)
            C2 = Convert.ToDouble(TxtS2)
            ' Both values are rounded to 4 places before combining, so the width matches the
            ' rounded points built later. With field 13 = 100 and field 2 = 20, BreiteSW is 80.
            B2 = Math.Round(B2, 4)
            C2 = Math.Round(C2, 4)
            BreiteSW = B2 - C2
        End If

        ' ChkS is only set True here. If Profil2(10) is in neither range, ChkS stays False and
        ' BreiteGes stays 0.
        If Convert.ToDouble(Profil2(10)) >= 50 And Convert.ToDouble(Profil2(10)) <= 130 Then
            ' In this range BreiteGes is field 13 of Profil2 alone, for example 120.
            BreiteGes = Convert.ToDouble(Replace(Profil2(13), ".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            ChkS = True
        End If

        ' For 230..310 the width is field 13 plus field 2, and ChkS is set False, so the point
        ' setup below falls to the alignment branches.
        If Convert.ToDouble(Profil2(10)) >= 230 And Convert.ToDouble(Profil2(10)) <= 310 Then
            Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            TxtS1 = Profil2(13)
            TxtS1 = Replace(TxtS1, ".", Txt1A)
            B2 = Convert.ToDouble(TxtS1)

            TxtS2 = Profil2(2)
            TxtS2 = Replace(TxtS2, ".", Txt1A)
            C2 = Convert.ToDouble(TxtS2)
            B2 = Math.Round(B2, 4)
            C2 = Math.Round(C2, 4)
            ' The same inputs as above give BreiteGes 120 here, because field 2 is added instead
            ' of subtracted.
            BreiteGes = B2 + C2
            ChkS = False

        End If

        ' BreiteDif is the horizontal distance between pt1P and pt1, e.g. 120 - 80 = 40. Either
        ' width stays 0 when its profile's field 10 lies outside both ranges.
        BreiteDif = BreiteGes - BreiteSW

        ' Row 0, column 8 of m_str_Parameters holds the section type text.
        TSec = m_str_Parameters(0, 8)
        Dim Typ As Integer = 0

        If TSec <> "" Then
            ' Convert.ToInt32 throws on non-numeric text. An empty parameter keeps Typ at 0.
            Typ = Convert.ToInt32(TSec)
        End If

        ' These type codes select the chain and offset logic below. 0 is in the list, so an empty
        ' type parameter takes that path too.
        Dim SecTy() As Integer = {0, 10, 11, 20, 21, 30, 32, 33, 41, 51, 80, 90, 91}

        ' Here pt1P X equals field 13 of Profil2, which is BreiteGes, so pt1 X works out to
        ' BreiteSW. With 120 and 80, pt1P is at 120 and pt1 at 120 - 40 = 80. Only the Y comes
        ' from Px(1).
        If ChkS = True Then
            Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            TxtS1 = Profil2(13)
            TxtS1 = Replace(TxtS1, ".", Txt1A)
            Txt1 = Convert.ToDouble(TxtS1)

            TxtS2 = Profil2(2)
            TxtS2 = Replace(TxtS2, ".", Txt1A)
            Txt2 = Convert.ToDouble(TxtS2)
            Txt1 = Math.Round(Txt1, 4)
            Txt2 = Math.Round(Txt2, 4)

            ' No further rounding is needed here because Txt1 was already rounded to 4 places.
            pt1P(0) = Txt1
            pt1P(1) = Px(1)
            pt1P(2) = 0.0
            pt1P(1) = Math.Round(pt1P(1), 4)

            pt1(0) = pt1P(0) - BreiteDif
            pt1(1) = Px(1)
            pt1(2) = 0.0
            pt1(1) = Math.Round(pt1(1), 4)

        Else
            ' If neither BottomAlign nor CentreAlign is set, pt1P and pt1 keep their initial zero
            ' coordinates.
            If BottomAlign = True Then
                Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                TxtS1 = Profil2(13)
                TxtS1 = Replace(TxtS1, ".", Txt1A)
                Txt1 = Convert.ToDouble(TxtS1)

                TxtS2 = Profil2(2)
                TxtS2 = Replace(TxtS2, ".", Txt1A)
                Txt2 = Convert.ToDouble(TxtS2)
                Txt1 = Math.Round(Txt1, 4)
                Txt2 = Math.Round(Txt2, 4)

                pt1P(0) = Txt1 + Txt2
                pt1P(0) = Math.Round(pt1P(0), 4)
                pt1P(1) = Px(1)
                pt1P(2) = 0.0
                pt1P(1) = Math.Round(pt1P(1), 4)

                pt1(0) = pt1P(0) - BreiteDif
                pt1(0) = Math.Round(pt1(0), 4)
                pt1(1) = Px(1)
                pt1(2) = 0.0
                pt1(1) = Math.Round(pt1(1), 4)

            ElseIf CentreAlign = True Then
                ' Only the bData ranges listed here and in the next block set the points. A field
                ' 10 outside all of them leaves pt1P and pt1 at zero.
                If (bData(10) >= 230 And bData(10) <= 310) Or (bData(10) >= 320 And bData(10) <= 360) Or (bData(10) >= 0 And bData(10) <= 40) Then
                    ' With bData(bL - 1) = 300, bData(2) = 20, Pa4(0) = 40 and BreiteDif 40, pt1P
                    ' lands at X 320 and pt1 at X 280, both 20 below Px(1).
                    If (BlkIns = 1 Or BlkIns = 2 Or BlkIns = 3 Or BlkIns = 4) Then
                        Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        TxtS1 = bData(bL - 1)
                        TxtS1 = Replace(TxtS1, ".", Txt1A)
                        Txt1 = Convert.ToDouble(TxtS1)

                        TxtS2 = bData(2)
                        TxtS2 = Replace(TxtS2, ".", Txt1A)
                        Txt2 = Convert.ToDouble(TxtS2)
                        Txt1 = Math.Round(Txt1, 4)
                        Txt2 = Math.Round(Txt2, 4)
                        pt1P(0) = Txt1 + Txt2
                        ' The chain is lowered by half of Pa4(0) for BlkIns 1 to 4, and by half of
                        ' Pa5(0) for 5 to 8.
                        pt1P(1) = Px(1) - (TxtA1 / 2)
                        pt1P(1) = Math.Round(pt1P(1), 4)
                        pt1P(2) = 0.0

                        pt1(0) = pt1P(0) - BreiteDif
                        pt1(1) = Px(1) - (TxtA1 / 2)
                        pt1(1) = Math.Round(pt1(1), 4)
                        pt1(2) = 0.0

                    ElseIf (BlkIns = 5 Or BlkIns = 6 Or BlkIns = 7 Or BlkIns = 8) Then
                        Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        ' For BlkIns 5 to 8 the X comes from field 13 rather than from field bL -
                        ' 1.
                        Dim PrBrb = bData(13)
                        PrBrb = Replace(PrBrb, ".", Txt1A)
                        Txt1 = Convert.ToDouble(PrBrb)

                        TxtS2 = bData(2)
                        TxtS2 = Replace(TxtS2, ".", Txt1A)
                        Txt2 = Convert.ToDouble(TxtS2)
                        Txt1 = Math.Round(Txt1, 4)
                        Txt2 = Math.Round(Txt2, 4)
                        pt1P(0) = Txt1 + Txt2
                        pt1P(1) = Px(1) - (TxtA2 / 2)
                        pt1P(2) = 0.0
                        pt1P(1) = Math.Round(pt1P(1), 4)

                        pt1(0) = pt1P(0) - BreiteDif
                        pt1(1) = Px(1) - (TxtA2 / 2)
                        pt1(2) = 0.0
                        pt1(1) = Math.Round(pt1(1), 4)
                    End If
                End If


                ' These ranges do not overlap those of the block above, so at most one of the two
                ' blocks sets pt1P and pt1.
                If (bData(10) >= 50 And bData(10) <= 130) Or (bData(10) >= 140 And bData(10) <= 220) Then
                    ' This choice uses BlkIns2 rather than BlkIns. Both sub-branches take X from
                    ' field bL - 1 plus field 2 and differ only in the downward shift.
                    If BlkIns2 = 1 Or BlkIns2 = 2 Or BlkIns2 = 3 Or BlkIns2 = 4 Then
                        ' These two values are parsed after the separator swap.
                        Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        pt1P(0) = Convert.ToDouble(Replace(bData(bL - 1), ".", Txt1A)) + Convert.ToDouble(Replace(bData(2), ".", Txt1A))
                        pt1P(1) = Px(1) - (TxtA1 / 2)
                        pt1P(2) = 0.0

                        pt1(0) = pt1P(0) - BreiteDif
                        pt1(1) = Px(1) - (TxtA1 / 2)
                        pt1(2) = 0.0
                    ElseIf BlkIns2 = 5 Or BlkIns2 = 6 Or BlkIns2 = 7 Or BlkIns2 = 8 Then
                        Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        pt1P(0) = Convert.ToDouble(Replace(bData(bL - 1), ".", Txt1A)) + Convert.ToDouble(Replace(bData(2), ".", Txt1A))
                        pt1P(1) = Px(1) - (TxtA2 / 2)
                        pt1P(2) = 0.0

                        pt1(0) = pt1P(0) - BreiteDif
                        pt1(1) = Px(1) - (TxtA2 / 2)
                        pt1(2) = 0.0
                    End If
                End If
            End If
        End If

        '------------------------------------
        Dim junk As String
        ' junk holds the decimal separator, Wort holds the text of bData field 13, and BLDez holds
        ' its value, which becomes the X of both dimension line points.
        Dim Wort As String
        Dim BLDez As Double

        ' SLDirections True puts both dimension lines below Px(1), and False puts them above. With
        ' DimScaleLocal 50, Px(1) 1000 and C8 0, pt1Dez Y is 1000 - 2100 = -1100 and DimZeich Y is
        ' -1100 + 350 = -750.
        If SLDirections = True Then
            junk = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Wort = bData(13)
            Wort = Replace(Wort, ".", junk)
            BLDez = Convert.ToDouble(Wort)
            BLDez = Math.Round(BLDez, 4)
            ' C8 only applies with centre alignment. Otherwise the lines keep the plain scaled
            ' distance.
            If CentreAlign = False Then
                C8 = 0.0
            End If
            ' For a rotation of 0, only the Y of this line point decides where the dimension line
            ' runs.
            pt1Dez(0) = BLDez
            ' With sect True both offsets grow by half: 42 × 50 × 1.5 = 3150 and 7 × 50 × 1.5 =
            ' 525.
            If sect = False Then
                pt1Dez(1) = Px(1) - (42 * DimScaleLocal) - C8
                pt1Dez(1) = Math.Round(pt1Dez(1), 4)
            Else
                pt1Dez(1) = Px(1) - (42 * (DimScaleLocal * 1.5)) - C8
                pt1Dez(1) = Math.Round(pt1Dez(1), 4)
            End If
            pt1Dez(2) = 0.0

            DimZeich(0) = pt1Dez(0)
            If sect = False Then
                ' DimZeich lies 7 scaled units closer to the section than pt1Dez, so the chain
                ' dimensions sit inside the overall dimension.
                DimZeich(1) = pt1Dez(1) + (7 * DimScaleLocal)
                DimZeich(1) = Math.Round(DimZeich(1), 4)
            Else
                DimZeich(1) = pt1Dez(1) + (7 * (DimScaleLocal * 1.5))
                DimZeich(1) = Math.Round(DimZeich(1), 4)
            End If

            DimZeich(2) = pt1Dez(2)
            ' Points are computed in UCS. When bksw is False they are turned into world
            ' coordinates and rounded again to 4 places. DimZeich is converted here once and
            ' reused by every chain dimension.
            If bksw = False Then
                DimZeich = CType(myDoc.Utility.TranslateCoordinates(DimZeich, AcCoordinateSystem.acUCS, _
                                AcCoordinateSystem.acWorld, 0), Array)
                DimZeich(0) = Math.Round(DimZeich(0), 4)
                DimZeich(1) = Math.Round(DimZeich(1), 4)
            End If

        Else
            ' This mirrors the branch above. With DimScaleLocal 50, Px(1) 1000 and C8 20, pt1Dez Y
            ' is 1000 + 2100 + 20 = 3120 and DimZeich Y is 3120 - 350 = 2770, so the chain line
            ' stays between the section and the overall line.
            junk = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Wort = bData(13)
            Wort = Replace(Wort, ".", junk)
            BLDez = Convert.ToDouble(Wort)

            If CentreAlign = False Then
                C8 = 0.0
            End If

            pt1Dez(0) = BLDez
            If sect = False Then
                pt1Dez(1) = Px(1) + (42 * DimScaleLocal) + C8
            Else
                pt1Dez(1) = Px(1) + (42 * (DimScaleLocal * 1.5)) + C8
            End If
            pt1Dez(2) = 0.0

            DimZeich(0) = pt1Dez(0)
            If sect = False Then
                DimZeich(1) = pt1Dez(1) - (7 * DimScaleLocal)
            Else
                DimZeich(1) = pt1Dez(1) - (7 * (DimScaleLocal * 1.5))
            End If

            DimZeich(2) = pt1Dez(2)
            ' This is the same conversion as in the branch above. Only DimZeich is converted here;
            ' the other points are converted when their dimensions are built.
            If bksw = False Then
                DimZeich = CType(myDoc.Utility.TranslateCoordinates(DimZeich, AcCoordinateSystem.acUCS, _
                                AcCoordinateSystem.acWorld, 0), Array)
                DimZeich(0) = Math.Round(DimZeich(0), 4)
                DimZeich(1) = Math.Round(DimZeich(1), 4)
            End If

        End If

        '--------------------------------------------------------------------------------------
        If Not SecTy.Contains(Typ) And DL.Count >= 2 Then
            ' Outside SecTy the end points come from the second and the second-to-last entries of
            ' DL; a single entry draws no end dimension and takes the branch below, which reads
            ' entry 0 only. Field 10 in 50..130 takes field 13 minus half of field 2; otherwise it
            ' takes field 13 plus half. For 300 and 20 that gives 290 or 310.
            If Convert.ToDouble(DL(1)(10)) >= 50 And Convert.ToDouble(DL(1)(10)) <= 130 Then

                Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                TxtS1 = DL(1)(13)
                TxtS1 = Replace(TxtS1, ".", Txt1A)
                Txt1 = Convert.ToDouble(TxtS1)

                TxtS2 = DL(1)(2)
                TxtS2 = Replace(TxtS2, ".", Txt1A)
                Txt2 = Convert.ToDouble(TxtS2)

                ' DimPt2 is the chain end on the pt1 side. The closing dimension DimlG later runs
                ' from it to pt1.
                DimPt2(0) = Txt1 - (Txt2 / 2)
                ' DimPt2 takes its Y from pt1, and DimPt3 below takes its Y from pt1P. Each
                ' alignment branch above gives both the same Y.
                DimPt2(1) = pt1(1)
                DimPt2(2) = pt1(2)

            Else

                Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                TxtS1 = DL(1)(13)
                TxtS1 = Replace(TxtS1, ".", Txt1A)
                Txt1 = Convert.ToDouble(TxtS1)

                TxtS2 = DL(1)(2)
                TxtS2 = Replace(TxtS2, ".", Txt1A)
                Txt2 = Convert.ToDouble(TxtS2)

                DimPt2(0) = Txt1 + (Txt2 / 2)
                DimPt2(1) = pt1(1)
                DimPt2(2) = pt1(2)

            End If

            ' With exactly two entries DLL is 0, so DimPt3 comes from the first entry while DimPt2
            ' came from the second.
            DLL = DL.Count - 2

            If Convert.ToDouble(DL(DLL)(10)) >= 50 And Convert.ToDouble(DL(DLL)(10)) <= 130 Then
                Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                TxtS1 = DL(DLL)(13)
                TxtS1 = Replace(TxtS1, ".", Txt1A)
                Txt1 = Convert.ToDouble(TxtS1)

                TxtS2 = DL(DLL)(2)
                TxtS2 = Replace(TxtS2, ".", Txt1A)
                Txt2 = Convert.ToDouble(TxtS2)

                ' DimPt3 is the chain end on the pt1P side, and the closing dimension DimUUT runs
                ' from pt1P to it. Field 13 of 500 and field 2 of 20 give 490.
                DimPt3(0) = Txt1 - (Txt2 / 2)
                DimPt3(1) = pt1P(1)
                DimPt3(2) = pt1P(2)

            Else

                Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                TxtS1 = DL(DLL)(13)
                TxtS1 = Replace(TxtS1, ".", Txt1A)
                Txt1 = Convert.ToDouble(TxtS1)

                TxtS2 = DL(DLL)(2)
                TxtS2 = Replace(TxtS2, ".", Txt1A)
                Txt2 = Convert.ToDouble(TxtS2)

                DimPt3(0) = Txt1 + (Txt2 / 2)
                DimPt3(1) = pt1P(1)
                DimPt3(2) = pt1P(2)

            End If

        Else
            ' For SecTy types the end points are offset from pt1 and pt1P by half of field 2 of
            ' the first and last entries. A pt1 X of 500 with field 2 = 20 gives 510.
            If Convert.ToDouble(DL(0)(10)) >= 50 And Convert.ToDouble(DL(0)(10)) <= 130 Then
                Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                TxtS1 = DL(0)(2)
                TxtS1 = Replace(TxtS1, ".", Txt1A)
                Txt1 = Convert.ToDouble(TxtS1)
                Txt1 = Math.Round(Txt1, 4)
                DimPt2(0) = pt1(0) + (Txt1 / 2)
                DimPt2(1) = pt1(1)
                DimPt2(2) = pt1(2)

            Else
                Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                TxtS1 = DL(0)(2)
                TxtS1 = Replace(TxtS1, ".", Txt1A)
                Txt1 = Convert.ToDouble(TxtS1)
                Txt1 = Math.Round(Txt1, 4)

                DimPt2(0) = pt1(0) + (Txt1 / 2)
                DimPt2(1) = pt1(1)
                DimPt2(2) = pt1(2)

            End If

            ' With a single entry DLL is 0, so DimPt2 and DimPt3 are both derived from the same
            ' entry.
            DLL = DL.Count - 1

            If Convert.ToDouble(DL(DLL)(10)) >= 50 And Convert.ToDouble(DL(DLL)(10)) <= 130 Then
                Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                TxtS1 = DL(DLL)(2)
                TxtS1 = Replace(TxtS1, ".", Txt1A)
                Txt1 = Convert.ToDouble(TxtS1)
                Txt1 = Math.Round(Txt1, 4)

                ' DimPt3 sits inside pt1P by half of the last entry's field 2. A pt1P X of 1200
                ' with field 2 = 20 gives 1190.
                DimPt3(0) = pt1P(0) - (Txt1 / 2)
                DimPt3(1) = pt1P(1)
                DimPt3(2) = pt1P(2)

            Else
                Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                TxtS1 = DL(DLL)(2)
                TxtS1 = Replace(TxtS1, ".", Txt1A)
                Txt1 = Convert.ToDouble(TxtS1)
                Txt1 = Math.Round(Txt1, 4)

                DimPt3(0) = pt1P(0) - (Txt1 / 2)
                DimPt3(1) = pt1P(1)
                DimPt3(2) = pt1P(2)

            End If

        End If

        If SecTy.Contains(Typ) Then

            ' k is only used here as a size test; the For below reassigns it.
            k = DL.Count - 1
            ' The loop pairs entry k with k + 1 for k from 1 to Count - 3. The first and last
            ' entries never take part, and fewer than four entries draw no chain dimension.
            If k >= 1 Then
                ' With 5 entries k runs over 1 and 2, measuring entries 1 to 2 and 2 to 3. The
                ' offset block below measures the gaps next to the first and last entries when its
                ' ranges match.
                For k = 1 To DL.Count - 3

                    ' When both entries lie in 50..130, each point sits half of its own field 2
                    ' below its field 13. Next 500 with 20 gives 490 and current 300 with 20 gives
                    ' 290, a dimension 200 long.
                    If Convert.ToDouble(DL(k)(10)) >= 50 And Convert.ToDouble(DL(k)(10)) <= 130 Then
                        If Convert.ToDouble(DL(k + 1)(10)) >= 50 And Convert.ToDouble(DL(k + 1)(10)) <= 130 Then
                            Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            TxtS1 = DL(k + 1)(13)
                            TxtS1 = Replace(TxtS1, ".", Txt1A)
                            Txt1 = Convert.ToDouble(TxtS1)

                            TxtS2 = DL(k)(13)
                            TxtS2 = Replace(TxtS2, ".", Txt1A)
                            Txt2 = Convert.ToDouble(TxtS2)

                            TxtS3 = DL(k)(2)
                            TxtS3 = Replace(TxtS3, ".", Txt1A)
                            Txt3 = Convert.ToDouble(TxtS3)

                            TxtS4 = DL(k + 1)(2)
                            TxtS4 = Replace(TxtS4, ".", Txt1A)
                            Txt4 = Convert.ToDouble(TxtS4)

                            ' Whether each point takes plus or minus half of field 2 depends on
                            ' whether field 10 of that entry lies in 50..130.
                            DimPt31(0) = Txt1 - (Txt4 / 2)
                            DimPt31(1) = pt1P(1)
                            DimPt31(2) = pt1P(2)

                            DimPt32(0) = Txt2 - (Txt3 / 2)
                            DimPt32(1) = pt1P(1)
                            DimPt32(2) = pt1P(2)

                            ' Only the two measured points are converted here. DimZeich was
                            ' converted once above, so all three arguments end up in world
                            ' coordinates.
                            If bksw = False Then
                                DimPt31 = CType(myDoc.Utility.TranslateCoordinates(DimPt31, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt32 = CType(myDoc.Utility.TranslateCoordinates(DimPt32, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt31(0) = Math.Round(DimPt31(0), 4)
                                DimPt31(1) = Math.Round(DimPt31(1), 4)
                                DimPt32(0) = Math.Round(DimPt32(0), 4)
                                DimPt32(1) = Math.Round(DimPt32(1), 4)

                            End If

                            ' AddDimRotated takes the two measured points, the line location and
                            ' an angle in radians. BKSWinkel is still in degrees at this point and
                            ' is converted for each call.
                            DimU = myDoc.ModelSpace.AddDimRotated(DimPt31, DimPt32, DimZeich, Trigo.DegToRad(BKSWinkel))
                            DimU.Layer = BemLayer
                            ' Update redraws the new dimension in the drawing before it is
                            ' collected.
                            DimU.Update()
                            col.Add(DimU)

                        Else
                            ' Here the current entry is in 50..130 but the next one is not, so the
                            ' next point moves right instead. Next 500 with 20 gives 510, and
                            ' current 300 with 20 gives 290.
                            Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            TxtS1 = DL(k + 1)(13)
                            TxtS1 = Replace(TxtS1, ".", Txt1A)
                            Txt1 = Convert.ToDouble(TxtS1)

                            TxtS2 = DL(k)(13)
                            TxtS2 = Replace(TxtS2, ".", Txt1A)
                            Txt2 = Convert.ToDouble(TxtS2)

                            TxtS3 = DL(k)(2)
                            TxtS3 = Replace(TxtS3, ".", Txt1A)
                            Txt3 = Convert.ToDouble(TxtS3)

                            TxtS4 = DL(k + 1)(2)
                            TxtS4 = Replace(TxtS4, ".", Txt1A)
                            Txt4 = Convert.ToDouble(TxtS4)

                            DimPt31(0) = Txt1 + (Txt4 / 2)
                            DimPt31(1) = pt1P(1)
                            DimPt31(2) = pt1P(2)

                            DimPt32(0) = Txt2 - (Txt3 / 2)
                            DimPt32(1) = pt1P(1)
                            DimPt32(2) = pt1P(2)

                            If bksw = False Then
                                DimPt31 = CType(myDoc.Utility.TranslateCoordinates(DimPt31, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt32 = CType(myDoc.Utility.TranslateCoordinates(DimPt32, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt31(0) = Math.Round(DimPt31(0), 4)
                                DimPt31(1) = Math.Round(DimPt31(1), 4)
                                DimPt32(0) = Math.Round(DimPt32(0), 4)
                                DimPt32(1) = Math.Round(DimPt32(1), 4)

                            End If

                            DimU = myDoc.ModelSpace.AddDimRotated(DimPt31, DimPt32, DimZeich, Trigo.DegToRad(BKSWinkel))
                            DimU.Layer = BemLayer
                            DimU.Update()
                            col.Add(DimU)
                        End If
                    Else

                        ' Field 10 of the next entry must lie within 40 of the current one, so 260
                        ' accepts 220 to 300. The stored field is converted to a number before 40
                        ' is subtracted or added.
                        If Convert.ToDouble(DL(k + 1)(10)) >= Convert.ToDouble(DL(k)(10) - 40) And Convert.ToDouble(DL(k + 1)(10)) <= Convert.ToDouble(DL(k)(10) + 40) Then
                            ' Inside the 40 band both points move right: next 560 with 20 gives
                            ' 570, and current 300 with 20 gives 310.
                            Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            TxtS1 = DL(k + 1)(13)
                            TxtS1 = Replace(TxtS1, ".", Txt1A)
                            Txt1 = Convert.ToDouble(TxtS1)

                            TxtS2 = DL(k)(13)
                            TxtS2 = Replace(TxtS2, ".", Txt1A)
                            Txt2 = Convert.ToDouble(TxtS2)

                            TxtS3 = DL(k)(2)
                            TxtS3 = Replace(TxtS3, ".", Txt1A)
                            Txt3 = Convert.ToDouble(TxtS3)

                            TxtS4 = DL(k + 1)(2)
                            TxtS4 = Replace(TxtS4, ".", Txt1A)
                            Txt4 = Convert.ToDouble(TxtS4)

                            DimPt31(0) = Txt1 + (Txt4 / 2)
                            DimPt31(1) = pt1P(1)
                            DimPt31(2) = pt1P(2)

                            DimPt32(0) = Txt2 + (Txt3 / 2)
                            DimPt32(1) = pt1P(1)
                            DimPt32(2) = pt1P(2)

                            If bksw = False Then
                                DimPt31 = CType(myDoc.Utility.TranslateCoordinates(DimPt31, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt32 = CType(myDoc.Utility.TranslateCoordinates(DimPt32, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt31(0) = Math.Round(DimPt31(0), 4)
                                DimPt31(1) = Math.Round(DimPt31(1), 4)
                                DimPt32(0) = Math.Round(DimPt32(0), 4)
                                DimPt32(1) = Math.Round(DimPt32(1), 4)
                            End If

                            DimU = myDoc.ModelSpace.AddDimRotated(DimPt31, DimPt32, DimZeich, Trigo.DegToRad(BKSWinkel))
                            DimU.Layer = BemLayer
                            DimU.Update()
                            col.Add(DimU)
                        Else
                            Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            TxtS1 = DL(k + 1)(13)
                            TxtS1 = Replace(TxtS1, ".", Txt1A)
                            Txt1 = Convert.ToDouble(TxtS1)

                            TxtS2 = DL(k)(13)
                            TxtS2 = Replace(TxtS2, ".", Txt1A)
                            Txt2 = Convert.ToDouble(TxtS2)

                            TxtS3 = DL(k)(2)
                            TxtS3 = Replace(TxtS3, ".", Txt1A)
                            Txt3 = Convert.ToDouble(TxtS3)

                            TxtS4 = DL(k + 1)(2)
                            TxtS4 = Replace(TxtS4, ".", Txt1A)
                            Txt4 = Convert.ToDouble(TxtS4)

                            DimPt31(0) = Txt1 - (Txt4 / 2)
                            DimPt31(1) = pt1P(1)
                            DimPt31(2) = pt1P(2)

                            DimPt32(0) = Txt2 + (Txt3 / 2)
                            DimPt32(1) = pt1P(1)
                            DimPt32(2) = pt1P(2)

                            If bksw = False Then
                                DimPt31 = CType(myDoc.Utility.TranslateCoordinates(DimPt31, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt32 = CType(myDoc.Utility.TranslateCoordinates(DimPt32, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt31(0) = Math.Round(DimPt31(0), 4)
                                DimPt31(1) = Math.Round(DimPt31(1), 4)
                                DimPt32(0) = Math.Round(DimPt32(0), 4)
                                DimPt32(1) = Math.Round(DimPt32(1), 4)
                            End If

                            DimU = myDoc.ModelSpace.AddDimRotated(DimPt31, DimPt32, DimZeich, Trigo.DegToRad(BKSWinkel))
                            DimU.Layer = BemLayer
                            DimU.Update()
                            col.Add(DimU)
                        End If
                    End If
                Next
            End If

        Else
            ' The loop bounds match the SecTy branch, so the first and last entries are skipped
            ' here too.
            k = DL.Count - 1
            If k >= 1 Then
                For k = 1 To DL.Count - 3

                    If Convert.ToDouble(DL(k)(10)) >= 50 And Convert.ToDouble(DL(k)(10)) <= 130 Then
                        If Convert.ToDouble(DL(k + 1)(10)) >= 50 And Convert.ToDouble(DL(k + 1)(10)) <= 130 Then
                            Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            TxtS1 = DL(k + 1)(13)
                            TxtS1 = Replace(TxtS1, ".", Txt1A)
                            Txt1 = Convert.ToDouble(TxtS1)

                            TxtS2 = DL(k)(13)
                            TxtS2 = Replace(TxtS2, ".", Txt1A)
                            Txt2 = Convert.ToDouble(TxtS2)

                            TxtS4 = DL(k + 1)(2)
                            TxtS4 = Replace(TxtS4, ".", Txt1A)
                            Txt4 = Convert.ToDouble(TxtS4)

                            ' Outside SecTy both points use half of field 2 of the next entry
                            ' only.
                            DimPt31(0) = Txt1 - (Txt4 / 2)
                            DimPt31(1) = pt1P(1)
                            DimPt31(2) = pt1P(2)

                            ' With next 500, current 300 and a next field 2 of 30, the points are
                            ' 485 and 285, so the measured length stays 200 whatever field 2 is.
                            DimPt32(0) = Txt2 - (Txt4 / 2)
                            DimPt32(1) = pt1P(1)
                            DimPt32(2) = pt1P(2)

                            If bksw = False Then
                                DimPt31 = CType(myDoc.Utility.TranslateCoordinates(DimPt31, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt32 = CType(myDoc.Utility.TranslateCoordinates(DimPt32, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt31(0) = Math.Round(DimPt31(0), 4)
                                DimPt31(1) = Math.Round(DimPt31(1), 4)
                                DimPt32(0) = Math.Round(DimPt32(0), 4)
                                DimPt32(1) = Math.Round(DimPt32(1), 4)

                            End If

                            DimU = myDoc.ModelSpace.AddDimRotated(DimPt31, DimPt32, DimZeich, Trigo.DegToRad(BKSWinkel))
                            DimU.Layer = BemLayer
                            col.Add(DimU)

                        Else
                            Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            TxtS1 = DL(k + 1)(13)
                            TxtS1 = Replace(TxtS1, ".", Txt1A)
                            Txt1 = Convert.ToDouble(TxtS1)

                            TxtS2 = DL(k)(13)
                            TxtS2 = Replace(TxtS2, ".", Txt1A)
                            Txt2 = Convert.ToDouble(TxtS2)

                            TxtS4 = DL(k + 1)(2)
                            TxtS4 = Replace(TxtS4, ".", Txt1A)
                            Txt4 = Convert.ToDouble(TxtS4)

                            ' With the next entry outside 50..130, next 500 with a field 2 of 30
                            ' gives 515 and current 300 gives 285, so the dimension is 30 longer
                            ' than the difference of the field 13 values.
                            DimPt31(0) = Txt1 + (Txt4 / 2)
                            DimPt31(1) = pt1P(1)
                            DimPt31(2) = pt1P(2)

                            DimPt32(0) = Txt2 - (Txt4 / 2)
                            DimPt32(1) = pt1P(1)
                            DimPt32(2) = pt1P(2)

                            If bksw = False Then
                                DimPt31 = CType(myDoc.Utility.TranslateCoordinates(DimPt31, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt32 = CType(myDoc.Utility.TranslateCoordinates(DimPt32, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt31(0) = Math.Round(DimPt31(0), 4)
                                DimPt31(1) = Math.Round(DimPt31(1), 4)
                                DimPt32(0) = Math.Round(DimPt32(0), 4)
                                DimPt32(1) = Math.Round(DimPt32(1), 4)

                            End If

                            DimU = myDoc.ModelSpace.AddDimRotated(DimPt31, DimPt32, DimZeich, Trigo.DegToRad(BKSWinkel))
                            DimU.Layer = BemLayer
                            col.Add(DimU)
                        End If

                    Else

                        ' This needs an exact match of the stored field 10 values. A near match
                        ' falls to the Else branch.
                        If DL(k + 1)(10) = DL(k)(10) Then
                            Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            TxtS1 = DL(k + 1)(13)
                            TxtS1 = Replace(TxtS1, ".", Txt1A)
                            Txt1 = Convert.ToDouble(TxtS1)

                            TxtS2 = DL(k)(13)
                            TxtS2 = Replace(TxtS2, ".", Txt1A)
                            Txt2 = Convert.ToDouble(TxtS2)

                            TxtS4 = DL(k + 1)(2)
                            TxtS4 = Replace(TxtS4, ".", Txt1A)
                            Txt4 = Convert.ToDouble(TxtS4)

                            ' Both points shift right by the same amount, so the length equals the
                            ' difference of the field 13 values.
                            DimPt31(0) = Txt1 + (Txt4 / 2)
                            DimPt31(1) = pt1P(1)
                            DimPt31(2) = pt1P(2)

                            DimPt32(0) = Txt2 + (Txt4 / 2)
                            DimPt32(1) = pt1P(1)
                            DimPt32(2) = pt1P(2)

                            If bksw = False Then
                                DimPt31 = CType(myDoc.Utility.TranslateCoordinates(DimPt31, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt32 = CType(myDoc.Utility.TranslateCoordinates(DimPt32, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt31(0) = Math.Round(DimPt31(0), 4)
                                DimPt31(1) = Math.Round(DimPt31(1), 4)
                                DimPt32(0) = Math.Round(DimPt32(0), 4)
                                DimPt32(1) = Math.Round(DimPt32(1), 4)

                            End If

                            DimU = myDoc.ModelSpace.AddDimRotated(DimPt31, DimPt32, DimZeich, Trigo.DegToRad(BKSWinkel))
                            DimU.Layer = BemLayer
                            col.Add(DimU)

                        Else
                            Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            TxtS1 = DL(k + 1)(13)
                            TxtS1 = Replace(TxtS1, ".", Txt1A)
                            Txt1 = Convert.ToDouble(TxtS1)

                            TxtS2 = DL(k)(13)
                            TxtS2 = Replace(TxtS2, ".", Txt1A)
                            Txt2 = Convert.ToDouble(TxtS2)

                            TxtS4 = DL(k + 1)(2)
                            TxtS4 = Replace(TxtS4, ".", Txt1A)
                            Txt4 = Convert.ToDouble(TxtS4)

                            ' Here the X values come from field bL - 1 instead of field 13, and
                            ' they are parsed after the separator swap.
                            DimPt31(0) = Convert.ToDouble(Replace(DL(k + 1)(bL - 1), ".", Txt1A)) - (Txt4 / 2)
                            DimPt31(1) = pt1P(1)
                            DimPt31(2) = pt1P(2)

                            ' DimPt32 is shifted right and DimPt31 left, each by half of the next
                            ' entry's field 2, so the gap shrinks by that full field 2.
                            DimPt32(0) = Convert.ToDouble(Replace(DL(k)(bL - 1), ".", Txt1A)) + (Txt4 / 2)
                            DimPt32(1) = pt1P(1)
                            DimPt32(2) = pt1P(2)

                            If bksw = False Then
                                DimPt31 = CType(myDoc.Utility.TranslateCoordinates(DimPt31, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt32 = CType(myDoc.Utility.TranslateCoordinates(DimPt32, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt31(0) = Math.Round(DimPt31(0), 4)
                                DimPt31(1) = Math.Round(DimPt31(1), 4)
                                DimPt32(0) = Math.Round(DimPt32(0), 4)
                                DimPt32(1) = Math.Round(DimPt32(1), 4)

                            End If

                            DimU = myDoc.ModelSpace.AddDimRotated(DimPt31, DimPt32, DimZeich, Trigo.DegToRad(BKSWinkel))
                            DimU.Layer = BemLayer
                            col.Add(DimU)
                        End If

                    End If
                Next
            End If
        End If

        '-----------------------------------------------------------------------------------------------
        'Versatzlinien

        If SecTy.Contains(Typ) Then
            ' Offset dimensions are only drawn for SecTy types with at least two entries.
            Sas = DL.Count - 1

            ' Sas >= 1 means there are at least two entries, so DL(0), DL(1) and DL(Sas - 1) all
            ' exist.
            If Sas >= 1 Then
                ' Any exception ends this block with a system-modal message. Dimensions already added to col
                ' stay there and are still grouped.
                Try
                    ' And binds tighter than Or, and VB's And does not short-circuit, so every
                    ' field here is converted. Both alternatives need DL(1) in 230..310, with
                    ' DL(0) in either 230..310 or 50..130.
                    If (DL(0)(10) >= 230 And DL(0)(10) <= 310 And DL(1)(10) >= 230 And DL(1)(10) <= 310) Or
                       (DL(0)(10) >= 50 And DL(0)(10) <= 130) And DL(1)(10) >= 230 And DL(1)(10) <= 310 Then

                        Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        TxtS2 = DL(1)(13)
                        TxtS2 = Replace(TxtS2, ".", Txt1A)
                        Txt2 = Convert.ToDouble(TxtS2)

                        TxtS3 = DL(1)(2)
                        TxtS3 = Replace(TxtS3, ".", Txt1A)
                        Txt3 = Convert.ToDouble(TxtS3)
                        Txt2 = Math.Round(Txt2, 4)
                        Txt3 = Math.Round(Txt3, 4)

                        ' pt1PO lies half of field 2 past field 13 of the second entry, e.g. 300 +
                        ' 10 = 310. DimL measures from there to DimPt2, which was built from pt1
                        ' and the first entry.
                        pt1PO(0) = Txt2 + (Txt3 / 2)
                        pt1PO(1) = pt1P(1)
                        pt1PO(2) = pt1P(2)

                        If bksw = False Then
                            pt1PO = CType(myDoc.Utility.TranslateCoordinates(pt1PO, AcCoordinateSystem.acUCS, _
                                         AcCoordinateSystem.acWorld, 0), Array)
                            ' DimPt2 is converted here and DimPt2W is set, so the final block
                            ' leaves it alone. Converting an already converted point would apply
                            ' the UCS transform twice.
                            DimPt2 = CType(myDoc.Utility.TranslateCoordinates(DimPt2, AcCoordinateSystem.acUCS, _
                                         AcCoordinateSystem.acWorld, 0), Array)
                            pt1PO(0) = Math.Round(pt1PO(0), 4)
                            pt1PO(1) = Math.Round(pt1PO(1), 4)
                            DimPt2(0) = Math.Round(DimPt2(0), 4)
                            DimPt2(1) = Math.Round(DimPt2(1), 4)
                            ' The flag is only set when bksw is False, which is also the only case
                            ' in which the final block would convert DimPt2.
                            DimPt2W = True

                        End If
                        DimL = myDoc.ModelSpace.AddDimRotated(pt1PO, DimPt2, DimZeich, Trigo.DegToRad(BKSWinkel))
                        DimL.Layer = BemLayer
                        DimL.Update()
                        col.Add(DimL)

                    Else
                        ' This fallback only draws when DL(1) lies in 50..130, and it measures
                        ' from DL(1).
                        If DL(1)(10) >= 50 And DL(1)(10) <= 130 Then
                            Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            TxtS2 = DL(1)(13)
                            TxtS2 = Replace(TxtS2, ".", Txt1A)
                            Txt2 = Convert.ToDouble(TxtS2)

                            TxtS3 = DL(1)(2)
                            TxtS3 = Replace(TxtS3, ".", Txt1A)
                            Txt3 = Convert.ToDouble(TxtS3)
                            Txt2 = Math.Round(Txt2, 4)
                            Txt3 = Math.Round(Txt3, 4)
                            ' In this fallback pt1PO moves left: field 13 of 300 with field 2 = 20
                            ' gives 290.
                            pt1PO(0) = Txt2 - (Txt3 / 2)
                            pt1PO(1) = pt1P(1)
                            pt1PO(2) = pt1P(2)

                            If bksw = False Then
                                pt1PO = CType(myDoc.Utility.TranslateCoordinates(pt1PO, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                DimPt2 = CType(myDoc.Utility.TranslateCoordinates(DimPt2, AcCoordinateSystem.acUCS, _
                                             AcCoordinateSystem.acWorld, 0), Array)
                                pt1PO(0) = Math.Round(pt1PO(0), 4)
                                pt1PO(1) = Math.Round(pt1PO(1), 4)
                                DimPt2(0) = Math.Round(DimPt2(0), 4)
                                DimPt2(1) = Math.Round(DimPt2(1), 4)
                                DimPt2W = True

                            End If
                            DimL = myDoc.ModelSpace.AddDimRotated(pt1PO, DimPt2, DimZeich, Trigo.DegToRad(BKSWinkel))
                            DimL.Layer = BemLayer
                            DimL.Update()
                            col.Add(DimL)

                        End If

                    End If

                    ' The second offset dimension runs from DimPt3 to the second-to-last entry. If
                    ' that entry's field 10 is outside both ranges, nothing is drawn.
                    If DL(Sas - 1)(10) >= 230 And DL(Sas - 1)(10) <= 310 Then
                        Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        TxtS2 = DL(Sas - 1)(13)
                        TxtS2 = Replace(TxtS2, ".", Txt1A)
                        Txt2 = Convert.ToDouble(TxtS2)

                        TxtS3 = DL(Sas - 1)(2)
                        TxtS3 = Replace(TxtS3, ".", Txt1A)
                        Txt3 = Convert.ToDouble(TxtS3)
                        Txt2 = Math.Round(Txt2, 4)
                        Txt3 = Math.Round(Txt3, 4)

                        ' pt1PUTO lies half of field 2 past field 13 of the second-to-last entry.
                        ' With two entries Sas - 1 is 0, so it is taken from the first entry.
                        pt1PUTO(0) = Txt2 + (Txt3 / 2)
                        pt1PUTO(1) = pt1P(1)
                        pt1PUTO(2) = pt1P(2)

                        If bksw = False Then
                            ' DimPt3 is converted here and flagged with DimPt3W for the same
                            ' reason as DimPt2 above.
                            DimPt3 = CType(myDoc.Utility.TranslateCoordinates(DimPt3, AcCoordinateSystem.acUCS, _
                                         AcCoordinateSystem.acWorld, 0), Array)
                            pt1PUTO = CType(myDoc.Utility.TranslateCoordinates(pt1PUTO, AcCoordinateSystem.acUCS, _
                                         AcCoordinateSystem.acWorld, 0), Array)
                            DimPt3(0) = Math.Round(DimPt3(0), 4)
                            DimPt3(1) = Math.Round(DimPt3(1), 4)
                            pt1PUTO(0) = Math.Round(pt1PUTO(0), 4)
                            pt1PUTO(1) = Math.Round(pt1PUTO(1), 4)
                            DimPt3W = True

                        End If
                        DimLV = myDoc.ModelSpace.AddDimRotated(DimPt3, pt1PUTO, DimZeich, Trigo.DegToRad(BKSWinkel))
                        DimLV.Layer = BemLayer
                        DimLV.Update()
                        col.Add(DimLV)

                    ElseIf DL(Sas - 1)(10) >= 50 And DL(Sas - 1)(10) <= 130 Then

                        Txt1A = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        TxtS2 = DL(Sas - 1)(13)
                        TxtS2 = Replace(TxtS2, ".", Txt1A)
                        Txt2 = Convert.ToDouble(TxtS2)

                        TxtS3 = DL(Sas - 1)(2)
                        TxtS3 = Replace(TxtS3, ".", Txt1A)
                        Txt3 = Convert.ToDouble(TxtS3)
                        Txt2 = Math.Round(Txt2, 4)
                        Txt3 = Math.Round(Txt3, 4)

                        ' For 50..130 the point moves left instead: field 13 of 700 with field 2 =
                        ' 20 gives 690.
                        pt1PUTO(0) = Txt2 - (Txt3 / 2)
                        pt1PUTO(1) = pt1P(1)
                        pt1PUTO(2) = pt1P(2)

                        If bksw = False Then
                            DimPt3 = CType(myDoc.Utility.TranslateCoordinates(DimPt3, AcCoordinateSystem.acUCS, _
                                         AcCoordinateSystem.acWorld, 0), Array)
                            pt1PUTO = CType(myDoc.Utility.TranslateCoordinates(pt1PUTO, AcCoordinateSystem.acUCS, _
                                         AcCoordinateSystem.acWorld, 0), Array)
                            DimPt3(0) = Math.Round(DimPt3(0), 4)
                            DimPt3(1) = Math.Round(DimPt3(1), 4)
                            pt1PUTO(0) = Math.Round(pt1PUTO(0), 4)
                            pt1PUTO(1) = Math.Round(pt1PUTO(1), 4)
                            DimPt3W = True

                        End If
                        DimLV = myDoc.ModelSpace.AddDimRotated(DimPt3, pt1PUTO, DimZeich, Trigo.DegToRad(BKSWinkel))
                        DimLV.Layer = BemLayer
                        DimLV.Update()
                        col.Add(DimLV)

                    End If
                Catch ex As Exception
                    ' Err.Description holds the message of the caught exception, and the code
                    ' after End Try runs as usual.
                    MsgBox(Err.Description, vbSystemModal)
                End Try
            End If
        End If

        ' The Catch reports any failure in a system-modal box. Dimensions added to col before the
        ' failure are still grouped below.
        Try
            ' When bksw is True no conversion happens, and every point is passed in the
            ' coordinates it was computed in.
            If bksw = False Then
                ' pt1P, pt1 and pt1Dez must stay in UCS until after the chain and offset code
                ' above, which reads pt1P(1) and pt1(1) as UCS values.
                pt1P = CType(myDoc.Utility.TranslateCoordinates(pt1P, AcCoordinateSystem.acUCS, _
                                 AcCoordinateSystem.acWorld, 0), Array)
                pt1 = CType(myDoc.Utility.TranslateCoordinates(pt1, AcCoordinateSystem.acUCS, _
                                 AcCoordinateSystem.acWorld, 0), Array)
                pt1Dez = CType(myDoc.Utility.TranslateCoordinates(pt1Dez, AcCoordinateSystem.acUCS, _
                                 AcCoordinateSystem.acWorld, 0), Array)
                pt1P(0) = Math.Round(pt1P(0), 4)
                pt1P(1) = Math.Round(pt1P(1), 4)
                pt1(0) = Math.Round(pt1(0), 4)
                pt1(1) = Math.Round(pt1(1), 4)
                pt1Dez(0) = Math.Round(pt1Dez(0), 4)
                pt1Dez(1) = Math.Round(pt1Dez(1), 4)


                ' DimPt2 is converted here only if the offset block did not already do it. That
                ' covers non-SecTy types, entries outside that block's ranges, and an exception
                ' raised before that step.
                If Not DimPt2W Then
                    DimPt2 = CType(myDoc.Utility.TranslateCoordinates(DimPt2, AcCoordinateSystem.acUCS, _
                                      AcCoordinateSystem.acWorld, 0), Array)
                    DimPt2(0) = Math.Round(DimPt2(0), 4)
                    DimPt2(1) = Math.Round(DimPt2(1), 4)
                End If
                If Not DimPt3W Then
                    DimPt3 = CType(myDoc.Utility.TranslateCoordinates(DimPt3, AcCoordinateSystem.acUCS, _
                                      AcCoordinateSystem.acWorld, 0), Array)
                    DimPt3(0) = Math.Round(DimPt3(0), 4)
                    DimPt3(1) = Math.Round(DimPt3(1), 4)
                End If


            End If
            ' The overall dimension uses pt1Dez as its line position, the outer of the two lines.
            DimG = myDoc.ModelSpace.AddDimRotated(pt1P, pt1, pt1Dez, Trigo.DegToRad(BKSWinkel))
            ' DimG measures pt1P to pt1 along the rotation. With pt1P at 120 and pt1 at 80, it
            ' shows BreiteDif, which is 40.
            DimG.Layer = BemLayer
            DimG.Update()
            col.Add(DimG)

            ' The two closing dimensions tie the chain to the overall ends: pt1P to DimPt3, and
            ' DimPt2 to pt1.
            If DL.Count >= 2 Then

                DimUUT = myDoc.ModelSpace.AddDimRotated(pt1P, DimPt3, DimZeich, Trigo.DegToRad(BKSWinkel))
                DimUUT.Layer = BemLayer
                DimUUT.Update()
                col.Add(DimUUT)

                'Zweite Bemaßungslinie
                DimlG = myDoc.ModelSpace.AddDimRotated(DimPt2, pt1, DimZeich, Trigo.DegToRad(BKSWinkel))
                DimlG.Layer = BemLayer
                DimlG.Update()
                col.Add(DimlG)

            End If

        Catch ex As Exception
            ' DimG comes before the closing dimensions inside this Try, so a failure in DimG also
            ' skips both closing dimensions.
            MsgBox(Err.Description, vbSystemModal)
        End Try


        ' An empty col gives a zero-length array here.
        ReDim objects(col.Count - 1)

        ' AppendItems takes an array of entities, so the ArrayList contents are copied one by one
        ' into objects.
        For k = 0 To col.Count - 1
            objects(k) = col.Item(k)
        Next

        ' Every dimension created above becomes a member of the section group, including those
        ' made before a failure.
        AcGrpSection.AppendItems(objects)

        ' Update refreshes the group after its new members were appended.
        AcGrpSection.Update()

        ' From here BKSWinkel holds the value returned by DegToRad. Every AddDimRotated call has
        ' to come before this line.
        BKSWinkel = Trigo.DegToRad(BKSWinkel)

        '---------------------------------------------------------------
    End Sub

#End Region
End Class
