Imports GcadVbaLib
Imports GrxCAD.Interop
Imports Grx64gm
Imports Grx64map
Imports GrxApplication
Imports gLib = Grx64gm.GmpNative
Imports mapLib = Grx64map.MapNative
Imports appLib = GrxApplication.GrxApplicationNative
Imports Grx64gm.GeometryMathematicsConstants
Imports System.Threading.Thread
Imports System.Globalization
Imports ANT_CheckReg

Imports System.Array
Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Adds the vertical dimensions for one section: an overall dimension from Pkt1 to P1, the
    ''' steps between ObjDimList entries, and the end pieces, all on layer BemLayer. They are then
    ''' appended to AcGrpSection. bData(14) gives the base Y, Px(0) the section's X, and bL the
    ''' index of the position field in each ObjDimList entry.
    ''' </summary>
    Private Sub DimensionVertikal_Achse(ByVal bData() As String, ByVal Px() As Double, ByVal bL As Integer, ByVal BemLayer As String)

        ' objDim2 is reused for every step made in the loops. objDim3 holds the overall dimension
        ' from Pkt1 to P1, and objDim1 and objDim7 hold the two closing pieces at the Pkt1 and P1
        ' ends. objDim5 and objDim6 hold the extra end pieces of the alternate layout. Each one
        ' gets BemLayer and joins DimGroupV right after it is created.
        Dim objDim3, objDim5, objDim6, objDim7 As GcadVbaLib.GcadDimension
        Dim objDim2, objDim1 As GcadVbaLib.GcadDimension
        ' P1 is one end of the overall dimension. P2 is the inner end of the closing piece next to
        ' it and takes P1's X, so every dimension here measures along the same axis.
        Dim P1(2), P2(2), P3(2) As Double
        ' Receives the finished dimensions as an entity array, because AcGrpSection.AppendItems at
        ' the end takes an array rather than the ArrayList.
        Dim oObj() As GcadVbaLib.GcadEntity
        ' Collects each dimension in the order it is created. If the last Try fails part way, it
        ' keeps only those created before the failure, and its Count later sizes oObj.
        Dim DimGroupV As New System.Collections.ArrayList
        Dim pStreckenAbstand As Double
        Dim bKastenhöhe As Boolean
        ' Pkt1 is the other end of the overall dimension. Pkt1a and Pkt2b are set again on each
        ' loop pass for one step, and Pkt1b and Pkt1c are the alternate layout's inner end points.
        ' Pkt2c is the inner end of the closing piece at the Pkt1 end. Pkt2 places the overall
        ' dimension's line and Pkt2a places every other one.
        Dim Pkt1(2) As Double, Pkt1b(2) As Double, Pkt1c(2) As Double, Pkt1a(2) As Double
        Dim Pkt2(2) As Double, Pkt2b(2) As Double, Pkt2c(2) As Double, Pkt2a(2) As Double
        ' auxZähler takes the entry count before the loops. i first holds the index of an end
        ' entry and then serves as the loop counter.
        Dim auxZähler, i As Integer
        ' Holds the text of m_str_Parameters(0, 8). Its integer value picks the standard or the
        ' alternate layout through nummByWhich.
        Dim Maßeinheitenbezeichnung As String
        ' Text copies of Pa4(0), Pa5(0) and Profil1(7), so the empty checks and the flag test
        ' below read each source once.
        Dim TempPA12, TempPA5, TempHöhe As String
        Dim DimL(2) As Object

        ' The string and double temporaries from here on hold one parse at a time, and several are
        ' reused across unrelated steps. A value read from one of them is only valid until its
        ' next assignment.
        Dim _NumberDecimalSeparator As String
        Dim _vStr1 As String
        Dim _vStr2 As String
        Dim _Strl1 As String
        Dim _Strl2 As String

        Dim _RAutoActivation As Double
        Dim _RAutoActivation3 As Double

        Dim _Strk1 As String
        Dim _Strk2 As String
        Dim _Strk3 As String
        Dim _Strk12 As String
        Dim _Strk13 As String
        Dim _Strk14 As String
        Dim _Strk22 As String
        Dim _Strk23 As String
        Dim _Strk24 As String
        Dim _Strk32 As String

        Dim _vStrk1 As String
        Dim _vStrk2 As String
        Dim _vStrk3 As String
        Dim _vStrk7 As String
        ' _RAutoActivationK, K3, K4 and K5 are overwritten in almost every block below. Each block
        ' parses the fields it needs into them afresh before using them.
        Dim _RAutoActivationK As Double
        Dim _RAutoActivationK3 As Double
        Dim _RAutoActivationK4 As Double
        Dim _RAutoActivationK5 As Double
        ' _RAutoActivationKX is the half-size row shift and _RAutoActivationKY the second
        ' reference level taken from Profil2.
        Dim _RAutoActivationKX As Double
        Dim _RAutoActivationKY As Double
        Dim _RAutoActivation2 As Double
        Dim _RAutoActivation4 As Double

        Dim _NumberDecimalSeparatork1 As String
        Dim _vStrk12 As String
        Dim _vStrk22 As String

        Dim _NumberDecimalSeparator4 As String
        Dim _vStr4 As String
        Dim _vStr5 As String
        Dim _Strk4 As String
        Dim _Strk5 As String

        Dim _NumberDecimalSeparator1 As String
        Dim _NumberDecimalSeparator2 As String
        Dim _vStrk5 As String
        ' k is the last entry index for the alternate end pieces, and y is the copy index used
        ' when filling oObj.
        Dim k As Integer
        Dim y As Integer

        ' _bmLFact scales the fixed row offsets of 42 and 7 drawing units used to place the
        ' dimension lines.
        Dim _bmLFact As Double

        ' The version is compared as a number. On the first branch the factor is the reciprocal of the
        ' annotation scale: CANNOSCALEVALUE 0.02 (1:50) gives 50. Otherwise DIMSCALE is used as it
        ' is. All X offsets below are multiplied by this factor so they follow the drawing scale.
        If Val(CStr(myDoc.GetVariable("ACADVER"))) > 17.0 Then
            _bmLFact = 1 / myDoc.GetVariable("CANNOSCALEVALUE")
        Else
            ' Up to 17.0, DIMSCALE is taken as it stands, so DIMSCALE 50 gives 50 and a 1:50
            ' drawing gets the same factor on either path.
            _bmLFact = 1 * myDoc.GetVariable("DIMSCALE")
        End If
        ' A one-slot array for now. It is sized again from DimGroupV before it is handed to
        ' AcGrpSection.
        ReDim oObj(0)

        ' pDRichtung is the first reference level, taken from Profil1. It stays 0 when Profil1's
        ' field 10 falls in neither band tested below.
        Dim pDRichtung As Double

        ' Only the first element of Pa4 and Pa5 is read. Profil1(7) is later compared as text
        ' against "1".
        TempPA12 = Pa4(0)
        TempPA5 = Pa5(0)
        TempHöhe = Profil1(7)

        _RAutoActivation2 = 0 : _RAutoActivation4 = 0

        If TempPA12 <> "" Then _RAutoActivation2 = Convert.ToDouble(TempPA12)
        If TempPA5 <> "" Then _RAutoActivation4 = Convert.ToDouble(TempPA5)

        ' Reset before the choice below. It is cleared again later when CentreAlign is False.
        _RAutoActivationKX = 0

        ' When CentreAlign is True, this picks how far the rows shift outward: half of Pa5(0) when
        ' Profil1(7) is "1", otherwise half of Pa4(0). For example, 0.6 gives 0.3. Empty Pa4/Pa5
        ' text leaves the shift at 0.
        If TempHöhe = "1" Then
            _RAutoActivationKX = _RAutoActivation4 / 2 ' Höhen-Alignement
        Else
            _RAutoActivationKX = _RAutoActivation2 / 2 'Breiten-Alignement
        End If

        ' And binds tighter than Or, so this is true for 320 to 360 or 0 to 40, within 40 either
        ' side of 0. Values from 40 to 140 or from 220 to 320 match neither this test nor the 140
        ' to 220 test below, and pDRichtung then stays 0.
        If Convert.ToDouble(Profil1(10)) >= 320 And Convert.ToDouble(Profil1(10)) <= 360 Or (Convert.ToDouble(Profil1(10)) >= 0 And Convert.ToDouble(Profil1(10)) <= 40) Then

            _NumberDecimalSeparator1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            _Strl1 = Profil1(14)
            _Strl1 = Replace(_Strl1, ".", _NumberDecimalSeparator1)
            _RAutoActivationK = Convert.ToDouble(_Strl1)
            _Strl2 = Profil1(2)
            _Strl2 = Replace(_Strl2, ".", _NumberDecimalSeparator1)
            _RAutoActivationK3 = Convert.ToDouble(_Strl2)

            ' Parsed values are rounded to four decimals, so 1.23456 becomes 1.2346. The same
            ' rounding is applied to parsed values and coordinates throughout.
            _RAutoActivationK = Math.Round(_RAutoActivationK, 4)
            _RAutoActivationK3 = Math.Round(_RAutoActivationK3, 4)
            ' Near 0 the reference is field 14 plus the thickness in field 2, e.g. 1.5 + 0.25 =
            ' 1.75. Near 180 (below) it is field 14 alone.
            pDRichtung = _RAutoActivationK + _RAutoActivationK3
        End If

        ' This is a separate If, not ElseIf. The two bands do not overlap, so at most one of them
        ' sets pDRichtung, and Profil1(10) is parsed again for each comparison.
        If Convert.ToDouble(Profil1(10)) >= 140 And Convert.ToDouble(Profil1(10)) <= 220 Then
            ' The '.' swap and the parse happen in one expression here. The result is field 14 as
            ' it stands, rounded.
            pDRichtung = Convert.ToDouble(Replace(Profil1(14), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            pDRichtung = Math.Round(pDRichtung, 4)
        End If

        ' Profil2 sets the second reference and bKastenhöhe, which picks how Pkt1 and P1 are
        ' built. If its field 10 lies in neither band, bKastenhöhe stays False and
        ' _RAutoActivationKY stays 0.
        If Convert.ToDouble(Profil2(10)) >= 320 And Convert.ToDouble(Profil2(10)) <= 360 Or (Convert.ToDouble(Profil2(10)) >= 0 And Convert.ToDouble(Profil2(10)) <= 40) Then

            ' The text is assigned straight to a Double, so VB's own string conversion applies
            ' here without the '.' swap. Near 0, the second reference is field 14 alone, with no
            ' thickness added.
            _RAutoActivationKY = Profil2(14)
            _RAutoActivationKY = Math.Round(_RAutoActivationKY, 4)
            bKastenhöhe = True
        End If

        If Convert.ToDouble(Profil2(10)) >= 140 And Convert.ToDouble(Profil2(10)) <= 220 Then

            ' In this band both field 14 and the thickness in field 2 are parsed with the '.' swap
            ' before they are combined.
            _NumberDecimalSeparator4 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            _vStr4 = Profil2(14)
            _vStr4 = Replace(_vStr4, ".", _NumberDecimalSeparator4)
            _RAutoActivationK = Convert.ToDouble(_vStr4)
            _vStr5 = Profil2(2)
            _vStr5 = Replace(_vStr5, ".", _NumberDecimalSeparator4)
            _RAutoActivationK3 = Convert.ToDouble(_vStr5)

            _RAutoActivationK = Math.Round(_RAutoActivationK, 4)
            _RAutoActivationK3 = Math.Round(_RAutoActivationK3, 4)
            ' Near 180 the thickness is subtracted instead, e.g. 4.0 - 0.25 = 3.75.
            _RAutoActivationKY = _RAutoActivationK - _RAutoActivationK3
            ' This band selects the other way of building Pkt1 and P1, where both thicknesses come
            ' off the Pkt1 end.
            bKastenhöhe = False
        End If

        ' This is the distance between the two references: 3.75 - 1.75 = 2.0. It moves Pkt1 away
        ' from the bData(14) level.
        pStreckenAbstand = _RAutoActivationKY - pDRichtung
        ' Rounded again because subtracting two rounded doubles can leave binary noise. For
        ' example, 0.3 - 0.1 gives 0.19999999999999998, which rounds to 0.2.
        pStreckenAbstand = Math.Round(pStreckenAbstand, 4)

        ' An empty parameter leaves i_aufmass at 0. Since 0 is in nummByWhich, an empty parameter
        ' picks the alternate layout.
        Maßeinheitenbezeichnung = m_str_Parameters(0, 8)
        ' Text that is not an integer makes Convert.ToInt32 throw, and nothing in this method
        ' catches it at this point.
        Dim i_aufmass As Integer = 0
        If Maßeinheitenbezeichnung <> "" Then
            i_aufmass = Convert.ToInt32(Maßeinheitenbezeichnung)
        End If

        ' A code in this list switches every later branch to the alternate layout. That layout
        ' builds the end points from half thicknesses around P1 and Pkt1, uses the ±40 neighbour
        ' test in the loop, and adds the end dimensions in the Try block.
        Dim nummByWhich As Integer() = New Integer() {0, 10, 11, 20, 21, 30, _
        32, 33, 41, 51, _
        80, 90, 91}

        ' Pkt1 and P1 are the two ends of the overall dimension, both at X = Px(0). Here Pkt1.Y =
        ' bData(14) - Profil1(2) - pStreckenAbstand and P1.Y = bData(14) + Profil2(2). For
        ' example, 10 - 0.25 - 2 = 7.75 and 10 + 0.3 = 10.3.
        If bKastenhöhe = True Then

            ' In this case Profil1's thickness and the reference distance are taken off Pkt1, and
            ' Profil2's thickness is added on P1.
            _Strk1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            _vStrk1 = bData(14)
            _vStrk1 = Replace(_vStrk1, ".", _Strk1)
            _RAutoActivationK = Convert.ToDouble(_vStrk1)

            _Strk2 = Profil1(2)
            _Strk2 = Replace(_Strk2, ".", _Strk1)
            _RAutoActivationK3 = Convert.ToDouble(_Strk2)

            _Strk5 = Profil2(2)
            _Strk5 = Replace(_Strk5, ".", _Strk1)
            _RAutoActivationK4 = Convert.ToDouble(_Strk5)

            _RAutoActivationK = Math.Round(_RAutoActivationK, 4)
            _RAutoActivationK3 = Math.Round(_RAutoActivationK3, 4)
            _RAutoActivationK4 = Math.Round(_RAutoActivationK4, 4)

            ' Only X comes from Px(0) and is rounded, so 100.00004 becomes 100.0. Y is built from
            ' the parsed levels, and Z is fixed at 0 for both ends.
            Pkt1(0) = Px(0)
            Pkt1(0) = Math.Round(Pkt1(0), 4)
            Pkt1(1) = _RAutoActivationK - _RAutoActivationK3 - pStreckenAbstand
            Pkt1(2) = 0

            P1(0) = Px(0)
            P1(0) = Math.Round(P1(0), 4)
            P1(1) = _RAutoActivationK + _RAutoActivationK4
            P1(2) = 0

        Else

            ' Both thicknesses come off the Pkt1 end and P1 stays at bData(14). For example, 10 -
            ' 2 - 0.25 - 0.3 = 7.45.
            _NumberDecimalSeparatork1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            ' Same parse of bData(14), Profil1(2) and Profil2(2) as in the branch above, with its
            ' own temporaries.
            _Strk12 = bData(14)
            _Strk12 = Replace(_Strk12, ".", _NumberDecimalSeparatork1)
            _RAutoActivationK = Convert.ToDouble(_Strk12)

            _Strk13 = Profil1(2)
            _Strk13 = Replace(_Strk13, ".", _NumberDecimalSeparatork1)
            _RAutoActivationK3 = Convert.ToDouble(_Strk13)

            _Strk14 = Profil2(2)
            _Strk14 = Replace(_Strk14, ".", _NumberDecimalSeparatork1)
            _RAutoActivationK4 = Convert.ToDouble(_Strk14)

            _RAutoActivationK = Math.Round(_RAutoActivationK, 4)
            _RAutoActivationK3 = Math.Round(_RAutoActivationK3, 4)
            _RAutoActivationK4 = Math.Round(_RAutoActivationK4, 4)

            Pkt1(0) = Px(0)
            Pkt1(0) = Math.Round(Pkt1(0), 4)
            Pkt1(1) = _RAutoActivationK - pStreckenAbstand - _RAutoActivationK3 - _RAutoActivationK4
            Pkt1(2) = 0

            P1(0) = Px(0)
            P1(0) = Math.Round(P1(0), 4)
            ' P1 keeps the base level exactly, for example 10.0, so the overall dimension here
            ' spans from bData(14) down to Pkt1.
            P1(1) = _RAutoActivationK
            P1(2) = 0

        End If

        ' With SLDirections the rows go to the left of Px(0), with X decreasing; otherwise they go
        ' to the right. Pkt2 always lies 7 times _bmLFact farther out than Pkt2a.
        If SLDirections = True Then

            ' Both sides put bData(14) into the Y of Pkt2 and Pkt2a. Their X alone sets how far
            ' from the axis each row of dimension lines lies.
            _NumberDecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            _vStr1 = bData(14)
            _vStr1 = Replace(_vStr1, ".", _NumberDecimalSeparator)
            _RAutoActivation = Convert.ToDouble(_vStr1)
            _RAutoActivation = Math.Round(_RAutoActivation, 4)

            ' Without centre alignment the half-size shift is dropped, so the rows are placed from
            ' Px(0) alone.
            If CentreAlign = False Then _RAutoActivationKX = 0

            ' For example, Px(0) 100, factor 1 and shift 0.3 give Pkt2.X = 100 - 42 - 0.3 = 57.7
            ' and Pkt2a.X = 57.7 + 7 = 64.7. The overall dimension therefore sits in the outer
            ' row.
            Pkt2(0) = Px(0) - (42 * _bmLFact) - _RAutoActivationKX
            Pkt2(0) = Math.Round(Pkt2(0), 4)
            Pkt2(1) = _RAutoActivation
            Pkt2(2) = 0

            Pkt2a(0) = Pkt2(0) + (7 * _bmLFact)
            Pkt2a(0) = Math.Round(Pkt2a(0), 4)
            ' Pkt2a copies Pkt2's Y and Z before either point is converted, so both start from the
            ' same UCS level.
            Pkt2a(1) = Pkt2(1)
            Pkt2a(2) = Pkt2(2)

            ' With bksw False the points are built in the UCS and converted to world coordinates
            ' before AddDimRotated uses them. Only X and Y are rounded after conversion; Z stays
            ' as returned.
            If bksw = False Then
                Pkt2a = myDoc.Utility.TranslateCoordinates(Pkt2a, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                Pkt2a(0) = Math.Round(Pkt2a(0), 4) : Pkt2a(1) = Math.Round(Pkt2a(1), 4)

            End If

        Else

            ' The mirrored right-hand case uses its own temporaries but the same parse of
            ' bData(14).
            _NumberDecimalSeparator2 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            _vStr2 = bData(14)
            _vStr2 = Replace(_vStr2, ".", _NumberDecimalSeparator2)
            _RAutoActivation3 = Convert.ToDouble(_vStr2)
            _RAutoActivation3 = Math.Round(_RAutoActivation3, 4)

            If CentreAlign = False Then _RAutoActivationKX = 0

            ' For example, Px(0) 100, factor 1 and shift 0.3 give Pkt2.X = 142.3 and Pkt2a.X =
            ' 135.3, the mirror of the left-hand case.
            Pkt2(0) = Px(0) + (42 * _bmLFact) + _RAutoActivationKX
            Pkt2(0) = Math.Round(Pkt2(0), 4)
            Pkt2(1) = _RAutoActivation3
            Pkt2(2) = 0

            Pkt2a(0) = Pkt2(0) - (7 * _bmLFact)
            Pkt2a(0) = Math.Round(Pkt2a(0), 4)
            Pkt2a(1) = Pkt2(1)
            Pkt2a(2) = Pkt2(2)

            ' Pkt2a is converted right away because no later point copies values from it.
            If bksw = False Then
                Pkt2a = myDoc.Utility.TranslateCoordinates(Pkt2a, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                Pkt2a(0) = Math.Round(Pkt2a(0), 4) : Pkt2a(1) = Math.Round(Pkt2a(1), 4)

            End If

        End If

        ' With at least two entries in ObjDimList, P2 comes from entry 1 and Pkt2c from entry
        ' Count - 2, each at its bL position shifted by half its thickness. A single entry draws
        ' no end dimension and takes the branch below, which reads entry 0 only.
        If Not nummByWhich.Contains(i_aufmass) And ObjDimList.Count >= 2 Then

            ' An entry whose field 10 is in 140 to 220 takes position minus half thickness; any
            ' other takes plus. For example, position 2.0 and thickness 0.3 give 1.85 or 2.15.
            If Convert.ToDouble(ObjDimList(1)(10)) >= 140 And Convert.ToDouble(ObjDimList(1)(10)) <= 220 Then

                P2(0) = P1(0)
                P2(1) = Convert.ToDouble(ObjDimList(1)(bL)) - Convert.ToDouble(ObjDimList(1)(2) / 2)
                P2(2) = P1(2)

            Else

                P2(0) = P1(0)
                P2(1) = Convert.ToDouble(ObjDimList(1)(bL)) + Convert.ToDouble(ObjDimList(1)(2) / 2)
                P2(2) = P1(2)

            End If

            ' Count - 2 is the second to last entry, so six entries give entry 4. In this layout
            ' entry 1 closes toward P1 and this entry closes toward Pkt1; entries 0 and Count - 1
            ' are not read.
            i = ObjDimList.Count - 2

            ' The same band test as for entry 1 decides whether half of this entry's thickness is
            ' subtracted or added.
            If Convert.ToDouble(ObjDimList(i)(10)) >= 140 And Convert.ToDouble(ObjDimList(i)(10)) <= 220 Then

                ' Pkt2c and P2 take X and Z from Pkt1 and P1 while those are still in the UCS.
                Pkt2c(0) = Pkt1(0)
                Pkt2c(1) = Convert.ToDouble(ObjDimList(i)(bL)) - Convert.ToDouble(ObjDimList(i)(2) / 2)
                Pkt2c(2) = Pkt1(2)

            Else

                Pkt2c(0) = Pkt1(0)
                Pkt2c(1) = Convert.ToDouble(ObjDimList(i)(bL)) + Convert.ToDouble(ObjDimList(i)(2) / 2)
                Pkt2c(2) = Pkt1(2)

            End If

        Else

            ' In the alternate layout the end points read no positions. P2 sits half the last
            ' entry's thickness below P1, and Pkt2c sits half the first entry's thickness above
            ' Pkt1. For example, P1.Y 10.3 and thickness 0.3 give P2.Y 10.15. ObjDimList must hold
            ' at least one entry here.
            i = ObjDimList.Count - 1

            _NumberDecimalSeparatork1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            _Strk4 = ObjDimList(i)(2)
            _Strk4 = Replace(_Strk4, ".", _NumberDecimalSeparatork1)
            ' _RAutoActivationK takes the last entry's thickness for P2, and K3 takes the first
            ' entry's thickness for Pkt2c.
            _RAutoActivationK = Convert.ToDouble(_Strk4)
            _Strk5 = ObjDimList(0)(2)
            _Strk5 = Replace(_Strk5, ".", _NumberDecimalSeparatork1)
            _RAutoActivationK3 = Convert.ToDouble(_Strk5)
            _RAutoActivationK = Math.Round(_RAutoActivationK, 4)
            _RAutoActivationK3 = Math.Round(_RAutoActivationK3, 4)

            P2(0) = P1(0)
            P2(1) = P1(1) - (_RAutoActivationK / 2)
            P2(2) = P1(2)

            Pkt2c(0) = Pkt1(0)
            Pkt2c(1) = Pkt1(1) + (_RAutoActivationK3 / 2)
            Pkt2c(2) = Pkt1(2)

        End If

        ' Neither loop changes ObjDimList, so auxZähler equals the Count the loops use.
        auxZähler = ObjDimList.Count

        If Not nummByWhich.Contains(i_aufmass) Then

            ' With no entries the For below would already run no pass. This test only decides
            ' whether the loop is entered.
            If auxZähler >= 1 Then

                ' Each pass dimensions entry i against entry i + 1. The range 1 to Count - 3
                ' leaves the outer gaps to the end dimensions. Count 6 gives i = 1 to 3, pairs
                ' (1,2), (2,3), (3,4); Count 3 or less runs no pass.
                For i = 1 To ObjDimList.Count - 3

                    ' These three values are parsed before the orientation tests so the mixed
                    ' cases can use them. The case where both entries lie in the 140 to 220 band
                    ' parses them again and gets the same result.
                    _Strk12 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    _RAutoActivationK = Math.Round(Convert.ToDouble(Replace(ObjDimList(i + 1)(14), ".", _Strk12)), 4)
                    _RAutoActivationK3 = Math.Round(Convert.ToDouble(Replace(ObjDimList(i + 1)(2), ".", _Strk12)), 4)
                    _RAutoActivationK4 = Math.Round(Convert.ToDouble(Replace(ObjDimList(i)(14), ".", _Strk12)), 4)

                    ' Four cases follow, chosen by whether entry i and entry i + 1 lie in the 140
                    ' to 220 band. Every case offsets both ends by half of entry i + 1's
                    ' thickness; only the signs differ.
                    If Convert.ToDouble(ObjDimList(i)(10)) >= 140 And Convert.ToDouble(ObjDimList(i)(10)) <= 220 Then

                        If Convert.ToDouble(ObjDimList(i + 1)(10)) >= 140 And Convert.ToDouble(ObjDimList(i + 1)(10)) <= 220 Then

                            _Strk12 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            _vStrk12 = ObjDimList(i + 1)(14)
                            _vStrk12 = Replace(_vStrk12, ".", _Strk12)
                            _RAutoActivationK = Convert.ToDouble(_vStrk12)

                            _Strk13 = ObjDimList(i + 1)(2)
                            _Strk13 = Replace(_Strk13, ".", _Strk12)
                            _RAutoActivationK3 = Convert.ToDouble(_Strk13)

                            _Strk14 = ObjDimList(i)(14)
                            _Strk14 = Replace(_Strk14, ".", _Strk12)
                            _RAutoActivationK4 = Convert.ToDouble(_Strk14)

                            _vStrk2 = ObjDimList(i)(2)
                            _vStrk2 = Replace(_vStrk2, ".", _Strk12)
                            _RAutoActivationK5 = Convert.ToDouble(_vStrk2)

                            _RAutoActivationK = Math.Round(_RAutoActivationK, 4)
                            _RAutoActivationK3 = Math.Round(_RAutoActivationK3, 4)
                            _RAutoActivationK4 = Math.Round(_RAutoActivationK4, 4)
                            _RAutoActivationK5 = Math.Round(_RAutoActivationK5, 4)

                            ' With both entries in the band, each end sits half a thickness below
                            ' its position. Positions 3.0 and 2.0 with thickness 0.2 give 2.9 and
                            ' 1.9, a step of 1.0.
                            Pkt1a(0) = Pkt1(0)
                            Pkt1a(1) = _RAutoActivationK - (_RAutoActivationK3 / 2)
                            Pkt1a(2) = Pkt1(2)

                            Pkt2b(0) = Pkt1(0)
                            Pkt2b(1) = _RAutoActivationK4 - (_RAutoActivationK3 / 2)
                            Pkt2b(2) = Pkt1(2)

                            ' Only this step's own end points are converted here, because Pkt2a
                            ' was converted when it was built.
                            If bksw = False Then
                                Pkt1a = myDoc.Utility.TranslateCoordinates(Pkt1a, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                                Pkt2b = myDoc.Utility.TranslateCoordinates(Pkt2b, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)

                                Pkt1a(0) = Math.Round(Pkt1a(0), 4) : Pkt1a(1) = Math.Round(Pkt1a(1), 4)
                                Pkt2b(0) = Math.Round(Pkt2b(0), 4) : Pkt2b(1) = Math.Round(Pkt2b(1), 4)

                            End If

                            ' The rotation is 90 plus BKSWinkel, converted as one sum by
                            ' Trigo.DegToRad, so BKSWinkel must hold degrees at this point. The
                            ' dimension then measures along the rotated Y axis.
                            objDim2 = myDoc.ModelSpace.AddDimRotated(Pkt1a, Pkt2b, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))
                            objDim2.Layer = BemLayer
                            DimGroupV.Add(objDim2)

                        Else

                            ' With entry i in the band and entry i + 1 outside it, the upper end
                            ' goes up and the lower end goes down, giving 3.1 and 1.9 for the same
                            ' numbers.
                            Pkt1a(0) = Pkt1(0)
                            Pkt1a(1) = _RAutoActivationK + (_RAutoActivationK3 / 2)
                            Pkt1a(2) = Pkt1(2)

                            Pkt2b(0) = Pkt1(0)
                            Pkt2b(1) = _RAutoActivationK4 - (_RAutoActivationK3 / 2)
                            Pkt2b(2) = Pkt1(2)

                            If bksw = False Then
                                Pkt1a = myDoc.Utility.TranslateCoordinates(Pkt1a, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                                Pkt2b = myDoc.Utility.TranslateCoordinates(Pkt2b, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)

                                Pkt1a(0) = Math.Round(Pkt1a(0), 4) : Pkt1a(1) = Math.Round(Pkt1a(1), 4)
                                Pkt2b(0) = Math.Round(Pkt2b(0), 4) : Pkt2b(1) = Math.Round(Pkt2b(1), 4)

                            End If

                            objDim2 = myDoc.ModelSpace.AddDimRotated(Pkt1a, Pkt2b, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))
                            objDim2.Layer = BemLayer
                            DimGroupV.Add(objDim2)

                        End If

                    Else

                        If ObjDimList(i + 1)(10) = ObjDimList(i)(10) Then

                            ' With the same orientation outside the band, both ends go up by half
                            ' a thickness, giving 3.1 and 2.1.
                            Pkt1a(0) = Pkt1(0)
                            Pkt1a(1) = _RAutoActivationK + (_RAutoActivationK3 / 2)
                            Pkt1a(2) = Pkt1(2)

                            Pkt2b(0) = Pkt1(0)
                            Pkt2b(1) = _RAutoActivationK4 + (_RAutoActivationK3 / 2)
                            Pkt2b(2) = Pkt1(2)

                            If bksw = False Then
                                Pkt1a = myDoc.Utility.TranslateCoordinates(Pkt1a, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                                Pkt2b = myDoc.Utility.TranslateCoordinates(Pkt2b, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)

                                Pkt1a(0) = Math.Round(Pkt1a(0), 4) : Pkt1a(1) = Math.Round(Pkt1a(1), 4)
                                Pkt2b(0) = Math.Round(Pkt2b(0), 4) : Pkt2b(1) = Math.Round(Pkt2b(1), 4)

                            End If

                            objDim2 = myDoc.ModelSpace.AddDimRotated(Pkt1a, Pkt2b, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))
                            objDim2.Layer = BemLayer
                            DimGroupV.Add(objDim2)

                        Else

                            ' With different orientations and entry i outside the band, the upper
                            ' end goes down and the lower end goes up, giving 2.9 and 2.1.
                            Pkt1a(0) = Pkt1(0)
                            Pkt1a(1) = _RAutoActivationK - (_RAutoActivationK3 / 2)
                            Pkt1a(2) = Pkt1(2)

                            Pkt2b(0) = Pkt1(0)
                            Pkt2b(1) = _RAutoActivationK4 + (_RAutoActivationK3 / 2)
                            Pkt2b(2) = Pkt1(2)

                            If bksw = False Then
                                Pkt1a = myDoc.Utility.TranslateCoordinates(Pkt1a, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                                Pkt2b = myDoc.Utility.TranslateCoordinates(Pkt2b, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)

                                Pkt1a(0) = Math.Round(Pkt1a(0), 4) : Pkt1a(1) = Math.Round(Pkt1a(1), 4)
                                Pkt2b(0) = Math.Round(Pkt2b(0), 4) : Pkt2b(1) = Math.Round(Pkt2b(1), 4)

                            End If

                            objDim2 = myDoc.ModelSpace.AddDimRotated(Pkt1a, Pkt2b, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))
                            objDim2.Layer = BemLayer
                            DimGroupV.Add(objDim2)

                        End If

                    End If

                Next i

            End If
        Else
            If auxZähler >= 1 Then

                ' The same pairing as above. Positions come from field 14 for entry i + 1, and
                ' outside the 140 to 220 band from column bL for entry i.
                For i = 1 To ObjDimList.Count - 3

                    ' In this loop each end may take its own entry's thickness. Pkt1a uses half of
                    ' entry i + 1's thickness, and Pkt2b uses half of entry i's unless the two
                    ' thickness texts match.
                    If Convert.ToDouble(ObjDimList(i)(10)) >= 140 And Convert.ToDouble(ObjDimList(i)(10)) <= 220 Then

                        If Convert.ToDouble(ObjDimList(i + 1)(10)) >= 140 And Convert.ToDouble(ObjDimList(i + 1)(10)) <= 220 Then

                            ' Here the fields are parsed inside each case; unlike the standard
                            ' loop, nothing is parsed before the tests.
                            _Strk22 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            _vStrk22 = ObjDimList(i + 1)(14)
                            _vStrk22 = Replace(_vStrk22, ".", _Strk22)
                            _RAutoActivationK = Convert.ToDouble(_vStrk22)

                            _Strk23 = ObjDimList(i + 1)(2)
                            _Strk23 = Replace(_Strk23, ".", _Strk22)
                            _RAutoActivationK3 = Convert.ToDouble(_Strk23)

                            _Strk24 = ObjDimList(i)(14)
                            _Strk24 = Replace(_Strk24, ".", _Strk22)
                            _RAutoActivationK4 = Convert.ToDouble(_Strk24)

                            _vStrk7 = ObjDimList(i)(2)
                            _vStrk7 = Replace(_vStrk7, ".", _Strk22)
                            _RAutoActivationK5 = Convert.ToDouble(_vStrk7)
                            _RAutoActivationK = Math.Round(_RAutoActivationK, 4)
                            _RAutoActivationK3 = Math.Round(_RAutoActivationK3, 4)
                            _RAutoActivationK4 = Math.Round(_RAutoActivationK4, 4)
                            _RAutoActivationK5 = Math.Round(_RAutoActivationK5, 4)

                            Pkt1a(0) = Pkt1(0)
                            ' Pkt1a does not depend on the thickness test, so it is set first:
                            ' entry i + 1's position minus its half thickness, for example 3.0 -
                            ' 0.1 = 2.9.
                            Pkt1a(1) = _RAutoActivationK - (_RAutoActivationK3 / 2)
                            Pkt1a(2) = Pkt1(2)

                            ' Matching thickness text means K3 and K5 hold the same number, for
                            ' example 0.2 each. Pkt2b.Y is then entry i's position minus 0.1 on
                            ' either path.
                            If ObjDimList(i + 1)(2) = ObjDimList(i)(2) Then

                                Pkt2b(0) = Pkt1(0)
                                Pkt2b(1) = _RAutoActivationK4 - (_RAutoActivationK3 / 2)
                                Pkt2b(2) = Pkt1(2)
                                If bksw = False Then
                                    Pkt1a = myDoc.Utility.TranslateCoordinates(Pkt1a, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                                    Pkt2b = myDoc.Utility.TranslateCoordinates(Pkt2b, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                                    Pkt1a(0) = Math.Round(Pkt1a(0), 4) : Pkt1a(1) = Math.Round(Pkt1a(1), 4)
                                    Pkt2b(0) = Math.Round(Pkt2b(0), 4) : Pkt2b(1) = Math.Round(Pkt2b(1), 4)
                                End If
                                objDim2 = myDoc.ModelSpace.AddDimRotated(Pkt1a, Pkt2b, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))
                                objDim2.Layer = BemLayer
                                DimGroupV.Add(objDim2)

                            Else
                                ' With different thicknesses, entry i keeps its own, so position
                                ' 2.0 with thickness 0.4 gives 1.8.
                                Pkt2b(0) = Pkt1(0)
                                Pkt2b(1) = _RAutoActivationK4 - (_RAutoActivationK5 / 2)
                                Pkt2b(2) = Pkt1(2)

                                If bksw = False Then
                                    Pkt1a = myDoc.Utility.TranslateCoordinates(Pkt1a, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                                    Pkt2b = myDoc.Utility.TranslateCoordinates(Pkt2b, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)

                                    Pkt1a(0) = Math.Round(Pkt1a(0), 4) : Pkt1a(1) = Math.Round(Pkt1a(1), 4)
                                    Pkt2b(0) = Math.Round(Pkt2b(0), 4) : Pkt2b(1) = Math.Round(Pkt2b(1), 4)

                                End If

                                objDim2 = myDoc.ModelSpace.AddDimRotated(Pkt1a, Pkt2b, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))
                                objDim2.Layer = BemLayer
                                DimGroupV.Add(objDim2)

                            End If

                        Else

                            ' With entry i in the band and entry i + 1 outside it, Pkt1a goes up
                            ' by half of entry i + 1's thickness and Pkt2b goes down by half of
                            ' entry i's. For example, 3.0 + 0.1 = 3.1 and 2.0 - 0.2 = 1.8.
                            _Strk12 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            _vStrk22 = ObjDimList(i + 1)(14)
                            _vStrk22 = Replace(_vStrk22, ".", _Strk12)
                            _RAutoActivationK = Convert.ToDouble(_vStrk22)

                            _Strk23 = ObjDimList(i + 1)(2)
                            _Strk23 = Replace(_Strk23, ".", _Strk12)
                            _RAutoActivationK3 = Convert.ToDouble(_Strk23)

                            _Strk24 = ObjDimList(i)(14)
                            _Strk24 = Replace(_Strk24, ".", _Strk12)
                            _RAutoActivationK4 = Convert.ToDouble(_Strk24)

                            _vStrk7 = ObjDimList(i)(2)
                            _vStrk7 = Replace(_vStrk7, ".", _Strk12)
                            _RAutoActivationK5 = Convert.ToDouble(_vStrk7)
                            _RAutoActivationK = Math.Round(_RAutoActivationK, 4)
                            _RAutoActivationK3 = Math.Round(_RAutoActivationK3, 4)
                            _RAutoActivationK4 = Math.Round(_RAutoActivationK4, 4)
                            _RAutoActivationK5 = Math.Round(_RAutoActivationK5, 4)

                            Pkt1a(0) = Pkt1(0)
                            Pkt1a(1) = _RAutoActivationK + (_RAutoActivationK3 / 2)
                            Pkt1a(2) = Pkt1(2)

                            Pkt2b(0) = Pkt1(0)
                            Pkt2b(1) = _RAutoActivationK4 - (_RAutoActivationK5 / 2)
                            Pkt2b(2) = Pkt1(2)

                            If bksw = False Then
                                Pkt1a = myDoc.Utility.TranslateCoordinates(Pkt1a, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                                Pkt2b = myDoc.Utility.TranslateCoordinates(Pkt2b, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)

                                Pkt1a(0) = Math.Round(Pkt1a(0), 4) : Pkt1a(1) = Math.Round(Pkt1a(1), 4)
                                Pkt2b(0) = Math.Round(Pkt2b(0), 4) : Pkt2b(1) = Math.Round(Pkt2b(1), 4)

                            End If

                            objDim2 = myDoc.ModelSpace.AddDimRotated(Pkt1a, Pkt2b, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))
                            objDim2.Layer = BemLayer
                            DimGroupV.Add(objDim2)

                        End If
                    Else

                        ' Entry i + 1 counts as facing the same way when its field 10 lies within
                        ' 40 of entry i's. The window does not wrap at 360, so 10 and 35 match
                        ' while 10 and 355 do not.
                        If Convert.ToDouble(ObjDimList(i + 1)(10)) >= Convert.ToDouble(ObjDimList(i)(10) - 40) And Convert.ToDouble(ObjDimList(i + 1)(10)) <= Convert.ToDouble(ObjDimList(i)(10) + 40) Then

                            _Strk22 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            _vStrk22 = ObjDimList(i + 1)(14)
                            _vStrk22 = Replace(_vStrk22, ".", _Strk22)
                            _RAutoActivationK = Convert.ToDouble(_vStrk22)

                            _Strk23 = ObjDimList(i + 1)(2)
                            _Strk23 = Replace(_Strk23, ".", _Strk22)
                            _RAutoActivationK3 = Convert.ToDouble(_Strk23)

                            _Strk24 = ObjDimList(i)(bL)
                            _Strk24 = Replace(_Strk24, ".", _Strk22)
                            _RAutoActivationK4 = Convert.ToDouble(_Strk24)

                            _vStrk7 = ObjDimList(i)(2)
                            _vStrk7 = Replace(_vStrk7, ".", _Strk22)
                            _RAutoActivationK5 = Convert.ToDouble(_vStrk7)
                            _RAutoActivationK = Math.Round(_RAutoActivationK, 4)
                            _RAutoActivationK3 = Math.Round(_RAutoActivationK3, 4)
                            _RAutoActivationK4 = Math.Round(_RAutoActivationK4, 4)
                            _RAutoActivationK5 = Math.Round(_RAutoActivationK5, 4)


                            ' Within 40, both ends go up by half a thickness. When the thicknesses
                            ' match this gives 3.0 + 0.1 = 3.1 and 2.0 + 0.1 = 2.1.
                            Pkt1a(0) = Pkt1(0)
                            Pkt1a(1) = _RAutoActivationK + (_RAutoActivationK3 / 2)
                            Pkt1a(2) = Pkt1(2)

                            If ObjDimList(i + 1)(2) = ObjDimList(i)(2) Then

                                Pkt2b(0) = Pkt1(0)
                                Pkt2b(1) = _RAutoActivationK4 + (_RAutoActivationK3 / 2)
                                Pkt2b(2) = Pkt1(2)
                                If bksw = False Then
                                    Pkt1a = myDoc.Utility.TranslateCoordinates(Pkt1a, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                                    Pkt2b = myDoc.Utility.TranslateCoordinates(Pkt2b, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                                    Pkt1a(0) = Math.Round(Pkt1a(0), 4) : Pkt1a(1) = Math.Round(Pkt1a(1), 4)
                                    Pkt2b(0) = Math.Round(Pkt2b(0), 4) : Pkt2b(1) = Math.Round(Pkt2b(1), 4)
                                End If
                                objDim2 = myDoc.ModelSpace.AddDimRotated(Pkt1a, Pkt2b, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))
                                objDim2.Layer = BemLayer
                                DimGroupV.Add(objDim2)

                            Else
                                Pkt2b(0) = Pkt1(0)
                                ' With different thicknesses, entry i adds half of its own
                                ' thickness instead, for example 2.0 + 0.2 = 2.2.
                                Pkt2b(1) = _RAutoActivationK4 + (_RAutoActivationK5 / 2)
                                Pkt2b(2) = Pkt1(2)

                                If bksw = False Then
                                    Pkt1a = myDoc.Utility.TranslateCoordinates(Pkt1a, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                                    Pkt2b = myDoc.Utility.TranslateCoordinates(Pkt2b, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)

                                    Pkt1a(0) = Math.Round(Pkt1a(0), 4) : Pkt1a(1) = Math.Round(Pkt1a(1), 4)
                                    Pkt2b(0) = Math.Round(Pkt2b(0), 4) : Pkt2b(1) = Math.Round(Pkt2b(1), 4)

                                End If

                                objDim2 = myDoc.ModelSpace.AddDimRotated(Pkt1a, Pkt2b, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))
                                objDim2.Layer = BemLayer
                                DimGroupV.Add(objDim2)

                            End If

                        Else
                            ' Farther apart than 40, Pkt1a goes down by half of entry i + 1's
                            ' thickness and Pkt2b goes up by half of entry i's, for example 2.9
                            ' and 2.2.
                            _Strk32 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            _vStrk12 = ObjDimList(i + 1)(14)
                            _vStrk12 = Replace(_vStrk12, ".", _Strk32)
                            _RAutoActivationK = Convert.ToDouble(_vStrk12)

                            _Strk13 = ObjDimList(i + 1)(2)
                            _Strk13 = Replace(_Strk13, ".", _Strk32)
                            _RAutoActivationK3 = Convert.ToDouble(_Strk13)

                            _Strk14 = ObjDimList(i)(bL)
                            _Strk14 = Replace(_Strk14, ".", _Strk32)
                            _RAutoActivationK4 = Convert.ToDouble(_Strk14)

                            _vStrk2 = ObjDimList(i)(2)
                            _vStrk2 = Replace(_vStrk2, ".", _Strk32)
                            _RAutoActivationK5 = Convert.ToDouble(_vStrk2)
                            _RAutoActivationK = Math.Round(_RAutoActivationK, 4)
                            _RAutoActivationK3 = Math.Round(_RAutoActivationK3, 4)
                            _RAutoActivationK4 = Math.Round(_RAutoActivationK4, 4)
                            _RAutoActivationK5 = Math.Round(_RAutoActivationK5, 4)


                            Pkt1a(0) = Pkt1(0)
                            Pkt1a(1) = _RAutoActivationK - (_RAutoActivationK3 / 2)
                            Pkt1a(2) = Pkt1(2)

                            Pkt2b(0) = Pkt1(0)
                            Pkt2b(1) = _RAutoActivationK4 + (_RAutoActivationK5 / 2)
                            Pkt2b(2) = Pkt1(2)

                            If bksw = False Then
                                Pkt1a = myDoc.Utility.TranslateCoordinates(Pkt1a, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                                Pkt2b = myDoc.Utility.TranslateCoordinates(Pkt2b, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)

                                Pkt1a(0) = Math.Round(Pkt1a(0), 4) : Pkt1a(1) = Math.Round(Pkt1a(1), 4)
                                Pkt2b(0) = Math.Round(Pkt2b(0), 4) : Pkt2b(1) = Math.Round(Pkt2b(1), 4)
                            End If

                            objDim2 = myDoc.ModelSpace.AddDimRotated(Pkt1a, Pkt2b, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))
                            objDim2.Layer = BemLayer
                            DimGroupV.Add(objDim2)

                        End If

                    End If

                Next i

            End If
        End If

        ' Alternate layout end pieces: Pkt1b to Pkt2c from entry 1, and P2 to Pkt1c from entry k -
        ' 1. Both need k of at least 1, meaning two entries. Any exception inside is discarded, so
        ' the overall dimension below is still drawn.
        If nummByWhich.Contains(i_aufmass) Then
            ' k is the last index. In this layout the chain runs from Pkt1 to Pkt2c (entry 0),
            ' Pkt1b (entry 1), the loop steps up to entry k - 1, Pkt1c (entry k - 1), P2 (entry k)
            ' and finally P1. The two dimensions built here fill the gaps at entry 1 and at entry
            ' k - 1.
            k = ObjDimList.Count - 1

            If k >= 1 Then
                Try

                    ' Field 10 is compared as stored. A value that cannot be compared as a number
                    ' throws into the empty Catch, and the rest of this block is then skipped.
                    If ObjDimList(1)(10) >= 320 And ObjDimList(1)(10) <= 360 Or (ObjDimList(1)(10) >= 0 And ObjDimList(1)(10) <= 40) Then

                        _Strk3 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        _vStrk3 = ObjDimList(1)(14)
                        _vStrk3 = Replace(_vStrk3, ".", _Strk3)
                        _RAutoActivationK = Convert.ToDouble(_vStrk3)
                        _vStrk5 = ObjDimList(1)(2)
                        _vStrk5 = Replace(_vStrk5, ".", _Strk3)
                        _RAutoActivationK3 = Convert.ToDouble(_vStrk5)
                        _RAutoActivationK = Math.Round(_RAutoActivationK, 4)
                        _RAutoActivationK3 = Math.Round(_RAutoActivationK3, 4)

                        ' Near 0 the half thickness is added, so position 9.0 and thickness 0.3
                        ' give 9.15. In any other orientation it is subtracted, giving 8.85.
                        Pkt1b(0) = Pkt1(0)
                        Pkt1b(1) = _RAutoActivationK + (_RAutoActivationK3 / 2)
                        Pkt1b(2) = Pkt1(2)

                        If bksw = False Then
                            ' In this layout Pkt2c is converted only in this Try, and the end dimension from
                            ' Pkt1 below reuses it as converted.
                            Pkt2c = myDoc.Utility.TranslateCoordinates(Pkt2c, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                            Pkt1b = myDoc.Utility.TranslateCoordinates(Pkt1b, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)

                            Pkt2c(0) = Math.Round(Pkt2c(0), 4) : Pkt2c(1) = Math.Round(Pkt2c(1), 4)
                            Pkt1b(0) = Math.Round(Pkt1b(0), 4) : Pkt1b(1) = Math.Round(Pkt1b(1), 4)
                        End If

                        ' objDim5 spans Pkt1b and Pkt2c, the point half of entry 0's thickness
                        ' above Pkt1.
                        objDim5 = myDoc.ModelSpace.AddDimRotated(Pkt1b, Pkt2c, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))

                        objDim5.Layer = BemLayer
                        DimGroupV.Add(objDim5)

                    Else

                        ' Every other orientation, the 140 to 220 band included, subtracts the
                        ' half thickness.
                        _Strk4 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        _vStrk3 = ObjDimList(1)(14)
                        _vStrk3 = Replace(_vStrk3, ".", _Strk4)
                        _RAutoActivationK = Convert.ToDouble(_vStrk3)
                        _Strk5 = ObjDimList(1)(2)
                        _Strk5 = Replace(_Strk5, ".", _Strk4)
                        _RAutoActivationK3 = Convert.ToDouble(_Strk5)
                        _RAutoActivationK = Math.Round(_RAutoActivationK, 4)
                        _RAutoActivationK3 = Math.Round(_RAutoActivationK3, 4)

                        Pkt1b(0) = Pkt1(0)
                        Pkt1b(1) = _RAutoActivationK - (_RAutoActivationK3 / 2)
                        Pkt1b(2) = Pkt1(2)

                        If bksw = False Then
                            ' Both points are converted in either branch, so Pkt2c is in world
                            ' coordinates before objDim5 and the later objDim1 use it.
                            Pkt2c = myDoc.Utility.TranslateCoordinates(Pkt2c, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                            Pkt1b = myDoc.Utility.TranslateCoordinates(Pkt1b, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)

                            Pkt2c(0) = Math.Round(Pkt2c(0), 4) : Pkt2c(1) = Math.Round(Pkt2c(1), 4)
                            Pkt1b(0) = Math.Round(Pkt1b(0), 4) : Pkt1b(1) = Math.Round(Pkt1b(1), 4)

                        End If

                        objDim5 = myDoc.ModelSpace.AddDimRotated(Pkt1b, Pkt2c, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))

                        objDim5.Layer = BemLayer
                        DimGroupV.Add(objDim5)
                    End If

                    ' The same orientation test, now on entry k - 1, which closes the gap to P2.
                    If ObjDimList(k - 1)(10) >= 320 And ObjDimList(k - 1)(10) <= 360 Or (ObjDimList(k - 1)(10) >= 0 And ObjDimList(k - 1)(10) <= 40) Then

                        _Strk22 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        _vStrk22 = ObjDimList(k - 1)(14)
                        _vStrk22 = Replace(_vStrk22, ".", _Strk22)
                        _RAutoActivationK = Convert.ToDouble(_vStrk22)
                        _vStrk7 = ObjDimList(k - 1)(2)
                        _vStrk7 = Replace(_vStrk7, ".", _Strk22)
                        _RAutoActivationK3 = Convert.ToDouble(_vStrk7)

                        _RAutoActivationK = Math.Round(_RAutoActivationK, 4)
                        _RAutoActivationK3 = Math.Round(_RAutoActivationK3, 4)
                        Pkt1c(0) = Pkt1(0)
                        ' For example, position 9.5 with thickness 0.2 gives 9.6 here, or 9.4 in
                        ' the other orientation below.
                        Pkt1c(1) = _RAutoActivationK + (_RAutoActivationK3 / 2)
                        Pkt1c(2) = Pkt1(2)
                        If bksw = False Then

                            ' P2 is converted in both branches here, so the final Try leaves its
                            ' conversion out in this layout.
                            P2 = myDoc.Utility.TranslateCoordinates(P2, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                            Pkt1c = myDoc.Utility.TranslateCoordinates(Pkt1c, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)

                            P2(0) = Math.Round(P2(0), 4) : P2(1) = Math.Round(P2(1), 4)
                            Pkt1c(0) = Math.Round(Pkt1c(0), 4) : Pkt1c(1) = Math.Round(Pkt1c(1), 4)

                        End If

                        ' objDim6 spans entry k - 1 and P2, the point half of the last entry's
                        ' thickness below P1.
                        objDim6 = myDoc.ModelSpace.AddDimRotated(P2, Pkt1c, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))

                        objDim6.Layer = BemLayer
                        DimGroupV.Add(objDim6)

                    Else

                        _Strk32 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        _vStrk12 = ObjDimList(k - 1)(14)
                        _vStrk12 = Replace(_vStrk12, ".", _Strk32)
                        _RAutoActivationK = Convert.ToDouble(_vStrk12)
                        _vStrk7 = ObjDimList(k - 1)(2)
                        _vStrk7 = Replace(_vStrk7, ".", _Strk32)
                        _RAutoActivationK3 = Convert.ToDouble(_vStrk7)

                        _RAutoActivationK = Math.Round(_RAutoActivationK, 4)
                        _RAutoActivationK3 = Math.Round(_RAutoActivationK3, 4)
                        Pkt1c(0) = Pkt1(0)
                        Pkt1c(1) = _RAutoActivationK - (_RAutoActivationK3 / 2)
                        Pkt1c(2) = Pkt1(2)
                        If bksw = False Then
                            P2 = myDoc.Utility.TranslateCoordinates(P2, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                            Pkt1c = myDoc.Utility.TranslateCoordinates(Pkt1c, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)

                            P2(0) = Math.Round(P2(0), 4) : P2(1) = Math.Round(P2(1), 4)
                            Pkt1c(0) = Math.Round(Pkt1c(0), 4) : Pkt1c(1) = Math.Round(Pkt1c(1), 4)
                        End If

                        ' With exactly two entries, k - 1 is 0 and this dimension is left out, but
                        ' only in this orientation.
                        If ObjDimList.Count > 2 Then
                            objDim6 = myDoc.ModelSpace.AddDimRotated(P2, Pkt1c, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))
                            objDim6.Layer = BemLayer
                            DimGroupV.Add(objDim6)
                        End If

                    End If

                Catch ex As Exception

                End Try

            End If

        End If

        ' Pkt1, P1 and Pkt2 are converted only here, after every other point has copied values
        ' from them. Pkt1a, Pkt1b, Pkt1c and Pkt2c take Pkt1(0), and P2 takes P1(0) and P1(1),
        ' while these are still in the UCS. Converting them earlier would send those copied values
        ' through TranslateCoordinates a second time when bksw is False.
        Try

            If bksw = False Then
                Pkt1 = myDoc.Utility.TranslateCoordinates(Pkt1, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                P1 = myDoc.Utility.TranslateCoordinates(P1, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                Pkt2 = myDoc.Utility.TranslateCoordinates(Pkt2, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)

                Pkt1(0) = Math.Round(Pkt1(0), 4) : Pkt1(1) = Math.Round(Pkt1(1), 4)
                P1(0) = Math.Round(P1(0), 4) : P1(1) = Math.Round(P1(1), 4)
                Pkt2(0) = Math.Round(Pkt2(0), 4) : Pkt2(1) = Math.Round(Pkt2(1), 4)

            End If

            ' The overall dimension uses Pkt2, which lies 7 times _bmLFact beyond Pkt2a. It is
            ' therefore drawn one row outside the step dimensions.
            objDim3 = myDoc.ModelSpace.AddDimRotated(Pkt1, P1, Pkt2, Trigo.DegToRad(90 + BKSWinkel))

            objDim3.Layer = BemLayer
            DimGroupV.Add(objDim3)

            ' These two dimensions close the chain between Pkt1 and Pkt2c and between P2 and P1.
            ' With fewer than two entries only the overall dimension is drawn.
            If ObjDimList.Count >= 2 Then

                ' In the alternate layout P2 and Pkt2c are left to that layout's own Try, so they
                ' are converted here only for the standard layout.
                If bksw = False AndAlso Not nummByWhich.Contains(i_aufmass) Then
                    Pkt2c = myDoc.Utility.TranslateCoordinates(Pkt2c, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                    P2 = myDoc.Utility.TranslateCoordinates(P2, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
                    Pkt2c(0) = Math.Round(Pkt2c(0), 4) : Pkt2c(1) = Math.Round(Pkt2c(1), 4)
                    P2(0) = Math.Round(P2(0), 4) : P2(1) = Math.Round(P2(1), 4)
                End If

                ' objDim1 spans Pkt1 and Pkt2c, and objDim7 spans P2 and P1. Both use the Pkt2a
                ' row.
                objDim1 = myDoc.ModelSpace.AddDimRotated(Pkt1, Pkt2c, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))
                objDim1.Layer = BemLayer
                DimGroupV.Add(objDim1)
                objDim7 = myDoc.ModelSpace.AddDimRotated(P2, P1, Pkt2a, Trigo.DegToRad(90 + BKSWinkel))
                objDim7.Layer = BemLayer
                DimGroupV.Add(objDim7)
            End If

        Catch ex As Exception

            ' Err is filled from the caught exception, so this shows its message. Dimensions
            ' already created are still added to the group below.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)

        End Try

        ' AppendItems takes an entity array, so the ArrayList is copied into one. With no
        ' dimensions, ReDim to -1 gives an empty array.
        ReDim oObj(DimGroupV.Count - 1)
        ' Each item comes from the ArrayList as Object and is stored as a GcadEntity, in creation
        ' order.
        For y = 0 To DimGroupV.Count - 1
            oObj(y) = DimGroupV(y)

        Next

        ' The whole set is appended in one call, and the group is then updated once.
        AcGrpSection.AppendItems(oObj)
        AcGrpSection.Update()

        ' After this point BKSWinkel holds radians, so 30 becomes about 0.5236. Every
        ' AddDimRotated call above has already used it as degrees.
        BKSWinkel = Trigo.DegToRad(BKSWinkel)

    End Sub

End Class
