' Builds a section view from a list of element records. It numbers and adds a new drawing group,
' orders the records coded 20 or 30 by position into ObjDimList, then walks every record. Glass
' records go to Glassinsert. Other records have their parameters read, and those whose GmPrf is in
' an allowed list get an insertion point, rotation and two ±1 flags computed for
' InsertBlockSection. The path splits on SL, which decides whether records are placed by x (item
' 13) or by y (item 14), and on each record's angle in bData(10). State such as Px, bwd, Hx,
' BlkInsR and bData carries from one record to the next. After the loop, Dimensions may run on the
' last record and BKSWinkel is converted to radians.
Imports System.Globalization
Imports System.Math
Imports CalneRex.Trigo
Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Px is an array, so the writes to Px(0) and Px(1) below reach the caller. IpBlock supplies
    ''' the offset added to item 13 or item 14 for axis-aligned records, and GIpBlock is handed only
    ''' to Glassinsert.
    ''' </summary>
    Private Sub CreateSection(Objlist As ArrayList, Px As Double(), IpBlock As Double(), GIpBlock As Double())

        ' BlkInsR lives outside the loop. When no BlkIns/BlkIns2 group from 1 to 8 matches, an
        ' axis-aligned record is inserted with the rotation left by the previous record, or 0 for
        ' the first.
        Dim BlkInsR As Double
        Dim o As Integer
        ' DimBkY and DimBackgr are ±1 flags passed as the last two arguments of
        ' InsertBlockSection, and they also persist from record to record.
        Dim DimBkY As Double
        Dim DimBackgr As Double
        Dim Hx As Integer
        ' y is late-bound because GetVariable returns an Object, and the + 1 below is resolved at
        ' run time.
        Dim y As Object
        Dim Abst As Double()
        ' New Double(2) {} gives three elements, indices 0 to 2, for x, y and z of the insertion
        ' point. The same array is reused for each record until TranslateCoordinates rebinds it.
        Abst = New Double(2) {}
        Dim Rotung As Double = 0
        '***********************
        Try
            'Naming des AC_Gruppennamens
            y = myDoc.GetVariable("USERi1")
            ' The drawing variable works as a running counter. The old value goes into the group
            ' name while the stored value is raised by one, so a value of 7 gives "SE7_" followed
            ' by a 12-digit timestamp.
            myDoc.SetVariable("USERi1", y + 1)

            'AC_Group für die Sektionisierung benennen------------------------------
            AcGrpSection = myDoc.Groups.Add("SE" & y & "_" & Format(Now(), "yyMMddHHmmss").ToString)
        Catch ex As Exception
            ' A failure while reading the counter or adding the group is only reported in a modal
            ' box. The method carries on, and AcGrpSection keeps whatever it held before.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try

        '----------------------------------------------------------------------------------------
        getparam(o, Px)
        ' Lx and Lx1 collect the x and y sort keys and Ox the matching records, all appended
        ' together so the three lists stay the same length as DimListC.
        Dim Lx As New ArrayList
        Dim Lx1 As New ArrayList
        Dim Ox As New ArrayList
        Dim Dimx As Double = 0
        Dim Dimy As Double = 0
        Dim DimListC As Integer = 0

        Dim ID_Drawing As Integer

        Dim dec As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        Dim s1, s2, s3 As Double

        Dim sx, sx1, sx2 As Double
        Dim sy As Double

        ' Pa8 is read at the same index as Objlist, so it must hold at least as many entries.
        ' Records coded 30 or 20 contribute their item 13 to Lx, their item 14 to Lx1 and
        ' themselves to Ox.
        For i As Integer = 0 To Objlist.Count - 1 Step 1
            'Objekt-Eigenschaften lesen
            If Pa8(i) = 30 Or Pa8(i) = 20 Then
                Dimx = Objlist.Item(i)(13)
                Dimy = Objlist.Item(i)(14)
                Lx.Add(Dimx)
                Lx1.Add(Dimy)
                Ox.Add(Objlist.Item(i))
                DimListC = DimListC + 1
            End If
        Next

        ' ArrayList.Sort orders ascending with the default comparer while Ox keeps its original
        ' order, which is why the loops below find records by matching values.
        Lx.Sort()
        Lx1.Sort()

        'Glas vorhanden
        '-----------------------------------------------------------------------------------------------------
        sect = False

        ' The inner test does not depend on k, so sect ends True when at least one entry is 90, 91
        ' or 10 and the first and last entries of Pa8 differ. For example, {"20","90","20"} leaves
        ' it False while {"10","90","30"} sets it, and an empty Pa8 leaves it False.
        For k = 0 To Pa8.Count - 1
            If Pa8(k) = "90" Or Pa8(k) = "91" Or Pa8(k) = "10" Then
                Dim Plx As Integer = Pa8.Count - 1

                If Pa8(0) <> Pa8(Plx) Then
                    sect = True
                End If
            End If
        Next
        ' ObjDimList is emptied first, so entries from an earlier section do not carry over.
        ObjDimList.Clear()


        ' ------------------------------------------------- Sonderelement--- zuerst
        If SL = True Then
            ' Sorted by x (item 13) with SL set, otherwise by y (item 14). Elements sharing a
            ' coordinate are added once each, so two at 100 give two entries.
            For ir = 0 To DimListC - 1
                For z = 0 To Lx.Count - 1
                    ' The inner bound uses Lx.Count, which equals Ox.Count because both grew
                    ' together in the first loop.
                    If Ox.Item(z)(13) = Lx(ir) And Not ObjDimList.Contains(Ox.Item(z)) Then
                        ObjDimList.Add(Ox.Item(z))
                    End If
                Next

            Next
        Else
            For ir = 0 To DimListC - 1
                For z = 0 To Lx1.Count - 1
                    If Ox.Item(z)(14) = Lx1(ir) And Not ObjDimList.Contains(Ox.Item(z)) Then
                        ObjDimList.Add(Ox.Item(z))
                    End If
                Next

            Next
        End If


        ' Hx counts glass records seen so far and indexes ObjGlassList, so glass records are
        ' paired with that list by order of appearance. The list needs at least as many entries as
        ' Objlist has glass records.
        Hx = 0

        For i As Integer = 0 To Objlist.Count - 1 Step 1

            ' bData is a field, so after the loop it still holds the last record, which Dimensions
            ' and the final angle test use.
            bData = Objlist.Item(i)

            o = bData.Length - 1

            ' A record counts as glass when the first two characters of item 1 are "GL", so item 1
            ' needs at least two characters.
            If bData(1).Chars(0) & bData(1).Chars(1) = "GL" Then 'Glas-Element

                Glassinsert(ObjGlassList(Hx), Px, GIpBlock)

                Hx = Hx + 1
            Else

                'Acht fur dwNamen
                '-----------------
                DrawingName = bData(5) & ".dwg"
                'Input für BlockInsert.Vorteil: Anstätt das Xml-File zu lesen, bekommt man das Makro-Parameter aus der Datenbank
                m_dts_DrawingListDWGBMP = basInit.g_obj_MD.DrawingLIBManager.getDrawingList_PD(DrawingName)
                'Die Drawing-Datei Id wird ausgelesen eingelesen. Sie gehört gleichzeitig zu PropertiesId und ParameterId 
                ID_Drawing = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("DrawingIDP")
                'Alle Datas aufrufen----------------------------------------------------
                fill_parameters()

                'Properties und Koordinaten des Properties
                '------------------------------------------
                Dim GLBL As String = m_str_Parameters(0, 4) 'Glas-Breite
                ' The drawing list for bData(5) & ".dwg" must return at least one row, since its
                ' first row is read for DrawingIDP. Columns 4, 5, 8, 17, 18, 21 and 22 of row 0 in
                ' m_str_Parameters are read right after fill_parameters runs.
                Dim GLH As String = m_str_Parameters(0, 5) 'Glas-Höhe
                Dim GmPrf1 As String = m_str_Parameters(0, 8)  'Stab (Stahlsprosse)
                Dim GLxV As String = m_str_Parameters(0, 17) 'Sprossenabstand 1. Sprosse
                Dim GlyV As String = m_str_Parameters(0, 18) 'Sprossenabstand 2. Sprosse
                Dim GlHnBv As String = m_str_Parameters(0, 21) 'Anschlusstyp,H-, L-, A--
                Dim GlHnRa As String = m_str_Parameters(0, 22) 'Abstandsplatte 

                ' An empty parameter leaves its value at 0 or "", so a missing coupling type makes
                ' every Kuppb test below False.
                Dim GLhx As Double = 0
                Dim Gy As Double = 0
                Dim GmPrf As Integer = 0
                Dim GlBkx As Double = 0
                Dim GlBky As Double = 0
                Dim Kuppb As String = ""
                Dim Kuppd As Double = 0

                'Module der SONDERELEMENTE
                '-------------------------

                'Glasbreite oder Höhe
                If GLBL <> "" Then
                    GLhx = Convert.ToDouble(GLBL)
                End If
                If GLH <> "" Then
                    Gy = Convert.ToDouble(GLH)
                End If

                'Versatzrichtung
                If GmPrf1 <> "" Then
                    ' GmPrf must be a whole number. It is matched against codes such as 20, 21, 30
                    ' and 80 and against aProperty.
                    GmPrf = Convert.ToInt32(GmPrf1)
                End If

                'Glassirahmenbreite in x Richtung
                If GlxV <> "" Then
                    GlBkx = Convert.ToDouble(GlxV)
                End If


                'Glasrahmenhöhe in y Richtung
                If GlyV <> "" Then
                    GlBky = Convert.ToDouble(GlyV)
                End If

                If GlHnBv <> "" Then
                    Kuppb = Convert.ToString(GlHnBv)
                End If

                If GlHnRa <> "" Then
                    Kuppd = Convert.ToDouble(GlHnRa)
                End If

                ' d22 is set here and not reset anywhere in this method, so one record with a
                ' nonzero Kuppd leaves it True for later records.
                If Kuppd <> 0 Then
                    d22 = True
                End If

                ' Only records whose GmPrf appears in this list are positioned and inserted below.
                ' The others are passed over after their parameters are read, though bwd still
                ' advances.
                Dim aProperty() As Integer = {0, 10, 11, 20, 21, 30, 32, 33, 41, 51, 80, 90, 91}

                'Abfrage der Ausrichtung der Sonderelemente über Hauptattribute-Elemente
                GetAtt()

                ' Einfg is the rounded insertion point, and the inclined branches below start from
                ' it rather than from the raw Px.
                Dim Einfg(2) As Double

                If bwd = 1 And Not bksw Then

                    ' Unless bksw is set, the element seen while bwd is 1 converts the picked point
                    ' from world to UCS and keeps it in Px, as Glassinsert and Dimensions keep it.
                    ' bwd grows with every non-glass element, so later ones take Px as given.
                    ' The last argument 0 treats the array as a point, not a displacement.
                    Einfg = myDoc.Utility.TranslateCoordinates(Px, GcadVbaLib.GcCoordinateSystem.gcWorld, GcadVbaLib.GcCoordinateSystem.gcUCS, 0)

                    ' Both values are rounded to four decimals before being written back, so Px
                    ' and Einfg hold the same numbers afterwards.
                    Einfg(0) = Math.Round(Einfg(0), 4)
                    Einfg(1) = Math.Round(Einfg(1), 4)
                    Px(0) = Einfg(0)
                    Px(1) = Einfg(1)

                Else

                    ' Without the conversion, Einfg is just Px rounded to four decimals and Px
                    ' itself is left unchanged.
                    Einfg(0) = Math.Round(Px(0), 4)
                    Einfg(1) = Math.Round(Px(1), 4)

                End If
                bwd = bwd + 1
                'Für die Pos. gleich Neutral  0 , entgegengesetzt  -1
                Dim NO As Integer = 0

                ' NO folds the two flags into one case: 0 means SL and SLDirections are both set,
                ' 1 means SL only, 2 means SLDirections only, and 3 means neither. The SL = True
                ' block therefore only sees 0 or 1, and the SL = False block only sees 2 or 3.
                If SL = True And SLDirections = True Then
                    NO = 0
                ElseIf SL = True And SLDirections = False Then
                    NO = 1
                ElseIf SL = False And SLDirections = True Then
                    NO = 2
                ElseIf SL = False And SLDirections = False Then
                    NO = 3
                End If
                'Wenn gesamte BSE Motorix innerhalb des Sonderelement und dh die Sonderelemmete an der Seite des BSE Elements
                If SL = True Then

                    ' And binds tighter than Or, so this is a union of the ranges 265–275,
                    ' 355–360, 0–5, 85–95 and 175–185 degrees. For angles between 0 and 360, these
                    ' ranges also contain every angle where Cos(90 − angle) in the inclined branch
                    ' would be zero.
                    If bData(10) >= 265 And bData(10) <= 275 Or bData(10) >= 355 And bData(10) <= 360 _
                       Or bData(10) >= 0 And bData(10) <= 5 Or _
                       bData(10) >= 85 And bData(10) <= 95 _
                       Or bData(10) >= 175 And bData(10) <= 185 Then

                        'Liegende Elemente
                        Abst(0) = Convert.ToDouble(bData(13)) + IpBlock(0)
                        ' Axis-aligned records take x from their own item 13 plus IpBlock(0) and y
                        ' from the picked point.
                        Abst(1) = Px(1)
                        Abst(2) = 0

                        Dim bx As Double
                        Abst(0) = Math.Round(Abst(0), 4)
                        Abst(1) = Math.Round(Abst(1), 4)
                        bx = bData(10)


                        ' The rotation is the angle minus an offset chosen by the first matching
                        ' group: positions 1–2 keep it, 3–4 subtract 180, 5–6 subtract 90 and 7–8
                        ' subtract 270. Angle 270 with BlkIns 5 gives 180, but with BlkIns 5 and
                        ' BlkIns2 1 the first group wins and 270 is kept.
                        If BlkIns = 1 Or BlkIns = 2 Or BlkIns2 = 1 Or BlkIns2 = 2 Then
                            BlkInsR = bx
                        ElseIf BlkIns = 3 Or BlkIns = 4 Or BlkIns2 = 3 Or BlkIns2 = 4 Then
                            bx = bx - 180
                            BlkInsR = bx
                        ElseIf BlkIns = 5 Or BlkIns = 6 Or BlkIns2 = 5 Or BlkIns2 = 6 Then
                            bx = bx - 90
                            BlkInsR = bx
                        ElseIf BlkIns = 7 Or BlkIns = 8 Or BlkIns2 = 7 Or BlkIns2 = 8 Then
                            bx = bx - 270
                            BlkInsR = bx
                        End If
                    Else

                        ' Inclined elements in this branch are always inserted at 0, whatever the
                        ' block position.
                        Dim bx As Double

                        bx = bData(10)
                        BlkInsR = 0

                        bx = 90 - bx

                        bx = DegToRad(bx)

                        ' sx is the y distance from SP1 to item 14, and sx1 is sx times Tan(90 −
                        ' angle). sx2 is half of item 2 over Cos(90 − angle). For angle 60, sx 100
                        ' and item 2 of 40, bx is 30°, sx1 ≈ 57.74 and sx2 ≈ 23.09, so x moves by
                        ' about 34.64 before PyGB is subtracted.
                        sx = (SP1(1) - bData(14))

                        sx1 = sx * Tan(bx)

                        sx2 = (bData(2) / 2) / Cos(bx)

                        ' sy starts at the rounded picked y and only moves when centring is on.
                        sy = Einfg(1)
                        'ändern
                        Dim PyGB As Double = 0

                        ' And binds before Or, so T, LO and R count only with GmPrf 20, while L,
                        ' U, UO, Z, HS, US, ZH and LX count for any GmPrf. A match subtracts
                        ' GLhx/2 + Kuppd from x, for example 500 + 10 = 510.
                        If Kuppb = "T" And GmPrf = 20 Or _
                            Kuppb = "LO" And GmPrf = 20 Or _
                            Kuppb = "R" And GmPrf = 20 Or _
                            Kuppb = "L" Or Kuppb = "U" Or _
                            Kuppb = "UO" Or _
                             Kuppb = "Z" Or Kuppb = "HS" Or Kuppb = "US" _
                             Or Kuppb = "ZH" Or Kuppb = "LX" Then

                            PyGB = GLhx / 2 + Kuppd
                        End If

                        ' With centring on, sy moves half of Gy down for NO 0 and up for NO 1, and
                        ' YPos and DimAch below stay 0. Only this inclined branch makes the shift.
                        If CheckBox_zentrieren.Checked Then
                            If NO = 0 Then
                                sy = sy - Gy / 2
                            ElseIf NO = 1 Then
                                sy = sy + Gy / 2
                            End If
                        Else
                            sy = sy
                        End If

                        If NO = 1 Then
                        End If
                        'Elemente unten und unter oben vergleichen  die Öffnung der Tür immer nach rechts gerichtet

                        Abst(0) = Convert.ToDouble(bData(13)) + (sx1 - sx2) - PyGB
                        Abst(1) = sy
                        Abst(2) = 0

                        Abst(0) = Math.Round(Abst(0), 4)
                        Abst(1) = Math.Round(Abst(1), 4)

                    End If

                    'Prüfung
                    If aProperty.Contains(GmPrf) Then
                        'Wenn unten ist
                        If NO = 0 Then
                            ' The pair (DimBackgr, DimBkY) comes from the first matching branch,
                            ' so BlkIns 1 together with BlkIns2 5 gives (1, −1) from the first
                            ' test. The final Else makes sure both are set for NO 0.
                            If BlkIns = 1 Or BlkIns = 4 Or BlkIns = 5 Or BlkIns = 8 _
                                Or BlkIns2 = 2 Or BlkIns2 = 3 Then

                                DimBackgr = 1
                                DimBkY = -1
                            ElseIf BlkIns2 = 5 Or BlkIns2 = 8 Then

                                DimBackgr = -1
                                DimBkY = -1
                            ElseIf BlkIns2 = 6 Or BlkIns2 = 7 Then

                                DimBackgr = -1
                                DimBkY = 1
                            Else
                                DimBackgr = 1
                                DimBkY = 1

                            End If
                        ElseIf NO = 1 Then
                            ' For NO 1 the table differs: BlkIns 1 or 4 gives (1, 1), BlkIns 5 or
                            ' 8 gives (−1, −1), and anything unmatched gives (−1, 1).
                            If BlkIns = 1 Or BlkIns = 4 Or BlkIns2 = 2 Or BlkIns2 = 3 Then
                                DimBackgr = 1
                                DimBkY = 1
                            ElseIf BlkIns = 5 Or BlkIns = 8 Then
                                DimBackgr = -1
                                DimBkY = -1
                            ElseIf BlkIns2 = 6 Or BlkIns2 = 7 Then
                                DimBackgr = 1
                                DimBkY = 1
                            ElseIf BlkIns = 2 Or BlkIns = 3 Or BlkIns2 = 1 _
                                Or BlkIns2 = 4 Or BlkIns2 = 5 Or BlkIns2 = 8 Then
                                DimBackgr = 1
                                DimBkY = -1
                            Else
                                DimBackgr = -1
                                DimBkY = 1
                            End If
                        End If

                        'Über Sonderelementen
                        '---------------------------
                        Dim GrenzeKlickL As Boolean = False

                        ' GrenzeKlickL marks positions 5–8 in either BlkIns or BlkIns2, and
                        ' several SDR formulas below change sign on it.
                        If BlkIns = 5 Or BlkIns = 6 Or BlkIns = 7 Or BlkIns = 8 Or _
                            BlkIns2 = 5 Or BlkIns2 = 6 Or BlkIns2 = 7 Or BlkIns2 = 8 _
                            Then
                            GrenzeKlickL = True
                        End If

                        Dim SDR As Double = 0
                        Dim X As Double = 0 'Bei liegende Sonderelemente

                        ' The first test reads as NO 0, or NO 1 with GrenzeKlickL. For Z with both
                        ' GlBkx and GlBky set, SDR is half the difference between GLhx and their
                        ' sum. With 1000, 300 and 200 this gives 250, or −250 for NO 1 without
                        ' GrenzeKlickL.
                        If GlBkx <> 0 And GlBky <> 0 And Kuppb = "Z" Then
                            If NO = 0 Or NO = 1 And GrenzeKlickL = True Then
                                Dim SprAbst As Double = GlBkx + GlBky
                                SDR = (GLhx - SprAbst) / 2
                            ElseIf NO = 1 Then
                                Dim SprAbst As Double = GlBkx + GlBky
                                SDR = (SprAbst - GLhx) / 2
                            End If
                        End If

                        ' GB drops to False for the coupling types listed next. Later, for NO 1 at
                        ' positions 1–4, that switches SDR to −(Kuppd + GLhx/2).
                        Dim GB As Boolean = True
                        'Alle Kupplungsschrauben
                        ' ------------------------------------------------------------------------------------------
                        If Kuppb = "T" And GmPrf = 20 Or _
                            Kuppb = "L" Or Kuppb = "U" Or _
                            Kuppb = "R" And GmPrf = 20 Or _
                            Kuppb = "UO" Or Kuppb = "LO" Or _
                            Kuppb = "HS" And GmPrf = 20 Or _
                            Kuppb = "HS" And GmPrf = 30 Or _
                            Kuppb = "HS" And GmPrf = 80 Or _
                            Kuppb = "US" Or Kuppb = "ZH" Then
                            GB = False

                            ' SDR becomes Kuppd + GLhx/2, for example 10 + 500 = 510. Otherwise it
                            ' stays 0, because Z is not in this list and so the block above did
                            ' not set it.
                            If NO = 0 Or NO = 1 And GrenzeKlickL = True Then
                                SDR = Kuppd + GLhx / 2
                            End If

                            'Das Glaselement muß nicht zugefügt werden
                        ElseIf Kuppb = "HS" And GmPrf = 21 And NO = 1 Then
                            ' HS with GmPrf 21 and NO 1 gives Kuppd − GLhx/2, or the opposite sign
                            ' at positions 5–8.
                            If GrenzeKlickL = False Then

                                SDR = Kuppd - GLhx / 2
                            Else
                                SDR = GLhx / 2 - Kuppd
                            End If

                        ElseIf Kuppb = "LX" And GmPrf = 20 Then

                            ' SDR is 0 on entry for LX, so this reduces to ±(GLhx/2 + Kuppd −
                            ' GlBky), with the minus form only for NO 1 without GrenzeKlickL.
                            If GrenzeKlickL = False And NO = 1 Then

                                SDR = SDR - Kuppd - GLhx / 2 + GlBky
                            Else

                                SDR = SDR + GLhx / 2 + Kuppd - GlBky
                            End If
                            'Seiten
                        ElseIf Kuppb = "HS" And GmPrf = 21 And NO = 0 Then
                            SDR = GLhx / 2 - Kuppd

                        ElseIf Kuppb = "LX" And GmPrf = 30 Then
                            'Positionstyp unterhalb
                            If GrenzeKlickL = False And SLDirections = False Then
                                ' LX with GmPrf 30 gives GlBky − GLhx/2 only when neither
                                ' GrenzeKlickL nor SLDirections is set, and the fixed value 5
                                ' otherwise.
                                SDR = GlBky - GLhx / 2
                            Else
                                SDR = 5
                            End If
                        End If
                        'Alle Kupplungsschrauben *****************
                        '----------------------------------- vertikal

                        If Kuppb = "Z" And GmPrf = 20 Then

                            ' For Z with GmPrf 20 this replaces any SDR found above with GLhx/2 −
                            ' GlBkx + Kuppd, for example 500 − 300 + 10 = 210. NO 1 without
                            ' GrenzeKlickL gives the mirrored −210.
                            If NO = 0 Or NO = 1 And GrenzeKlickL = True Then

                                SDR = Kuppd

                                SDR = (GLhx / 2) - GlBkx + Kuppd

                                'Nach oben position
                            ElseIf NO = 1 Then
                                SDR = GlBkx - Kuppd - GLhx / 2
                            End If

                        End If

                        'Über Sonderelemen

                        'unter Sonderelement
                        '------------------

                        If BlkIns2 = 5 Or BlkIns2 = 6 Or BlkIns2 = 7 Or BlkIns2 = 8 Then
                            ' X only enters the position 5–8 formulas. It becomes Gy here when
                            ' BlkIns2 is 5–8 or for the VKT/F combinations, and NO 1 may overwrite
                            ' it below.
                            X = Gy
                        End If

                        ' ******************************************************* Befestigung zb. VKT Sonderelement
                        If Kuppb = "VKT" And GmPrf = 30 Or Kuppb = "VKT" And GmPrf = 10 _
                        Or Kuppb = "F" And GmPrf = 0 Then

                            X = Gy


                        End If
                        'Alle Drehsonderelemente der Sonderelement Gegebenenfall Ausschwenken******************
                        'ungerade Position mit 10,5
                        '****************************************************************************
                        Dim YPos As Double = 0
                        Dim DimAch As Double = 0

                        ' With centring off, YPos and DimAch are half of GLhx and half of Gy,
                        ' positive for NO 0 and negative for NO 1. With centring on, both stay 0.
                        If CheckBox_zentrieren.Checked = False Then
                            If NO = 0 Then

                                'Kantenschraubposition
                                YPos = GLhx / 2 'Phi
                                DimAch = Gy / 2
                            ElseIf NO = 1 Then

                                YPos = -(GLhx / 2) 'Phi

                                DimAch = -(Gy / 2)
                            End If

                        End If

                        ' Angles in 230–310, 320–360 or 0–40 use BlkIns. Angles between 310 and
                        ' 320 or between 40 and 230 use the BlkIns2 table, whose signs are
                        ' mirrored.
                        If bData(10) >= 230 And bData(10) <= 310 Or _
                            bData(10) >= 320 And bData(10) <= 360 Or _
                             bData(10) >= 0 And bData(10) <= 40 Then

                            'Bei Seiten-Elementen
                            If NO = 0 Then
                            ElseIf NO = 1 Then


                                'Neu+++++++++++++++
                                If BlkIns = 1 Or BlkIns = 2 Or BlkIns = 3 Or BlkIns = 4 Then

                                    ' Only NO 1 changes anything here. At positions 1–4, records
                                    ' whose coupling type cleared GB get SDR = −(Kuppd + GLhx/2),
                                    ' and positions 5–6 or 7–8 set X to Gy or −Gy.
                                    If GB = False Then

                                        SDR = -(Kuppd + GLhx / 2)
                                    End If
                                ElseIf BlkIns = 5 Or BlkIns = 6 Then

                                    X = Gy

                                ElseIf BlkIns = 7 Or BlkIns = 8 Then


                                    X = -Gy

                                End If

                                'ENDE Neu

                            End If

                            ' Positions 1–4 move y by ∓SDR + YPos, and 3 and 4 also add Gy to x.
                            ' Positions 5–8 move x by GLhx/2 ∓ SDR and y by ±Gy/2 − X + DimAch.
                            ' For BlkIns 5, NO 0, centring off, GLhx 1000, SDR 210, Gy 80 and X 0,
                            ' x moves by 290 and y by 80.
                            If BlkIns = 1 Then

                                Abst(1) = Abst(1) - SDR + YPos

                            ElseIf BlkIns = 2 Then

                                Abst(1) = Abst(1) + SDR + YPos

                            ElseIf BlkIns = 3 Then


                                Abst(1) = Abst(1) - SDR + YPos

                                Abst(0) = Abst(0) + Gy


                            ElseIf BlkIns = 4 Then

                                Abst(1) = Abst(1) + SDR + YPos
                                Abst(0) = Abst(0) + Gy


                            ElseIf BlkIns = 5 Then


                                Abst(0) = Abst(0) + GLhx / 2 - SDR

                                Abst(1) = Abst(1) + Gy / 2 - X + DimAch

                            ElseIf BlkIns = 6 Then

                                Abst(0) = Abst(0) + GLhx / 2 + SDR

                                Abst(1) = Abst(1) + Gy / 2 - X + DimAch


                            ElseIf BlkIns = 7 Then

                                Abst(0) = Abst(0) + (GLhx / 2) - SDR

                                Abst(1) = Abst(1) - Gy / 2 - X + DimAch

                            ElseIf BlkIns = 8 Then
                                Abst(0) = Abst(0) + (GLhx / 2) + SDR

                                Abst(1) = Abst(1) - (Gy / 2) - X + DimAch
                            End If

                        Else

                            'Bei Seiten-Elementen
                            If NO = 0 Then
                            ElseIf NO = 1 Then


                                'Neu+++++++++++++++
                                If BlkIns2 = 1 Or BlkIns2 = 2 Or BlkIns2 = 3 Or BlkIns2 = 4 Then

                                    If GB = False Then

                                        SDR = -(Kuppd + GLhx / 2)
                                    End If
                                ElseIf BlkIns2 = 5 Or BlkIns2 = 6 Then

                                    ' For NO 1 at BlkIns2 positions 5–8, X is reset to 0, so a Gy
                                    ' set earlier does not reach these formulas.
                                    X = 0.0#

                                ElseIf BlkIns2 = 7 Or BlkIns2 = 8 Then

                                    X = 0.0#

                                End If

                                'ENDE Neu

                            End If

                            ' This mirrors the BlkIns table: positions 3 and 4 subtract Gy from x,
                            ' and 5–8 start from −GLhx/2. For BlkIns2 6, NO 0, centring off, GLhx
                            ' 1000, SDR 510, Gy 80 and X 80, x moves by −1010 and y by 80.
                            If BlkIns2 = 1 Then

                                Abst(1) = Abst(1) - SDR + YPos

                            ElseIf BlkIns2 = 2 Then

                                Abst(1) = Abst(1) + SDR + YPos

                            ElseIf BlkIns2 = 3 Then


                                Abst(1) = Abst(1) - SDR + YPos

                                Abst(0) = Abst(0) - Gy

                            ElseIf BlkIns2 = 4 Then

                                Abst(1) = Abst(1) + SDR + YPos

                                Abst(0) = Abst(0) - Gy


                            ElseIf BlkIns2 = 5 Then


                                Abst(0) = Abst(0) - (GLhx / 2) + SDR

                                Abst(1) = Abst(1) - Gy / 2 + X + DimAch

                            ElseIf BlkIns2 = 6 Then

                                Abst(0) = Abst(0) - GLhx / 2 - SDR
                                Abst(1) = Abst(1) - Gy / 2 + X + DimAch


                            ElseIf BlkIns2 = 7 Then

                                Abst(0) = Abst(0) - (GLhx / 2) + SDR
                                Abst(1) = Abst(1) + Gy / 2 - X + DimAch


                            ElseIf BlkIns2 = 8 Then

                                Abst(0) = Abst(0) - (GLhx / 2) - SDR
                                Abst(1) = Abst(1) + (Gy / 2) - X + DimAch

                            End If

                        End If

                        If bksw = False Then

                            ' This reverses the earlier world-to-UCS conversion of Px. Abst is
                            ' rebound to the returned array, which later records then reuse.
                            Abst = myDoc.Utility.TranslateCoordinates(Abst, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)

                        End If

                        ' The rotation handed over is BlkInsR, in the same units as the angle in
                        ' bData(10); for angle 270 at position 5 it is 180.
                        InsertBlockSection(DrawingName, Abst, BlkInsR, DimBkY, DimBackgr)

                    End If
                Else

                End If

                ' This block mirrors the SL block with the axes swapped. Axis-aligned records take
                ' y from item 14 plus IpBlock(1) and x from the picked point.
                If SL = False Then

                    If bData(10) >= 265 And bData(10) <= 275 Or bData(10) >= 355 And bData(10) <= 360 _
                          Or bData(10) >= 0 And bData(10) <= 5 Or _
                          bData(10) >= 85 And bData(10) <= 95 _
                          Or bData(10) >= 175 And bData(10) <= 185 Then

                        '>>>grüne
                        Abst(0) = Px(0)
                        '<<<<>>>>>> roter
                        Abst(1) = Convert.ToDouble(bData(14)) + IpBlock(1)
                        Abst(2) = 0

                        Dim bx As Double

                        Abst(0) = Math.Round(Abst(0), 4)
                        Abst(1) = Math.Round(Abst(1), 4)
                        bx = bData(10)

                        ' The same rotation rule applies here: the first matching position group
                        ' subtracts 0, 180, 90 or 270 from the angle.
                        If BlkIns = 1 Or BlkIns = 2 Or BlkIns2 = 1 Or BlkIns2 = 2 Then
                            BlkInsR = bx
                        ElseIf BlkIns = 3 Or BlkIns = 4 Or BlkIns2 = 3 Or BlkIns2 = 4 Then
                            bx = bx - 180
                            BlkInsR = bx
                        ElseIf BlkIns = 5 Or BlkIns = 6 Or BlkIns2 = 5 Or BlkIns2 = 6 Then
                            bx = bx - 90
                            BlkInsR = bx
                        ElseIf BlkIns = 7 Or BlkIns = 8 Or BlkIns2 = 7 Or BlkIns2 = 8 Then
                            bx = bx - 270
                            BlkInsR = bx
                        End If

                    Else

                        Dim bx As Double

                        '*****************************************************************
                        bx = bData(10)

                        BlkInsR = 90

                        ' Cos(180 − angle) is zero only at 90 and 270 in the range 0 to 360, and
                        ' both fall in the axis-aligned ranges tested above.
                        bx = 180 - bx

                        bx = DegToRad(bx)

                        ' s1 is made the absolute x distance from SP1 to item 13, since s1 − 2·s1
                        ' turns a negative into its positive. For angle 120, s1 50 and item 2 of
                        ' 40, bx is 60°, s3 ≈ 86.60 and s2 = 40, so y drops by about 126.60 plus
                        ' PxBg.
                        s1 = SP1(0) - bData(13)

                        If s1 < 0 Then
                            s1 = s1 - 2 * s1
                        End If

                        s3 = s1 * Tan(bx)

                        s2 = (bData(2) / 2) / Cos(bx)

                        Dim Px_Neu As Double = Einfg(0)
                        Dim PxBg As Double = 0
                        ' This is the same coupling list as for PyGB, but here a match lowers y by
                        ' GLhx/2 + Kuppd.
                        If Kuppb = "T" And GmPrf = 20 Or _
                            Kuppb = "LO" And GmPrf = 20 Or _
                            Kuppb = "R" And GmPrf = 20 Or _
                            Kuppb = "L" Or Kuppb = "U" Or _
                            Kuppb = "UO" Or _
                             Kuppb = "Z" Or Kuppb = "HS" Or Kuppb = "US" _
                             Or Kuppb = "ZH" Or Kuppb = "LX" Then

                            PxBg = GLhx / 2 + Kuppd
                        End If


                        ' With centring on, x moves half of Gy left for NO 2 and right for NO 3,
                        ' and Phi and PhiAuf below stay 0.
                        If CheckBox_zentrieren.Checked Then
                            If NO = 2 Then
                                Px_Neu = Px_Neu - Gy / 2
                            ElseIf NO = 3 Then
                                Px_Neu = Px_Neu + Gy / 2
                            End If
                        Else
                            Px_Neu = Px_Neu
                        End If

                        Abst(0) = Px_Neu
                        Abst(1) = Convert.ToDouble(bData(14)) + (-s3 + -s2) - PxBg
                        Abst(2) = 0

                        Abst(0) = Math.Round(Abst(0), 4)
                        Abst(1) = Math.Round(Abst(1), 4)
                    End If
                    ' The NO 3 table is identical to the NO 0 table above, and the NO 2 table to
                    ' the NO 1 table.
                    If aProperty.Contains(GmPrf) Then
                        'Wenn unten ist
                        If NO = 3 Then

                            If BlkIns = 1 Or BlkIns = 4 Or BlkIns = 5 Or BlkIns = 8 _
                                Or BlkIns2 = 2 Or BlkIns2 = 3 Then

                                DimBackgr = 1
                                DimBkY = -1
                            ElseIf BlkIns2 = 5 Or BlkIns2 = 8 Then
                                DimBackgr = -1
                                DimBkY = -1
                            ElseIf BlkIns2 = 6 Or BlkIns2 = 7 Then

                                DimBackgr = -1
                                DimBkY = 1
                            Else
                                DimBackgr = 1
                                DimBkY = 1

                            End If

                        ElseIf NO = 2 Then
                            If BlkIns = 1 Or BlkIns = 4 Or BlkIns2 = 2 Or BlkIns2 = 3 Then
                                DimBackgr = 1
                                DimBkY = 1
                            ElseIf BlkIns = 5 Or BlkIns = 8 Then
                                DimBackgr = -1
                                DimBkY = -1
                            ElseIf BlkIns2 = 6 Or BlkIns2 = 7 Then
                                DimBackgr = 1
                                DimBkY = 1
                            ElseIf BlkIns = 2 Or BlkIns = 3 Or BlkIns2 = 1 _
                                Or BlkIns2 = 4 Or BlkIns2 = 5 Or BlkIns2 = 8 Then
                                DimBackgr = 1
                                DimBkY = -1
                            Else
                                DimBackgr = -1
                                DimBkY = 1
                            End If
                        End If

                        'Über Sonderelementen
                        '---------------------------
                        Dim GrenzeKlickL As Boolean = False

                        If BlkIns = 5 Or BlkIns = 6 Or BlkIns = 7 Or BlkIns = 8 _
                             Or BlkIns2 = 5 Or BlkIns2 = 6 Or BlkIns2 = 7 Or BlkIns2 = 8 _
                             Then
                            GrenzeKlickL = True
                        End If

                        Dim SDR As Double = 0
                        Dim X As Double = 0

                        ' For Z with both values set, NO 3 or NO 2 with GrenzeKlickL gives GLhx/2
                        ' − GlBkx + Kuppd, and NO 2 without it gives GlBkx − GLhx/2. With 1000,
                        ' 300 and 10 these are 210 and −200.
                        If GlBkx <> 0 And GlBky <> 0 And Kuppb = "Z" Then
                            If NO = 3 Or NO = 2 And GrenzeKlickL = True Then
                                Dim SprAbst As Double = GlBkx + GlBky
                                SDR = GLhx / 2 - GlBkx + Kuppd
                            ElseIf NO = 1 Then
                                Dim SprAbst As Double = GlBkx + GlBky
                                SDR = (SprAbst - GLhx) / 2
                            ElseIf NO = 2 And GrenzeKlickL = False Then
                                Dim SprAbst As Double = GlBkx + GlBky
                                SDR = GlBkx - GLhx / 2
                            End If
                        End If

                        'Alle Stabelemente
                        ' ------------------------------------------------------------------------------------------

                        Dim GBx As Boolean = True

                        ' The listed types give SDR = +(Kuppd + GLhx/2) for NO 3 or NO 2 with
                        ' GrenzeKlickL, and the negative for NO 2 without it. Both possible cases
                        ' are assigned.
                        If Kuppb = "T" And GmPrf = 20 Or _
                            Kuppb = "L" Or Kuppb = "U" Or _
                            Kuppb = "R" And GmPrf = 20 Or _
                            Kuppb = "UO" Or Kuppb = "LO" Or _
                            Kuppb = "HS" And GmPrf = 20 Or _
                            Kuppb = "HS" And GmPrf = 30 Or _
                            Kuppb = "HS" And GmPrf = 80 Or _
                            Kuppb = "US" Or Kuppb = "ZH" Then

                            GBx = False

                            If NO = 3 Or NO = 2 And GrenzeKlickL = True Then
                                SDR = Kuppd + GLhx / 2

                            ElseIf NO = 2 And GrenzeKlickL = False Then
                                SDR = -(Kuppd + GLhx / 2)
                            End If

                        ElseIf Kuppb = "LX" And GmPrf = 20 Or Kuppb = "HS" And GmPrf = 21 Then

                            ' LX with GmPrf 20 and HS with GmPrf 21 share one rule. SDR is 0 on
                            ' entry, so this gives ±(GLhx/2 + Kuppd − GlBky), negative for NO 2
                            ' without GrenzeKlickL.
                            If GrenzeKlickL = False And NO <> 3 Then

                                SDR = SDR - Kuppd - GLhx / 2 + GlBky

                            Else

                                SDR = SDR + GLhx / 2 + Kuppd - GlBky
                            End If

                        ElseIf Kuppb = "LX" And GmPrf = 30 Then

                            ' LX with GmPrf 30 gives GlBky − GLhx/2 for NO 2 without GrenzeKlickL,
                            ' and the opposite sign otherwise.
                            If GrenzeKlickL = False And NO <> 3 Then


                                SDR = GlBky - GLhx / 2
                            Else
                                SDR = GLhx / 2 - GlBky

                            End If
                        End If

                        If BlkIns2 = 5 Or BlkIns2 = 6 Or BlkIns2 = 7 Or BlkIns2 = 8 Then

                        End If

                        If Kuppb = "VKT" And GmPrf = 30 Or Kuppb = "VKT" And GmPrf = 10 _
                            Or Kuppb = "F" And GmPrf = 0 Then

                        End If

                        ' Phi and PhiAuf take the role of YPos and DimAch with the axes swapped.
                        ' They are half of GLhx and half of Gy, positive for NO 2 and negative for
                        ' NO 3, and zero with centring on.
                        Dim Phi As Double = 0
                        Dim PhiAuf As Double = 0

                        If CheckBox_zentrieren.Checked = False Then
                            If NO = 2 Then
                                Phi = GLhx / 2
                                PhiAuf = Gy / 2
                            ElseIf NO = 3 Then
                                Phi = -(GLhx / 2)
                                PhiAuf = -(Gy / 2)
                            End If
                        End If

                        ' YA is twice Gy for NO 2 and 0 otherwise. BlkIns positions 5–8 use it in
                        ' full and BlkIns2 positions use half of it, added for 5–6 and subtracted
                        ' for 7–8.
                        Dim YA As Double = 0

                        If NO = 2 Then
                            YA = 2 * Gy
                        End If

                        If bData(10) >= 230 And bData(10) <= 310 Or _
                           bData(10) >= 320 And bData(10) <= 360 Or _
                            bData(10) >= 0 And bData(10) <= 40 Then

                            If NO = 3 Then
                            ElseIf NO = 2 Then

                                'Neu+++++++++++++++


                                If BlkIns = 1 Or BlkIns = 2 Or BlkIns = 3 Or BlkIns = 4 Then
                                    ' Only NO 2 adjusts here. At positions 1–4, types that cleared
                                    ' GBx get SDR = −(Kuppd + GLhx/2), and positions 5–6 or 7–8
                                    ' set X to Gy or −Gy.
                                    If GBx = False Then

                                        SDR = -(Kuppd + GLhx / 2)
                                    End If
                                ElseIf BlkIns = 5 Or BlkIns = 6 Then
                                    X = Gy

                                ElseIf BlkIns = 7 Or BlkIns = 8 Then
                                    X = -Gy
                                End If

                                'ENDE Neu

                            End If

                            '*********************************
                            If BlkIns = 1 Then
                                ' Positions 1–4 move x by ±SDR + Phi, and 3 and 4 also add Gy to
                                ' y. Positions 5–8 move y by GLhx/2 ∓ SDR and x by ∓Gy/2 − X +
                                ' PhiAuf ± YA. For BlkIns 5, NO 2, centring off, Gy 80 and X 80, x
                                ' moves by −40 − 80 + 40 + 160 = 80.
                                Abst(0) = Abst(0) + SDR + Phi

                            ElseIf BlkIns = 2 Then
                                Abst(0) = Abst(0) - SDR + Phi

                            ElseIf BlkIns = 3 Then
                                Abst(1) = Abst(1) + Gy
                                Abst(0) = Abst(0) + SDR + Phi



                            ElseIf BlkIns = 4 Then
                                Abst(1) = Abst(1) + Gy
                                Abst(0) = Abst(0) - SDR + Phi


                            ElseIf BlkIns = 5 Then


                                Abst(1) = Abst(1) + GLhx / 2 - SDR

                                Abst(0) = Abst(0) - Gy / 2 - X + PhiAuf + YA

                            ElseIf BlkIns = 6 Then
                                Abst(1) = Abst(1) + GLhx / 2 + SDR

                                Abst(0) = Abst(0) - Gy / 2 - X + PhiAuf + YA

                            ElseIf BlkIns = 7 Then

                                Abst(1) = Abst(1) + GLhx / 2 - SDR
                                Abst(0) = Abst(0) + Gy / 2 - X + PhiAuf - YA
                            ElseIf BlkIns = 8 Then
                                Abst(1) = Abst(1) + (GLhx / 2) + SDR

                                Abst(0) = Abst(0) + Gy / 2 - X + PhiAuf - YA
                            End If

                        Else

                            If NO = 2 Then


                                'Neu+++++++++++++++
                                If BlkIns2 = 1 Or BlkIns2 = 2 Or BlkIns2 = 3 Or BlkIns2 = 4 Then
                                    ' For NO 2, positions 1–4 flip SDR for types that cleared GBx
                                    ' and positions 5–8 clear X to 0. NO 3 changes nothing here.
                                    If GBx = False Then
                                        SDR = -(Kuppd + GLhx / 2)
                                    End If
                                ElseIf BlkIns2 = 5 Or BlkIns2 = 6 Then
                                    X = 0

                                ElseIf BlkIns2 = 7 Or BlkIns2 = 8 Then

                                    X = 0

                                End If

                                'ENDE Neu

                            End If

                            ' In this mirror table, positions 3 and 4 lower y by Gy, and 5–8 start
                            ' y from −GLhx/2 and use half of YA in x. For BlkIns2 5, NO 2,
                            ' centring off and Gy 80, X is 0 and x moves by −40 + 80 + 40 = 80.
                            If BlkIns2 = 1 Then
                                Abst(1) = Abst(1)
                                Abst(0) = Abst(0) + SDR + Phi

                            ElseIf BlkIns2 = 2 Then
                                Abst(1) = Abst(1)
                                Abst(0) = Abst(0) - SDR + Phi

                            ElseIf BlkIns2 = 3 Then
                                Abst(1) = Abst(1) - Gy
                                Abst(0) = Abst(0) + SDR + Phi


                            ElseIf BlkIns2 = 4 Then
                                Abst(1) = Abst(1) - Gy
                                Abst(0) = Abst(0) - SDR + Phi


                            ElseIf BlkIns2 = 5 Then

                                Abst(0) = Abst(0) - Gy / 2 + YA / 2 + PhiAuf
                                Abst(1) = Abst(1) - GLhx / 2 + X + SDR


                            ElseIf BlkIns2 = 6 Then

                                Abst(0) = Abst(0) - Gy / 2 + YA / 2 + PhiAuf
                                Abst(1) = Abst(1) - GLhx / 2 + X - SDR

                            ElseIf BlkIns2 = 7 Then
                                Abst(0) = Abst(0) + Gy / 2 - YA / 2 + PhiAuf

                                Abst(1) = Abst(1) - GLhx / 2 - X + SDR

                            ElseIf BlkIns2 = 8 Then

                                Abst(0) = Abst(0) + Gy / 2 - YA / 2 + PhiAuf
                                Abst(1) = Abst(1) - (GLhx / 2) - X - SDR

                            End If

                        End If

                        If bksw = False Then

                            ' This is the same UCS-to-world conversion as in the SL block, done
                            ' before insertion.
                            Abst = myDoc.Utility.TranslateCoordinates(Abst, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)

                        End If


                        InsertBlockSection(DrawingName, Abst, BlkInsR, DimBkY, DimBackgr)

                    End If

                Else

                End If

            End If

        Next


        'Wenn Objekte vorhanden und aktiviereter Bemaßung

        If Objlist.Count > 1 Then


            ' Dimensions runs only when more than one record was processed and the box is ticked.
            ' It gets the last record left in bData and Px, which may by now hold the
            ' UCS-converted point.
            If chkDimensions.Checked = True Then

                Call Dimensions(bData, Px)
            End If
        End If

        'Die SV Sonderelemmte müssen noch gedreht werden
        If chkDimensions.Checked = False Or Objlist.Count = 1 And bData(1).Chars(0) & bData(1).Chars(1) <> "GL" Then
            ' And binds before Or, so the angle is converted when dimensions are off, or when the
            ' list holds a single non-glass record. The conversion is made in place, so BKSWinkel
            ' holds radians afterwards.
            BKSWinkel = DegToRad(BKSWinkel)
        End If
        '-----------------------------------------------------------------------
    End Sub


End Class
