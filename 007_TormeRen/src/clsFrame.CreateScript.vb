' Builds a rectangular frame of profiles with optional inner divisions and records the drawing
' steps in two ways: as a command script in the temp folder and, when Direct is true, as the same
' commands run at once in the open drawing. CreateScript first reads the parameter array and the
' form's text boxes. It then works out start and end points for the four outer profiles and for
' the horizontal and vertical dividers, six numbers per piece. From these it writes the profile
' insertions, the corner and crossing cut commands chosen by the corner and middle codes, and
' optional dimension chains, then saves the recordset as XML next to the script. The shared base
' point P1, the Par array filled by Read_Param and the codes ORk, OLk, ULk, URk, OMk, UMk, MLk,
' MRk and MMk steer the branches.
Imports BricscadApp

Imports Bricscad.EditorInput
Imports Bricscad.Windows
Imports Bricscad.ApplicationServices

Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports System.Math

Partial Public Class clsFrame
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' When Direct is false, the drawing only receives the AcadInit call and reads of ACADVER,
    ''' CANNOSCALEVALUE or DIMSCALE. When it is true, each command written to the script is also
    ''' sent through AcDoc or run through MbaProfil2, except the final zoom back and the pick box
    ''' line. Convert throws on empty or non-numeric text boxes before the script file is opened.
    ''' </summary>
    Private Sub CreateScript(Direct As Boolean)
        Dim d As String
        Dim BreiteOben, HoeheLinks As Double
        Dim MassH, MassV As Double
        Dim ab As Double
        Dim TypOben, TypLinks, TypRechts, TypUnten As Integer
        Dim TypMitteH As Integer = 0
        Dim ProfOben, ProfLinks, ProfRechts, ProfUnten, ProfMitteH, ProfMitteV As Double
        Dim TeilungH, TeilungV As Short
        Dim TeilungB As Integer
        ' z is the write position in zwObj and, in the crossing loop, a column counter. s is the
        ' start of the current 18-entry parameter block in Par. q is the block number during
        ' insertion.
        Dim i, z, m, n, s, q As Integer
        Dim categ As Integer
        Dim picksize As Integer
        Dim offset As Double
        Dim Massstab As Double
        Dim obj(), obj1(), obj2() As Object
        Dim ptOben(), ptLinks(), ptUnten(), ptRechts(), ptTeilH(), ptTeilV() As Object
        Dim zwObj(), c(), ptBasis() As Object
        Dim ptKV(), ptKH(), ptKX(), ptDim() As Object
        Dim ws As System.IO.StreamWriter
        Dim strZoom As String
        Dim TempPfad, ng, ngXml, xmlPath As String
        Dim p1scr, p2scr, p3scr, p4scr, p5scr, p6scr, p7scr, p8scr As String
        Dim kvUL, kvOL, kvUR, kvOR, kvUM, kvOM As String
        Dim khLO, khRO, khLU, khRU, khLM, khRM As String
        Dim kxL, kxR, kxO, kxU As String
        Dim strDim1, strDim2, strDim3, strDim4, strDim5 As String
        Dim strCont1, strCont2, strCont3, strCont4 As String
        Dim TypMitteV As Integer = 0
        ' ab11 is the running reference point of the current run: each end point is measured from
        ' it, and its moving coordinate steps by one spacing after every intermediate piece.
        Dim ab11(2) As Object

        '*** Ab hier wird das File AntFrame.scr geschrieben ***
        Call Read_Param()

        ' Par holds six blocks of 18 entries: top from 1, left from 19, right from 37, bottom from
        ' 55, horizontal dividers from 73 and vertical dividers from 91. The first entry of each
        ' block is the profile type read here.
        TypOben = Convert.ToInt16(Par(1))
        TypLinks = Convert.ToInt16(Par(19))
        TypRechts = Convert.ToInt16(Par(37))
        TypUnten = Convert.ToInt16(Par(55))
        ' The middle types are read only when their entry is not empty. Otherwise they stay 0, the
        ' width lookups below are skipped and ProfMitteH or ProfMitteV stay 0, so the divider gaps
        ' computed later close to nothing.
        If Par(73) <> "" Then TypMitteH = Convert.ToInt16(Par(73))
        If Par(91) <> "" Then TypMitteV = Convert.ToInt16(Par(91))

        ' The profile width of each group comes from its block's sixth entry for types below 5 and
        ' from its fifth entry otherwise. For example, TypOben 3 reads Par(6) and TypOben 7 reads
        ' Par(5).
        If TypOben < 5 Then
            ProfOben = Convert.ToDouble(Par(6))
        Else
            ProfOben = Convert.ToDouble(Par(5))
        End If
        If TypLinks < 5 Then
            ProfLinks = Convert.ToDouble(Par(24))
        Else
            ProfLinks = Convert.ToDouble(Par(23))
        End If
        If TypRechts < 5 Then
            ProfRechts = Convert.ToDouble(Par(42))
        Else
            ProfRechts = Convert.ToDouble(Par(41))
        End If
        If TypUnten < 5 Then
            ProfUnten = Convert.ToDouble(Par(60))
        Else
            ProfUnten = Convert.ToDouble(Par(59))
        End If
        If TypMitteH > 0 Then
            If TypMitteH < 5 Then
                ProfMitteH = Convert.ToDouble(Par(78))
            Else
                ProfMitteH = Convert.ToDouble(Par(77))
            End If
        End If
        If TypMitteV > 0 Then
            If TypMitteV < 5 Then
                ProfMitteV = Convert.ToDouble(Par(96))
            Else
                ProfMitteV = Convert.ToDouble(Par(95))
            End If
        End If

        ' These are the outer width and height, the spacing of the vertical division lines (MassH)
        ' and horizontal ones (MassV), and the number of fields across (TeilungH) and up
        ' (TeilungV).
        BreiteOben = Convert.ToDouble(txtBreite.Text)
        HoeheLinks = Convert.ToDouble(txtHoehe.Text)
        MassH = Convert.ToDouble(txtMassH.Text)                                                 ' Maßkette Horizontal X
        MassV = Convert.ToDouble(txtMassV.Text)
        TeilungH = Convert.ToInt16(txtTeilungH.Text)
        TeilungV = Convert.ToInt16(txtTeilungV.Text)

        ReDim obj(2) 'Ecke rechts unten
        ReDim obj1(2) 'Ecke rechts oben
        ReDim obj2(2) 'Ecke links oben

        ' P1a is a copy of the base point, the bottom left corner. Together with obj, obj1 and
        ' obj2 it gives the four outer corners, so the frame spans from P1a to obj1.
        P1a(0) = P1(0)
        P1a(1) = P1(1)
        P1a(2) = P1(2)
        obj(0) = P1(0) + BreiteOben
        obj(1) = P1(1)
        obj(2) = P1(2)

        obj1(0) = P1(0) + BreiteOben
        obj1(1) = P1(1) + HoeheLinks
        obj1(2) = P1(2)

        obj2(0) = P1(0)
        obj2(1) = P1(1) + HoeheLinks
        obj2(2) = P1(2)

        ' c(2) gets the base z here. Later only x and y of c are changed in the divider runs, so
        ' every start point written for them keeps this z.
        ReDim zwObj(2)
        zwObj(2) = P1(2)

        ReDim c(2)
        c(2) = P1(2)

