' Draws the vertical dimensions of one section in the ZWCAD model space. Heights come from string
' records (Profil1, Profil2, bData and each entry of ObjDimList), parsed after swapping "." for
' the current culture's decimal separator, and each record's field 10 picks the formula: 140 to
' 220 versus 320 to 360 or 0 to 40. All measured points share one X from Px(0) and are built in
' UCS, then translated to world when bksw is False. The result is one main dimension on an outer
' line, plus either per-entry and per-pair dimensions or a three-part chain on an inner line, all
' appended to AcGrpSection. BKSWinkel must hold degrees on entry, since the method converts it to
' radians at the end.
#Region "usings"

Imports System.Windows.Forms
Imports ZWCAD

#End Region 'usings

Partial Public Class clsSection
    Inherits UserControl


#Region "Methods"

    ''' <summary>
    ''' bData supplies the base reading at index bL, the outer line height at index 14 and an offset
    ''' at index 2. Px(0) is the one X coordinate shared by every measured point, so each dimension
    ''' spans only a height difference. bL selects the same field in Profil1, Profil2 and each
    ''' ObjDimList entry, and every dimension created gets BemLayer as its layer.
    ''' </summary>
    Private Sub DimensionVertikal_Licht(ByVal bData() As String, ByVal Px() As Double, ByVal bL As Integer, ByVal BemLayer As String)
        Dim Höhe As Double
        Dim BodenhöheProfil2 As Double
        Dim Änd As Boolean
        ' EckpunktSohle and EckpunktW are the two ends of the main dimension. The AF and AS points
        ' are built from them and from the segment records, all in UCS first.
        Dim EckpunktSohle(2) As Double
        Dim AS1(2) As Double
        Dim AS2(2) As Double
        Dim EckpunktW(2) As Double
        Dim ObenLinksPunktAS(2) As Double
        Dim ObenRechtsPunktAS(2) As Double
        Dim SLMittePunktP1(2) As Double
        Dim ObenLinksPunktAF(2) As Double
        Dim ObenRechtsPunktAF(2) As Double
        Dim WBreiteMittePunkt(2) As Double
        Dim d1 As ZcadDimension = Nothing
        Dim d2 As ZcadDimension = Nothing
        Dim d3 As ZcadDimension = Nothing
        Dim d4 As ZcadDimension = Nothing
        Dim d5 As ZcadDimension = Nothing
        Dim newobj As ZcadDimension
        Dim adl() As ZcadEntity
        ' bemcol collects every dimension in creation order, so they can be added to the section
        ' group in one call at the end.
        Dim bemcol As ArrayList
        Dim objcol As ArrayList
        Dim P1aP2 As Double
        Dim qs As Integer
        Dim i As Integer
        Dim Wert1 As Double
        Dim Wert2 As Double
        Dim Wert3 As Double
        Dim Wert4 As Double
        Dim Breite1 As Double
        Dim Breite2 As Double
        Dim sBreite1 As String
        Dim sBreite2 As String
        Dim sAusrichtung As String
        Dim Kellbreite As Double


        ' objcol refers to the same ArrayList as ObjDimList, not a copy. Its Count decides the
        ' mode: more than 2 entries gives one dimension per entry plus one per adjacent pair, and
        ' exactly 2 gives a three-part chain.
        objcol = ObjDimList
        Dim DimScale As Double
        ' GetVariable returns an Object, and multiplying by 1.0 turns it into a Double. It scales
        ' the fixed offsets 42 and 7 below; with DIMSCALE 2 they become 84 and 14.
        DimScale = 1.0 * myDoc.GetVariable("DIMSCALE")
        ReDim adl(0)
        bemcol = New ArrayList

        ' This difference is replaced by the base-height difference computed further down before
        ' it is read.
        P1aP2 = Profil1(bL) - Profil2(bL)

        ' Empty width strings leave the width at 0, so a missing Pa4 or Pa5 value adds no offset.
        sBreite1 = Pa4(0)
        sBreite2 = Pa5(0)
        sAusrichtung = Profil1(7)
        Breite1 = 0
        Breite2 = 0
        If sBreite1 <> "" Then Breite1 = Convert.ToDouble(sBreite1)
        If sBreite2 <> "" Then Breite2 = Convert.ToDouble(sBreite2)

        Kellbreite = 0
        ' Profil1(7) = "1" takes half of Breite2, anything else half of Breite1; e.g. Breite2 0.8
        ' gives 0.4. This half-width only shifts the outer dimension line, and only while
        ' CentreAlign is True.
        If sAusrichtung = "1" Then
            Kellbreite = Breite2 / 2
        Else
            Kellbreite = Breite1 / 2
        End If

        'H1 aus Segmente
        If Convert.ToDouble(Profil1(10)) >= 140 And Convert.ToDouble(Profil1(10)) <= 220 Then
            Höhe = Convert.ToDouble(Replace(Profil1(14), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
        End If

        'H1 aus Breite/ Höhe
        If (Convert.ToDouble(Profil1(10)) >= 320 And Convert.ToDouble(Profil1(10)) <= 360) Or (Convert.ToDouble(Profil1(10)) >= 0 And Convert.ToDouble(Profil1(10)) <= 40) Then
            ' The range 320 to 360 or 0 to 40 adds field 2 to field 14; e.g. 40 and 3 give Höhe
            ' 43.
            Dim DecimalSeparator As String
            DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim sBreite As String
            Dim sHöhe As String

            sHöhe = Profil1(14)
            sHöhe = Replace(sHöhe, ".", DecimalSeparator)
            Wert1 = Convert.ToDouble(sHöhe)

            sBreite = Profil1(2)
            sBreite = Replace(sBreite, ".", DecimalSeparator)
            Wert2 = Convert.ToDouble(sBreite)

            ' Math.Round rounds to 4 decimals with banker's rounding at exact midpoints. The same
            ' rounding is applied to every parsed value and translated coordinate below.
            Wert1 = Math.Round(Wert1, 4)
            Wert2 = Math.Round(Wert2, 4)

            Höhe = Wert1 + Wert2
        End If

        'AF2 aus Breite/ Höhe
        If (Convert.ToDouble(Profil2(10)) >= 320 And Convert.ToDouble(Profil2(10)) <= 360) Or (Convert.ToDouble(Profil2(10)) >= 0 And Convert.ToDouble(Profil2(10)) <= 40) Then

            ' For Profil2, the range 320 to 360 or 0 to 40 sets Änd True, which later raises
            ' EckpunktSohle by Profil2(2). Field 14 becomes the base height in both ranges.
            BodenhöheProfil2 = Convert.ToDouble(Replace(Profil2(14), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            Änd = True

        End If

        'AF2 aus Segmente
        If Convert.ToDouble(Profil2(10)) >= 140 And Convert.ToDouble(Profil2(10)) <= 220 Then

            ' The range 140 to 220 takes the same field 14 but sets Änd False. If Profil2(10) is
            ' in neither range, BodenhöheProfil2 stays 0 and Änd keeps its default False.
            Dim DecimalSeparator As String
            DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim Segmente As String
            Dim Längebin As String

            Segmente = Profil2(14)
            Segmente = Replace(Segmente, ".", DecimalSeparator)
            Wert1 = Convert.ToDouble(Segmente)

            Längebin = Profil2(2)
            Längebin = Replace(Längebin, ".", DecimalSeparator)
            Wert2 = Convert.ToDouble(Längebin)

            Wert1 = Math.Round(Wert1, 4)
            Wert2 = Math.Round(Wert2, 4)

            BodenhöheProfil2 = Wert1
            Änd = False

        End If

        ' This is the difference of the two base heights; e.g. BodenhöheProfil2 50 and Höhe 40
        ' give 10, which lowers EckpunktW below.
        P1aP2 = BodenhöheProfil2 - Höhe

        ' Both branches put the two main points at X = Px(0). They differ only in whether
        ' EckpunktSohle adds Profil2(2) to the base reading bData(bL).
        If Änd = True Then
            EckpunktSohle(0) = Px(0)

            EckpunktSohle(0) = Math.Round(EckpunktSohle(0), 4)
            'Sohle
            Dim DecimalSeparator As String
            DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim rSOHLH As String
            rSOHLH = bData(bL)
            rSOHLH = Replace(rSOHLH, ".", DecimalSeparator)
            Wert1 = Convert.ToDouble(rSOHLH)
            'Profil 2
            Dim sP2Höhe As String
            sP2Höhe = Profil2(2)
            sP2Höhe = Replace(sP2Höhe, ".", DecimalSeparator)
            Wert2 = Convert.ToDouble(sP2Höhe)
            'Profil 1
            Dim HMHL22 As String
            HMHL22 = Profil1(2)
            HMHL22 = Replace(HMHL22, ".", DecimalSeparator)
            Wert3 = Convert.ToDouble(HMHL22)

            Wert1 = Math.Round(Wert1, 4)
            Wert2 = Math.Round(Wert2, 4)
            Wert3 = Math.Round(Wert3, 4)
            ' Example: bData(bL) 100 and Profil2(2) 2 give Y 102.
            EckpunktSohle(1) = Wert1 + Wert2
            EckpunktSohle(2) = 0

            'Oberkante vom Fundament ist gleich der Sohle - Profil Überhang ober der Sohle
            EckpunktW(0) = Px(0)
            EckpunktW(0) = Math.Round(EckpunktW(0), 4)
            ' EckpunktW Y is the base reading minus P1aP2 minus Profil1(2); with 100, 10 and 3 it
            ' is 87.
            EckpunktW(1) = Wert1 - P1aP2 - Wert3
            EckpunktW(2) = 0

        Else
            EckpunktSohle(0) = Px(0)

            EckpunktSohle(0) = Math.Round(EckpunktSohle(0), 4)
            'Sohle
            Dim DecimalSeparator As String
            DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim rSOHLH As String
            rSOHLH = bData(bL)
            rSOHLH = Replace(rSOHLH, ".", DecimalSeparator)
            Wert1 = Convert.ToDouble(rSOHLH)
            'Profil 2 
            Dim sP2Höhe As String
            sP2Höhe = Profil2(2)
            sP2Höhe = Replace(sP2Höhe, ".", DecimalSeparator)
            Wert2 = Convert.ToDouble(sP2Höhe)
            'Profil 1
            Dim HMHL22 As String
            HMHL22 = Profil1(2)
            HMHL22 = Replace(HMHL22, ".", DecimalSeparator)
            Wert3 = Convert.ToDouble(HMHL22)

            Wert1 = Math.Round(Wert1, 4)
            Wert2 = Math.Round(Wert2, 4)
            Wert3 = Math.Round(Wert3, 4)

            ' Without Änd the lower point sits exactly on the base reading, e.g. 100.
            EckpunktSohle(1) = Wert1
            EckpunktSohle(2) = 0

            'Oberkante vom Fundament ist gleich der Sohle - Profil Überhang ober der Sohle
            EckpunktW(0) = Px(0)
            EckpunktW(0) = Math.Round(EckpunktW(0), 4)
            EckpunktW(1) = Wert1 - P1aP2 - Wert3
            EckpunktW(2) = 0
        End If

        ' SLDirections picks the side. True places both dimension lines at smaller X than Px(0),
        ' and False mirrors them to larger X. The outer line is 42 scaled units plus Kellbreite
        ' from Px(0), and the inner one is 7 scaled units back toward the profile.
        If SLDirections = True Then

            Dim DecimalSeparator As String
            DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim rSL As String
            ' bData(14) gives the Y of the outer dimension line's location point.
            rSL = bData(14)
            rSL = Replace(rSL, ".", DecimalSeparator)
            Dim SL As Double
            SL = Convert.ToDouble(rSL)

            SL = Math.Round(SL, 4)

            ' Clearing Kellbreite here means the half-width shift applies only when CentreAlign is
            ' True.
            If CentreAlign = False Then Kellbreite = 0
            ' Example: Px(0) 10, DIMSCALE 1 and Kellbreite 0.5 give X -32.5, and the inner line
            ' then lies at -25.5.
            SLMittePunktP1(0) = (Px(0) - ((42) * DimScale) - Kellbreite)
            SLMittePunktP1(0) = Math.Round(SLMittePunktP1(0), 4)
            SLMittePunktP1(1) = SL
            SLMittePunktP1(2) = 0

            WBreiteMittePunkt(0) = SLMittePunktP1(0) + (7 * DimScale)
            WBreiteMittePunkt(0) = Math.Round(WBreiteMittePunkt(0), 4)
            WBreiteMittePunkt(1) = SLMittePunktP1(1)
            WBreiteMittePunkt(2) = SLMittePunktP1(2)

            If bksw = False Then
                ' The inner line location is translated to world right away because the segment
                ' loops below pass it to AddDimRotated before the Try block; the outer one is
                ' translated only there. TranslateCoordinates returns a new array that replaces
                ' the variable.
                WBreiteMittePunkt = myDoc.Utility.TranslateCoordinates(WBreiteMittePunkt, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                WBreiteMittePunkt(0) = Math.Round(WBreiteMittePunkt(0), 4)
                WBreiteMittePunkt(1) = Math.Round(WBreiteMittePunkt(1), 4)

            End If
        Else

            Dim DecimalSeparator As String
            DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim rSL As String
            rSL = bData(14)
            rSL = Replace(rSL, ".", DecimalSeparator)
            Dim SL As Double
            SL = Convert.ToDouble(rSL)

            SL = Math.Round(SL, 4)

            If CentreAlign = False Then Kellbreite = 0
            ' This mirrors the other branch: Px(0) 10, DIMSCALE 1 and Kellbreite 0.5 give 52.5,
            ' with the inner line at 45.5.
            SLMittePunktP1(0) = (Px(0) + ((42) * DimScale) + Kellbreite)
            SLMittePunktP1(0) = Math.Round(SLMittePunktP1(0), 4)
            SLMittePunktP1(1) = SL
            SLMittePunktP1(2) = 0

            WBreiteMittePunkt(0) = SLMittePunktP1(0) - (7 * DimScale)
            WBreiteMittePunkt(0) = Math.Round(WBreiteMittePunkt(0), 4)
            WBreiteMittePunkt(1) = SLMittePunktP1(1)
            WBreiteMittePunkt(2) = SLMittePunktP1(2)

            If bksw = False Then
                WBreiteMittePunkt = myDoc.Utility.TranslateCoordinates(WBreiteMittePunkt, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                WBreiteMittePunkt(0) = Math.Round(WBreiteMittePunkt(0), 4)
                WBreiteMittePunkt(1) = Math.Round(WBreiteMittePunkt(1), 4)

            End If
        End If

        'AF1 aus Segmente
        If Profil1(10) >= 140 And Profil1(10) <= 220 Then
            ' Profil1(10) is compared here without Convert, relying on implicit string-to-number
            ' conversion. In 140 to 220 the upper-left point is offset from EckpunktW by
            ' Profil1(2): down when objcol has more than 2 entries, up otherwise. If neither range
            ' matches, ObenLinksPunktAF stays at 0,0,0.
            If objcol.Count > 2 Then
                Dim DecimalSeparator As String
                DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim Segmente As String

                Segmente = Profil1(2)
                Segmente = Replace(Segmente, ".", DecimalSeparator)
                Wert1 = Convert.ToDouble(Segmente)
                Wert1 = Math.Round(Wert1, 4)

                ObenLinksPunktAF(0) = EckpunktW(0)
                ObenLinksPunktAF(1) = EckpunktW(1) - Wert1
                ObenLinksPunktAF(2) = EckpunktW(2)
            Else
                Dim DecimalSeparator As String
                DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim Segmente As String

                Segmente = Profil1(2)
                Segmente = Replace(Segmente, ".", DecimalSeparator)
                Wert1 = Convert.ToDouble(Segmente)
                Wert1 = Math.Round(Wert1, 4)

                ObenLinksPunktAF(0) = EckpunktW(0)
                ObenLinksPunktAF(1) = EckpunktW(1) + Wert1
                ObenLinksPunktAF(2) = EckpunktW(2)
            End If

            'AF1 aus Breite/ Höhe
        ElseIf Profil1(10) >= 320 And Profil1(10) <= 360 Or Profil1(10) >= 0 And Profil1(10) <= 40 Then

            ' In 320 to 360 or 0 to 40 the point is always Profil1(2) above EckpunktW; e.g. 87 and
            ' 3 give 90.
            Dim DecimalSeparator As String
            DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim Segmente As String

            Segmente = Profil1(2)
            Segmente = Replace(Segmente, ".", DecimalSeparator)
            Wert1 = Convert.ToDouble(Segmente)
            Wert1 = Math.Round(Wert1, 4)

            ObenLinksPunktAF(0) = EckpunktW(0)
            ObenLinksPunktAF(1) = EckpunktW(1) + Wert1
            ObenLinksPunktAF(2) = EckpunktW(2)

        End If

        'AF2 aus Segmente
        If Profil2(10) >= 140 And Profil2(10) <= 220 Then
            ' The upper-right point is offset from EckpunktSohle: in 140 to 220 it goes up by
            ' Profil2(2) when objcol has more than 2 entries, and down otherwise. The two AF
            ' points are drawn only in the three-part chain used when objcol has exactly 2
            ' entries.
            If objcol.Count > 2 Then
                Dim DecimalSeparator As String
                DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim Segmente As String

                Segmente = Profil2(2)
                Segmente = Replace(Segmente, ".", DecimalSeparator)
                Wert1 = Convert.ToDouble(Segmente)
                Wert1 = Math.Round(Wert1, 4)

                ObenRechtsPunktAF(0) = EckpunktSohle(0)
                ObenRechtsPunktAF(1) = EckpunktSohle(1) + Wert1
                ObenRechtsPunktAF(2) = EckpunktSohle(2)
            Else
                Dim DecimalSeparator As String
                DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim Segmente As String

                Segmente = Profil2(2)
                Segmente = Replace(Segmente, ".", DecimalSeparator)
                Wert1 = Convert.ToDouble(Segmente)
                Wert1 = Math.Round(Wert1, 4)

                ObenRechtsPunktAF(0) = EckpunktSohle(0)
                ObenRechtsPunktAF(1) = EckpunktSohle(1) - Wert1
                ObenRechtsPunktAF(2) = EckpunktSohle(2)
            End If

            'AF2 aus Breite/ Höhe
        ElseIf Profil2(10) >= 320 And Profil2(10) <= 360 Or Profil2(10) >= 0 And Profil2(10) <= 40 Then

            Dim DecimalSeparator As String
            DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim Bodenhöhebin As String

            ' In 320 to 360 or 0 to 40 the offset comes from bData(2), not Profil2(2), and always
            ' goes down; e.g. 102 and 4 give 98.
            Bodenhöhebin = bData(2)
            Bodenhöhebin = Replace(Bodenhöhebin, ".", DecimalSeparator)
            Wert1 = Convert.ToDouble(Bodenhöhebin)
            Wert1 = Math.Round(Wert1, 4)

            ObenRechtsPunktAF(0) = EckpunktSohle(0)
            ObenRechtsPunktAF(1) = EckpunktSohle(1) - Wert1
            ObenRechtsPunktAF(2) = EckpunktSohle(2)
        End If

        'Maßerstellung AW1, W2
        For qs = 0 To objcol.Count - 1
            ' The loop visits every entry but draws only when objcol has more than 2 entries. Each
            ' entry is an indexable record read late-bound as objcol(qs)(n), and its own field 10
            ' chooses between the two formulas. All these dimensions go on the inner line.
            If objcol.Count > 2 Then

                If Convert.ToDouble(objcol(qs)(10)) >= 320 And Convert.ToDouble(objcol(qs)(10)) <= 360 Or Convert.ToDouble(objcol(qs)(10)) >= 0 And Convert.ToDouble(objcol(qs)(10)) <= 40 Then

                    Dim DecimalSeparator As String
                    DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    Dim Segment22 As String
                    Dim Segment33 As String

                    Segment22 = objcol(qs)(2)
                    Segment22 = Replace(Segment22, ".", DecimalSeparator)
                    Wert1 = Convert.ToDouble(Segment22)

                    Segment33 = objcol(qs)(bL)
                    Segment33 = Replace(Segment33, ".", DecimalSeparator)
                    Wert2 = Convert.ToDouble(Segment33)

                    Wert1 = Math.Round(Wert1, 4)
                    Wert2 = Math.Round(Wert2, 4)

                    ' For an entry in 320 to 360 or 0 to 40, the dimension runs from its field bL
                    ' up by its field 2; e.g. 95 and 1.5 give 95 to 96.5. Both points keep X =
                    ' Px(0) in UCS.
                    AS1(0) = EckpunktSohle(0)
                    AS1(1) = Wert2
                    AS1(2) = EckpunktSohle(2)

                    AS2(0) = EckpunktW(0)
                    AS2(1) = AS1(1) + Wert1
                    AS2(2) = EckpunktW(2)


                    ' Points are built in UCS and translated only when bksw is False. X and Y are
                    ' rounded again after translation.
                    If bksw = False Then
                        AS1 = myDoc.Utility.TranslateCoordinates(AS1, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                        AS2 = myDoc.Utility.TranslateCoordinates(AS2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                        AS1(0) = Math.Round(AS1(0), 4)
                        AS1(1) = Math.Round(AS1(1), 4)
                        AS2(0) = Math.Round(AS2(0), 4)
                        AS2(1) = Math.Round(AS2(1), 4)

                    End If

                    ' Rotation is 90 degrees plus BKSWinkel, converted to radians, so the
                    ' dimension measures along the direction turned 90 degrees from that angle,
                    ' which is the height between the two points. BKSWinkel must still be in
                    ' degrees here.
                    d4 = myDoc.ModelSpace.AddDimRotated(AS1, AS2, WBreiteMittePunkt, Trigo.DegToRad(90 + BKSWinkel))
                    d4.Layer = BemLayer
                    bemcol.Add(d4)


                Else

                    Dim DecimalSeparator As String
                    DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    Dim Segment22 As String
                    Dim Segment33 As String

                    Segment22 = objcol(qs)(14)
                    Segment22 = Replace(Segment22, ".", DecimalSeparator)
                    Wert1 = Convert.ToDouble(Segment22)

                    Segment33 = objcol(qs)(2)
                    Segment33 = Replace(Segment33, ".", DecimalSeparator)
                    Wert2 = Convert.ToDouble(Segment33)

                    Wert1 = Math.Round(Wert1, 4)
                    Wert2 = Math.Round(Wert2, 4)

                    ' For any other field 10, the dimension runs from field 14 down by field 2;
                    ' e.g. 60 and 2 give 60 to 58.
                    AS1(0) = EckpunktSohle(0)
                    AS1(1) = Wert1
                    AS1(2) = EckpunktSohle(2)

                    AS2(0) = EckpunktW(0)
                    AS2(1) = AS1(1) - Wert2
                    AS2(2) = EckpunktW(2)

                    If bksw = False Then
                        AS1 = myDoc.Utility.TranslateCoordinates(AS1, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                        AS2 = myDoc.Utility.TranslateCoordinates(AS2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                        AS1(0) = Math.Round(AS1(0), 4)
                        AS1(1) = Math.Round(AS1(1), 4)
                        AS2(0) = Math.Round(AS2(0), 4)
                        AS2(1) = Math.Round(AS2(1), 4)

                    End If

                    d4 = myDoc.ModelSpace.AddDimRotated(AS1, AS2, WBreiteMittePunkt, Trigo.DegToRad(90 + BKSWinkel))
                    d4.Layer = BemLayer
                    bemcol.Add(d4)

                End If
            End If
        Next qs

        ' After the For loop VB leaves qs at objcol.Count (one past the last index), or at 0 when
        ' the list is empty. This test therefore equals objcol.Count > 2.
        If qs > 2 Then
            ' This loop walks adjacent pairs, and the bound Count - 2 keeps qs + 1 inside the
            ' list. Each pair yields one dimension between a point of the next entry
            ' (ObenLinksPunktAS) and a point of the current one (ObenRechtsPunktAS), chosen by the
            ' field 10 of both entries.
            For qs = 0 To objcol.Count - 2
                If Convert.ToDouble(objcol(qs)(10)) >= 320 And Convert.ToDouble(objcol(qs)(10)) <= 360 Or Convert.ToDouble(objcol(qs)(10)) >= 0 And Convert.ToDouble(objcol(qs)(10)) <= 40 Then
                    If Convert.ToDouble(objcol(qs + 1)(10)) >= 320 And Convert.ToDouble(objcol(qs + 1)(10)) <= 360 Or Convert.ToDouble(objcol(qs + 1)(10)) >= 0 And Convert.ToDouble(objcol(qs + 1)(10)) <= 40 Then

                        Dim DecimalSeparator As String
                        DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        Dim sNächsteHöhe As String
                        Dim sHöhe As String
                        Dim sSegment As String

                        sNächsteHöhe = objcol(qs + 1)(14)
                        sNächsteHöhe = Replace(sNächsteHöhe, ".", DecimalSeparator)
                        Wert1 = Convert.ToDouble(sNächsteHöhe)

                        sHöhe = objcol(qs)(14)
                        sHöhe = Replace(sHöhe, ".", DecimalSeparator)
                        Wert2 = Convert.ToDouble(sHöhe)

                        sSegment = objcol(qs)(2)
                        sSegment = Replace(sSegment, ".", DecimalSeparator)
                        Wert3 = Convert.ToDouble(sSegment)

                        Wert1 = Math.Round(Wert1, 4)
                        Wert2 = Math.Round(Wert2, 4)
                        Wert3 = Math.Round(Wert3, 4)

                        ' When both entries are in 320 to 360 or 0 to 40, next field 14 is
                        ' measured against current field 14 plus field 2; e.g. 70 against 60 + 5 =
                        ' 65.
                        ObenLinksPunktAS(0) = EckpunktSohle(0)
                        ObenLinksPunktAS(1) = Wert1
                        ObenLinksPunktAS(2) = EckpunktSohle(2)

                        ObenRechtsPunktAS(0) = EckpunktSohle(0)
                        ObenRechtsPunktAS(1) = Wert2 + Wert3
                        ObenRechtsPunktAS(2) = EckpunktSohle(2)

                        If bksw = False Then
                            ObenLinksPunktAS = myDoc.Utility.TranslateCoordinates(ObenLinksPunktAS, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            ObenRechtsPunktAS = myDoc.Utility.TranslateCoordinates(ObenRechtsPunktAS, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            ObenLinksPunktAS(0) = Math.Round(ObenLinksPunktAS(0), 4)
                            ObenLinksPunktAS(1) = Math.Round(ObenLinksPunktAS(1), 4)
                            ObenRechtsPunktAS(0) = Math.Round(ObenRechtsPunktAS(0), 4)
                            ObenRechtsPunktAS(1) = Math.Round(ObenRechtsPunktAS(1), 4)
                        End If

                        d5 = myDoc.ModelSpace.AddDimRotated(ObenLinksPunktAS, ObenRechtsPunktAS, WBreiteMittePunkt, Trigo.DegToRad(90 + BKSWinkel))
                        d5.Layer = BemLayer
                        bemcol.Add(d5)
                    Else

                        Dim DecimalSeparator As String
                        DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        Dim sNächsteHöhe As String
                        Dim sNächstesSegment As String
                        Dim sHöhe As String
                        Dim sSegment As String

                        sNächsteHöhe = objcol(qs + 1)(14)
                        sNächsteHöhe = Replace(sNächsteHöhe, ".", DecimalSeparator)
                        Wert1 = Convert.ToDouble(sNächsteHöhe)

                        sNächstesSegment = objcol(qs + 1)(2)
                        sNächstesSegment = Replace(sNächstesSegment, ".", DecimalSeparator)
                        Wert2 = Convert.ToDouble(sNächstesSegment)

                        sHöhe = objcol(qs)(14)
                        sHöhe = Replace(sHöhe, ".", DecimalSeparator)
                        Wert3 = Convert.ToDouble(sHöhe)

                        sSegment = objcol(qs)(2)
                        sSegment = Replace(sSegment, ".", DecimalSeparator)
                        Wert4 = Convert.ToDouble(sSegment)

                        Wert1 = Math.Round(Wert1, 4)
                        Wert2 = Math.Round(Wert2, 4)
                        Wert3 = Math.Round(Wert3, 4)
                        Wert4 = Math.Round(Wert4, 4)

                        ObenLinksPunktAS(0) = EckpunktSohle(0)
                        ' When only the current entry is in range, the next point drops by the
                        ' next entry's field 2; e.g. 70 - 2 = 68 against 65.
                        ObenLinksPunktAS(1) = Wert1 - Wert2
                        ObenLinksPunktAS(2) = EckpunktSohle(2)

                        ObenRechtsPunktAS(0) = EckpunktSohle(0)
                        ObenRechtsPunktAS(1) = Wert3 + Wert4
                        ObenRechtsPunktAS(2) = EckpunktSohle(2)

                        If bksw = False Then
                            ObenLinksPunktAS = myDoc.Utility.TranslateCoordinates(ObenLinksPunktAS, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            ObenRechtsPunktAS = myDoc.Utility.TranslateCoordinates(ObenRechtsPunktAS, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            ObenLinksPunktAS(0) = Math.Round(ObenLinksPunktAS(0), 4)
                            ObenLinksPunktAS(1) = Math.Round(ObenLinksPunktAS(1), 4)
                            ObenRechtsPunktAS(0) = Math.Round(ObenRechtsPunktAS(0), 4)
                            ObenRechtsPunktAS(1) = Math.Round(ObenRechtsPunktAS(1), 4)
                        End If

                        d5 = myDoc.ModelSpace.AddDimRotated(ObenLinksPunktAS, ObenRechtsPunktAS, WBreiteMittePunkt, Trigo.DegToRad(90 + BKSWinkel))
                        d5.Layer = BemLayer
                        bemcol.Add(d5)
                    End If
                Else
                    ' When the current entry is outside the ranges, the raw field 10 values of
                    ' both entries are compared for equality rather than by range. Both points
                    ' then come from field bL.
                    If objcol(qs + 1)(10) = objcol(qs)(10) Then

                        Dim DecimalSeparator As String
                        DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        Dim sNächsteSohle As String
                        Dim sNächstesSegment As String
                        Dim sSohle As String
                        Dim sSegment As String

                        sNächsteSohle = objcol(qs + 1)(bL)
                        sNächsteSohle = Replace(sNächsteSohle, ".", DecimalSeparator)
                        Dim NächsteSohle As Double
                        NächsteSohle = Convert.ToDouble(sNächsteSohle)

                        sNächstesSegment = objcol(qs + 1)(2)
                        sNächstesSegment = Replace(sNächstesSegment, ".", DecimalSeparator)
                        Dim NächstesSegment As Double
                        NächstesSegment = Convert.ToDouble(sNächstesSegment)

                        sSohle = objcol(qs)(bL)
                        sSohle = Replace(sSohle, ".", DecimalSeparator)
                        Dim Sohle As Double
                        Sohle = Convert.ToDouble(sSohle)

                        sSegment = objcol(qs)(2)
                        sSegment = Replace(sSegment, ".", DecimalSeparator)
                        Dim Segment As Double
                        Segment = Convert.ToDouble(sSegment)

                        NächsteSohle = Math.Round(NächsteSohle, 4)
                        NächstesSegment = Math.Round(NächstesSegment, 4)
                        Sohle = Math.Round(Sohle, 4)
                        Segment = Math.Round(Segment, 4)

                        ObenLinksPunktAS(0) = EckpunktSohle(0)
                        ' With equal field 10 values, next field bL minus next field 2 is measured
                        ' against current field bL; e.g. 90 - 2 = 88 against 95.
                        ObenLinksPunktAS(1) = NächsteSohle - NächstesSegment
                        ObenLinksPunktAS(2) = EckpunktSohle(2)

                        ObenRechtsPunktAS(0) = EckpunktSohle(0)
                        ObenRechtsPunktAS(1) = Sohle
                        ObenRechtsPunktAS(2) = EckpunktSohle(2)

                        If bksw = False Then
                            ObenLinksPunktAS = myDoc.Utility.TranslateCoordinates(ObenLinksPunktAS, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            ObenRechtsPunktAS = myDoc.Utility.TranslateCoordinates(ObenRechtsPunktAS, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            ObenLinksPunktAS(0) = Math.Round(ObenLinksPunktAS(0), 4)
                            ObenLinksPunktAS(1) = Math.Round(ObenLinksPunktAS(1), 4)
                            ObenRechtsPunktAS(0) = Math.Round(ObenRechtsPunktAS(0), 4)
                            ObenRechtsPunktAS(1) = Math.Round(ObenRechtsPunktAS(1), 4)
                        End If

                        d5 = myDoc.ModelSpace.AddDimRotated(ObenLinksPunktAS, ObenRechtsPunktAS, WBreiteMittePunkt, Trigo.DegToRad(90 + BKSWinkel))
                        d5.Layer = BemLayer
                        bemcol.Add(d5)
                    Else

                        Dim DecimalSeparator As String
                        DecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        Dim sNächsteSohle As String
                        Dim sSohle As String

                        sNächsteSohle = objcol(qs + 1)(bL)
                        sNächsteSohle = Replace(sNächsteSohle, ".", DecimalSeparator)
                        Dim NächsteSohle As Double
                        NächsteSohle = Convert.ToDouble(sNächsteSohle)

                        sSohle = objcol(qs)(bL)
                        sSohle = Replace(sSohle, ".", DecimalSeparator)
                        Dim Sohle As Double
                        Sohle = Convert.ToDouble(sSohle)

                        NächsteSohle = Math.Round(NächsteSohle, 4)
                        Sohle = Math.Round(Sohle, 4)

                        ObenLinksPunktAS(0) = EckpunktSohle(0)
                        ' With different field 10 values, the two field bL values are measured
                        ' directly, e.g. 88 against 95.
                        ObenLinksPunktAS(1) = NächsteSohle
                        ObenLinksPunktAS(2) = EckpunktSohle(2)

                        ObenRechtsPunktAS(0) = EckpunktSohle(0)
                        ObenRechtsPunktAS(1) = Sohle
                        ObenRechtsPunktAS(2) = EckpunktSohle(2)

                        If bksw = False Then
                            ObenLinksPunktAS = myDoc.Utility.TranslateCoordinates(ObenLinksPunktAS, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            ObenRechtsPunktAS = myDoc.Utility.TranslateCoordinates(ObenRechtsPunktAS, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            ObenLinksPunktAS(0) = Math.Round(ObenLinksPunktAS(0), 4)
                            ObenLinksPunktAS(1) = Math.Round(ObenLinksPunktAS(1), 4)
                            ObenRechtsPunktAS(0) = Math.Round(ObenRechtsPunktAS(0), 4)
                            ObenRechtsPunktAS(1) = Math.Round(ObenRechtsPunktAS(1), 4)
                        End If

                        d5 = myDoc.ModelSpace.AddDimRotated(ObenLinksPunktAS, ObenRechtsPunktAS, WBreiteMittePunkt, Trigo.DegToRad(90 + BKSWinkel))
                        d5.Layer = BemLayer
                        bemcol.Add(d5)
                    End If
                End If
            Next qs
        End If


        ' Only the main and three-part dimensions are inside this Try. A failure in the segment
        ' loops above is not caught here.
        Try

            ' The main points and AF points are translated only now, after the loops. The loops
            ' copied X from the UCS values of EckpunktSohle and EckpunktW and translated their own
            ' points, so translating these earlier would apply the UCS-to-world step twice to
            ' those copies.
            If bksw = False Then
                EckpunktSohle = myDoc.Utility.TranslateCoordinates(EckpunktSohle, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                EckpunktW = myDoc.Utility.TranslateCoordinates(EckpunktW, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                SLMittePunktP1 = myDoc.Utility.TranslateCoordinates(SLMittePunktP1, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                ObenLinksPunktAF = myDoc.Utility.TranslateCoordinates(ObenLinksPunktAF, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                ObenRechtsPunktAF = myDoc.Utility.TranslateCoordinates(ObenRechtsPunktAF, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                EckpunktSohle(0) = Math.Round(EckpunktSohle(0), 4)
                EckpunktSohle(1) = Math.Round(EckpunktSohle(1), 4)
                EckpunktW(0) = Math.Round(EckpunktW(0), 4)
                EckpunktW(1) = Math.Round(EckpunktW(1), 4)
                SLMittePunktP1(0) = Math.Round(SLMittePunktP1(0), 4)
                SLMittePunktP1(1) = Math.Round(SLMittePunktP1(1), 4)
                ObenLinksPunktAF(0) = Math.Round(ObenLinksPunktAF(0), 4)
                ObenLinksPunktAF(1) = Math.Round(ObenLinksPunktAF(1), 4)
                ObenRechtsPunktAF(0) = Math.Round(ObenRechtsPunktAF(0), 4)
                ObenRechtsPunktAF(1) = Math.Round(ObenRechtsPunktAF(1), 4)
            End If

            'Dimensionierung H1 - H2
            newobj = myDoc.ModelSpace.AddDimRotated(EckpunktSohle, EckpunktW, SLMittePunktP1, Trigo.DegToRad(90 + BKSWinkel))
            ' The main dimension spans EckpunktSohle to EckpunktW on the outer line. With the
            ' example values above (Änd False) it measures from Y 100 to 87, a span of 13.
            newobj.Layer = BemLayer
            bemcol.Add(newobj)

            'Dimensionierung Segm 3 oder Würfel besteht aus 2 Segmente
            If objcol.Count = 2 Then
                ' With exactly 2 entries, a three-part chain runs on the inner line from
                ' EckpunktSohle to ObenRechtsPunktAF, across to ObenLinksPunktAF and on to
                ' EckpunktW. With fewer than 2 entries only the main dimension is drawn.
                d3 = myDoc.ModelSpace.AddDimRotated(ObenRechtsPunktAF, ObenLinksPunktAF, WBreiteMittePunkt, Trigo.DegToRad(90 + BKSWinkel))
                d3.Layer = BemLayer
                bemcol.Add(d3)

                d1 = myDoc.ModelSpace.AddDimRotated(EckpunktSohle, ObenRechtsPunktAF, WBreiteMittePunkt, Trigo.DegToRad(90 + BKSWinkel))
                d1.Layer = BemLayer
                bemcol.Add(d1)

                d2 = myDoc.ModelSpace.AddDimRotated(ObenLinksPunktAF, EckpunktW, WBreiteMittePunkt, Trigo.DegToRad(90 + BKSWinkel))
                d2.Layer = BemLayer
                bemcol.Add(d2)

            End If
        Catch ex As Exception
            ' The error is only shown in a system-modal box. Execution continues, so dimensions
            ' created before the failure are still grouped.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try

        ' AppendItems takes an entity array, so the ArrayList is copied into adl. An empty bemcol
        ' gives ReDim adl(-1), a zero-length array.
        ReDim adl(bemcol.Count - 1)

        For i = 0 To bemcol.Count - 1
            adl(i) = bemcol(i)
        Next i


        ' Every dimension from this call goes into the AcGrpSection group, which is then updated.
        AcGrpSection.AppendItems(adl)
        AcGrpSection.Update()
        ' The shared BKSWinkel field is converted from degrees to radians in place after all
        ' dimensions have used it as degrees. Code running after this call sees radians.
        BKSWinkel = Trigo.DegToRad(BKSWinkel)

    End Sub

#End Region 'Methods

End Class
