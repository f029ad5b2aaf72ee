' Adds a chain of rotated vertical dimensions to the model space for a stacked profile section and
' puts them into the section group in one batch. The entry method first reads the two profile
' records Profil1 and Profil2 and the top level in bData to find the two ends of the overall
' height. It then places the dimension lines to one side of the X value in Px, at offsets scaled
' by the drawing's annotation scale. A loop over adjacent entries of the shared list adds one
' dimension per inner gap, with point rules chosen by whether the parameter code is in a fixed set
' and by each entry's angle field. Points are moved from user to world coordinates unless bksw is
' set, each created dimension gets the given layer, and all of them are appended to AcGrpSection
' at the end.
Imports BricscadApp
Imports BricscadDb
Imports System.Runtime.InteropServices

Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The parameters are read as follows: bData field 14 is the top level of the section, and
    ''' Px(0) is the X shared by every measured point. bL is the index of the field read as an
    ''' entry's Y level in several cases, and BemLayer is the layer for each created dimension. The
    ''' method also reads the class fields Profil1, Profil2, ObjDimList, Pa4, Pa5, m_str_Parameters,
    ''' SLDirections, CentreAlign and bksw. It uses BKSWinkel in degrees for every dimension and
    ''' converts that field to radians as its last step.
    ''' </summary>
    Private Sub DimensionVertikal_Achse(ByVal bData() As String, ByVal Px() As Double, ByVal bL As Integer, ByVal BemLayer As String)

        ' ****************************************************
        ' Textstrings auf Winkel oder andere Zahlenwert prüfen
        ' und die Strings ins Format der Ländereinstellungen
        ' bringen.
        ' Zurückgegebener Wert soll vom Typ double sein.
        ' ****************************************************
        Dim DimScale As Double
        ' ACADVER is read as a number. Above 17.0 the scale is the reciprocal of CANNOSCALEVALUE;
        ' otherwise DIMSCALE is used directly. With an annotation scale of 0.5 the factor is 2, so
        ' the 42 and 7 unit offsets further down become 84 and 14 drawing units.
        If Val(CStr(myDoc.GetVariable("ACADVER"))) > 17.0 Then
            'BC16
            DimScale = 1.0 / myDoc.GetVariable("CANNOSCALEVALUE")
        Else
            'BC15
            DimScale = 1.0 * myDoc.GetVariable("DIMSCALE")
        End If

        'Laufvariablen
        Dim Ly As Integer
        Dim i As Integer
        Dim Pos As Integer

        ' These six values are scratch slots that almost every block below overwrites with its own
        ' fields, so none keeps a meaning from one block to the next. Read each block's own
        ' assignments before relying on one of them.
        Dim oben_links As Double
        Dim unten_links As Double
        Dim oben_links1 As Double
        Dim unten_links1 As Double
        Dim GesH As Double
        Dim Gesa As Double
        ' BKSNeg stays False unless Profil2's angle is within 40 degrees of zero. It selects which
        ' pair of formulas sets the Y of the overall end points.
        Dim BKSNeg As Boolean

        'Array mit Koord. für Punktangabe aufbauen
        Dim P_unten_rechts(2) As Double
        ' Each point is an X, Y, Z array of three doubles, as the automation calls expect. All
        ' points are built in user coordinates and translated to world coordinates only when bksw
        ' is False.
        Dim P_links_o(2) As Double
        Dim P_rechts_o(2) As Double
        Dim P_oben_rechts(2) As Double
        Dim P_links_u(2) As Double
        Dim P_rechts_u(2) As Double
        ' BAuPunkt fixes where the outer overall dimension line lies. AP_Txt is the inner line
        ' position shared by every other dimension this method adds.
        Dim BAuPunkt(2) As Double
        Dim P_rechts(2) As Double
        Dim P_links(2) As Double
        Dim AP_Txt(2) As Double

        ' Each variable keeps only the most recently created dimension of its kind; ObjColl_Liste
        ' is what holds all of them for the group.
        Dim bdim As AcadDimension = Nothing
        Dim epdim As AcadDimension = Nothing
        Dim obdim As AcadDimension = Nothing
        Dim xbdim As AcadDimension = Nothing
        Dim epdim2 As AcadDimension = Nothing
        Dim obdim2 As AcadDimension = Nothing

        Dim TextBDauer As String
        Dim TextLDauer As String

        Dim ObjColl As AcadEntity()
        ' This one-slot array is replaced at the end by one sized to the number of collected
        ' dimensions.
        ObjColl = New AcadEntity(0) {}

        Dim epdim_Gesa As Double

        ' fmlist refers to the shared ObjDimList ArrayList and is read by index. Field 10 of each
        ' entry is compared against degree ranges between 0 and 360, while fields 2, 14 and bL are
        ' read as lengths or levels.
        Dim fmlist As ArrayList = ObjDimList

        ' Collects every dimension created below, in creation order, so they can be handed to the
        ' section group in a single call.
        Dim ObjColl_Liste As New ArrayList

        Dim FmSbr As String = CStr(Pa4(0))

        Dim FmSla As String = CStr(Pa5(0))

        Dim FmPro1 As String = CStr(Profil1(7))

        Dim FmBr As Double = 0
        Dim FmLa As Double = 0
        If FmSbr <> "" Then
            ' Unlike the profile fields further down, this value is converted without swapping
            ' dots for the culture's decimal separator.
            FmBr = Convert.ToDouble(FmSbr)
        End If
        If FmSla <> "" Then
            FmLa = Convert.ToDouble(FmSla)
        End If
        Dim FmBr1 As Double = 0
        ' FmBr1 is half of one of the two widths. It is half of Pa5(0) when Profil1 field 7 is the
        ' string "1", and half of Pa4(0) otherwise. Example: Pa4(0) "80" with field 7 "0" gives
        ' 40. It only widens the line offset when CentreAlign is set.
        If FmPro1 = "1" Then
            FmBr1 = FmLa / 2
        Else
            FmBr1 = FmBr / 2
        End If

        ' ****************************************************

        ' ****************************************************
        ' Maßzahl ermitteln - Gesamthöhe des Profiles
        ' ****************************************************
        ' Ermitteln der Position je nach Profilart
        If Convert.ToDouble(Profil1(10)) >= 320 And Convert.ToDouble(Profil1(10)) <= 360 Or Convert.ToDouble(Profil1(10)) >= 0 And Convert.ToDouble(Profil1(10)) <= 40 Then
            ' Gesamthöhe ermitteln
            Dim DszPng As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
            ' VB evaluates And before Or, so the test above means "angle in 320..360 or in 0..40",
            ' within 40 degrees of zero. In that case Profil1's height is field 14 plus field 2,
            ' for example 100 and 10 give GesH = 110.
            TextBDauer = Profil1(14)
            TextBDauer = Replace(TextBDauer, ".", DszPng, 1, -1, CompareMethod.Binary)
            oben_links = Convert.ToDouble(TextBDauer)
            TextLDauer = Profil1(2)
            TextLDauer = Replace(TextLDauer, ".", DszPng, 1, -1, CompareMethod.Binary)
            unten_links = Convert.ToDouble(TextLDauer)
            ' Math.Round to four digits uses the .NET default of rounding to even at exact
            ' midpoints. All lengths in this method are kept to four decimals this way.
            oben_links = Math.Round(oben_links, 4)
            unten_links = Math.Round(unten_links, 4)
            GesH = oben_links + unten_links
        End If
        ' Ermitteln der Position UTrägerR
        If Convert.ToDouble(Profil1(10)) >= 140 And Convert.ToDouble(Profil1(10)) <= 220 Then
            ' Gesamthöhe ermitteln
            GesH = Convert.ToDouble(Replace(Profil1(14), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, 1, -1, CompareMethod.Binary))
            ' For an angle within 40 degrees of 180 only field 14 counts as Profil1's height. If
            ' Profil1's angle is in neither range, GesH stays 0.
            GesH = Math.Round(GesH, 4)
        End If
        ' Ermitteln der Position CTrägerR und co
        If Convert.ToDouble(Profil2(10)) >= 320 And Convert.ToDouble(Profil2(10)) <= 360 Or Convert.ToDouble(Profil2(10)) >= 0 And Convert.ToDouble(Profil2(10)) <= 40 Then
            ' Gesamthöhe ermitteln
            Gesa = Profil2(14)
            ' With Profil2's angle near zero its height is field 14 alone, assigned through VB's
            ' implicit string-to-Double conversion rather than the dot swap used elsewhere.
            Gesa = Math.Round(Gesa, 4)
            ' This marks the near-zero case for the end-point formulas chosen below.
            BKSNeg = True
        End If
        ' Ermitteln der Position UTrägerB
        If Convert.ToDouble(Profil2(10)) >= 140 And Convert.ToDouble(Profil2(10)) <= 220 Then
            ' Gesamthöhe ermitteln
            Dim DszPng As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
            TextBDauer = Profil2(14)
            TextBDauer = Replace(TextBDauer, ".", DszPng, 1, -1, CompareMethod.Binary)
            oben_links = Convert.ToDouble(TextBDauer)
            TextLDauer = Profil2(2)
            TextLDauer = Replace(TextLDauer, ".", DszPng, 1, -1, CompareMethod.Binary)
            unten_links = Convert.ToDouble(TextLDauer)
            oben_links = Math.Round(oben_links, 4)
            unten_links = Math.Round(unten_links, 4)
            ' Near 180, Profil2's height is field 14 minus field 2, for example 300 and 10 give
            ' Gesa = 290. If Profil2's angle fits neither range, Gesa stays 0 and BKSNeg stays
            ' False.
            Gesa = oben_links - unten_links
            BKSNeg = False
        End If

        ' epdim_Gesa is the difference between the two heights and pulls the lower overall end
        ' point down. With GesH = 110 and Gesa = 290 it is 180.
        epdim_Gesa = Gesa - GesH
        epdim_Gesa = Math.Round(epdim_Gesa, 4)
        ' ****************************************************

        Dim FctStr As String = m_str_Parameters(0, 8)
        ' Column 8 of the first parameter row holds an integer code, and an empty string means 0.
        ' A string that is not an integer makes Convert.ToInt32 throw here, before any dimension
        ' is created.
        Dim Fct As Integer = 0
        If FctStr <> "" Then
            Fct = Convert.ToInt32(FctStr)
        End If
        ' Whether Fct is in this set picks the mirrored branches below: end points from the outer
        ' entries, a ±40 degree neighbour test, and the separate end dimensions. Any other code
        ' takes the non-mirrored branches. Because 0 is in the set, an empty parameter also takes
        ' the mirrored path.
        Dim arrFct() As Integer = {0, 10, 11, 20, 21, 30, 32, 33, 41, 51, 80, 90, 91}

        ' ****************************************************
        ' Textstrings auf die Punkte des Profilades prüfen und ins Format der Ländereinstellungen bringen,
        ' Zurückgegebener Wert soll vom Typ double sein.
        ' ****************************************************

        ' ****************************************************
        ' Maße am Profil anbringen
        ' ****************************************************
        If BKSNeg Then
            ' Both branches parse the same three values: the top from bData field 14 and field 2
            ' of both profile records. Only the Y formulas of the two overall end points differ.
            Dim DszPng As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
            Dim sHoehe As String = bData(14)
            sHoehe = Replace(sHoehe, ".", DszPng, 1, -1, CompareMethod.Binary)
            oben_links = Convert.ToDouble(sHoehe)
            ' Profil1 field 2 always lowers the bottom end point. Profil2 field 2 raises the top
            ' end when BKSNeg is set, and lowers the bottom end otherwise.
            Dim sBem1 As String = Profil1(2)
            sBem1 = Replace(sBem1, ".", DszPng, 1, -1, CompareMethod.Binary)
            unten_links = Convert.ToDouble(sBem1)
            Dim sBem2 As String = Profil2(2)
            sBem2 = Replace(sBem2, ".", DszPng, 1, -1, CompareMethod.Binary)
            oben_links1 = Convert.ToDouble(sBem2)
            oben_links = Math.Round(oben_links, 4)
            unten_links = Math.Round(unten_links, 4)
            oben_links1 = Math.Round(oben_links1, 4)

            ' Every point on the measured side takes this rounded Px(0) as its X before any
            ' translation.
            P_unten_rechts(0) = Px(0)
            P_unten_rechts(0) = Math.Round(P_unten_rechts(0), 4)
            ' Example: with top 500, both fields 2 equal to 10 and epdim_Gesa 180, the lower point
            ' is at Y 310 and the upper point at 510.
            P_unten_rechts(1) = oben_links - unten_links - epdim_Gesa
            P_unten_rechts(2) = 0

            P_oben_rechts(0) = Px(0)
            P_oben_rechts(0) = Math.Round(P_oben_rechts(0), 4)
            P_oben_rechts(1) = oben_links + oben_links1
            P_oben_rechts(2) = 0
        Else
            Dim DszPng As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
            Dim sHoehe As String = bData(14)
            sHoehe = Replace(sHoehe, ".", DszPng, 1, -1, CompareMethod.Binary)
            oben_links = Convert.ToDouble(sHoehe)
            Dim sBem1 As String = Profil1(2)
            sBem1 = Replace(sBem1, ".", DszPng, 1, -1, CompareMethod.Binary)
            unten_links = Convert.ToDouble(sBem1)
            Dim sBem2 As String = Profil2(2)
            sBem2 = Replace(sBem2, ".", DszPng, 1, -1, CompareMethod.Binary)
            oben_links1 = Convert.ToDouble(sBem2)
            oben_links = Math.Round(oben_links, 4)
            unten_links = Math.Round(unten_links, 4)
            oben_links1 = Math.Round(oben_links1, 4)

            P_unten_rechts(0) = Px(0)
            P_unten_rechts(0) = Math.Round(P_unten_rechts(0), 4)
            ' Example: with top 500, both fields 2 equal to 10 and epdim_Gesa 180, the lower point
            ' is at Y 300. The upper point below is the top itself, so the overall dimension
            ' measures 200.
            P_unten_rechts(1) = oben_links - epdim_Gesa - unten_links - oben_links1
            P_unten_rechts(2) = 0

            P_oben_rechts(0) = Px(0)
            P_oben_rechts(0) = Math.Round(P_oben_rechts(0), 4)
            ' In this case the top end has no offset.
            P_oben_rechts(1) = oben_links
            P_oben_rechts(2) = 0
        End If

        ' ****************************************************
        ' Maße am Profil anbringen
        ' ****************************************************

        If SLDirections = True Then
            ' When SLDirections is True, the dimension lines go to the smaller-X side of Px(0);
            ' otherwise they go to the larger-X side. Both line positions take their Y from bData
            ' field 14.
            Dim ZS1Hex As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
            Dim oben_rechts As String = bData(14)
            oben_rechts = Replace(oben_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
            Dim BAuY As Double = Convert.ToDouble(oben_rechts)
            BAuY = Math.Round(BAuY, 4)

            ' Without CentreAlign the half width is dropped, so the outer line sits exactly 42
            ' scaled units from Px(0).
            If Not CentreAlign Then FmBr1 = 0

            ' Example: Px(0) = 1000, DimScale = 2 and FmBr1 = 50 give BAuPunkt X = 1000 - 84 - 50
            ' = 866.
            BAuPunkt(0) = Px(0) - 42 * DimScale - FmBr1
            BAuPunkt(0) = Math.Round(BAuPunkt(0), 4)
            BAuPunkt(1) = BAuY
            BAuPunkt(2) = 0

            ' AP_Txt sits 7 scaled units back toward the profile, which is X 880 in the same
            ' example. All partial dimensions therefore lie between the profile and the overall
            ' dimension.
            AP_Txt(0) = BAuPunkt(0) + 7 * DimScale
            AP_Txt(0) = Math.Round(AP_Txt(0), 4)
            AP_Txt(1) = BAuPunkt(1)
            AP_Txt(2) = BAuPunkt(2)

            ' AP_Txt is translated here, before any dimension is added, because every partial
            ' dimension uses it as is. BAuPunkt is translated only in the final block.
            If Not bksw Then
                AP_Txt = myDoc.Utility.TranslateCoordinates(AP_Txt, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                ' Only X and Y are rounded after translation; Z is kept as returned.
                AP_Txt(0) = Math.Round(AP_Txt(0), 4)
                AP_Txt(1) = Math.Round(AP_Txt(1), 4)
            End If
        Else
            Dim ZS1Hex As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
            Dim oben_rechts As String = bData(14)
            oben_rechts = Replace(oben_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
            Dim BAuY As Double = Convert.ToDouble(oben_rechts)
            BAuY = Math.Round(BAuY, 4)

            If Not CentreAlign Then FmBr1 = 0

            ' This mirrors the other side: with the same numbers BAuPunkt X is 1000 + 84 + 50 =
            ' 1134.
            BAuPunkt(0) = Px(0) + 42 * DimScale + FmBr1
            BAuPunkt(0) = Math.Round(BAuPunkt(0), 4)
            BAuPunkt(1) = BAuY
            BAuPunkt(2) = 0

            ' The inner line moves back toward the profile, to X 1120 in that example.
            AP_Txt(0) = BAuPunkt(0) - 7 * DimScale
            AP_Txt(0) = Math.Round(AP_Txt(0), 4)
            AP_Txt(1) = BAuPunkt(1)
            AP_Txt(2) = BAuPunkt(2)

            If Not bksw Then
                AP_Txt = myDoc.Utility.TranslateCoordinates(AP_Txt, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                AP_Txt(0) = Math.Round(AP_Txt(0), 4)
                AP_Txt(1) = Math.Round(AP_Txt(1), 4)
            End If
        End If

        ' Non-mirrored case: the inner ends are taken from fmlist(1) and fmlist(Count - 2), offset
        ' by half of their field 2. The sign depends on whether field 10 lies in 140..220. A
        ' single entry draws no end dimension and takes the branch below, which reads entry 0 only.
        If Not arrFct.Contains(Fct) And fmlist.Count >= 2 Then

            ' P_rechts pairs with P_oben_rechts for the upper end dimension, so it copies that
            ' point's X and Z. Example: level 400 in field bL and field 2 of 12 give Y 394 near
            ' 180 and 406 otherwise.
            If (Convert.ToDouble(fmlist(1)(10)) >= 140 And Convert.ToDouble(fmlist(1)(10)) <= 220) Then

                ' *******************************************
                ' Fall Profil vom feld 1 Listentyp 1 (Links)
                ' *******************************************
                P_rechts(0) = P_oben_rechts(0)
                P_rechts(1) = Convert.ToDouble(fmlist(1)(bL)) - Convert.ToDouble(fmlist(1)(2) / 2)
                P_rechts(2) = P_oben_rechts(2)

            Else

                ' *******************************************
                ' Fall Profil bei einem Schrägschnitt
                ' Links
                ' Rechts
                ' *******************************************

                P_rechts(0) = P_oben_rechts(0)
                P_rechts(1) = Convert.ToDouble(fmlist(1)(bL)) + Convert.ToDouble(fmlist(1)(2) / 2)
                P_rechts(2) = P_oben_rechts(2)

            End If

            ' Pos is the second to last entry. With four entries, entries 1 and 2 define the inner
            ' ends, and entry 0 and entry 3 are not used here.
            Pos = fmlist.Count - 2
            If (Convert.ToDouble(fmlist(Pos)(10)) >= 140 And Convert.ToDouble(fmlist(Pos)(10)) <= 220) Then
                ' *******************************************
                ' Fall Profil vom feld XX Listentyp 1 (Links)
                ' *******************************************
                P_links(0) = P_unten_rechts(0)
                ' P_links pairs with P_unten_rechts for the lower end dimension and takes its X
                ' and Z.
                P_links(1) = Convert.ToDouble(fmlist(Pos)(bL)) - Convert.ToDouble(fmlist(Pos)(2) / 2)
                P_links(2) = P_unten_rechts(2)
            Else
                ' *******************************************
                ' Fall Profil vom feld XX Listentyp 1 (Links)
                ' *******************************************
                P_links(0) = P_unten_rechts(0)
                P_links(1) = Convert.ToDouble(fmlist(Pos)(bL)) + Convert.ToDouble(fmlist(Pos)(2) / 2)
                P_links(2) = P_unten_rechts(2)
            End If

        Else
            ' ************************************************************************************************************************
            ' Fall Profil wenn es spiegelorientiert ist bei 0,90,180, 270 Grad
            ' ************************************************************************************************************************

            ' ****************************************************
            ' Oben und Unten
            ' ****************************************************
            '-----------------------------------------
            Pos = fmlist.Count - 1
            ' In this branch Pos is the last index. With a single entry, both reads below hit
            ' entry 0, and with an empty list there is no entry to read.
            Dim ZS1Hex As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
            Dim oben_rechts As String = fmlist(Pos)(2)
            oben_rechts = Replace(oben_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
            oben_links = Convert.ToDouble(oben_rechts)
            Dim unten_rechts As String = fmlist(0)(2)
            unten_rechts = Replace(unten_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
            unten_links = Convert.ToDouble(unten_rechts)
            oben_links = Math.Round(oben_links, 4)
            unten_links = Math.Round(unten_links, 4)

            ' Punkt berechnen
            P_rechts(0) = P_oben_rechts(0)
            ' The inner ends are inset from the overall ends by half of an outer entry's field 2:
            ' the last entry at the top, entry 0 at the bottom. Example: top Y 500 and last field
            ' 2 of 20 give P_rechts Y 490.
            P_rechts(1) = P_oben_rechts(1) - oben_links / 2
            P_rechts(2) = P_oben_rechts(2)
            P_links(0) = P_unten_rechts(0)
            ' Example: bottom Y 300 and entry 0 field 2 of 20 give P_links Y 310.
            P_links(1) = P_unten_rechts(1) + unten_links / 2
            P_links(2) = P_unten_rechts(2)
            '-----------------------------------------

        End If

        ' Ly briefly holds the entry count, which only feeds the Ly >= 1 test below. The For
        ' statement then overwrites it as the loop index.
        Ly = fmlist.Count

        ' bestimmen der Punkte zum Anbringen der Maße im Profil (Profil 1) + Neigung en Links
        If Not arrFct.Contains(Fct) Then
            ' The loop covers pairs (Ly, Ly + 1) for Ly from 1 to Count - 3, so entry 0 and the
            ' last entry never take part. Four entries give one pair (1, 2); three or fewer give
            ' no loop dimension.
            If Ly >= 1 Then
                For Ly = 1 To (fmlist.Count) - 3
                    ' In the non-mirrored loop there are four cases, chosen by the angle fields of
                    ' the current and next entry. Each case adds one dimension from a point on the
                    ' next entry (P_links_u) to a point taken from the current entry (P_rechts_u).
                    If Convert.ToDouble(fmlist(Ly)(10)) >= 140 And Convert.ToDouble(fmlist(Ly)(10)) <= 220 Then

                        ' When both angles are near 180, both points sit half the next entry's
                        ' field 2 below their entry's field 14.
                        If Convert.ToDouble(fmlist(Ly + 1)(10)) >= 140 And Convert.ToDouble(fmlist(Ly + 1)(10)) <= 220 Then

                            ' ****************************************************
                            ' Punkt links oben  - Prof. oberen
                            ' ****************************************************
                            Dim ZS1Hex As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
                            Dim oben_rechts As String = fmlist(Ly + 1)(14)
                            oben_rechts = Replace(oben_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                            oben_links = Convert.ToDouble(oben_rechts)
                            Dim unten_rechts As String = fmlist(Ly + 1)(2)
                            unten_rechts = Replace(unten_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                            unten_links = Convert.ToDouble(unten_rechts)
                            Dim oben_rechts1 As String = fmlist(Ly)(14)
                            oben_rechts1 = Replace(oben_rechts1, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                            oben_links1 = Convert.ToDouble(oben_rechts1)
                            Dim unten_rechts1 As String = fmlist(Ly)(2)
                            unten_rechts1 = Replace(unten_rechts1, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                            unten_links1 = Convert.ToDouble(unten_rechts1)
                            oben_links = Math.Round(oben_links, 4)
                            unten_links = Math.Round(unten_links, 4)
                            oben_links1 = Math.Round(oben_links1, 4)
                            unten_links1 = Math.Round(unten_links1, 4)

                            ' Punkt links oben
                            P_links_u(0) = P_unten_rechts(0)
                            ' Example: next field 14 of 300, next field 2 of 10 and current field
                            ' 14 of 420 give Y 295 and 415, a 120 unit dimension.
                            P_links_u(1) = oben_links - unten_links / 2
                            P_links_u(2) = P_unten_rechts(2)

                            ' Punkt RECHTS oben(-Pkt. des oberen Profils)
                            P_rechts_u(0) = P_unten_rechts(0)
                            P_rechts_u(1) = oben_links1 - unten_links / 2
                            P_rechts_u(2) = P_unten_rechts(2)

                            ' ****************************************************
                            ' Maße am Profil anbringen
                            ' ****************************************************
                            If bksw = False Then
                                ' BKS 
                                P_links_u = myDoc.Utility().TranslateCoordinates(P_links_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                                ' Both points are translated one after the other and then rounded,
                                ' so the world X and Y keep four decimals like the user values.
                                P_rechts_u = myDoc.Utility().TranslateCoordinates(P_rechts_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                                P_links_u(0) = Math.Round(P_links_u(0), 4)
                                P_links_u(1) = Math.Round(P_links_u(1), 4)
                                P_rechts_u(0) = Math.Round(P_rechts_u(0), 4)
                                P_rechts_u(1) = Math.Round(P_rechts_u(1), 4)
                            End If
                            ' AddDimRotated measures between the two points along the direction 90
                            ' + BKSWinkel degrees, converted to radians, so the dimension follows
                            ' the user system's vertical even when that system is rotated. AP_Txt
                            ' sets where the dimension line lies. BKSWinkel is still in degrees at
                            ' this point.
                            epdim2 = myDoc.ModelSpace.AddDimRotated(P_links_u, P_rechts_u, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                            epdim2.Layer = BemLayer
                            ' Listing the dimension here is what brings it into the section group.
                            ' epdim2 itself is overwritten on the next pass.
                            ObjColl_Liste.Add(epdim2)


                        Else

                            ' ****************************************************
                            ' Punkt links oben  - Prof. Unteren
                            ' ****************************************************
                            oben_links = MassWert(fmlist(Ly + 1)(14))
                            ' MassWert does the same dot swap, conversion and rounding that the
                            ' first case writes out in full. With the current angle near 180 but
                            ' the next one not, the lower point is half the next field 2 above the
                            ' next field 14.
                            unten_links = MassWert(fmlist(Ly + 1)(2))
                            oben_links1 = MassWert(fmlist(Ly)(14))

                            P_links_u(0) = P_unten_rechts(0)
                            P_links_u(1) = oben_links + unten_links / 2
                            P_links_u(2) = P_unten_rechts(2)

                            ' Punkt RECHTS oben(-Pkt. des oberen Profils)
                            P_rechts_u(0) = P_unten_rechts(0)
                            ' The upper point is half the next field 2 below the current field 14.
                            ' Example: 300, 10 and 420 give 305 and 415.
                            P_rechts_u(1) = oben_links1 - unten_links / 2
                            P_rechts_u(2) = P_unten_rechts(2)

                            ' ****************************************************
                            ' Maße am Profil anbringen
                            ' ****************************************************
                            If bksw = False Then
                                ' BKS 
                                P_links_u = myDoc.Utility().TranslateCoordinates(P_links_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                                P_rechts_u = myDoc.Utility().TranslateCoordinates(P_rechts_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                                P_links_u(0) = Math.Round(P_links_u(0), 4)
                                P_links_u(1) = Math.Round(P_links_u(1), 4)
                                P_rechts_u(0) = Math.Round(P_rechts_u(0), 4)
                                P_rechts_u(1) = Math.Round(P_rechts_u(1), 4)
                            End If
                            ' Every case ends with the same create, set layer and list steps, so
                            ' one dimension is added per loop pass.
                            epdim2 = myDoc.ModelSpace.AddDimRotated(P_links_u, P_rechts_u, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                            epdim2.Layer = BemLayer
                            ObjColl_Liste.Add(epdim2)

                        End If
                    ElseIf fmlist(Ly + 1)(10) = fmlist(Ly)(10) Then
                        ' This case is reached when the current angle is outside 140..220 and
                        ' field 10 of both entries is equal. The upper point uses the current
                        ' entry's bL field instead of field 14.
                        oben_links = MassWert(fmlist(Ly + 1)(14))
                        unten_links = MassWert(fmlist(Ly + 1)(2))
                        oben_links1 = MassWert(fmlist(Ly)(bL))

                        ' ****************************************************
                        ' Punkt links oben
                        ' ****************************************************
                        P_links_u(0) = P_unten_rechts(0)
                        ' Both points lie half the next field 2 above their levels. Example: next
                        ' 300 and 10 with current level 400 give 305 and 405.
                        P_links_u(1) = oben_links + unten_links / 2
                        P_links_u(2) = P_unten_rechts(2)

                        ' Punkt RECHTS oben(-Pkt. des oberen Profils)
                        P_rechts_u(0) = P_unten_rechts(0)
                        P_rechts_u(1) = oben_links1 + unten_links / 2
                        P_rechts_u(2) = P_unten_rechts(2)

                        ' ****************************************************
                        ' Maße am Profil anbringen
                        ' ****************************************************
                        If bksw = False Then
                            ' BKS 
                            P_links_u = myDoc.Utility().TranslateCoordinates(P_links_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            P_rechts_u = myDoc.Utility().TranslateCoordinates(P_rechts_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                            P_links_u(0) = Math.Round(P_links_u(0), 4)
                            P_links_u(1) = Math.Round(P_links_u(1), 4)
                            P_rechts_u(0) = Math.Round(P_rechts_u(0), 4)
                            P_rechts_u(1) = Math.Round(P_rechts_u(1), 4)
                        End If
                        epdim2 = myDoc.ModelSpace.AddDimRotated(P_links_u, P_rechts_u, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                        epdim2.Layer = BemLayer
                        ObjColl_Liste.Add(epdim2)

                    Else

                        ' ****************************************************
                        ' Punkt links oben
                        ' ****************************************************
                        oben_links = MassWert(fmlist(Ly + 1)(14))
                        ' For all remaining pairs, the lower point is half the next field 2 below
                        ' the next field 14, and the upper point is half of it above the current
                        ' bL field.
                        unten_links = MassWert(fmlist(Ly + 1)(2))
                        oben_links1 = MassWert(fmlist(Ly)(bL))

                        P_links_u(0) = P_unten_rechts(0)
                        P_links_u(1) = oben_links - unten_links / 2
                        P_links_u(2) = P_unten_rechts(2)

                        ' Punkt RECHTS oben(-Pkt. des oberen Profils)
                        P_rechts_u(0) = P_unten_rechts(0)
                        ' Example: next 300 and 10 with current level 400 give 295 and 405.
                        P_rechts_u(1) = oben_links1 + unten_links / 2
                        P_rechts_u(2) = P_unten_rechts(2)

                        ' ****************************************************
                        ' Maße am Profil anbringen
                        ' ****************************************************

                        If bksw = False Then
                            ' BKS 
                            P_links_u = myDoc.Utility().TranslateCoordinates(P_links_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            P_rechts_u = myDoc.Utility().TranslateCoordinates(P_rechts_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                            P_links_u(0) = Math.Round(P_links_u(0), 4)
                            P_links_u(1) = Math.Round(P_links_u(1), 4)
                            P_rechts_u(0) = Math.Round(P_rechts_u(0), 4)
                            P_rechts_u(1) = Math.Round(P_rechts_u(1), 4)
                        End If
                        ' The rotation for the current pass is computed again from BKSWinkel in
                        ' degrees, like every other dimension here.
                        epdim2 = myDoc.ModelSpace.AddDimRotated(P_links_u, P_rechts_u, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                        epdim2.Layer = BemLayer
                        ObjColl_Liste.Add(epdim2)

                    End If

                Next Ly
            End If
            ' ****************************************************
        Else

            ' bestimmen der Punkte zum Anbringen der Maße im Profil (Profil 1) + Neigung en RECHTS
            If Ly >= 1 Then
                ' The mirrored loop covers the same pair range as the non-mirrored one. It uses a
                ' ±40 degree neighbour test instead of exact angle equality, and it uses the
                ' current entry's own field 2 in several offsets.
                For Ly = 1 To (fmlist.Count) - 3
                    If Convert.ToDouble(fmlist(Ly)(10)) >= 140 And Convert.ToDouble(fmlist(Ly)(10)) <= 220 Then

                        If Convert.ToDouble(fmlist(Ly + 1)(10)) >= 140 And Convert.ToDouble(fmlist(Ly + 1)(10)) <= 220 Then

                            ' ****************************************************
                            ' Punkt links oben  - Prof. oberen
                            ' ****************************************************
                            Dim ZS1Hex As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
                            Dim oben_rechts As String = fmlist(Ly + 1)(14)
                            oben_rechts = Replace(oben_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                            oben_links = Convert.ToDouble(oben_rechts)
                            Dim unten_rechts As String = fmlist(Ly + 1)(2)
                            unten_rechts = Replace(unten_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                            unten_links = Convert.ToDouble(unten_rechts)
                            Dim oben_rechts1 As String = fmlist(Ly)(14)
                            oben_rechts1 = Replace(oben_rechts1, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                            oben_links1 = Convert.ToDouble(oben_rechts1)
                            Dim unten_rechts1 As String = fmlist(Ly)(2)
                            unten_rechts1 = Replace(unten_rechts1, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                            unten_links1 = Convert.ToDouble(unten_rechts1)
                            oben_links = Math.Round(oben_links, 4)
                            unten_links = Math.Round(unten_links, 4)
                            oben_links1 = Math.Round(oben_links1, 4)
                            unten_links1 = Math.Round(unten_links1, 4)

                            ' Punkt links oben
                            P_links_u(0) = P_unten_rechts(0)
                            ' With both angles near 180, the lower point is half the next field 2
                            ' below the next field 14. Example: next 300 and 10 give 295.
                            P_links_u(1) = oben_links - unten_links / 2
                            P_links_u(2) = P_unten_rechts(2)

                            ' Punkt RECHTS oben(-Pkt. des oberen Profils)
                            If fmlist(Ly + 1)(2) = fmlist(Ly)(2) Then
                                ' Punkt RECHTS oben(-Pkt. des oberen Profils)
                                P_rechts_u(0) = P_unten_rechts(0)
                                ' When both fields 2 match, the next entry's field 2 is the offset
                                ' for both points. Example: current field 14 of 420 gives 415.
                                P_rechts_u(1) = oben_links1 - unten_links / 2
                                P_rechts_u(2) = P_unten_rechts(2)

                                ' ****************************************************
                                ' Maße am Profil anbringen
                                ' ****************************************************
                                If bksw = False Then
                                    ' BKS 
                                    P_links_u = myDoc.Utility().TranslateCoordinates(P_links_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                                    P_rechts_u = myDoc.Utility().TranslateCoordinates(P_rechts_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                                    P_links_u(0) = Math.Round(P_links_u(0), 4)
                                    P_links_u(1) = Math.Round(P_links_u(1), 4)
                                    P_rechts_u(0) = Math.Round(P_rechts_u(0), 4)
                                    P_rechts_u(1) = Math.Round(P_rechts_u(1), 4)
                                End If
                                epdim2 = myDoc.ModelSpace.AddDimRotated(P_links_u, P_rechts_u, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                                epdim2.Layer = BemLayer
                                ObjColl_Liste.Add(epdim2)
                            Else
                                ' Punkt RECHTS oben(-Pkt. des oberen Profils)
                                P_rechts_u(0) = P_unten_rechts(0)
                                ' Otherwise the upper point uses the current entry's own field 2.
                                ' Example: current 420 and field 2 of 16 give 412.
                                P_rechts_u(1) = oben_links1 - unten_links1 / 2
                                P_rechts_u(2) = P_unten_rechts(2)

                                ' ****************************************************
                                ' Maße am Profil anbringen
                                ' ****************************************************
                                If bksw = False Then
                                    ' BKS 
                                    P_links_u = myDoc.Utility().TranslateCoordinates(P_links_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                                    P_rechts_u = myDoc.Utility().TranslateCoordinates(P_rechts_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                                    P_links_u(0) = Math.Round(P_links_u(0), 4)
                                    P_links_u(1) = Math.Round(P_links_u(1), 4)
                                    P_rechts_u(0) = Math.Round(P_rechts_u(0), 4)
                                    P_rechts_u(1) = Math.Round(P_rechts_u(1), 4)
                                End If
                                epdim2 = myDoc.ModelSpace.AddDimRotated(P_links_u, P_rechts_u, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                                epdim2.Layer = BemLayer
                                ObjColl_Liste.Add(epdim2)

                            End If
                        Else

                            ' ****************************************************
                            ' Punkt RECHTS oben  - Prof. Unteren
                            ' ****************************************************
                            Dim ZS1Hex As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
                            ' With the current angle near 180 but the next one not, the fields of
                            ' the current entry are parsed first. The results land in the same
                            ' variables as in the other cases.
                            Dim oben_rechts1 As String = fmlist(Ly)(14)
                            oben_rechts1 = Replace(oben_rechts1, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                            oben_links1 = Convert.ToDouble(oben_rechts1)
                            Dim unten_rechts1 As String = fmlist(Ly)(2)
                            unten_rechts1 = Replace(unten_rechts1, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                            unten_links1 = Convert.ToDouble(unten_rechts1)
                            Dim oben_rechts As String = fmlist(Ly + 1)(14)
                            oben_rechts = Replace(oben_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                            oben_links = Convert.ToDouble(oben_rechts)
                            Dim unten_rechts As String = fmlist(Ly + 1)(2)
                            unten_rechts = Replace(unten_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                            unten_links = Convert.ToDouble(unten_rechts)
                            oben_links = Math.Round(oben_links, 4)
                            unten_links = Math.Round(unten_links, 4)
                            oben_links1 = Math.Round(oben_links1, 4)
                            unten_links1 = Math.Round(unten_links1, 4)

                            ' Punkt links oben
                            P_links_u(0) = P_unten_rechts(0)
                            ' The lower point is half the next field 2 above the next field 14.
                            ' The upper point is half the current field 2 below the current field
                            ' 14. Example: 300 and 10 with 420 and 16 give 305 and 412.
                            P_links_u(1) = oben_links + unten_links / 2
                            P_links_u(2) = P_unten_rechts(2)

                            ' Punkt RECHTS oben(-Pkt. des oberen Profils)
                            P_rechts_u(0) = P_unten_rechts(0)
                            P_rechts_u(1) = oben_links1 - unten_links1 / 2
                            P_rechts_u(2) = P_unten_rechts(2)
                            ' ****************************************************
                            ' Maße am Profil anbringen
                            ' ****************************************************
                            If bksw = False Then
                                ' BKS 
                                P_links_u = myDoc.Utility().TranslateCoordinates(P_links_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                                P_rechts_u = myDoc.Utility().TranslateCoordinates(P_rechts_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                                P_links_u(0) = Math.Round(P_links_u(0), 4)
                                P_links_u(1) = Math.Round(P_links_u(1), 4)
                                P_rechts_u(0) = Math.Round(P_rechts_u(0), 4)
                                P_rechts_u(1) = Math.Round(P_rechts_u(1), 4)
                            End If
                            epdim2 = myDoc.ModelSpace.AddDimRotated(P_links_u, P_rechts_u, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                            epdim2.Layer = BemLayer
                            ObjColl_Liste.Add(epdim2)

                        End If
                    ElseIf Convert.ToDouble(fmlist(Ly + 1)(10)) >= Convert.ToDouble(fmlist(Ly)(10) - 40) And Convert.ToDouble(fmlist(Ly + 1)(10)) <= Convert.ToDouble(fmlist(Ly)(10) + 40) Then

                        ' ****************************************************
                        ' Punkt links oben
                        ' ****************************************************
                        Dim ZS1Hex As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
                        ' This case is reached when the next angle is within 40 degrees of the
                        ' current one. The window is a plain numeric range, so 350 and 10 are 340
                        ' apart and go to the last case.
                        Dim oben_rechts As String = fmlist(Ly + 1)(14)
                        oben_rechts = Replace(oben_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        oben_links = Convert.ToDouble(oben_rechts)
                        Dim unten_rechts As String = fmlist(Ly + 1)(2)
                        unten_rechts = Replace(unten_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        unten_links = Convert.ToDouble(unten_rechts)
                        Dim oben_rechts1 As String = fmlist(Ly)(bL)
                        oben_rechts1 = Replace(oben_rechts1, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        oben_links1 = Convert.ToDouble(oben_rechts1)
                        Dim unten_rechts1 As String = fmlist(Ly)(2)
                        unten_rechts1 = Replace(unten_rechts1, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        unten_links1 = Convert.ToDouble(unten_rechts1)
                        oben_links = Math.Round(oben_links, 4)
                        unten_links = Math.Round(unten_links, 4)
                        oben_links1 = Math.Round(oben_links1, 4)
                        unten_links1 = Math.Round(unten_links1, 4)

                        ' Punkt links oben
                        P_links_u(0) = P_unten_rechts(0)
                        ' The lower point lies half the next field 2 above the next field 14.
                        ' Example: 300 and 10 give 305.
                        P_links_u(1) = oben_links + unten_links / 2
                        P_links_u(2) = P_unten_rechts(2)

                        If fmlist(Ly + 1)(2) = fmlist(Ly)(2) Then

                            ' Punkt RECHTS oben(-Pkt. des oberen Profils)
                            P_rechts_u(0) = P_unten_rechts(0)
                            ' The upper point is half the next field 2 above the current bL field
                            ' when both fields 2 match. Example: current level 400 with fields 2
                            ' of 10 gives 405.
                            P_rechts_u(1) = oben_links1 + unten_links / 2
                            P_rechts_u(2) = P_unten_rechts(2)

                            ' ****************************************************
                            ' Maße am Profil anbringen
                            ' ****************************************************
                            If bksw = False Then
                                ' BKS 
                                P_links_u = myDoc.Utility().TranslateCoordinates(P_links_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                                P_rechts_u = myDoc.Utility().TranslateCoordinates(P_rechts_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                                P_links_u(0) = Math.Round(P_links_u(0), 4)
                                P_links_u(1) = Math.Round(P_links_u(1), 4)
                                P_rechts_u(0) = Math.Round(P_rechts_u(0), 4)
                                P_rechts_u(1) = Math.Round(P_rechts_u(1), 4)
                            End If
                            epdim2 = myDoc.ModelSpace.AddDimRotated(P_links_u, P_rechts_u, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                            epdim2.Layer = BemLayer
                            ObjColl_Liste.Add(epdim2)

                        Else

                            ' Punkt RECHTS oben(-Pkt. des oberen Profils)
                            P_rechts_u(0) = P_unten_rechts(0)
                            ' When the fields 2 differ, the current entry's own field 2 is used.
                            ' Example: current level 400 and field 2 of 16 give 408.
                            P_rechts_u(1) = oben_links1 + unten_links1 / 2
                            P_rechts_u(2) = P_unten_rechts(2)

                            ' ****************************************************
                            ' Maße am Profil anbringen
                            ' ****************************************************
                            If bksw = False Then
                                ' BKS 
                                P_links_u = myDoc.Utility().TranslateCoordinates(P_links_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                                P_rechts_u = myDoc.Utility().TranslateCoordinates(P_rechts_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                                P_links_u(0) = Math.Round(P_links_u(0), 4)
                                P_links_u(1) = Math.Round(P_links_u(1), 4)
                                P_rechts_u(0) = Math.Round(P_rechts_u(0), 4)
                                P_rechts_u(1) = Math.Round(P_rechts_u(1), 4)
                            End If
                            epdim2 = myDoc.ModelSpace.AddDimRotated(P_links_u, P_rechts_u, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                            epdim2.Layer = BemLayer
                            ObjColl_Liste.Add(epdim2)

                        End If

                    Else

                        ' ****************************************************
                        ' Punkt RECHTS oben
                        ' ****************************************************
                        Dim ZS1Hex As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
                        ' For the remaining mirrored pairs, the lower point is half the next field
                        ' 2 below the next field 14. The upper point is half the current field 2
                        ' above the current bL field.
                        Dim oben_rechts As String = fmlist(Ly + 1)(14)
                        oben_rechts = Replace(oben_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        oben_links = Convert.ToDouble(oben_rechts)
                        Dim unten_rechts As String = fmlist(Ly + 1)(2)
                        unten_rechts = Replace(unten_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        unten_links = Convert.ToDouble(unten_rechts)
                        Dim oben_rechts1 As String = fmlist(Ly)(bL)
                        oben_rechts1 = Replace(oben_rechts1, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        oben_links1 = Convert.ToDouble(oben_rechts1)
                        Dim unten_rechts1 As String = fmlist(Ly)(2)
                        unten_rechts1 = Replace(unten_rechts1, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        unten_links1 = Convert.ToDouble(unten_rechts1)
                        oben_links = Math.Round(oben_links, 4)
                        unten_links = Math.Round(unten_links, 4)
                        oben_links1 = Math.Round(oben_links1, 4)
                        unten_links1 = Math.Round(unten_links1, 4)

                        ' Punkt links oben
                        P_links_u(0) = P_unten_rechts(0)
                        P_links_u(1) = oben_links - unten_links / 2
                        P_links_u(2) = P_unten_rechts(2)

                        ' Punkt RECHTS oben(-Pkt. des oberen Profils)
                        P_rechts_u(0) = P_unten_rechts(0)
                        ' Example: next 300 and 10 with current 400 and 16 give 295 and 408.
                        P_rechts_u(1) = oben_links1 + unten_links1 / 2
                        P_rechts_u(2) = P_unten_rechts(2)

                        ' ****************************************************
                        ' Maße am Profil anbringen
                        ' ****************************************************
                        If bksw = False Then
                            ' BKS 
                            P_links_u = myDoc.Utility().TranslateCoordinates(P_links_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            P_rechts_u = myDoc.Utility().TranslateCoordinates(P_rechts_u, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                            P_links_u(0) = Math.Round(P_links_u(0), 4)
                            P_links_u(1) = Math.Round(P_links_u(1), 4)
                            P_rechts_u(0) = Math.Round(P_rechts_u(0), 4)
                            P_rechts_u(1) = Math.Round(P_rechts_u(1), 4)
                        End If
                        epdim2 = myDoc.ModelSpace.AddDimRotated(P_links_u, P_rechts_u, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                        epdim2.Layer = BemLayer
                        ObjColl_Liste.Add(epdim2)

                    End If

                Next Ly
            End If
        End If


        ' For mirrored codes with at least two entries, this block adds one dimension from a point
        ' on entry 1 to P_links and one from a point on the second to last entry to P_rechts.
        ' Everything sits in a Try whose Catch is empty, so a bad field ends this block silently
        ' and keeps any dimension already listed.
        If arrFct.Contains(Fct) Then

            ' bestimmen der Punkte zum Anbringen der Maße im Profil (Profil 1) + Neigung LINKS In Richtung Oben
            Dim Anz As Integer = fmlist.Count - 1
            ' Anz is the last index, and Anz >= 1 needs at least two entries. With exactly two
            ' entries, Anz - 1 is 0, so the second dimension is built from entry 0.
            If Anz >= 1 Then

                Try

                    ' These are late-bound comparisons on field 10, grouped as (320..360) or
                    ' (0..40). With entry 1 near zero its point lies half its field 2 above field
                    ' 14; otherwise it lies half below. Example: 300 and 10 give 305 or 295.
                    If fmlist(1)(10) >= 320 And fmlist(1)(10) <= 360 Or fmlist(1)(10) >= 0 And fmlist(1)(10) <= 40 Then
                        ' ****************************************************
                        ' Punkt links oben
                        ' ****************************************************
                        Dim ZS1Hex As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
                        Dim oben_rechts As String = fmlist(1)(14)
                        oben_rechts = Replace(oben_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        oben_links = Convert.ToDouble(oben_rechts)
                        Dim unten_rechts As String = fmlist(1)(2)
                        unten_rechts = Replace(unten_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        unten_links = Convert.ToDouble(unten_rechts)
                        oben_links = Math.Round(oben_links, 4)
                        unten_links = Math.Round(unten_links, 4)

                        ' Punkt links oben
                        P_links_o(0) = P_unten_rechts(0)
                        P_links_o(1) = oben_links + unten_links / 2
                        P_links_o(2) = P_unten_rechts(2)

                        ' P_links is translated here. The final block translates P_links and
                        ' P_rechts only for non-mirrored codes, so each point is translated once.
                        If Not bksw Then
                            ' BKS 
                            P_links = myDoc.Utility().TranslateCoordinates(P_links, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            P_links_o = myDoc.Utility().TranslateCoordinates(P_links_o, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            P_links(0) = Math.Round(P_links(0), 4)
                            P_links(1) = Math.Round(P_links(1), 4)
                            P_links_o(0) = Math.Round(P_links_o(0), 4)
                            P_links_o(1) = Math.Round(P_links_o(1), 4)
                        End If

                        ' This dimension runs from the point on entry 1 to the inner lower end
                        ' P_links, on the inner line.
                        epdim = myDoc.ModelSpace.AddDimRotated(P_links_o, P_links, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                        epdim.Layer = BemLayer
                        ObjColl_Liste.Add(epdim)
                    Else

                        Dim ZS1Hex As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
                        Dim oben_rechts As String = fmlist(1)(14)
                        oben_rechts = Replace(oben_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        oben_links = Convert.ToDouble(oben_rechts)
                        Dim unten_rechts As String = fmlist(1)(2)
                        unten_rechts = Replace(unten_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        unten_links = Convert.ToDouble(unten_rechts)
                        oben_links = Math.Round(oben_links, 4)
                        unten_links = Math.Round(unten_links, 4)

                        ' Punkt links oben
                        P_links_o(0) = P_unten_rechts(0)
                        P_links_o(1) = oben_links - unten_links / 2
                        P_links_o(2) = P_unten_rechts(2)

                        If Not bksw Then
                            ' BKS 
                            P_links = myDoc.Utility().TranslateCoordinates(P_links, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            P_links_o = myDoc.Utility().TranslateCoordinates(P_links_o, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            P_links(0) = Math.Round(P_links(0), 4)
                            P_links(1) = Math.Round(P_links(1), 4)
                            P_links_o(0) = Math.Round(P_links_o(0), 4)
                            P_links_o(1) = Math.Round(P_links_o(1), 4)
                        End If

                        epdim = myDoc.ModelSpace.AddDimRotated(P_links_o, P_links, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                        epdim.Layer = BemLayer
                        ObjColl_Liste.Add(epdim)

                    End If
                    ' The second to last entry gets the same near-zero test and the same plus or
                    ' minus half of field 2 rule, for P_rechts_o.
                    If fmlist(Anz - 1)(10) >= 320 And fmlist(Anz - 1)(10) <= 360 Or fmlist(Anz - 1)(10) >= 0 And fmlist(Anz - 1)(10) <= 40 Then
                        ' *******************************************
                        ' Fall Profil vom feld 1 Listentyp 1 (Links)
                        ' *******************************************

                        Dim ZS1Hex As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
                        Dim oben_rechts As String = fmlist(Anz - 1)(14)
                        oben_rechts = Replace(oben_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        oben_links = Convert.ToDouble(oben_rechts)
                        Dim unten_rechts As String = fmlist(Anz - 1)(2)
                        unten_rechts = Replace(unten_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        unten_links = Convert.ToDouble(unten_rechts)
                        oben_links = Math.Round(oben_links, 4)
                        unten_links = Math.Round(unten_links, 4)


                        ' Punkt links oben
                        P_rechts_o(0) = P_unten_rechts(0)
                        P_rechts_o(1) = oben_links + unten_links / 2
                        P_rechts_o(2) = P_unten_rechts(2)

                        If Not bksw Then
                            ' BKS 
                            P_rechts = myDoc.Utility().TranslateCoordinates(P_rechts, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            ' As with P_links above, P_rechts is translated only in this block for
                            ' mirrored codes.
                            P_rechts_o = myDoc.Utility().TranslateCoordinates(P_rechts_o, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            P_rechts(0) = Math.Round(P_rechts(0), 4)
                            P_rechts(1) = Math.Round(P_rechts(1), 4)
                            P_rechts_o(0) = Math.Round(P_rechts_o(0), 4)
                            P_rechts_o(1) = Math.Round(P_rechts_o(1), 4)
                        End If

                        ' In the near-zero case this dimension is added even when the list has
                        ' only two entries.
                        bdim = myDoc.ModelSpace.AddDimRotated(P_rechts, P_rechts_o, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                        bdim.Layer = BemLayer
                        ObjColl_Liste.Add(bdim)

                    Else

                        Dim ZS1Hex As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
                        Dim oben_rechts As String = fmlist(Anz - 1)(14)
                        oben_rechts = Replace(oben_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        oben_links = Convert.ToDouble(oben_rechts)
                        Dim unten_rechts As String = fmlist(Anz - 1)(2)
                        unten_rechts = Replace(unten_rechts, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
                        unten_links = Convert.ToDouble(unten_rechts)
                        oben_links = Math.Round(oben_links, 4)
                        unten_links = Math.Round(unten_links, 4)

                        P_rechts_o(0) = P_unten_rechts(0)
                        P_rechts_o(1) = oben_links - unten_links / 2
                        P_rechts_o(2) = P_unten_rechts(2)

                        If Not bksw Then
                            ' BKS 
                            P_rechts = myDoc.Utility().TranslateCoordinates(P_rechts, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            P_rechts_o = myDoc.Utility().TranslateCoordinates(P_rechts_o, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            P_rechts(0) = Math.Round(P_rechts(0), 4)
                            P_rechts(1) = Math.Round(P_rechts(1), 4)
                            P_rechts_o(0) = Math.Round(P_rechts_o(0), 4)
                            P_rechts_o(1) = Math.Round(P_rechts_o(1), 4)
                        End If

                        ' Outside the near-zero case this dimension needs more than two entries.
                        ' With exactly two, P_rechts and P_rechts_o are still computed and
                        ' translated, but nothing is drawn.
                        If fmlist.Count > 2 Then
                            bdim = myDoc.ModelSpace.AddDimRotated(P_rechts, P_rechts_o, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                            bdim.Layer = BemLayer
                            ObjColl_Liste.Add(bdim)
                        End If
                    End If

                Catch ex As Exception
                End Try

            End If
            ' ****************************************************
        End If

        ' This final block translates the overall end points and BAuPunkt, then adds the overall
        ' dimension and the two end dimensions. Any exception here is shown in a system-modal
        ' message box and ends the block, but the method still groups whatever was already
        ' collected.
        Try
            If Not bksw Then
                ' BKS 
                P_unten_rechts = myDoc.Utility().TranslateCoordinates(P_unten_rechts, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                P_oben_rechts = myDoc.Utility().TranslateCoordinates(P_oben_rechts, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                BAuPunkt = myDoc.Utility().TranslateCoordinates(BAuPunkt, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                P_unten_rechts(0) = Math.Round(P_unten_rechts(0), 4)
                P_unten_rechts(1) = Math.Round(P_unten_rechts(1), 4)
                P_oben_rechts(0) = Math.Round(P_oben_rechts(0), 4)
                P_oben_rechts(1) = Math.Round(P_oben_rechts(1), 4)
                BAuPunkt(0) = Math.Round(BAuPunkt(0), 4)
                BAuPunkt(1) = Math.Round(BAuPunkt(1), 4)
                ' P_links and P_rechts are translated here only for non-mirrored codes; for
                ' mirrored codes the block above already translated them.
                If Not arrFct.Contains(Fct) Then
                    P_links = myDoc.Utility().TranslateCoordinates(P_links, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                    P_rechts = myDoc.Utility().TranslateCoordinates(P_rechts, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                    P_links(0) = Math.Round(P_links(0), 4)
                    P_links(1) = Math.Round(P_links(1), 4)
                    P_rechts(0) = Math.Round(P_rechts(0), 4)
                    P_rechts(1) = Math.Round(P_rechts(1), 4)
                End If
            End If

            ' The overall dimension spans the two end points from the profile records and lies at
            ' BAuPunkt on the outer line. With the earlier example it measures 200 units.
            obdim2 = myDoc.ModelSpace.AddDimRotated(P_unten_rechts, P_oben_rechts, BAuPunkt, Trigo.DegToRad(90 + BKSWinkel))
            obdim2.Layer = BemLayer
            ObjColl_Liste.Add(obdim2)

            ' With at least two entries, the two end dimensions close the chain on the inner line
            ' at AP_Txt: one from the lower end point to P_links, one from P_rechts to the upper
            ' end point.
            If fmlist.Count >= 2 Then
                obdim = myDoc.ModelSpace.AddDimRotated(P_unten_rechts, P_links, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                obdim.Layer = BemLayer
                ObjColl_Liste.Add(obdim)

                xbdim = myDoc.ModelSpace.AddDimRotated(P_rechts, P_oben_rechts, AP_Txt, Trigo.DegToRad(90 + BKSWinkel))
                xbdim.Layer = BemLayer
                ObjColl_Liste.Add(xbdim)

            End If

        Catch ex As Exception
            ' Err.Description holds the message of the exception just caught.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try


        ' The list is copied into a typed entity array for AppendItems. With no collected
        ' dimension the upper bound is -1 and the array is empty.
        ObjColl = New AcadEntity(ObjColl_Liste.Count - 1) {}

        For i = 0 To ObjColl_Liste.Count - 1
            ObjColl(i) = ObjColl_Liste(i)
        Next

        ' ****************************************************

        AcGrpSection.AppendItems(ObjColl)
        ' The group is updated once, after all new members have been appended together.
        AcGrpSection.Update()

        ' BKSWinkel is overwritten with its radian value only after every dimension has used it in
        ' degrees. Any code that reads the field after this call gets radians, so this step has to
        ' stay after the last AddDimRotated.
        BKSWinkel = Trigo.DegToRad(BKSWinkel)

    End Sub

    Private Function MassWert(ByVal sWert As String) As Double
        Dim ZS1Hex As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
        sWert = Replace(sWert, ".", ZS1Hex, 1, -1, CompareMethod.Binary)
        Return Math.Round(Convert.ToDouble(sWert), 4)
    End Function

End Class