'*** Profil oben
        ReDim ptOben(2)
        ' The top run starts at the top right corner and walks leftwards. c is the start of the
        ' current piece and ab11 the point from which the next end is measured.
        obj1.CopyTo(c, 0)
        obj1.CopyTo(ab11, 0)

        ' Corner codes decide which profile runs through a corner. Code 2 gives it to the vertical
        ' side and shortens the horizontal one; code 3 does the reverse. Any other value takes
        ' both to the outer corner. Here ORk = 2 starts the top ProfRechts inside the right edge.
        If ORk = 2 Then c(0) = c(0) - ProfRechts

        ' With OMk = 2 the top is split into TeilungH pieces of MassH each. Otherwise it is a
        ' single piece over the full width.
        If OMk = 2 Then                'Maßkette Horizontal
            TeilungB = TeilungH
            ab = MassH
        Else
            TeilungB = 1
            ab = BreiteOben
        End If

        ' Each piece takes six slots: start x, y, z, then end x, y, z. TeilungB pieces therefore
        ' need TeilungB * 6 entries, and z advances by one per value written.
        ReDim zwObj(TeilungB * 6 - 1)

        z = 0

        For i = 0 To TeilungB - 1
            zwObj(z) = c(0)
            z = z + 1
            zwObj(z) = c(1)
            z = z + 1
            zwObj(z) = c(2)
            z = z + 1

            ' The last piece ends at the left. OLk = 2 stops it ProfLinks short so the left
            ' profile can pass, while any other code, 3 included, takes it to the outer corner.
            If i = TeilungB - 1 Then
                If OLk = 2 Then
                    zwObj(z) = (ab11(0) - ab) + ProfLinks
                    z = z + 1
                    zwObj(z) = ab11(1)
                    z = z + 1
                    zwObj(z) = P1(2)
                    z = z + 1
                Else
                    If OLk = 3 Then
                        zwObj(z) = (ab11(0) - ab)
                        z = z + 1
                        zwObj(z) = ab11(1)
                        z = z + 1
                        zwObj(z) = P1(2)
                        z = z + 1
                    Else
                        zwObj(z) = (ab11(0) - ab)
                        z = z + 1
                        zwObj(z) = ab11(1)
                        z = z + 1
                        zwObj(z) = P1(2)
                        z = z + 1
                    End If
                End If
            Else
                ' Between pieces a gap of ProfMitteV is left, centred on the division line at
                ' ab11.x - ab. For example, corner x 1000, MassH 500, TeilungH 2, ProfMitteV 60
                ' and ORk and OLk not 2 give pieces from 1000 to 530 and from 470 to 0.
                zwObj(z) = (ab11(0) - ab) + ProfMitteV / 2
                z = z + 1
                zwObj(z) = ab11(1)
                z = z + 1
                zwObj(z) = P1(2)
                z = z + 1
                c(0) = (ab11(0) - ab) - ProfMitteV / 2
                c(1) = ab11(1)
                c(2) = P1(2)
                ab11(0) = ab11(0) - ab
            End If
        Next i

        ' The finished run is copied into ptOben because zwObj is reallocated and refilled for the
        ' next side; the other three sides keep their runs the same way.
        ReDim ptOben(TeilungB * 6 - 1)
        zwObj.CopyTo(ptOben, 0)

'*** Profil links
        ReDim ptLinks(2)
        ' The left run starts at the top left corner and walks downwards. OLk = 3 lets the top
        ' profile pass, so the left profile starts ProfOben lower.
        obj2.CopyTo(c, 0)
        obj2.CopyTo(ab11, 0)

        If OLk = 3 Then c(1) = c(1) - ProfOben

        ' With MLk = 2 the left side is split into TeilungV pieces of MassV each. Otherwise it is
        ' one piece over the full height.
        If MLk = 2 Then                'Maßkette Vertikal
            TeilungB = TeilungV
            ab = MassV
        Else
            TeilungB = 1
            ab = HoeheLinks
        End If

        ReDim zwObj(TeilungB * 6 - 1)

        z = 0

        For i = 0 To TeilungB - 1
            zwObj(z) = c(0)
            z = z + 1
            zwObj(z) = c(1)
            z = z + 1
            zwObj(z) = c(2)
            z = z + 1

            ' The last piece ends at the bottom. ULk = 3 stops it ProfUnten above so the bottom
            ' profile can run through, while any other code, 2 included, takes it to the outer
            ' corner.
            If i = TeilungB - 1 Then
                If ULk = 2 Then
                    zwObj(z) = ab11(0)
                    z = z + 1
                    zwObj(z) = (ab11(1) - ab)
                    z = z + 1
                    zwObj(z) = P1(2)
                    z = z + 1
                Else
                    If ULk = 3 Then
                        zwObj(z) = ab11(0)
                        z = z + 1
                        zwObj(z) = (ab11(1) - ab) + ProfUnten
                        z = z + 1
                        zwObj(z) = P1(2)
                        z = z + 1
                    Else
                        zwObj(z) = ab11(0)
                        z = z + 1
                        zwObj(z) = (ab11(1) - ab)
                        z = z + 1
                        zwObj(z) = P1(2)
                        z = z + 1
                    End If
                End If
            Else
                ' Intermediate pieces leave a gap of ProfMitteH centred on the line at ab11.y -
                ' ab, and ab11 then moves down by one spacing.
                zwObj(z) = ab11(0)
                z = z + 1
                zwObj(z) = (ab11(1) - ab) + ProfMitteH / 2
                z = z + 1
                zwObj(z) = P1(2)
                z = z + 1
                c(0) = ab11(0)
                c(1) = (ab11(1) - ab) - ProfMitteH / 2
                c(2) = P1(2)
                ab11(1) = ab11(1) - ab
            End If
        Next i

        ReDim ptLinks(TeilungB * 6 - 1)
        zwObj.CopyTo(ptLinks, 0)

'*** Profil unten
        ReDim ptUnten(2)
        ' The bottom run starts at the base point and walks rightwards. ULk = 2 moves its start
        ' right by ProfLinks because the left profile runs through that corner.
        P1a.CopyTo(c, 0)
        P1a.CopyTo(ab11, 0)

        If ULk = 2 Then c(0) = c(0) + ProfLinks

        ' With UMk = 2 the bottom is split into TeilungH pieces of MassH each, mirroring the top.
        ' Otherwise it is one piece over the full width.
        If UMk = 2 Then                'Maßkette Horizontal
            TeilungB = TeilungH
            ab = MassH
        Else
            TeilungB = 1
            ab = BreiteOben
        End If

        ReDim zwObj(TeilungB * 6 - 1)

        z = 0

        For i = 0 To TeilungB - 1
            zwObj(z) = c(0)
            z = z + 1
            zwObj(z) = c(1)
            z = z + 1
            zwObj(z) = c(2)
            z = z + 1

            ' URk = 2 ends the bottom ProfRechts short of the right corner so the right profile
            ' can pass. Any other code, 3 included, reaches the corner.
            If i = TeilungB - 1 Then
                If URk = 2 Then
                    zwObj(z) = (ab11(0) + ab) - ProfRechts
                    z = z + 1
                    zwObj(z) = ab11(1)
                    z = z + 1
                    zwObj(z) = P1(2)
                    z = z + 1
                Else
                    If URk = 3 Then
                        zwObj(z) = (ab11(0) + ab)
                        z = z + 1
                        zwObj(z) = ab11(1)
                        z = z + 1
                        zwObj(z) = P1(2)
                        z = z + 1
                    Else
                        zwObj(z) = (ab11(0) + ab)
                        z = z + 1
                        zwObj(z) = ab11(1)
                        z = z + 1
                        zwObj(z) = P1(2)
                        z = z + 1
                    End If
                End If
            Else
                ' The gaps of width ProfMitteV lie on the same division lines as on the top,
                ' counted here from the left instead of from the right.
                zwObj(z) = (ab11(0) + ab) - ProfMitteV / 2
                z = z + 1
                zwObj(z) = ab11(1)
                z = z + 1
                zwObj(z) = P1(2)
                z = z + 1
                c(0) = (ab11(0) + ab) + ProfMitteV / 2
                c(1) = ab11(1)
                c(2) = P1(2)
                ab11(0) = ab11(0) + ab
            End If
        Next i

        ReDim ptUnten(TeilungB * 6 - 1)
        zwObj.CopyTo(ptUnten, 0)

'*** Profil rechts
        ReDim ptRechts(2)
        ' The right run starts at the bottom right corner and walks upwards. URk = 3 starts it
        ' ProfUnten higher because the bottom runs through that corner.
        obj.CopyTo(c, 0)
        obj.CopyTo(ab11, 0)

        If URk = 3 Then c(1) = c(1) + ProfUnten

        If MRk = 2 Then                'Maßkette Vertikal
            TeilungB = TeilungV
            ab = MassV
        Else
            TeilungB = 1
            ab = HoeheLinks
        End If

        ReDim zwObj(TeilungB * 6 - 1)

        z = 0

        For i = 0 To TeilungB - 1
            zwObj(z) = c(0)
            z = z + 1
            zwObj(z) = c(1)
            z = z + 1
            zwObj(z) = c(2)
            z = z + 1

            ' ORk = 3 ends it ProfOben below the top, where the top runs through. ORk = 2 takes it
            ' to the top corner, matching the shortened start of the top run.
            If i = TeilungB - 1 Then
                If ORk = 2 Then
                    zwObj(z) = ab11(0)
                    z = z + 1
                    zwObj(z) = (ab11(1) + ab)
                    z = z + 1
                    zwObj(z) = P1(2)
                    z = z + 1
                Else
                    If ORk = 3 Then
                        zwObj(z) = ab11(0)
                        z = z + 1
                        zwObj(z) = (ab11(1) + ab) - ProfOben
                        z = z + 1
                        zwObj(z) = P1(2)
                        z = z + 1
                    Else
                        zwObj(z) = ab11(0)
                        z = z + 1
                        zwObj(z) = (ab11(1) + ab)
                        z = z + 1
                        zwObj(z) = P1(2)
                        z = z + 1
                    End If
                End If
            Else
                ' The gaps of width ProfMitteH are centred on each horizontal division line
                ' counted upwards from the bottom corner.
                zwObj(z) = ab11(0)
                z = z + 1
                zwObj(z) = (ab11(1) + ab) - ProfMitteH / 2
                z = z + 1
                zwObj(z) = P1(2)
                z = z + 1
                c(0) = ab11(0)
                c(1) = (ab11(1) + ab) + ProfMitteH / 2
                c(2) = P1(2)
                ab11(1) = ab11(1) + ab
            End If
        Next i

        ReDim ptRechts(TeilungB * 6 - 1)
        zwObj.CopyTo(ptRechts, 0)

        ' ptTeilH and ptTeilV keep three empty slots when there are no dividers. The insertion
        ' loop later skips such a block because its copy holds fewer than six entries.
        ReDim ptBasis(2)
        ReDim ptTeilH(2)

