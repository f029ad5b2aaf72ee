Imports CalneRex.Prog
Imports CalneRex.Mod_Collection
Imports Microsoft.VisualBasic.Interaction
Imports ANT_Trans
Imports System.Math

Partial Module TelvovanProfil

#Region "Punktkoordinaten Tabelle"

    'Modulvarianble!
#End Region


    '---Interne Profil-Funktionen--- '===============================================   
    Private Function Ltdef_i(ByVal ObjList As ArrayList, _
                             PB As Double, PH As Double, _
                             TS As Double, TF As Double, _
                             FLI As Double, FRE As Double, _
                             ATT1 As Integer, ATT2 As Integer, ByVal PtOffset) As ArrayList
        'Fall i: =================================================================
        'Objekt: PolyLine
        ' 6 vorhanden DKM & Breitenführung
        ' 8 vorhanden inkl. Stollen
        '14 Schneidgut horizontal

        'Standardpunkte, keine Objektbezogene Geometrie
        Dim PX(3) As Double
        'Profiltiefe übertragen
        Dim _TF As Double = TS

        If ATT2 = 1 Then

            If FLI > 0 Or FRE > 0 Then
                ' The width guide is only drawn when half the remaining width exceeds TS;
                ' otherwise the four-point profile is kept. Example PB=100, FLI=FRE=10, TS=30:
                ' (100-10-10)/2 = 40 > 30, giving 10, 50, 90, 40, 60, 100. Without the guide the
                ' points are 35, 50, 65, 100.
                If (PB - FLI - FRE) / 2 > TS Then
                    ' ReDim without Preserve clears the array, which is why PX(0) to PX(2) are
                    ' only filled after this block.
                    ReDim PX(5)     'ohne fliesende Breitenführung
                    'Profiltiefe übertragen
                    _TF = PB - FLI - FRE
                    PX(3) = FLI + TS
                    PX(4) = PB - FRE - TS
                    PX(5) = PB
                Else
                    PX(3) = PB
                End If
            Else
                PX(3) = PB
            End If

            ' PX(0) and PX(2) sit _TF/2 either side of the centre PB/2.
            PX(0) = (PB - _TF) / 2
            PX(1) = PB / 2
            PX(2) = PX(0) + _TF

            ObjList = Pside(ObjList, PX, PtOffset, Nothing)
            'Zuweisen der Layer Alternative=Layer = ATT1
            ObjList.Item(2).Layer = LayHidd
            ObjList.Item(3).Layer = LayCent
            ObjList.Item(4).Layer = LayHidd
            'Zuweisen der Layer Alternative=Layer = ATT2
            If ObjList.Count > 6 Then
                ObjList.Item(5).Layer = LayMat
                ObjList.Item(6).Layer = LayMat
            End If

        Else           
            'Objektvorbereitung
            If TS > TF / 2 Then
                ' FLI and FRE are ByVal copies, so clearing them only drops the width guide for
                ' this call.
                FLI = 0 : FRE = 0
            End If

            If FLI > 0 Or FRE > 0 Then
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim PX(5)
                    PX(3) = TS
                    PX(4) = PH - TS
                    PX(5) = PH
                Else
                    'keine Breitenführung
                    PX(3) = PH
                End If
            Else
                'Standartprofil ohne Breitenführung
                PX(3) = PH
            End If

            ' Example PH=60, TF=10 without guide: 10, 30, 50, 60.
            PX(0) = TF
            PX(1) = PH / 2
            PX(2) = PH - TF

            ObjList = Pside(ObjList, PX, PtOffset, Nothing)
            'Zuweisen der Layer Alternative=Layer = ATT1
            ObjList.Item(3).Layer = LayCent
            If ObjList.Count > 6 Then
                ObjList.Item(5).Layer = LayMat
                ObjList.Item(6).Layer = LayMat
            End If

        End If

        Return ObjList
    End Function

    Private Function Ltdef_t(ByVal ObjList As ArrayList, _
                             PB As Double, PH As Double, _
                             TS As Double, TF As Double, _
                             FLI As Double, FRE As Double, _
                             ATT1 As Integer, ATT2 As Integer, ByVal PtOffset) As ArrayList
        'Unter diesem Label befinden sich neu angepasste Profile. Die anderen stamnem noch aus
        'den VBA Makros.

        Dim PX(1) As Double
        Dim BLI As Double   'berechnete Breite der linken Fahrspur

        If ATT2 = 0 Then

            ' ATT1 4 or 6 measures PX(0) from the start as TF, and any other value measures it
            ' from the far edge as PH-TF. With PH=60 and TF=10 that is 10 versus 50.
            If ATT1 = 4 Or ATT1 = 6 Then   'STD Profil horizontal PX(0)
                'Objektvorbereitung
                If TS > TF / 2 Then
                    FLI = 0 : FRE = 0
                End If
                ' Umstellung auf PB
                If FLI > 0 Or FRE > 0 Then
                    If (PB - FLI - FRE) / 2 > TS Then
                        ReDim PX(3)
                        PX(1) = TS
                        PX(2) = PH - TS
                        PX(3) = PH
                    Else
                        'keine Breitenführung
                        PX(1) = PH
                    End If
                Else
                    'Standartprofil ohne Breitenführung
                    PX(1) = PH
                End If

                PX(0) = TF
                'Aufruf der Konstruktionssubfunktion
                ObjList = Pside(ObjList, PX, PtOffset, Nothing)
                ' Layerzuordnung
                If ObjList.Count > 4 Then
                    ObjList.Item(3).Layer = LayMat
                    ObjList.Item(4).Layer = LayMat
                End If
            Else
                'Objektvorbereitung
                If TS > TF / 2 Then
                    FLI = 0 : FRE = 0
                End If

                If FLI > 0 Or FRE > 0 Then
                    If (PB - FLI - FRE) / 2 > TS Then
                        ReDim PX(3)
                        PX(1) = TS
                        PX(2) = PH - TS
                        PX(3) = PH
                    Else
                        'keine Breitenführung
                        PX(1) = PH
                    End If
                Else
                    'Standartprofil ohne Breitenführung
                    PX(1) = PH
                End If

                PX(0) = PH - TF
                'Aufruf der Konstruktionssubfunktionen
                ObjList = Pside(ObjList, PX, PtOffset, Nothing)
                ' Layerzuordnung
                If ObjList.Count > 4 Then
                    ObjList.Item(3).Layer = LayMat
                    ObjList.Item(4).Layer = LayMat
                End If
            End If
        Else
            'Reifenprofile
            'Objektvorbereitung
            BLI = TS 'Passende Breite der Fahrspurbreite zuweisen

            ' Four points by default. PX(0) to PX(2) are set after the guide block because the
            ' ReDim below clears the array.
            ReDim PX(3)
            If FLI > 0 Or FRE > 0 Then
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim PX(5)     'ohne fliesende Breitenführung
                    'Profiltiefe übertragen
                    BLI = PB - FLI - FRE
                    ' ATT1 6 and 7 swap the roles of FLI and FRE so the offset lands on the other
                    ' side. Example PB=100, FLI=0, FRE=20, TS=30: ATT1 6 gives 20, 50, 100, 50,
                    ' 70, 100, and ATT1 4 gives 0, 50, 80, 30, 50, 100.
                    If ATT1 = 6 Or ATT1 = 7 Then
                        PX(3) = FRE + TS
                        PX(4) = PB - FLI - TS
                    Else
                        PX(3) = FLI + TS
                        PX(4) = PB - FRE - TS
                    End If
                    PX(5) = PB
                Else
                    'keine Breitenführung
                    PX(3) = PB
                End If
                'Bessere Sichtbarkeit andere Seite des Profils als im Kat zur Bestimmung von li oder re
                'Im Katalog ist immer nur eine größer Null auch bei Symetrischen Profilen
                'Standartprofil mit Breitenführung, quasi die abgewinkelte Ruhelage
                If ATT1 = 6 Or ATT1 = 7 Then
                    PX(0) = FRE
                Else
                    PX(0) = FLI
                End If
            Else
                'Reifen ohne Breitenführung
                PX(3) = PB
                'Standartprofil ohne Abwinklung die Breitenführung
                PX(0) = (PB - TS) / 2
            End If
            PX(1) = PB / 2 'Reifenachse
            ' BLI stays TS unless the guide applies, so in every other case PX(2) is PX(0)+TS.
            PX(2) = PX(0) + BLI
            'Aufruf der Konstruktionssubfunktionen
            ObjList = Pside(ObjList, PX, PtOffset, Nothing)
            'Zuweisen der Layer
            If ATT1 = 7 Or ATT1 = 5 Then
                ObjList.Item(2).Layer = LayHidd
                ObjList.Item(4).Layer = LayHidd
            End If
            ObjList.Item(3).Layer = LayCent
            'Zuweisen der Layer Alternative=Layer = ATT2
            If ObjList.Count > 6 Then
                ObjList.Item(5).Layer = LayMat
                ObjList.Item(6).Layer = LayMat
            End If
        End If

        Return ObjList
    End Function

    Private Function Ltdef_f(ByVal ObjList As ArrayList, _
                             PB As Double, PH As Double, _
                             TS As Double, TF As Double, _
                             FLI As Double, FRE As Double, _
                             ATT1 As Integer, ATT2 As Integer, _
                             ByVal PtOffset, _
                             Optional ByVal TY As String = "") As ArrayList

        Dim PX(1) As Double         'Anfangspunktvorgabe

        If ATT2 = 1 Then

            ' A zero PB falls back to PH. If both are zero, both points are zero.
            If PB = 0 Then PB = PH      'Nur aus Kompatibilitätsgründen

            PX(0) = PB / 2
            PX(1) = PB
            'Aufruf der Konstruktionssubfunktion
            ObjList = Pside(ObjList, PX, PtOffset, Nothing)
            ' Layerzuordnung
            If TY = "RND" Then
                ObjList.Item(2).Layer = LayCent
            Else
                ObjList.Item(2).Layer = LayDots
            End If
        Else
            If PH = 0 Then PH = PB      'Nur aus Kompatibilitätsgründen
            PX(0) = PH / 2
            PX(1) = PH
            'Aufruf der Konstruktionssubfunktion
            ObjList = Pside(ObjList, PX, PtOffset, Nothing)
            ' Layerzuordnung
            If TY = "RND" Then
                ObjList.Item(2).Layer = LayCent
            Else
                ObjList.Item(2).Layer = LayDots
            End If
        End If

        Return ObjList
    End Function

    Private Function Ltdef_6k(ByVal ObjList As ArrayList, _
                              PB As Double, PH As Double, _
                              TS As Double, TF As Double, _
                              FLI As Double, FRE As Double, _
                              ATT1 As Integer, ATT2 As Integer, ByVal PtOffset) As ArrayList

        Dim PX(1) As Double         'Anfangspunktvorgabe
        Dim FH As Double        'Interne Hilfsvariablen, Faktor H

        If ATT2 = 1 Then
            ReDim PX(2)
            If PB = 0 Then PB = PH      'Nur aus Kompatibilitätsgründen
            If PH = 0 Then PH = PB      'Nur aus Kompatibilitätsgründen
            ' Points at FH, 3·FH and 4·FH. Example PH=34.64: FH=10, giving 10, 30, 40. This
            ' function changes no layers.
            FH = PH / 3.464
            PX(0) = FH
            PX(1) = FH * 3
            PX(2) = FH * 4
            'Aufruf der Konstruktionssubfunktion
            ObjList = Pside(ObjList, PX, PtOffset, Nothing)
        Else
            If PH = 0 Then PH = PB      'Nur aus Kompatibilitätsgründen
            PX(0) = PH / 2
            PX(1) = PH
            'Aufruf der Konstruktionssubfunktion
            ObjList = Pside(ObjList, PX, PtOffset, Nothing)
        End If

        Return ObjList
    End Function

    Private Function Ltdef_lx(ByVal ObjList As ArrayList, _
                             PB As Double, PH As Double, _
                             TS As Double, TF As Double, _
                             FLI As Double, FRE As Double, _
                             ATT1 As Integer, ATT2 As Integer, ByVal PtOffset) As ArrayList
        Dim buf As Integer
        ' ZHO is module state that Ltdef_l reads, so it has to be set before the call below. Only
        ' this function resets it, so Ltdef_l called directly reuses whatever value the last call
        ' here left.
        ZHO = 0
        buf = ATT1
        'drehen um das Koordinatensystem zu trennen
        If buf = 4 Then ATT1 = 7
        If buf = 5 Then ATT1 = 6
        If buf = 6 Then ATT1 = 5
        If buf = 7 Then ATT1 = 4

        ' ZHO is only non-zero when ATT2 is 1, and Ltdef_l then moves item 2 to the hidden layer.
        If ATT2 = 1 And buf = 5 Then
            ZHO = 2   'Satz 2 wird abgezogen
        ElseIf ATT2 = 1 And buf = 6 Then 'rechts oben 
            ZHO = 1     'Satz 1 wird abgezogen
        End If

        ObjList = Ltdef_l(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, PtOffset)

        Return ObjList
    End Function

    Private Function Ltdef_l(ByVal ObjList As ArrayList, _
                        PB As Double, PH As Double, _
                        TS As Double, TF As Double, _
                        FLI As Double, FRE As Double, _
                        ATT1 As Integer, ATT2 As Integer, ByVal PtOffset) As ArrayList

        '    'Fall k: ================================================================= neu 08.02.2013
        '    'Objekt: PolyLine
        '    '12 Schneiden horizontal

        'Standardpunkte, keine Objektbezogene Geometrie
        Dim LOF As Integer = 0
        Dim PX(1) As Double
        Dim TB As Double        'Tragbreite

        'Objektvorbereitung
        If ATT2 = 0 Then
            If TS > TF / 2 Then
                FLI = 0 : FRE = 0
            End If
            'Buffer-Modus 1
            If ATT1 = 4 Or ATT1 = 6 Then                'ist verdreht weil Diagramm an Anfangspunkt
                ' In this branch only FRE enables the guide. FLI is ignored apart from being
                ' cleared above.
                If FRE > 0 Then
                    If (PB - FRE) / 2 > TS Then
                        ReDim PX(3)
                        PX(1) = TS
                        PX(2) = PH - TS
                        PX(3) = PH
                    Else
                        PX(1) = PH
                    End If
                Else
                    'Standartprofil ohne Breitenführung
                    PX(1) = PH
                End If

                PX(0) = TF

                ObjList = Pside(ObjList, PX, PtOffset, Nothing)
            Else
                'Buffer-Modus 1
                If FRE > 0 Then
                    If (PB - FRE) / 2 > TS Then
                        ReDim PX(3)
                        PX(1) = TS
                        PX(2) = PH - TS
                        PX(3) = PH
                    Else
                        PX(1) = PH
                    End If
                Else
                    'Standartprofil ohne Breitenführung
                    PX(1) = PH
                End If

                PX(0) = PH - TF
                ObjList = Pside(ObjList, PX, PtOffset, Nothing)
            End If

            If ObjList.Count > 4 Then
                ObjList.Item(3).Layer = LayMat
                ObjList.Item(4).Layer = LayMat
            End If
            ' Item 2 is indexed without a count check.
            If ATT1 = 4 Or ATT1 = 5 Then ObjList.Item(2).Layer = LayHidd
        Else
            'Reifenprofile
            'Objektvorbereitung
            TB = TS 'Passende Breite der Fahrspurbreite zuweisen

            ' Example PB=100, FLI=0, FRE=20, TS=30: (100-0-20)/2 = 40 > 30, so TB=80. ATT1 4 or 5
            ' gives 80, 30, 50, 0, 100, and ATT1 6 or 7 gives 20, 50, 70, 0, 100. Without the
            ' guide the points are TS (or PB-TS) followed by PB.
            If ATT1 = 4 Or ATT1 = 5 Then
                If FLI > 0 Or FRE > 0 Then
                    If (PB - FLI - FRE) / 2 > TS Then
                        'Tragbreite zuweisung und Reifen breiter als Faktor Track
                        TB = PB - FRE
                        ReDim PX(4)
                        PX(1) = TS
                        PX(2) = PB - FRE - TS
                        PX(3) = 0
                        PX(4) = PB
                    Else
                        'keine Breitenführung
                        PX(1) = PB
                    End If
                Else
                    'Reifen ohne Breitenführung
                    PX(1) = PB
                End If
                PX(0) = TB
                'Aufruf der Konstruktionssubfunktion
                ObjList = Pside(ObjList, PX, PtOffset, Nothing)
            Else
                If FLI > 0 Or FRE > 0 Then
                    If (PB - FLI - FRE) / 2 > TS Then
                        'Tragbreite zuweisung und Reifen breiter als Faktor Track
                        TB = PB - FRE
                        ReDim PX(4)
                        PX(1) = FRE + TS
                        PX(2) = PB - TS
                        PX(3) = 0
                        PX(4) = PB
                    Else
                        'keine Breitenführung
                        PX(1) = PB
                    End If
                Else
                    'Reifen ohne Breitenführung
                    PX(1) = PB
                End If
                'Tragbreite zuweisung
                PX(0) = PB - TB
                'Aufruf der Konstruktionssubfunktion
                ObjList = Pside(ObjList, PX, PtOffset, Nothing)
            End If

                'Layerzuordnung
                If ZHO = 1 Or ZHO = 2 Then
                    ObjList.Item(2).Layer = LayHidd

                End If
                'Zuweisen der Layer Alternative=Layer = ATT2
                If ObjList.Count > 4 Then
                    ObjList.Item(3).Layer = LayMat
                    ObjList.Item(4).Layer = LayMat
                    ObjList.Item(5).Layer = LayHidd
                End If
                ' Item 2 can also be hidden through ZHO above; either condition is enough.
                If ATT1 = 5 Or ATT1 = 7 Then ObjList.Item(2).Layer = LayHidd
        End If

            Return ObjList
    End Function

    Private Function Ltdef_uh(ByVal ObjList As ArrayList, _
                              PB As Double, PH As Double, _
                              TS As Double, TF As Double, _
                              FLI As Double, FRE As Double, _
                              ATT1 As Integer, ATT2 As Integer, ByVal PtOffset) As ArrayList
        Dim buf As Integer
        Dim buf2 As Double

        buf = ATT1
        'drehen um das Koordinatensystem zu trennen
        If buf = 4 Then ATT1 = 6
        If buf = 5 Then ATT1 = 7
        If buf = 6 Then ATT1 = 5
        If buf = 7 Then ATT1 = 4
        'spiegeln um den Breitenversatz zu trennen
        buf2 = FLI
        FLI = FRE
        FRE = buf2

        ObjList = Ltdef_u(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, PtOffset)

        Return ObjList
    End Function

    Private Function Ltdef_u(ByVal ObjList As ArrayList, _
                             PB As Double, PH As Double, _
                             TS As Double, TF As Double, _
                             FLI As Double, FRE As Double, _
                             ATT1 As Integer, ATT2 As Integer, ByVal PtOffset) As ArrayList


        '    'Fall o: ================================================================= neu 14.02.2013
        '    'Objekt: PolyLine
        '    '9 Schneiden vertikal, einspurig, linke Spurhälfte

        'Standardpunkte, keine Objektbezogene Geometrie
        Dim PX(3) As Double
        'Profiltiefe übertragen
        Dim TB As Double        'Profiltiefe

        ' An FRE larger than PB is treated as no offset, before either branch runs.
        If FRE > PB Then FRE = 0    'RindenProfil -> das keine größere Mitte aufweisen

        If ATT2 = 0 Then
            'Objektvorbereitung
            If TS > TF / 2 Then
                FRE = 0
            End If
            'Buffer-Modi
            If FRE > 0 Then
                If (PB - FRE) / 2 > TS Then
                    ReDim PX(5)
                    PX(3) = TS
                    PX(4) = PH - TS
                    PX(5) = PH
                Else
                    'keine Breitenführung
                    PX(3) = PH
                End If
            Else
                'Standartprofil ohne Breitenführung
                PX(3) = PH
            End If

            PX(0) = TF
            PX(1) = PH / 2
            PX(2) = PH - TF

            ObjList = Pside(ObjList, PX, PtOffset, Nothing)
            ' Items 2 to 4 are indexed unconditionally, so Pside must return at least five items.
            If ATT1 = 4 Or ATT1 = 7 Then
                ObjList.Item(2).Layer = LayHidd
                ObjList.Item(4).Layer = LayHidd
            End If
            ObjList.Item(3).Layer = LayCent
            If ObjList.Count > 6 Then
                ObjList.Item(5).Layer = LayMat
                ObjList.Item(6).Layer = LayMat
            End If

        Else
            'untere Hälft in Schrittweite ausgegeben
            'Reifenprofile
            'Objektvorbereitung

            TB = TS 'Tragbreite entspricht Profiltiefe

            ' Three points by default and five with the guide. PX(0) and PX(1) are set afterwards
            ' because ReDim clears them.
            ReDim PX(2)
            If FRE > 0 Then
                ' Example PB=100, FRE=20, TS=30: 40 > 30, so TB=80. ATT1 6 or 7 gives 20, 35, 50,
                ' 70, 100, and other values give 80, 40, 30, 50, 100.
                If (PB - FRE) / 2 > TS Then
                    TB = PB - FRE           'wichtig für Gesamtbreiten
                    ReDim PX(4)
                    'Größen Fuktion des abgewinkelten oder geraden Drehpunktes
                    If ATT1 = 6 Or ATT1 = 7 Then
                        PX(2) = FRE + TS
                        PX(3) = PB - TS     'zeitweise gut sichtbar veränderdar wenn minimal größer  FRE + TS
                    Else
                        PX(2) = TS             'Ende linkes Profil
                        PX(3) = PB - FRE - TS   'Beginn rechtes Profil
                    End If
                    PX(4) = PB
                Else
                    PX(2) = PB
                End If
            Else
                PX(2) = PB
            End If

            'Standartprofil, keine Breitenführung, quasi die abgewinkelte Ruhelage
            If ATT1 = 6 Or ATT1 = 7 Then
                ' When FRE is positive but the guide test failed, PX(0) and PX(1) still use FRE
                ' while only three points are drawn.
                If FRE > 0 Then
                    PX(0) = FRE
                    'im offset Profil den Spiegelpunkt einfügen, sonst dopplung der Koordinate(Bewegungstrajectorie)
                    PX(1) = FRE + TS / 2            'Problem ausgleichen, wenn nur einmal
                Else
                    ' Without FRE, TB equals TS, so this is PB-TS.
                    PX(0) = PB - TB         'statt 2x durch TB
                    PX(1) = PB / 2
                End If
            Else
                If FRE > 0 Then ' Tragbreite =  Reifenbreite - Fahrspuroffset (FRE)
                    PX(0) = PB - FRE
                    PX(1) = TB / 2
                Else
                    'Standartprofil ohne Breitenführung
                    PX(0) = TB      'TB oder TF = TS siehe oben, keine unterschiede Küstenslicks dürfen nur einspurig sein
                    PX(1) = PB / 2
                End If
            End If

            'TF = TS so ist es am anchschaulichsten
            ObjList = Pside(ObjList, PX, PtOffset, Nothing)

            'Layerzuordnung
            ObjList.Item(2).Layer = LayHidd
            'Zuweisen der Layer Alternative=Layer = ATT2
            ObjList.Item(3).Layer = LayCent
            ' Items 2 and 3 above are indexed unconditionally. Items 4 and 5 are only set when
            ' more than five items exist.
            If ObjList.Count > 5 Then
                ObjList.Item(4).Layer = LayMat
                ObjList.Item(5).Layer = LayMat
            End If

        End If

        Return ObjList
    End Function

    Private Function Ltdef_r(ByVal ObjList As ArrayList, _
                             PB As Double, PH As Double, _
                             TS As Double, TF As Double, _
                             FLI As Double, FRE As Double, _
                             ATT1 As Integer, ATT2 As Integer, ByVal PtOffset, _
                             Optional ByVal TY As String = "") As ArrayList

        'Fall r: =================================================================
        'Objekt: PolyLine
        '15 Schneiden vertikal

        'Standardpunkte, keine Objektbezogene Geometrie
        Dim PX(3) As Double

        ' ATT2 1 lays the four points across PB, otherwise along PH, and both layouts are
        ' symmetric about the centre. Example PB=100, TS=20: 20, 50, 80, 100.
        If ATT2 = 1 Then
            'horizontal
            PX(0) = TS
            PX(1) = PB / 2
            PX(2) = PB - TS
            PX(3) = PB

            ObjList = Pside(ObjList, PX, PtOffset, Nothing)

            'Zuweisen der Layer ATT1 oder Layer
            ObjList.Item(2).Layer = LayHidd
            ' Only an exact "O" gives the centre layer. The empty default gives dots.
            If TY = "O" Then
                ObjList.Item(3).Layer = LayCent
            Else
                ObjList.Item(3).Layer = LayDots
            End If
            ObjList.Item(4).Layer = LayHidd
        Else
            'vertikal
            'Fehlerabfang
            If TF = 0 Then TF = TS

            ' With TF zero the first point would sit at 0 and the third at PH, so TS is used
            ' instead.
            PX(0) = TF
            PX(1) = PH / 2
            PX(2) = PH - TF
            PX(3) = PH

            ObjList = Pside(ObjList, PX, PtOffset, Nothing)

            'Zuweisen der Layer ATT2
            ObjList.Item(2).Layer = LayHidd
            If TY = "O" Then
                ObjList.Item(3).Layer = LayCent
            Else
                ObjList.Item(3).Layer = LayDots
            End If
            ObjList.Item(4).Layer = LayHidd
        End If

        Return ObjList
    End Function

    Private Function Ltdef_zh(ByVal ObjList As ArrayList, _
                              PB As Double, PH As Double, _
                              TS As Double, TF As Double, _
                              FLI As Double, FRE As Double, _
                              ATT1 As Integer, ATT2 As Integer, ByVal PtOffset) As ArrayList
        Dim buf As Integer
        Dim buf2 As Double
        buf = ATT1
        'drehen um das Koordinatensystem zu trennen
        If buf = 4 Then ATT1 = 6
        If buf = 5 Then ATT1 = 7
        If buf = 6 Then ATT1 = 4
        If buf = 7 Then ATT1 = 5
        'spiegeln um den Breitenversatz zu trennen
        buf2 = FLI
        FLI = FRE
        FRE = buf2

        ObjList = Ltdef_z(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, PtOffset)

        Return ObjList
    End Function

End Module