'*** Horizontale Teilungen  ***
        If TeilungV > 1 Then

            ' MMk = 2 makes each horizontal divider one continuous piece over the full width, and
            ' the vertical dividers are then split at them. Otherwise each horizontal divider is
            ' cut into TeilungH pieces.
            If MMk = 2 Then                                      ' Maßkette Mitte
                TeilungB = 1
                ab = BreiteOben
            Else
                TeilungB = TeilungH
                ab = MassH
            End If
            ' There are TeilungV - 1 horizontal dividers, each made of TeilungB pieces of six
            ' values.
            ReDim ptTeilH(TeilungB * (TeilungV - 1) * 6 - 1)
            ReDim zwObj(TeilungB * (TeilungV - 1) * 6 - 1)
            z = 0
            P1a.CopyTo(ptBasis, 0)
            ' Divider m lies at base y + m * MassV, and its pieces are placed ProfMitteH / 2 below
            ' that line. For example, base y 0, MassV 400 and ProfMitteH 60 put the first divider
            ' at y 370.
            For m = 1 To TeilungV - 1
                ptBasis(1) += MassV
                ab11(0) = ptBasis(0)
                ab11(1) = ptBasis(1) - (ProfMitteH / 2)
                ab11(2) = ptBasis(2)

                ' With MLk = 2 the left side is split at the dividers, so a divider starts at the
                ' outer left edge. Otherwise it starts at the inner edge of the left profile.
                If MLk = 2 Then
                    c(0) = ptBasis(0)
                    c(1) = ptBasis(1) - (ProfMitteH / 2)
                Else
                    c(0) = ptBasis(0) + ProfLinks
                    c(1) = ptBasis(1) - (ProfMitteH / 2)
                End If

                For i = 0 To TeilungB - 1
                    zwObj(z) = c(0)
                    z = z + 1
                    zwObj(z) = c(1)
                    z = z + 1
                    zwObj(z) = c(2)
                    z = z + 1

                    ' MRk = 2 takes the last piece to the outer right edge, where the right side
                    ' is split. Otherwise it stops at the inner edge of the right profile.
                    If i = TeilungB - 1 Then
                        If MRk = 2 Then
                            zwObj(z) = ab11(0) + ab
                            z = z + 1
                            zwObj(z) = ab11(1)
                            z = z + 1
                            zwObj(z) = P1(2)
                            z = z + 1
                        Else
                            zwObj(z) = ab11(0) + ab - ProfRechts
                            z = z + 1
                            zwObj(z) = ab11(1)
                            z = z + 1
                            zwObj(z) = P1(2)
                            z = z + 1
                        End If
                    Else
                        ' Between vertical division lines a gap of ProfMitteV is left, centred on
                        ' each line, as on the top and bottom runs.
                        zwObj(z) = ab11(0) + ab - ProfMitteV / 2
                        z = z + 1
                        zwObj(z) = ab11(1)
                        z = z + 1
                        zwObj(z) = P1(2)
                        z = z + 1
                        c(0) = ab11(0) + ab + ProfMitteV / 2
                        c(1) = ab11(1)
                        c(2) = P1(2)
                        ab11(0) = ab11(0) + ab
                    End If
                Next i
            Next m

            zwObj.CopyTo(ptTeilH, 0)
        End If

'*** Vertikale Teilungen  ***
        ReDim ptTeilV(2)
        If TeilungH > 1 Then
            ' MMk = 2 splits each vertical divider into TeilungV pieces so the continuous
            ' horizontal dividers can pass. Otherwise each vertical divider is one piece over the
            ' full height.
            If MMk = 2 Then                                      ' Maßkette Mitte
                TeilungB = TeilungV
                ab = MassV
            Else
                TeilungB = 1
                ab = HoeheLinks
            End If

            ReDim ptTeilV(TeilungB * (TeilungH - 1) * 6 - 1)
            ReDim zwObj(TeilungB * (TeilungH - 1) * 6 - 1)
            z = 0
            P1a.CopyTo(ptBasis, 0)
            ' Divider n lies at base x + n * MassH, and its pieces are shifted ProfMitteV / 2 to
            ' the right of that line. ptBasis starts again from P1a, and its z, and so that of
            ' ab11, is set to 0.
            For n = 1 To TeilungH - 1
                ptBasis(0) += MassH
                ptBasis(1) = ptBasis(1)
                ptBasis(2) = 0
                ab11(0) = ptBasis(0) + ProfMitteV / 2
                ab11(1) = ptBasis(1)
                ab11(2) = ptBasis(2)
                ' UMk = 2 means the bottom is split at this divider, so the divider starts at the
                ' outer bottom edge. Otherwise it starts on top of the bottom profile.
                If UMk = 2 Then
                    c(0) = ptBasis(0) + ProfMitteV / 2
                    c(1) = ptBasis(1)
                Else
                    c(0) = ptBasis(0) + ProfMitteV / 2
                    c(1) = ptBasis(1) + ProfUnten
                End If

                For i = 0 To TeilungB - 1
                    zwObj(z) = c(0)
                    z = z + 1
                    zwObj(z) = c(1)
                    z = z + 1
                    zwObj(z) = c(2)
                    z = z + 1

                    ' OMk = 2 takes the last piece to the outer top edge. Otherwise it stops
                    ' ProfOben below it.
                    If i = TeilungB - 1 Then
                        If OMk = 2 Then
                            zwObj(z) = ab11(0)
                            z = z + 1
                            zwObj(z) = ab11(1) + ab
                            z = z + 1
                            zwObj(z) = P1(2)
                            z = z + 1
                        Else
                            zwObj(z) = ab11(0)
                            z = z + 1
                            zwObj(z) = ab11(1) + ab - ProfOben
                            z = z + 1
                            zwObj(z) = P1(2)
                            z = z + 1
                        End If
                    Else
                        ' Between horizontal division lines a gap of ProfMitteH is left, centred
                        ' on each line.
                        zwObj(z) = ab11(0)
                        z = z + 1
                        zwObj(z) = ab11(1) + ab - ProfMitteH / 2
                        z = z + 1
                        zwObj(z) = P1(2)
                        z = z + 1
                        c(0) = ab11(0)
                        c(1) = ab11(1) + ab + ProfMitteH / 2
                        c(2) = P1(2)
                        ab11(1) = ab11(1) + ab
                    End If
                Next i
            Next n

            zwObj.CopyTo(ptTeilV, 0)

        End If

'*** File Öffnen ***
        TempPfad = System.IO.Path.GetTempPath()
        ng = "AntFrame.scr"
        File1 = TempPfad & ng
        If System.IO.File.Exists(File1) Then System.IO.File.Delete(File1)
        ' pickSet records whether PICKBOX was changed in the drawing, so the Finally block
        ' restores it only in that case.
        Dim pickSet As Boolean = False
        ws = New System.IO.StreamWriter(File1)
        Try

        ' Lines beginning with a semicolon only annotate the script. The tx captions are placed in
        ' such lines ahead of each section.
        ws.Write(";Script created by CALDATEC-MBA Frame - Copyright 2014 CALDATEC AG CH-1000 Musterstadt")
        ws.WriteLine()
        ws.Write(";")
        ws.WriteLine()
        ws.Write(";" & txVariants)                                                                                 ' lang.ini m34
        ws.WriteLine()
        ' OSNAPCOORD 1 makes typed coordinates take precedence over running object snaps. Direct
        ' mode applies both settings to the drawing before any of its own commands.
        ws.Write("(setvar ""OSNAPCOORD"" 1)")
        ws.WriteLine()
        ws.Write("(setvar ""PLINEGEN"" 0)")
        ws.WriteLine()
        If Direct Then
            AcDoc.SetVariable("OSNAPCOORD", 1)
            AcDoc.SetVariable("PLINEGEN", 0)
        End If

        ws.Write(";")
        ws.WriteLine()
        ws.Write(";" & txZoom)                                                                                        'lang.ini m36
        ws.WriteLine()
        ' The zoom window is the frame enlarged by 100 units on every side. Numbers are formatted
        ' with the current culture, so a decimal comma is turned into a dot. For example, corners
        ' 0,0 and 1000,800 give _ZOOM _W -100,-100 1100,900.
        strZoom = "_ZOOM _W " & Replace((P1a(0) - 100).ToString, ",", ".") & "," & Replace((P1a(1) - 100).ToString, ",", ".") & " " & Replace((obj1(0) + 100).ToString, ",", ".") & "," & Replace((obj1(1) + 100).ToString, ",", ".")
        ws.WriteLine(strZoom)
        ws.WriteLine()

        ws.Write(";" & txSendToDesigner)                                                                              ' lang.ini m37
        ws.WriteLine()
        ws.Write(";")
        ws.WriteLine()

        If Direct Then
            Dim cDs As Double() = New Double(2) {}
            Dim c1Ds As Double() = New Double(2) {}
            cDs(0) = Replace((P1a(0) - 300).ToString, ",", ".")
            cDs(1) = Replace((P1a(1) - 300).ToString, ",", ".")
            cDs(2) = 0
            c1Ds(0) = Replace((obj1(0) + 300).ToString, ",", ".")
            c1Ds(1) = Replace((obj1(1) + 300).ToString, ",", ".")
            c1Ds(2) = 0
            ' Direct mode zooms the drawing to the same window, and vbCr ends the command.
            AcDoc.SendCommand(strZoom & vbCr)
        End If

        ws.Write(";" & txPickboxSettings)
        ws.WriteLine()
        ws.Write(";")
        ws.WriteLine()
        ' The script saves PICKBOX in the LISP variable pbo before setting it to 0, and its last
        ' lines set it back from pbo.
        ws.Write("(setq pbo (getvar ""PICKBOX""))")
        ws.WriteLine()
        ws.Write("(setvar ""PICKBOX"" 0)")
        ws.WriteLine()

        picksize = 0

        ' Direct mode keeps the drawing's current value in picksize and sets 1. The Finally block
        ' writes picksize back.
        If Direct Then
            picksize = AcDoc.GetVariable("PICKBOX")
            pickSet = True
            AcDoc.SetVariable("PICKBOX", 1)
        End If

        z = 0
        s = 0
        p1scr = ""
        p2scr = ""
        p3scr = ""
        p4scr = ""
        p5scr = ""
        p6scr = ""
        p7scr = ""
        p8scr = ""

        '###################### Semiprofile einfügen #########################################################
        For q = 0 To 5                                                                        '6 Halbprofile

            ' The blocks are visited in Par order, not in the order the runs were built: top,
            ' left, right, bottom, horizontal dividers, vertical dividers. Each q therefore uses
            ' the parameter block starting at s = 18 * q.
            If q = 0 Then
                ' ReDim with the length as upper bound adds one spare element, so zwObj holds 6k +
                ' 1 entries for k pieces. A block without dividers gives 4 entries and fails the
                ' test below.
                ReDim zwObj(ptOben.Length)          'Profil oben
                ptOben.CopyTo(zwObj, 0)
            End If

            If q = 1 Then
                ReDim zwObj(ptLinks.Length)         'Profil links
                ptLinks.CopyTo(zwObj, 0)
            End If

            If q = 2 Then
                ReDim zwObj(ptRechts.Length)        'Profil rechts
                ptRechts.CopyTo(zwObj, 0)
            End If

            If q = 3 Then
                ReDim zwObj(ptUnten.Length)         'Profil unten
                ptUnten.CopyTo(zwObj, 0)
            End If

            If q = 4 Then
                ReDim zwObj(ptTeilH.Length)         'Horizontale Teilungen
                ptTeilH.CopyTo(zwObj, 0)
            End If

            If q = 5 Then
                ReDim zwObj(ptTeilV.Length)         'Vertikale Teilungen
                ptTeilV.CopyTo(zwObj, 0)
            End If

            If zwObj.Length >= 6 Then

                ' The limit (6k + 1) / 6 - 1 is a Double that is rounded to the Integer counter,
                ' so k - 5/6 becomes k - 1 and each piece is visited once. For example, two pieces
                ' give 13 entries and a limit of about 1.17, which rounds to 1.
                For i = 0 To zwObj.Length / 6 - 1

                    ' Each piece becomes a call to the LISP command function C:MBP_PROFIL2 with
                    ' profile data from its block. Entries s + 2, s + 18, s + 17 and s + 3 are
                    ' quoted, the numeric ones are written bare, fixed 1, 0, 0, 0 fill set
                    ' positions, and decimal commas become dots.
                    ws.Write("(C:MBP_PROFIL2 " & ControlChars.Quote & Par(s + 2) & ControlChars.Quote & " " & ControlChars.Quote & Par(s + 18) & ControlChars.Quote _
                             & " " & ControlChars.Quote & Replace(Par(s + 17), ",", ".") & ControlChars.Quote & " " & Replace(Par(s + 6), ",", ".") & " " & Replace(Par(s + 5), ",", ".") _
                             & " " & Replace(Par(s + 9), ",", ".") & " " & Replace(Par(s + 8), ",", ".") & " " & Replace(Par(s + 10), ",", ".") _
                             & " " & Replace(Par(s + 1), ",", ".") & " " & "1" & " " & ControlChars.Quote & Par(s + 3) & ControlChars.Quote _
                             & " " & "0" & " " & "0" & " " & "0" & " " & Replace(Par(s + 12), ",", ".") _
                             & " " & Replace(Par(s + 13), ",", ".") & " " & Replace(Par(s + 14), ",", ".") & " " & Replace(Par(s + 15), ",", ".") _
                             & " " & Replace(Par(s + 16), ",", ".") & ")")
                    ws.WriteLine()
                    ws.Write("")
                    ws.WriteLine()
                    ' After a blank line, the next line holds the start as x,y,z and the end as
                    ' x,y, separated by a space. Another blank line follows.
                    ws.Write(Replace(zwObj(z + 0), ",", ".") & "," & Replace(zwObj(z + 1), ",", ".") & "," & Replace(zwObj(z + 2), ",", ".") & " " _
                             & Replace(zwObj(z + 3), ",", ".") & "," & Replace(zwObj(z + 4), ",", "."))
                    ws.WriteLine()
                    ws.Write("")
                    ws.WriteLine()

                    If Direct Then

                        ' Direct mode calls MbaProfil2 with the same argument values in the same
                        ' order and passes only the x and y of start and end in Dlt.
                        Dim Dlt(3) As Double

                        Dlt(0) = zwObj(z + 0)                                                                                                        ' x
                        Dlt(1) = zwObj(z + 1)                                                                                                        ' y
                        Dlt(2) = zwObj(z + 3)                                                                                                        ' x2
                        Dlt(3) = zwObj(z + 4)                                                                                                        ' y2
                        MbaProfil.MbaProfil2( _
                               Par(s + 2), _
                               Par(s + 18), _
                               Replace(Par(s + 17), ",", "."), _
                               Replace(Par(s + 6), ",", "."), _
                               Replace(Par(s + 5), ",", "."), _
                               Replace(Par(s + 9), ",", "."), _
                               Replace(Par(s + 8), ",", "."), _
                               Replace(Par(s + 10), ",", "."), _
                               Replace(Par(s + 1), ",", "."), _
                               1, _
                               Par(s + 3), _
                               "0", _
                               "0", _
                               "0", _
                               Replace(Par(s + 12), ",", "."), _
                               Replace(Par(s + 13), ",", "."), _
                               Replace(Par(s + 14), ",", "."), _
                               Replace(Par(s + 15), ",", "."), _
                               Replace(Par(s + 16), ",", "."), _
                               Dlt, _
                               Nothing, _
                               Nothing, _
                               Nothing, _
                               True)
                    End If

                    ' This moves on to the next piece. After the block, z goes back to 0 and s
                    ' forward by one 18-entry block.
                    z = z + 6

                Next i

            End If                                                                                        '*** Ende Semiprofil einfügen

            s = s + 18
            z = 0

        Next q

'*************************************************

        offset = 8

        ' The eight pick points sit two per corner, 8 units beyond the inner corner lines, one on
        ' each meeting profile: p8 and p1 top right, p2 and p3 top left, p4 and p5 bottom left, p6
        ' and p7 bottom right. With txtPoint2 "1" they lie on the profiles' inner edges, otherwise
        ' on the outer frame edges.
        If txtPoint2.Text = "1" Then
            p1scr = (P1a(0) + BreiteOben - ProfRechts - offset).ToString & ";" & (P1a(1) + HoeheLinks - ProfOben).ToString & ";" & P1a(2).ToString
            p2scr = (P1a(0) + ProfLinks + offset).ToString & ";" & (P1a(1) + HoeheLinks - ProfOben).ToString & ";" & P1a(2).ToString
            p3scr = (P1a(0) + ProfLinks).ToString & ";" & (P1a(1) + HoeheLinks - ProfOben - offset).ToString & ";" & P1a(2).ToString
            p4scr = (P1a(0) + ProfLinks).ToString & ";" & (P1a(1) + ProfUnten + offset).ToString & ";" & P1a(2).ToString
            p5scr = (P1a(0) + ProfLinks + offset).ToString & ";" & (P1a(1) + ProfUnten).ToString & ";" & P1a(2).ToString
            p6scr = (P1a(0) + BreiteOben - ProfRechts - offset).ToString & ";" & (P1a(1) + ProfUnten).ToString & ";" & P1a(2).ToString
            p7scr = (P1a(0) + BreiteOben - ProfRechts).ToString & ";" & (P1a(1) + ProfUnten + offset).ToString & ";" & P1a(2).ToString
            p8scr = (P1a(0) + BreiteOben - ProfRechts).ToString & ";" & (P1a(1) + HoeheLinks - ProfOben - offset).ToString & ";" & P1a(2).ToString
        Else
            p1scr = (P1a(0) + BreiteOben - ProfRechts - offset).ToString & ";" & (P1a(1) + HoeheLinks).ToString & ";" & P1a(2).ToString
            p2scr = (P1a(0) + ProfLinks + offset).ToString & ";" & (P1a(1) + HoeheLinks).ToString & ";" & P1a(2).ToString
            p3scr = P1a(0).ToString & ";" & (P1a(1) + HoeheLinks - ProfOben - offset).ToString & ";" & P1a(2).ToString
            p4scr = P1a(0).ToString & ";" & (P1a(1) + ProfUnten + offset).ToString & ";" & P1a(2).ToString
            p5scr = (P1a(0) + ProfLinks + offset).ToString & ";" & P1a(1).ToString & ";" & P1a(2).ToString
            p6scr = (P1a(0) + BreiteOben - ProfRechts - offset).ToString & ";" & P1a(1).ToString & ";" & P1a(2).ToString
            p7scr = (P1a(0) + BreiteOben).ToString & ";" & (P1a(1) + ProfUnten + offset).ToString & ";" & P1a(2).ToString
            p8scr = (P1a(0) + BreiteOben).ToString & ";" & (P1a(1) + HoeheLinks - ProfOben - offset).ToString & ";" & P1a(2).ToString
        End If

        ' Coordinates are first joined with semicolons so that a culture decimal comma can become
        ' a dot before the semicolons turn into comma separators. For example, 12,5;30;0 becomes
        ' 12.5;30;0 and then 12.5,30,0.
        p1scr = Replace(p1scr, ",", ".")
        p1scr = Replace(p1scr, ";", ",")
        p2scr = Replace(p2scr, ",", ".")
        p2scr = Replace(p2scr, ";", ",")
        p3scr = Replace(p3scr, ",", ".")
        p3scr = Replace(p3scr, ";", ",")
        p4scr = Replace(p4scr, ",", ".")
        p4scr = Replace(p4scr, ";", ",")
        p5scr = Replace(p5scr, ",", ".")
        p5scr = Replace(p5scr, ";", ",")
        p6scr = Replace(p6scr, ",", ".")
        p6scr = Replace(p6scr, ";", ",")
        p7scr = Replace(p7scr, ",", ".")
        p7scr = Replace(p7scr, ";", ",")
        p8scr = Replace(p8scr, ",", ".")
        p8scr = Replace(p8scr, ";", ",")

        '*** Klinkung *************************
        If ORk = 0 Then ORk = 1
        If OLk = 0 Then OLk = 1
        If ULk = 0 Then ULk = 1
        If URk = 0 Then URk = 1
        ' Once code 0 has been raised to 1, code 1 marks a corner where both profiles reach the
        ' outer corner, and the caption is written once if any corner has it. The codes are not
        ' declared in this method, so a raised 0 stays 1 after the call.
        If ORk = 1 Or OLk = 1 Or ULk = 1 Or URk = 1 Then
            categ = 1
            ws.Write(";" & txCut)
            ws.WriteLine()
            ws.Write(";")
            ws.WriteLine()
        End If

        ' For a code-1 corner, mba_prfext2 gets the two pick points on the profiles meeting there.
        ' In direct mode the trailing space ends the command line.
        If ORk = 1 Then
            ws.Write("mba_prfext2 " & p8scr & " " & p1scr)
            ws.WriteLine()

            If Direct Then AcDoc.SendCommand("mba_prfext2 " & p8scr & " " & p1scr & " ")
        End If
        If OLk = 1 Then
            ws.Write("mba_prfext2 " & p2scr & " " & p3scr)
            ws.WriteLine()

            If Direct Then AcDoc.SendCommand("mba_prfext2 " & p2scr & " " & p3scr & " ")
        End If
        If ULk = 1 Then
            ws.Write("mba_prfext2 " & p4scr & " " & p5scr)
            ws.WriteLine()

            If Direct Then AcDoc.SendCommand("mba_prfext2 " & p4scr & " " & p5scr & " ")
        End If
        If URk = 1 Then
            ws.Write("mba_prfext2 " & p6scr & " " & p7scr)
            ws.WriteLine()

            If Direct Then AcDoc.SendCommand("mba_prfext2 " & p6scr & " " & p7scr & " ")
        End If

        ' Code 2 and 3 corners are cut with mba_prfext_k only while the checkbox is set. The first
        ' point lies on the profile that runs through the corner, and the second, given twice, on
        ' the profile shortened there: code 2 starts on the vertical side, code 3 on the
        ' horizontal side.
        If chkKlinkung.Checked Then
            ws.Write(";")
            ws.WriteLine()
            ws.Write(";" & txCutT)
            ws.WriteLine()
            If ORk = 2 Then
                ws.Write("mba_prfext_k " & p8scr & " " & p1scr & " " & p1scr)
                ws.WriteLine()
                If Direct Then AcDoc.SendCommand("mba_prfext_k " & p8scr & " " & p1scr & " " & p1scr & " ")
            End If

            If ORk = 3 Then
                ws.Write("mba_prfext_k " & p1scr & " " & p8scr & " " & p8scr)
                ws.WriteLine()
                If Direct Then AcDoc.SendCommand("mba_prfext_k " & p1scr & " " & p8scr & " " & p8scr & " ")
            End If

            If OLk = 2 Then
                ws.Write("mba_prfext_k " & p3scr & " " & p2scr & " " & p2scr)
                ws.WriteLine()
                If Direct Then AcDoc.SendCommand("mba_prfext_k " & p3scr & " " & p2scr & " " & p2scr & " ")
            End If

            If OLk = 3 Then
                ws.Write("mba_prfext_k " & p2scr & " " & p3scr & " " & p3scr)
                ws.WriteLine()
                If Direct Then AcDoc.SendCommand("mba_prfext_k " & p2scr & " " & p3scr & " " & p3scr & " ")
            End If

            If ULk = 2 Then
                ws.Write("mba_prfext_k " & p4scr & " " & p5scr & " " & p5scr)
                ws.WriteLine()
                If Direct Then AcDoc.SendCommand("mba_prfext_k " & p4scr & " " & p5scr & " " & p5scr & " ")
            End If

            If ULk = 3 Then
                ws.Write("mba_prfext_k " & p5scr & " " & p4scr & " " & p4scr)
                ws.WriteLine()
                If Direct Then AcDoc.SendCommand("mba_prfext_k " & p5scr & " " & p4scr & " " & p4scr & " ")
            End If

            If URk = 2 Then
                ws.Write("mba_prfext_k " & p7scr & " " & p6scr & " " & p6scr)
                ws.WriteLine()
                If Direct Then AcDoc.SendCommand("mba_prfext_k " & p7scr & " " & p6scr & " " & p6scr & " ")
            End If

            If URk = 3 Then
                ws.Write("mba_prfext_k " & p6scr & " " & p7scr & " " & p7scr)
                ws.WriteLine()
                If Direct Then AcDoc.SendCommand("mba_prfext_k " & p6scr & " " & p7scr & " " & p7scr & " ")
            End If

            '*** Klinkung vertikale Teilungen
            If TeilungH > 1 Then
                ' Vertical dividers meet the bottom and top profiles. ptKV starts on the first
                ' division line at the top of the bottom profile and moves right by MassH per
                ' divider.
                ReDim ptKV(2)
                ptKV(0) = P1a(0) + MassH
                ptKV(1) = P1a(1) + ProfUnten
                ptKV(2) = P1a(2)
                For i = 1 To TeilungH - 1
                    ' kvUL and kvUR lie 8 units left and right of the divider's half-width on the
                    ' bottom profile's inner edge, and kvUM lies on the divider's left edge 8
                    ' units up. kvOL, kvOR and kvOM are the matching points under the top profile.
                    kvUL = (ptKV(0) - ProfMitteV / 2 - offset).ToString & ";" & ptKV(1).ToString & ";" & ptKV(2).ToString
                    kvUR = (ptKV(0) + ProfMitteV / 2 + offset).ToString & ";" & ptKV(1).ToString & ";" & ptKV(2).ToString
                    kvUM = (ptKV(0) - ProfMitteV / 2).ToString & ";" & (ptKV(1) + offset).ToString & ";" & ptKV(2).ToString
                    kvOL = (ptKV(0) - ProfMitteV / 2 - offset).ToString & ";" & (P1a(1) + HoeheLinks - ProfOben).ToString & ";" & ptKV(2).ToString
                    kvOR = (ptKV(0) + ProfMitteV / 2 + offset).ToString & ";" & (P1a(1) + HoeheLinks - ProfOben).ToString & ";" & ptKV(2).ToString
                    kvOM = (ptKV(0) - ProfMitteV / 2).ToString & ";" & (P1a(1) + HoeheLinks - ProfOben - offset).ToString & ";" & ptKV(2).ToString
                    kvUL = Replace(kvUL, ",", ".")
                    kvUL = Replace(kvUL, ";", ",")
                    kvUR = Replace(kvUR, ",", ".")
                    kvUR = Replace(kvUR, ";", ",")
                    kvUM = Replace(kvUM, ",", ".")
                    kvUM = Replace(kvUM, ";", ",")
                    kvOL = Replace(kvOL, ",", ".")
                    kvOL = Replace(kvOL, ";", ",")
                    kvOR = Replace(kvOR, ",", ".")
                    kvOR = Replace(kvOR, ";", ",")
                    kvOM = Replace(kvOM, ",", ".")
                    kvOM = Replace(kvOM, ";", ",")

                    ' With UMk = 2 the divider runs through the split bottom, so the bottom pieces
                    ' on both sides are cut against it with two commands. Otherwise only the
                    ' divider is cut against the bottom.
                    If UMk = 2 Then
                        ws.Write("mba_prfext_k " & kvUM & " " & kvUL & " " & kvUL)
                        ws.WriteLine()
                        ws.Write("mba_prfext_k " & kvUM & " " & kvUR & " " & kvUR)
                        ws.WriteLine()
                        If Direct Then
                            AcDoc.SendCommand("mba_prfext_k " & kvUM & " " & kvUL & " " & kvUL & " ")
                            AcDoc.SendCommand("mba_prfext_k " & kvUM & " " & kvUR & " " & kvUR & " ")
                        End If
                    Else
                        ws.Write("mba_prfext_k " & kvUL & " " & kvUM & " " & kvUM)
                        ws.WriteLine()
                        If Direct Then
                            AcDoc.SendCommand("mba_prfext_k " & kvUL & " " & kvUM & " " & kvUM & " ")
                        End If
                    End If

                    ' The top follows the same rule with OMk: code 2 cuts both top pieces against
                    ' the divider, any other value cuts the divider against the top.
                    If OMk = 2 Then
                        ws.Write("mba_prfext_k " & kvOM & " " & kvOL & " " & kvOL)
                        ws.WriteLine()
                        ws.Write("mba_prfext_k " & kvOM & " " & kvOR & " " & kvOR)
                        ws.WriteLine()
                        If Direct Then
                            AcDoc.SendCommand("mba_prfext_k " & kvOM & " " & kvOL & " " & kvOL & " ")
                            AcDoc.SendCommand("mba_prfext_k " & kvOM & " " & kvOR & " " & kvOR & " ")
                        End If
                    Else
                        ws.Write("mba_prfext_k " & kvOL & " " & kvOM & " " & kvOM)
                        ws.WriteLine()
                        If Direct Then
                            AcDoc.SendCommand("mba_prfext_k " & kvOL & " " & kvOM & " " & kvOM & " ")
                        End If
                    End If

                    ptKV(0) = ptKV(0) + MassH
                Next i
            End If

            '*** Klinkung horizontale Teilungen
            If TeilungV > 1 Then
                ' Horizontal dividers meet the left and right profiles. ptKH starts at the inner
                ' edge of the left profile on the first division line and moves up by MassV per
                ' divider.
                ReDim ptKH(2)
                ptKH(0) = P1a(0) + ProfLinks
                ptKH(1) = P1a(1) + MassV
                ptKH(2) = P1a(2)
                For i = 1 To TeilungV - 1
                    ' khLO and khLU lie on the left profile's inner edge 8 units above and below
                    ' the divider's half-width, and khLM lies on the divider 8 units in from that
                    ' edge. The R points mirror them at the right profile's inner edge.
                    khLO = ptKH(0).ToString & ";" & (ptKH(1) + ProfMitteH / 2 + offset).ToString & ";" & ptKH(2).ToString
                    khLU = ptKH(0).ToString & ";" & (ptKH(1) - ProfMitteH / 2 - offset).ToString & ";" & ptKH(2).ToString
                    khLM = (ptKH(0) + offset).ToString & ";" & (ptKH(1) - ProfMitteH / 2).ToString & ";" & ptKH(2).ToString
                    khRO = (P1a(0) + BreiteOben - ProfRechts).ToString & ";" & (ptKH(1) + ProfMitteH / 2 + offset).ToString & ";" & ptKH(2).ToString
                    khRU = (P1a(0) + BreiteOben - ProfRechts).ToString & ";" & (ptKH(1) - ProfMitteH / 2 - offset).ToString & ";" & ptKH(2).ToString
                    khRM = (P1a(0) + BreiteOben - ProfRechts - offset).ToString & ";" & (ptKH(1) - ProfMitteH / 2).ToString & ";" & ptKH(2).ToString
                    khLO = Replace(khLO, ",", ".")
                    khLO = Replace(khLO, ";", ",")
                    khLU = Replace(khLU, ",", ".")
                    khLU = Replace(khLU, ";", ",")
                    khLM = Replace(khLM, ",", ".")
                    khLM = Replace(khLM, ";", ",")
                    khRO = Replace(khRO, ",", ".")
                    khRO = Replace(khRO, ";", ",")
                    khRU = Replace(khRU, ",", ".")
                    khRU = Replace(khRU, ";", ",")
                    khRM = Replace(khRM, ",", ".")
                    khRM = Replace(khRM, ";", ",")

                    ' MLk = 2 lets the divider run through the split left side, so both left
                    ' pieces are cut against it. Otherwise the divider is cut against the left
                    ' profile.
                    If MLk = 2 Then
                        ws.Write("mba_prfext_k " & khLM & " " & khLO & " " & khLO)
                        ws.WriteLine()
                        ws.Write("mba_prfext_k " & khLM & " " & khLU & " " & khLU)
                        ws.WriteLine()
                        If Direct Then
                            AcDoc.SendCommand("mba_prfext_k " & khLM & " " & khLO & " " & khLO & " ")
                            AcDoc.SendCommand("mba_prfext_k " & khLM & " " & khLU & " " & khLU & " ")
                        End If
                    Else
                        ws.Write("mba_prfext_k " & khLO & " " & khLM & " " & khLM)
                        ws.WriteLine()
                        If Direct Then
                            AcDoc.SendCommand("mba_prfext_k " & khLO & " " & khLM & " " & khLM & " ")
                        End If
                    End If

                    ' MRk applies the same choice at the right profile.
                    If MRk = 2 Then
                        ws.Write("mba_prfext_k " & khRM & " " & khRO & " " & khRO)
                        ws.WriteLine()
                        ws.Write("mba_prfext_k " & khRM & " " & khRU & " " & khRU)
                        ws.WriteLine()
                        If Direct Then
                            AcDoc.SendCommand("mba_prfext_k " & khRM & " " & khRO & " " & khRO & " ")
                            AcDoc.SendCommand("mba_prfext_k " & khRM & " " & khRU & " " & khRU & " ")
                        End If
                    Else
                        ws.Write("mba_prfext_k " & khRO & " " & khRM & " " & khRM)
                        ws.WriteLine()
                        If Direct Then
                            AcDoc.SendCommand("mba_prfext_k " & khRO & " " & khRM & " " & khRM & " ")
                        End If
                    End If

                    ptKH(1) = ptKH(1) + MassV
                Next i
            End If

            '*** Klinkung Kreuzungen der Teilungen
            If TeilungV > 1 And TeilungH > 1 Then
                ' Crossings are visited row by row. z counts the columns here, and ptKX moves
                ' right by MassH, then returns to the first column before moving up by MassV.
                ReDim ptKX(2)
                ptKX(0) = P1a(0) + MassH
                ptKX(1) = P1a(1) + MassV
                ptKX(2) = P1a(2)
                For i = 1 To TeilungV - 1
                    For z = 1 To TeilungH - 1
                        ' kxL and kxR lie on the horizontal divider's upper edge, 8 units left and
                        ' right of the vertical divider. kxO and kxU lie on the vertical divider's
                        ' left edge, 8 units above and below the horizontal divider.
                        kxL = (ptKX(0) - ProfMitteV / 2 - offset).ToString & ";" & (ptKX(1) + ProfMitteH / 2).ToString & ";" & ptKX(2).ToString
                        kxR = (ptKX(0) + ProfMitteV / 2 + offset).ToString & ";" & (ptKX(1) + ProfMitteH / 2).ToString & ";" & ptKX(2).ToString
                        kxO = (ptKX(0) - ProfMitteV / 2).ToString & ";" & (ptKX(1) + ProfMitteH / 2 + offset).ToString & ";" & ptKX(2).ToString
                        kxU = (ptKX(0) - ProfMitteV / 2).ToString & ";" & (ptKX(1) - ProfMitteH / 2 - offset).ToString & ";" & ptKX(2).ToString
                        kxL = Replace(kxL, ",", ".")
                        kxL = Replace(kxL, ";", ",")
                        kxR = Replace(kxR, ",", ".")
                        kxR = Replace(kxR, ";", ",")
                        kxO = Replace(kxO, ",", ".")
                        kxO = Replace(kxO, ";", ",")
                        kxU = Replace(kxU, ",", ".")
                        kxU = Replace(kxU, ";", ",")

                        ' MMk = 2 keeps the horizontal divider continuous, so the vertical pieces
                        ' above and below are cut against it. Otherwise the horizontal pieces on
                        ' both sides are cut against the vertical divider.
                        If MMk = 2 Then
                            ws.Write("mba_prfext_k " & kxL & " " & kxO & " " & kxO)
                            ws.WriteLine()
                            ws.Write("mba_prfext_k " & kxL & " " & kxU & " " & kxU)
                            ws.WriteLine()
                            If Direct Then
                                AcDoc.SendCommand("mba_prfext_k " & kxL & " " & kxO & " " & kxO & " ")
                                AcDoc.SendCommand("mba_prfext_k " & kxL & " " & kxU & " " & kxU & " ")
                            End If
                        Else
                            ws.Write("mba_prfext_k " & kxO & " " & kxL & " " & kxL)
                            ws.WriteLine()
                            ws.Write("mba_prfext_k " & kxO & " " & kxR & " " & kxR)
                            ws.WriteLine()
                            If Direct Then
                                AcDoc.SendCommand("mba_prfext_k " & kxO & " " & kxL & " " & kxL & " ")
                                AcDoc.SendCommand("mba_prfext_k " & kxO & " " & kxR & " " & kxR & " ")
                            End If
                        End If

                        ptKX(0) = ptKX(0) + MassH
                    Next z
                    ptKX(0) = P1a(0) + MassH
                    ptKX(1) = ptKX(1) + MassV
                Next i
            End If
        End If

        AcadInit()

        d = CStr(AcDoc.GetVariable("ACADVER"))
        If chkDimensions.Checked Then
            ' ACADVER is compared as text on its first four characters, so for example "18.1"
            ' counts as newer than "17.0". Newer versions take the scale from the current
            ' annotation scale and write it to the script, while older ones use DIMSCALE.
            If d.Substring(0, 4) > "17.0" Then
                ws.Write(";")
                ws.WriteLine()
                ws.Write(";" & txLabelScale)
                ws.WriteLine()
                Massstab = 1 / Convert.ToDouble(AcDoc.GetVariable("CANNOSCALEVALUE"))
                ws.Write("CANNOSCALE 1:" & Massstab.ToString)
                ws.WriteLine()
            Else
                Massstab = Convert.ToDouble(AcDoc.GetVariable("DIMSCALE"))
            End If
            ws.Write(";")
            ws.WriteLine()
            ws.Write(";" & txChangeLayer)
            ws.WriteLine()
            ' b_lay is written to the script, and in direct mode sent, before the first dimension
            ' command in both branches.
            ws.Write("b_lay")
            ws.WriteLine()
            ws.Write(";")
            ws.WriteLine()
            ws.Write(";" & txAddDimension)
            ws.WriteLine()
            If Direct Then AcDoc.SendCommand("b_lay ")

            ReDim ptDim(1)
            ' RadioButton1 dimensions the division spacing: a chain of MassH steps 14 * Massstab
            ' below the frame with an overall width 21 * Massstab below, and the same to the left
            ' for MassV. The other option dimensions profile edges instead.
            If RadioButton1.Checked Then
                ptDim(0) = P1a(0) + MassH
                ptDim(1) = P1a(1)
                ' The first bay runs from the base point to base x + MassH. The third point only
                ' sets where the dimension line sits.
                strDim1 = "_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " _
                          & Replace(ptDim(0).ToString, ",", ".") & "," & Replace(ptDim(1).ToString, ",", ".") & " " _
                          & Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) - 14 * Massstab).ToString, ",", ".")
                ws.Write(strDim1)
                ws.WriteLine()
                If Direct Then AcDoc.SendCommand(strDim1 & " ")

                ' The remaining bays continue from the previous dimension. In the script two empty
                ' lines end the prompts, while direct mode sends all points in one string closed
                ' by vbCr.
                If TeilungH > 1 Then
                    ws.Write("_dimcontinue")
                    ws.WriteLine()
                    strCont1 = ""
                    For i = 1 To TeilungH - 1
                        ptDim(0) = ptDim(0) + MassH
                        ws.Write(Replace(ptDim(0).ToString, ",", ".") & "," & Replace(ptDim(1).ToString, ",", "."))
                        ws.WriteLine()
                        strCont1 = strCont1 & Replace(ptDim(0).ToString, ",", ".") & "," & Replace(ptDim(1).ToString, ",", ".") & " "
                    Next i
                    ws.Write("")
                    ws.WriteLine()
                    ws.Write("")
                    ws.WriteLine()
                    If Direct Then AcDoc.SendCommand("_dimcontinue " & strCont1 & " " & vbCr)
                    ' The overall width, from the base point to the bottom right corner, is
                    ' produced only when there is more than one field across. An exception while
                    ' building or sending it is discarded.
                    Try
                        strDim2 = "_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " _
                                  & Replace(obj(0).ToString, ",", ".") & "," & Replace(obj(1).ToString, ",", ".") & " " _
                                  & Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) - 21 * Massstab).ToString, ",", ".")
                        ws.Write(strDim2)
                        ws.WriteLine()
                        If Direct Then AcDoc.SendCommand(strDim2 & " ")
                    Catch ex As System.Exception
                    End Try
                End If

                ' The vertical chain starts with the first bay up to base y + MassV, 14 * Massstab
                ' left of the frame, whatever the value of TeilungV.
                ptDim(0) = P1a(0)
                ptDim(1) = P1a(1) + MassV
                Try
                    strDim3 = "_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " _
                              & Replace(ptDim(0).ToString, ",", ".") & "," & Replace(ptDim(1).ToString, ",", ".") & " " _
                              & Replace((P1a(0) - 14 * Massstab).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".")
                    ws.Write(strDim3)
                    ws.WriteLine()
                    If Direct Then AcDoc.SendCommand(strDim3 & " ")
                Catch ex As System.Exception
                End Try

                ' The further vertical bays and the overall height up to the top left corner
                ' follow only when there is more than one field up.
                If TeilungV > 1 Then
                    ws.Write("_dimcontinue")
                    ws.WriteLine()
                    strCont2 = ""
                    For i = 1 To TeilungV - 1
                        ptDim(1) = ptDim(1) + MassV
                        ws.Write(Replace(ptDim(0).ToString, ",", ".") & "," & Replace(ptDim(1).ToString, ",", "."))
                        ws.WriteLine()
                        strCont2 = strCont2 & Replace(ptDim(0).ToString, ",", ".") & "," & Replace(ptDim(1).ToString, ",", ".") & " "
                    Next i
                    ws.Write("")
                    ws.WriteLine()
                    ws.Write("")
                    ws.WriteLine()
                    If Direct Then AcDoc.SendCommand("_dimcontinue " & strCont2 & " " & vbCr)
                    Try
                        strDim4 = "_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " _
                                  & Replace(obj2(0).ToString, ",", ".") & "," & Replace(obj2(1).ToString, ",", ".") & " " _
                                  & Replace((P1a(0) - 21 * Massstab).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".")
                        ws.Write(strDim4)
                        ws.WriteLine()
                        If Direct Then AcDoc.SendCommand(strDim4 & " ")
                    Catch ex As System.Exception
                    End Try
                End If
            Else
                ' Here the first dimension covers the left profile width, and the chain continues
                ' at both edges of each vertical divider, then the right profile's inner edge and
                ' the outer corner. For example, width 1000, MassH 500, TeilungH 2, ProfLinks 50,
                ' ProfMitteV 60 and ProfRechts 50 give points 0, 50, 470, 530, 950 and 1000.
                ptDim(0) = P1a(0) + MassH
                ptDim(1) = P1a(1)
                strDim5 = "_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " _
                          & Replace((P1a(0) + ProfLinks).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " _
                          & Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) - 14 * Massstab).ToString, ",", ".")
                ws.Write(strDim5)
                ws.WriteLine()
                If Direct Then AcDoc.SendCommand(strDim5 & " ")

                ws.Write("_dimcontinue")
                ws.WriteLine()
                strCont3 = ""
                For i = 1 To TeilungH
                    If i = TeilungH Then
                        ws.Write(Replace((ptDim(0) - ProfRechts).ToString, ",", ".") & "," & Replace(ptDim(1).ToString, ",", "."))
                        ws.WriteLine()
                        ws.Write(Replace(obj(0).ToString, ",", ".") & "," & Replace(obj(1).ToString, ",", "."))
                        ws.WriteLine()
                        strCont3 = strCont3 & Replace((ptDim(0) - ProfRechts).ToString, ",", ".") & "," & Replace(ptDim(1).ToString, ",", ".") & " "
                        strCont3 = strCont3 & Replace(obj(0).ToString, ",", ".") & "," & Replace(obj(1).ToString, ",", ".") & " "
                    Else
                        ws.Write(Replace((ptDim(0) - ProfMitteV / 2).ToString, ",", ".") & "," & Replace(ptDim(1).ToString, ",", "."))
                        ws.WriteLine()
                        ws.Write(Replace((ptDim(0) + ProfMitteV / 2).ToString, ",", ".") & "," & Replace(ptDim(1).ToString, ",", "."))
                        ws.WriteLine()
                        strCont3 = strCont3 & Replace((ptDim(0) - ProfMitteV / 2).ToString, ",", ".") & "," & Replace(ptDim(1).ToString, ",", ".") & " "
                        strCont3 = strCont3 & Replace((ptDim(0) + ProfMitteV / 2).ToString, ",", ".") & "," & Replace(ptDim(1).ToString, ",", ".") & " "
                        ptDim(0) = ptDim(0) + MassH
                    End If
                Next i
                If Direct Then AcDoc.SendCommand("_dimcontinue " & strCont3 & " " & vbCr)
                ws.Write("")
                ws.WriteLine()
                ws.Write("")
                ws.WriteLine()
                ' In this branch the overall width is always dimensioned, 21 * Massstab below the
                ' frame.
                ws.Write("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " _
                         & Replace(obj(0).ToString, ",", ".") & "," & Replace(obj(1).ToString, ",", ".") & " " _
                         & Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) - 21 * Massstab).ToString, ",", "."))
                ws.WriteLine()
                If Direct Then
                    AcDoc.SendCommand("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " _
                                      & Replace(obj(0).ToString, ",", ".") & "," & Replace(obj(1).ToString, ",", ".") & " " _
                                      & Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) - 21 * Massstab).ToString, ",", ".") & " ")
                End If

                ' The vertical side repeats the pattern: bottom profile height, both edges of each
                ' horizontal divider, the top profile's inner edge and the top left corner, placed
                ' 14 * Massstab and 21 * Massstab to the left.
                ptDim(0) = P1a(0)
                ptDim(1) = P1a(1) + MassV
                ws.Write("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " _
                         & Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) + ProfUnten).ToString, ",", ".") & " " _
                         & Replace((P1a(0) - 14 * Massstab).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", "."))
                ws.WriteLine()
                If Direct Then
                    AcDoc.SendCommand("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " _
                                      & Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) + ProfUnten).ToString, ",", ".") & " " _
                                      & Replace((P1a(0) - 14 * Massstab).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " ")
                End If

                ws.Write("_dimcontinue")
                ws.WriteLine()
                strCont4 = ""
                For i = 1 To TeilungV
                    If i = TeilungV Then
                        ws.Write(Replace(ptDim(0).ToString, ",", ".") & "," & Replace((ptDim(1) - ProfOben).ToString, ",", "."))
                        ws.WriteLine()
                        ws.Write(Replace(obj2(0).ToString, ",", ".") & "," & Replace(obj2(1).ToString, ",", "."))
                        ws.WriteLine()
                        strCont4 = strCont4 & Replace(ptDim(0).ToString, ",", ".") & "," & Replace((ptDim(1) - ProfOben).ToString, ",", ".") & " "
                        strCont4 = strCont4 & Replace(obj2(0).ToString, ",", ".") & "," & Replace(obj2(1).ToString, ",", ".") & " "
                    Else
                        ws.Write(Replace(ptDim(0).ToString, ",", ".") & "," & Replace((ptDim(1) - ProfMitteH / 2).ToString, ",", "."))
                        ws.WriteLine()
                        ws.Write(Replace(ptDim(0).ToString, ",", ".") & "," & Replace((ptDim(1) + ProfMitteH / 2).ToString, ",", "."))
                        ws.WriteLine()
                        strCont4 = strCont4 & Replace(ptDim(0).ToString, ",", ".") & "," & Replace((ptDim(1) - ProfMitteH / 2).ToString, ",", ".") & " "
                        strCont4 = strCont4 & Replace(ptDim(0).ToString, ",", ".") & "," & Replace((ptDim(1) + ProfMitteH / 2).ToString, ",", ".") & " "
                        ptDim(1) = ptDim(1) + MassV
                    End If
                Next i
                If Direct Then AcDoc.SendCommand("_dimcontinue " & strCont4 & " " & vbCr)
                ws.Write("")
                ws.WriteLine()
                ws.Write("")
                ws.WriteLine()
                ws.Write("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " _
                         & Replace(obj2(0).ToString, ",", ".") & "," & Replace(obj2(1).ToString, ",", ".") & " " _
                         & Replace((P1a(0) - 21 * Massstab).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", "."))
                ws.WriteLine()
                If Direct Then
                    AcDoc.SendCommand("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " _
                                      & Replace(obj2(0).ToString, ",", ".") & "," & Replace(obj2(1).ToString, ",", ".") & " " _
                                      & Replace((P1a(0) - 21 * Massstab).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " ")
                End If
            End If
        End If

        ' The script ends by returning to the previous view and setting PICKBOX back from pbo.
        ' Direct mode sends neither of these.
        ws.Write(";")
        ws.WriteLine()
        ws.Write(";" & txZoomPrevious)                                                                  '126
        ws.WriteLine()
        ws.Write("_ZOOM _P")
        ws.WriteLine()
        ws.Write(";")
        ws.WriteLine()

        ws.Write(";" & txPickbox)                                                                       '127
        ws.WriteLine()
        ws.Write("(setvar ""PICKBOX"" pbo)")
        ws.WriteLine()

        Finally
        ' The saved PICKBOX value is restored here, also when an earlier step fails. It was set
        ' to 1 for the direct commands.
        If pickSet Then AcDoc.SetVariable("PICKBOX", 0 + picksize)

        ' An exception from Close is discarded, so after a run without errors the XML step still
        ' follows.
        Try
            ws.Close()
        Catch ex As System.Exception
        End Try
        End Try

        ' FillXmlRecordset fills RsXml, which is then saved in the temp folder as AntFrame.xml
        ' with its schema, replacing any earlier file.
        FillXmlRecordset()

        ngXml = "AntFrame.xml"
        xmlPath = TempPfad & ngXml
        If System.IO.File.Exists(xmlPath) Then System.IO.File.Delete(xmlPath)
        RsXml.WriteXml(xmlPath, System.Data.XmlWriteMode.WriteSchema)

    End Sub

End Class
