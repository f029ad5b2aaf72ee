' Builds a rectangular frame of profile members and writes it as a command script, plus an XML
' data snapshot, to the temp folder. When Direct is set, it also draws the frame live in the open
' document. CreateScript reads the parameter table Par and the size text boxes. From these it
' computes start and end points for the four outer members and for any horizontal rails or
' vertical posts. It then writes the profile-insertion calls, the corner and junction commands,
' the optional dimensions, and the restoring of system variables. When Direct is set, each script
' line is paired with an equivalent live call on Common.AcDoc.
Imports AcadModule.AcadConstants
Imports GcadVbaLib

Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices.COMException

Partial Public Class clsFrame
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' With Direct False, the method only writes the script and the XML file. With Direct True, it
    ''' also changes system variables and sends each command to Common.AcDoc as it writes it. Par is
    ''' read in blocks of 18 entries per member group: 1–18 top, 19–36 left, 37–54 right, 55–72
    ''' bottom, 73–90 horizontal rails, 91–108 vertical posts. Each group's geometry is collected as
    ''' six numbers per piece: start x, y, z, then end x, y, z.
    ''' </summary>
    Private Sub CreateScript(Direct As Boolean)

        Dim Kx2, Bx3 As Double
        Dim strVers As String
        Dim Breite As Double
        Dim File As String
        Dim Versatz As Double
        Dim XmlFile2 As String
        Dim weiter1 As Integer
        Dim Hoehe As Double
        Dim ptrfirst As Integer = 0
        Dim i1, Typ2 As Integer
        Dim Kx, Xw, MasseH, MasseV As Double
        Dim Typ1 As Integer
        Dim Dx As Double
        Dim index As Integer
        Dim P1b() As Object
        Dim P2a() As Object
        Dim P2b() As Object
        Dim TmpPath As String
        Dim PSOben() As Object
        Dim PSLinks() As Object
        Dim PSUnten() As Object
        Dim PSRechts() As Object
        Dim ZusH() As Object
        Dim ZusV() As Object
        Dim P2S() As Object
        Dim P11, P12, P21, P22, P31, P32, P41, P42 As String
        Dim F1b() As Object
        Dim F2a(2) As Object
        Dim ZusTeil() As Object
        Dim i5, Typ3 As Integer
        Dim Kx1 As Double
        Dim FileScr As String
        Dim mh As Integer
        Dim TeilungH, TeilungV As Short
        Dim Typ4 As Integer
        Dim kx4 As Double
        Dim VerbindAnt As Integer = 0
        Dim limptr As Integer
        Dim i2, i3 As Integer
        Dim P5a, P5b, P5c, P5d, P5e, P5f As String
        Dim P6a, P6b, P6c, P6d, P6e, P6f As String
        Dim P7a, P7b, P7c, P7d As String
        Dim expscale As Double

        ' Par must be filled before any entry is read. The first entry of each 18-entry block is
        ' the group's type code, which is read next.
        Read_Param()
        ' The type codes go through ToInt16, so a blank or non-numeric type in one of the four
        ' outer blocks throws before any file is written. The rail and post blocks are guarded by
        ' the empty-string checks that follow.
        Typ1 = System.Convert.ToInt16(Par(1))
        Typ2 = System.Convert.ToInt16(Par(19))
        Typ3 = System.Convert.ToInt16(Par(37))
        Typ4 = System.Convert.ToInt16(Par(55))

        ' When the rail or post block has no type, ptrfirst or VerbindAnt stays 0. Kx2 or Bx3 then
        ' keeps its default of 0, so rails and posts sit exactly on their grid lines with no
        ' half-width gap in the members they cross.
        If Par(73) <> "" Then ptrfirst = System.Convert.ToInt16(Par(73))
        If Par(91) <> "" Then VerbindAnt = System.Convert.ToInt16(Par(91))

        ' A type below 5 takes its size from offset 6 of the block; any other type takes it from
        ' offset 5. The same rule repeats for every group. Dx (top), Kx (left), Kx1 (right) and
        ' kx4 (bottom) are the amounts by which a neighbouring member is shortened where it meets
        ' this one.
        If Typ1 < 5 Then
            Dx = System.Convert.ToDouble(Par(6))
        Else
            Dx = System.Convert.ToDouble(Par(5))
        End If

        If Typ2 < 5 Then
            Kx = System.Convert.ToDouble(Par(24))
        Else
            Kx = System.Convert.ToDouble(Par(23))
        End If

        If Typ3 < 5 Then
            Kx1 = System.Convert.ToDouble(Par(42))
        Else
            Kx1 = System.Convert.ToDouble(Par(41))
        End If

        If Typ4 < 5 Then
            kx4 = System.Convert.ToDouble(Par(60))
        Else
            kx4 = System.Convert.ToDouble(Par(59))
        End If

        If ptrfirst > 0 Then
            If ptrfirst < 5 Then
                Kx2 = System.Convert.ToDouble(Par(78))
            Else
                Kx2 = System.Convert.ToDouble(Par(77))
            End If
        End If

        If VerbindAnt > 0 Then
            If VerbindAnt < 5 Then
                Bx3 = System.Convert.ToDouble(Par(96))
            Else
                Bx3 = System.Convert.ToDouble(Par(95))
            End If
        End If

        Breite = System.Convert.ToDouble(txtBreite.Text)
        Hoehe = System.Convert.ToDouble(txtHoehe.Text)
        MasseH = System.Convert.ToDouble(txtMassH.Text)
        MasseV = System.Convert.ToDouble(txtMassV.Text)
        TeilungH = System.Convert.ToInt16(txtTeilungH.Text)
        TeilungV = System.Convert.ToInt16(txtTeilungV.Text)

        ' The frame corners are built from the base point P1: P1a is bottom left, P1b bottom
        ' right, P2a top right and P2b top left. All four share P1's z value.
        ReDim P1b(2), P2a(2), P2b(2)

        'Frame 1
        P1a(0) = P1(0)
        P1a(1) = P1(1)
        P1a(2) = P1(2)

        P1b(0) = P1(0) + Breite
        P1b(1) = P1(1)
        P1b(2) = P1(2)

        'Frame 2
        P2a(0) = P1(0) + Breite
        P2a(1) = P1(1) + Hoehe
        P2a(2) = P1(2)

        P2b(0) = P1(0)
        P2b(1) = P1(1) + Hoehe
        P2b(2) = P1(2)

        ReDim P2S(2)
        P2S(2) = P1(2)
        ReDim F1b(2)
        F1b(2) = P1(2)
        ReDim PSOben(2)

        ' F1b and F2a are the running start and end cursors of the member being laid out. Each
        ' outer member begins from a copy of one corner.
        P2a.CopyTo(F1b, 0)
        P2a.CopyTo(F2a, 0)

        ' Top-right corner mode 2 pulls the top member's start back by the right member's size.
        ' For example, P1x 0, Breite 1000 and Kx1 60 start the top member at x = 940.
        If ORk = 2 Then F1b(0) = F1b(0) - Kx1

        ' A top middle mode of 2 splits the top member into TeilungH pieces of MasseH each; any
        ' other value gives one piece spanning the full width. ReDim to mh*6-1 gives exactly six
        ' numbers per piece.
        If OMk = 2 Then
            mh = TeilungH
            Xw = MasseH
        Else
            mh = 1
            Xw = Breite
        End If
        ReDim P2S(mh * 6 - 1)

        limptr = 0

        ' Pieces are laid from right to left. Every piece but the last ends Bx3/2 before its grid
        ' line, and the next piece starts Bx3/2 beyond it, which leaves a gap of Bx3 for a post.
        ' Example: P1x 0, Breite 1000, TeilungH 2, MasseH 500 and Bx3 20 give one piece from x
        ' 1000 to 510 and one from 490 towards 0.
        For i1 = 0 To mh - 1

            P2S(limptr) = F1b(0)
            limptr += 1
            P2S(limptr) = F1b(1)
            limptr += 1
            P2S(limptr) = F1b(2)
            limptr += 1

            ' The last piece ends at the left corner. With top-left mode 2 it stops Kx short of
            ' that corner, leaving room for the left member.
            If i1 = mh - 1 Then
                If OLk = 2 Then
                    P2S(limptr) = F2a(0) - Xw + Kx : limptr += 1
                    P2S(limptr) = F2a(1) : limptr += 1
                    P2S(limptr) = P1(2) : limptr += 1
                ElseIf OLk = 3 Then
                    P2S(limptr) = F2a(0) - Xw : limptr += 1
                    P2S(limptr) = F2a(1) : limptr += 1
                    P2S(limptr) = P1(2) : limptr += 1
                Else
                    P2S(limptr) = F2a(0) - Xw : limptr += 1
                    P2S(limptr) = F2a(1) : limptr += 1
                    P2S(limptr) = P1(2) : limptr += 1
                End If
            Else
                P2S(limptr) = F2a(0) - Xw + Bx3 / 2 : limptr += 1
                P2S(limptr) = F2a(1) : limptr += 1
                P2S(limptr) = P1(2) : limptr += 1
                F1b(0) = F2a(0) - Xw - Bx3 / 2
                F1b(1) = F2a(1)
                F1b(2) = P1(2)
                F2a(0) = F2a(0) - Xw
            End If

        Next i1

        ' PSOben is resized to exactly the filled length before the copy, so the profile loop
        ' later sees whole six-number groups only.
        ReDim PSOben(mh * 6 - 1)
        P2S.CopyTo(PSOben, 0)

        ReDim PSLinks(2)
        ' The left member starts at the top-left corner and runs downward. With top-left mode 3 it
        ' starts Dx lower, below the top member, and the top member is not shortened.
        P2b.CopyTo(F1b, 0)
        P2b.CopyTo(F2a, 0)
        If OLk = 2 Then
        ElseIf OLk = 3 Then
            F1b(1) = F1b(1) - Dx
        Else

        End If

        ' Splitting the left side uses TeilungV and MasseV. Each rail line gets a gap of Kx2, half
        ' above it and half below it.
        If MLk = 2 Then
            mh = TeilungV
            Xw = MasseV
        Else
            mh = 1
            Xw = Hoehe
        End If
        ReDim P2S(mh * 6 - 1)

        limptr = 0

        For i1 = 0 To mh - 1

            P2S(limptr) = F1b(0)
            limptr += 1
            P2S(limptr) = F1b(1)
            limptr += 1
            P2S(limptr) = F1b(2)
            limptr += 1

            ' At the bottom-left corner, mode 3 stops the left member kx4 above the base line, on
            ' top of the bottom member. Mode 2 and all other values run it down to the base line.
            If i1 = mh - 1 Then
                If ULk = 2 Then
                    P2S(limptr) = F2a(0) : limptr += 1
                    P2S(limptr) = F2a(1) - Xw : limptr += 1
                    P2S(limptr) = P1(2) : limptr += 1
                ElseIf ULk = 3 Then
                    P2S(limptr) = F2a(0) : limptr += 1
                    P2S(limptr) = F2a(1) - Xw + kx4 : limptr += 1
                    P2S(limptr) = P1(2) : limptr += 1
                Else
                    P2S(limptr) = F2a(0) : limptr += 1
                    P2S(limptr) = F2a(1) - Xw : limptr += 1
                    P2S(limptr) = P1(2) : limptr += 1
                End If
            Else
                ' The piece ends Kx2/2 above the rail line and the next piece starts Kx2/2 below
                ' it, leaving a Kx2 gap centred on the line.
                P2S(limptr) = F2a(0) : limptr += 1
                P2S(limptr) = F2a(1) - Xw + Kx2 / 2 : limptr += 1
                P2S(limptr) = P1(2) : limptr += 1
                F1b(0) = F2a(0)
                F1b(1) = F2a(1) - Xw - Kx2 / 2
                F1b(2) = P1(2)
                F2a(1) = F2a(1) - Xw
            End If

        Next i1

        ReDim PSLinks(mh * 6 - 1)
        P2S.CopyTo(PSLinks, 0)

        ReDim PSUnten(2)
        P1a.CopyTo(F1b, 0)
        P1a.CopyTo(F2a, 0)

        ' The bottom member runs left to right from P1a. Bottom-left mode 2 moves its start right
        ' by Kx, the counterpart of mode 3 on the left member.
        If ULk = 2 Then F1b(0) = F1b(0) + Kx

        If UMk = 2 Then
            mh = TeilungH
            Xw = MasseH
        Else
            mh = 1
            Xw = Breite
        End If
        ReDim P2S(mh * 6 - 1)

        limptr = 0

        For i1 = 0 To mh - 1

            P2S(limptr) = F1b(0)
            limptr += 1
            P2S(limptr) = F1b(1)
            limptr += 1
            P2S(limptr) = F1b(2)
            limptr += 1

            ' At the bottom-right corner, mode 2 stops the bottom member Kx1 before P1b; other
            ' modes run it to the corner.
            If i1 = mh - 1 Then
                If URk = 2 Then
                    P2S(limptr) = F2a(0) + Xw - Kx1 : limptr += 1
                    P2S(limptr) = F2a(1) : limptr += 1
                    P2S(limptr) = P1(2) : limptr += 1
                ElseIf URk = 3 Then
                    P2S(limptr) = F2a(0) + Xw : limptr += 1
                    P2S(limptr) = F2a(1) : limptr += 1
                    P2S(limptr) = P1(2) : limptr += 1
                Else
                    P2S(limptr) = F2a(0) + Xw : limptr += 1
                    P2S(limptr) = F2a(1) : limptr += 1
                    P2S(limptr) = P1(2) : limptr += 1
                End If
            Else
                P2S(limptr) = F2a(0) + Xw - Bx3 / 2 : limptr += 1
                P2S(limptr) = F2a(1) : limptr += 1
                P2S(limptr) = P1(2) : limptr += 1
                F1b(0) = F2a(0) + Xw + Bx3 / 2
                F1b(1) = F2a(1)
                F1b(2) = P1(2)
                F2a(0) = F2a(0) + Xw
            End If

        Next i1

        ReDim PSUnten(mh * 6 - 1)
        P2S.CopyTo(PSUnten, 0)

        ReDim PSRechts(2)
        ' The right member runs upward from the bottom-right corner. Mode 3 there lifts its start
        ' by kx4 so that it begins on top of the bottom member.
        P1b.CopyTo(F1b, 0)
        P1b.CopyTo(F2a, 0)
        If URk = 2 Then
        ElseIf URk = 3 Then
            F1b(1) = F1b(1) + kx4
        Else

        End If

        If MRk = 2 Then
            mh = TeilungV
            Xw = MasseV
        Else
            mh = 1
            Xw = Hoehe
        End If

        ReDim P2S(mh * 6 - 1)

        limptr = 0

        For i1 = 0 To mh - 1

            P2S(limptr) = F1b(0)
            limptr += 1
            P2S(limptr) = F1b(1)
            limptr += 1
            P2S(limptr) = F1b(2)
            limptr += 1

            ' At the top-right corner, mode 3 stops the right member Dx below the top because the
            ' top member runs its full length. Mode 2 runs it to the corner because the top member
            ' was shortened instead.
            If i1 = mh - 1 Then
                If ORk = 2 Then
                    P2S(limptr) = F2a(0) : limptr += 1
                    P2S(limptr) = F2a(1) + Xw : limptr += 1
                    P2S(limptr) = P1(2) : limptr += 1
                ElseIf ORk = 3 Then
                    P2S(limptr) = F2a(0) : limptr += 1
                    P2S(limptr) = F2a(1) + Xw - Dx : limptr += 1
                    P2S(limptr) = P1(2) : limptr += 1
                Else
                    P2S(limptr) = F2a(0) : limptr += 1
                    P2S(limptr) = F2a(1) + Xw : limptr += 1
                    P2S(limptr) = P1(2) : limptr += 1
                End If
            Else
                P2S(limptr) = F2a(0) : limptr += 1
                P2S(limptr) = F2a(1) + Xw - Kx2 / 2 : limptr += 1
                P2S(limptr) = P1(2) : limptr += 1
                F1b(0) = F2a(0)
                F1b(1) = F2a(1) + Xw + Kx2 / 2
                F1b(2) = P1(2)
                F2a(1) = F2a(1) + Xw
            End If

        Next i1

        ReDim PSRechts(mh * 6 - 1)
        P2S.CopyTo(PSRechts, 0)

        ' Horizontal rails exist only when TeilungV > 1, one rail per interior grid line. MMk = 2
        ' keeps each rail as one full-width piece; any other value splits it into TeilungH pieces.
        ' ZusH otherwise stays a three-element placeholder.
        ReDim ZusTeil(2), ZusH(2)
        If TeilungV > 1 Then
            If MMk = 2 Then
                mh = 1
                Xw = Breite
            Else
                mh = TeilungH
                Xw = MasseH
            End If

            ' The array holds room for mh pieces in each of the TeilungV - 1 rails. limptr keeps
            ' counting across all rails, so they pack one after another into a single array.
            ReDim ZusH(mh * (TeilungV - 1) * 6 - 1), P2S(mh * (TeilungV - 1) * 6 - 1)
            limptr = 0
            P1a.CopyTo(ZusTeil, 0)
            For i2 = 1 To TeilungV - 1

                ' ZusTeil accumulates MasseV per rail, so rail k lies at y = P1y + k·MasseV. Its
                ' points sit Kx2/2 below that line, matching the lower edge of the gap left in the
                ' right member.
                ZusTeil(1) += MasseV

                F2a(0) = ZusTeil(0)
                F2a(1) = ZusTeil(1) - Kx2 / 2
                F2a(2) = ZusTeil(2)

                ' With the left side split (mode 2), the rail starts at the outer edge x = P1x.
                ' Otherwise it starts at the left member's inner face, P1x + Kx.
                If MLk = 2 Then
                    F1b(0) = ZusTeil(0)
                    F1b(1) = ZusTeil(1) - Kx2 / 2
                Else
                    F1b(0) = ZusTeil(0) + Kx
                    F1b(1) = ZusTeil(1) - Kx2 / 2
                End If

                ' When a rail is split, its pieces stop and start Bx3/2 on either side of each
                ' post grid line, in the same way as the top and bottom pieces.
                For i1 = 0 To mh - 1

                    P2S(limptr) = F1b(0) : limptr += 1
                    P2S(limptr) = F1b(1) : limptr += 1
                    P2S(limptr) = F1b(2) : limptr += 1

                    If i1 = mh - 1 Then
                        ' If the right side is split, the rail runs to its full grid length.
                        ' Otherwise it stops Kx1 short, at the right member's inner face.
                        If MRk = 2 Then
                            P2S(limptr) = F2a(0) + Xw : limptr += 1
                            P2S(limptr) = F2a(1) : limptr += 1
                            P2S(limptr) = P1(2) : limptr += 1
                        Else
                            P2S(limptr) = F2a(0) + Xw - Kx1 : limptr += 1
                            P2S(limptr) = F2a(1) : limptr += 1
                            P2S(limptr) = P1(2) : limptr += 1
                        End If
                    Else
                        P2S(limptr) = F2a(0) + Xw - Bx3 / 2 : limptr += 1
                        P2S(limptr) = F2a(1) : limptr += 1
                        P2S(limptr) = P1(2) : limptr += 1
                        F1b(0) = F2a(0) + Xw + Bx3 / 2
                        F1b(1) = F2a(1)
                        F1b(2) = P1(2)
                        F2a(0) = F2a(0) + Xw
                    End If

                Next i1

            Next i2
            P2S.CopyTo(ZusH, 0)

        End If

        ReDim ZusV(2)
        ' Vertical posts exist only when TeilungH > 1. The MMk choice mirrors the one for rails:
        ' with MMk = 2 the posts are split into TeilungV pieces, otherwise each post is one
        ' full-height piece.
        If TeilungH > 1 Then
            If MMk = 2 Then
                mh = TeilungV
                Xw = MasseV
            Else
                mh = 1
                Xw = Hoehe
            End If

            ReDim ZusV(mh * (TeilungH - 1) * 6 - 1), P2S(mh * (TeilungH - 1) * 6 - 1)
            limptr = 0
            P1a.CopyTo(ZusTeil, 0)
            For i3 = 1 To TeilungH - 1

                ' Post k sits at x = P1x + k·MasseH, with its points Bx3/2 to the right of that
                ' grid line. Its z is set to 0.
                ZusTeil(0) += MasseH
                ZusTeil(1) = ZusTeil(1)
                ZusTeil(2) = 0

                F2a(0) = ZusTeil(0) + Bx3 / 2
                F2a(1) = ZusTeil(1)
                F2a(2) = ZusTeil(2)

                ' With the bottom split, the post starts on the base line. Otherwise it starts kx4
                ' up, on top of the continuous bottom member.
                If UMk = 2 Then
                    F1b(0) = ZusTeil(0) + Bx3 / 2
                    F1b(1) = ZusTeil(1)
                Else
                    F1b(0) = ZusTeil(0) + Bx3 / 2
                    F1b(1) = ZusTeil(1) + kx4
                End If

                For i1 = 0 To mh - 1

                    P2S(limptr) = F1b(0) : limptr += 1
                    P2S(limptr) = F1b(1) : limptr += 1
                    P2S(limptr) = F1b(2) : limptr += 1

                    ' With the top split, the last post piece runs to the full height. Otherwise
                    ' it stops Dx below the top, under the continuous top member.
                    If i1 = mh - 1 Then
                        If OMk = 2 Then
                            P2S(limptr) = F2a(0) : limptr += 1
                            P2S(limptr) = F2a(1) + Xw : limptr += 1
                            P2S(limptr) = P1(2) : limptr += 1
                        Else
                            P2S(limptr) = F2a(0) : limptr += 1
                            P2S(limptr) = F2a(1) + Xw - Dx : limptr += 1
                            P2S(limptr) = P1(2) : limptr += 1
                        End If
                    Else
                        P2S(limptr) = F2a(0) : limptr += 1
                        P2S(limptr) = F2a(1) + Xw - Kx2 / 2 : limptr += 1
                        P2S(limptr) = P1(2) : limptr += 1
                        F1b(0) = F2a(0)
                        F1b(1) = F2a(1) + Xw + Kx2 / 2
                        F1b(2) = P1(2)
                        F2a(1) = F2a(1) + Xw
                    End If

                Next i1

            Next i3
            P2S.CopyTo(ZusV, 0)

        End If

        ' The script goes to the current user's temp folder under a fixed name. Any file left from
        ' an earlier run is deleted first, so the StreamWriter starts empty.
        TmpPath = Path.GetTempPath()
        FileScr = "AntFrame.scr"
        File1 = TmpPath & FileScr

        If System.IO.File.Exists(File1) Then System.IO.File.Delete(File1)

        Dim file_out As New StreamWriter(File1)

        ' Lines beginning with ';' are script comment lines. The tx fields supply the captions
        ' written after them.
        file_out.Write(";Script created by CALDATEC-MBA Frame - Copyright 2014 CALDATEC AG CH-1000 Musterdorf")
        file_out.WriteLine()
        file_out.Write(";")
        file_out.WriteLine()
        file_out.Write(";" & txVariants)
        file_out.WriteLine()
        ' OSNAPCOORD 1 lets typed coordinates take precedence over running object snaps, so script
        ' points are used as written. In direct mode the same two variables are also set on the
        ' live document.
        file_out.Write("(setvar " & Chr(34) & "OSNAPCOORD" & Chr(34) & " 1)")
        file_out.WriteLine()
        file_out.Write("(setvar " & Chr(34) & "PLINEGEN" & Chr(34) & " 0)")
        file_out.WriteLine()
        If Direct Then
            Common.AcDoc.SetVariable("OSNAPCOORD", 1)
            Common.AcDoc.SetVariable("PLINEGEN", 0)
        End If

        file_out.Write(";")
        file_out.WriteLine()
        file_out.Write(";" & txZoom)
        file_out.WriteLine()
        ' The zoom window has a 100-unit margin around the bottom-left and top-right corners.
        ' Example: P1 (0,0) and a 1000 × 800 frame give _ZOOM _W -100,-100 1100,900.
        File = "_ZOOM _W " & Replace((P1a(0) - 100).ToString, ",", ".") & "," & Replace((P1a(1) - 100).ToString, ",", ".") & " " & Replace((P2a(0) + 100).ToString, ",", ".") & "," & Replace((P2a(1) + 100).ToString, ",", ".")
        file_out.WriteLine(File)
        file_out.WriteLine()

        file_out.Write(";" & txSendToDesigner)
        file_out.WriteLine()
        file_out.Write(";")
        file_out.WriteLine()

        If Direct Then
            Dim p11b(2) As Double, p12b(2) As Double
            p11b(0) = Replace((P1a(0) - 300).ToString, ",", ".")
            p11b(1) = Replace((P1a(1) - 300).ToString, ",", ".")
            p11b(2) = 0
            p12b(0) = Replace((P2a(0) + 300).ToString, ",", ".")
            p12b(1) = Replace((P2a(1) + 300).ToString, ",", ".")
            p12b(2) = 0

            ' The same zoom command string, held in File, is sent live and ended with a carriage
            ' return.
            Common.AcDoc.SendCommand(File & vbCr)

        End If

        file_out.Write(";" & txPickboxSettings)
        file_out.WriteLine()
        file_out.Write(";")
        file_out.WriteLine()
        ' The current PICKBOX is kept in the LISP variable pbo so that the end of the script can
        ' restore it. The script sets PICKBOX to 0. The live path saves the value in j7 and sets
        ' PICKBOX to 1.
        file_out.Write("(setq pbo (getvar " & Chr(34) & "PICKBOX" & Chr(34) & "))")
        file_out.WriteLine()
        file_out.Write("(setvar " & Chr(34) & "PICKBOX" & Chr(34) & " 0)")
        file_out.WriteLine()

        Dim j7 As Integer = 0
        If Direct Then

            j7 = Common.AcDoc.GetVariable("PICKBOX")

            Common.AcDoc.SetVariable("PICKBOX", 1)

        End If

        ' limptr now indexes P2S six numbers at a time, and index steps through Par in 18-entry
        ' blocks. The six passes take the groups in the order top, left, right, bottom, rails,
        ' posts, matching the order of the Par blocks.
        limptr = 0

        index = 0
        P11 = ""
        P12 = ""
        P21 = ""
        P22 = ""
        P31 = ""
        P32 = ""
        P41 = ""
        P42 = ""
        For i5 = 0 To 5
            If i5 = 0 Then
                ' Each copy is one element longer than its source. The loop limit P2S.Length / 6 -
                ' 1 is converted to Integer, so the extra element drops out. For example, two
                ' pieces give 13 elements, 13/6 - 1 ≈ 1.17 rounds to 1, and the loop runs twice.
                ReDim P2S(PSOben.Length)
                PSOben.CopyTo(P2S, 0)
            End If
            If i5 = 1 Then
                ReDim P2S(PSLinks.Length)
                PSLinks.CopyTo(P2S, 0)
            End If
            If i5 = 2 Then
                ReDim P2S(PSRechts.Length)
                PSRechts.CopyTo(P2S, 0)
            End If
            If i5 = 3 Then
                ReDim P2S(PSUnten.Length)
                PSUnten.CopyTo(P2S, 0)
            End If
            If i5 = 4 Then
                ReDim P2S(ZusH.Length)
                ZusH.CopyTo(P2S, 0)
            End If
            If i5 = 5 Then
                ReDim P2S(ZusV.Length)
                ZusV.CopyTo(P2S, 0)
            End If

            ' A group with no pieces keeps its three-element placeholder, so its four-element copy
            ' fails this test and nothing is emitted for that group.
            If P2S.Length >= 6 Then
                For i1 = 0 To P2S.Length / 6 - 1

                    ' Each piece becomes one call of the LISP command C:MBP_PROFIL2. Its arguments
                    ' come from fixed offsets of the group's Par block, with offsets 2, 18, 17 and
                    ' 3 quoted as strings. A blank line follows, then the piece's coordinates.
                    file_out.Write("(C:MBP_PROFIL2 " & Chr(34) & Par(index + 2) & Chr(34) & " " & Chr(34) & Par(index + 18) & Chr(34) & " " & Chr(34) & Replace(Par(index + 17), ",", ".") & Chr(34) & " " & Replace(Par(index + 6), ",", ".") & " " & Replace(Par(index + 5), ",", ".") & " " & Replace(Par(index + 9), ",", ".") & " " & Replace(Par(index + 8), ",", ".") & " " & Replace(Par(index + 10), ",", ".") & " " & Replace(Par(index + 1), ",", ".") & " 1 " & Chr(34) & Par(index + 3) & Chr(34) & " 0 0 0 " & Replace(Par(index + 12), ",", ".") & " " & Replace(Par(index + 13), ",", ".") & " " & Replace(Par(index + 14), ",", ".") & " " & Replace(Par(index + 15), ",", ".") & " " & Replace(Par(index + 16), ",", ".") & ")")
                    file_out.WriteLine()
                    file_out.Write("")
                    file_out.WriteLine()

                    ' Only five of the six numbers are written: start x,y,z and end x,y. The end z
                    ' is left out.
                    file_out.Write(Replace(P2S(limptr + 0), ",", ".") & "," & Replace(P2S(limptr + 1), ",", ".") & "," & Replace(P2S(limptr + 2), ",", ".") & " " & Replace(P2S(limptr + 3), ",", ".") & "," & Replace(P2S(limptr + 4), ",", "."))
                    file_out.WriteLine()
                    file_out.Write("")
                    file_out.WriteLine()
                    If Direct Then
                        ' Direct mode passes the same Par values to MbaProfil2 with a four-element
                        ' array of start x, start y, end x and end y; no z is passed.
                        Dim p3l(3) As Double

                        p3l(0) = P2S(limptr + 0)
                        p3l(1) = P2S(limptr + 1)
                        p3l(2) = P2S(limptr + 3)
                        p3l(3) = P2S(limptr + 4)
                        MbaProfil.MbaProfil2(Par(index + 2), Par(index + 18), Replace(Par(index + 17), ",", "."), Replace(Par(index + 6), ",", "."), Replace(Par(index + 5), ",", "."), Replace(Par(index + 9), ",", "."), Replace(Par(index + 8), ",", "."), Replace(Par(index + 10), ",", "."), Replace(Par(index + 1), ",", "."), 1, Par(index + 3), "0", "0", "0", Replace(Par(index + 12), ",", "."), Replace(Par(index + 13), ",", "."), Replace(Par(index + 14), ",", "."), Replace(Par(index + 15), ",", "."), Replace(Par(index + 16), ",", "."), p3l, Nothing, Nothing, Nothing, True)

                    End If
                    limptr += 6

                Next i1
            End If
            ' Move to the next group's 18-entry block and restart at that group's first piece.
            index += 18
            limptr = 0
        Next i5

        ' Every junction pick point is placed Versatz = 8 units along a member, measured from the
        ' junction.
        Versatz = 8

        ' P11 and P12 lie on the top member near the right and left ends, P21 and P22 on the left
        ' member near the top and bottom, P31 and P32 on the bottom member, and P41 and P42 on the
        ' right member. With "1" the points use the inner faces, otherwise the outer edges.
        ' Example: Breite 1000, Hoehe 800, Kx1 60, Dx 50 and P1 (0,0) give P11 = 932;750 or
        ' 932;800.
        If txtPoint2.Text = "1" Then           'Bemassungspunkt oben

            P11 = (P1a(0) + Breite - Kx1 - Versatz).ToString & ";" & (P1a(1) + Hoehe - Dx).ToString & ";" & P1a(2).ToString
            P12 = (P1a(0) + Kx + Versatz).ToString & ";" & (P1a(1) + Hoehe - Dx).ToString & ";" & P1a(2).ToString
            P21 = (P1a(0) + Kx).ToString & ";" & (P1a(1) + Hoehe - Dx - Versatz).ToString & ";" & P1a(2).ToString
            P22 = (P1a(0) + Kx).ToString & ";" & (P1a(1) + kx4 + Versatz).ToString & ";" & P1a(2).ToString
            P31 = (P1a(0) + Kx + Versatz).ToString & ";" & (P1a(1) + kx4).ToString & ";" & P1a(2).ToString
            P32 = (P1a(0) + Breite - Kx1 - Versatz).ToString & ";" & (P1a(1) + kx4).ToString & ";" & P1a(2).ToString
            P41 = (P1a(0) + Breite - Kx1).ToString & ";" & (P1a(1) + kx4 + Versatz).ToString & ";" & P1a(2).ToString
            P42 = (P1a(0) + Breite - Kx1).ToString & ";" & (P1a(1) + Hoehe - Dx - Versatz).ToString & ";" & P1a(2).ToString

        Else                   'Bemassungspunkt unten

            P11 = (P1a(0) + Breite - Kx1 - Versatz).ToString & ";" & (P1a(1) + Hoehe).ToString & ";" & P1a(2).ToString
            P12 = (P1a(0) + Kx + Versatz).ToString & ";" & (P1a(1) + Hoehe).ToString & ";" & P1a(2).ToString
            P21 = P1a(0).ToString & ";" & (P1a(1) + Hoehe - Dx - Versatz).ToString & ";" & P1a(2).ToString
            P22 = P1a(0).ToString & ";" & (P1a(1) + kx4 + Versatz).ToString & ";" & P1a(2).ToString
            P31 = (P1a(0) + Kx + Versatz).ToString & ";" & P1a(1).ToString & ";" & P1a(2).ToString
            P32 = (P1a(0) + Breite - Kx1 - Versatz).ToString & ";" & P1a(1).ToString & ";" & P1a(2).ToString
            P41 = (P1a(0) + Breite).ToString & ";" & (P1a(1) + kx4 + Versatz).ToString & ";" & P1a(2).ToString
            P42 = (P1a(0) + Breite).ToString & ";" & (P1a(1) + Hoehe - Dx - Versatz).ToString & ";" & P1a(2).ToString

        End If

        ' Coordinates are joined with ';' first, so turning a decimal comma into '.' cannot touch
        ' the separators. Only then does ';' become the ','. Example: "932,5;750;0" becomes
        ' "932.5,750,0".
        P11 = Replace(P11, ",", ".") : P11 = Replace(P11, ";", ",")
        P12 = Replace(P12, ",", ".") : P12 = Replace(P12, ";", ",")
        P21 = Replace(P21, ",", ".") : P21 = Replace(P21, ";", ",")
        P22 = Replace(P22, ",", ".") : P22 = Replace(P22, ";", ",")
        P31 = Replace(P31, ",", ".") : P31 = Replace(P31, ";", ",")
        P32 = Replace(P32, ",", ".") : P32 = Replace(P32, ";", ",")
        P41 = Replace(P41, ",", ".") : P41 = Replace(P41, ";", ",")
        P42 = Replace(P42, ",", ".") : P42 = Replace(P42, ";", ",")
        ' A corner mode of 0 is treated as 1. The mode fields themselves are overwritten, so this
        ' change outlasts the call.
        If ORk = 0 Then ORk = 1
        If OLk = 0 Then OLk = 1
        If ULk = 0 Then ULk = 1
        If URk = 0 Then URk = 1
        ' Each mode-1 corner gets one mba_prfext2 command, with one pick point on each of the two
        ' members that meet there. Modes 2 and 3 are handled further down, and only when
        ' chkKlinkung is checked.
        If ORk = 1 Or OLk = 1 Or ULk = 1 Or URk = 1 Then
            weiter1 = 1

            file_out.Write(";" & txCut)
            file_out.WriteLine()
            file_out.Write(";")
            file_out.WriteLine()

        End If
        ' Top-right corner: P42 lies on the right member and P11 on the top member.
        If ORk = 1 Then
            file_out.Write("mba_prfext2 " & P42 & " " & P11)
            file_out.WriteLine()
            If Direct Then Common.AcDoc.SendCommand("mba_prfext2 " & P42 & " " & P11 & " ")

        End If
        If OLk = 1 Then
            file_out.Write("mba_prfext2 " & P12 & " " & P21)
            file_out.WriteLine()
            If Direct Then Common.AcDoc.SendCommand("mba_prfext2 " & P12 & " " & P21 & " ")
        End If
        If ULk = 1 Then
            file_out.Write("mba_prfext2 " & P22 & " " & P31)
            file_out.WriteLine()
            If Direct Then Common.AcDoc.SendCommand("mba_prfext2 " & P22 & " " & P31 & " ")
        End If
        If URk = 1 Then
            file_out.Write("mba_prfext2 " & P32 & " " & P41)
            file_out.WriteLine()
            If Direct Then Common.AcDoc.SendCommand("mba_prfext2 " & P32 & " " & P41 & " ")
        End If


        ' For modes 2 and 3, mba_prfext_k names the member that the geometry above ran through the
        ' corner first. The member that was shortened against it comes second, with its point
        ' repeated. For example, top-right mode 2 shortened the top member, so P42 on the right
        ' member comes first.
        If chkKlinkung.Checked Then
            file_out.Write(";")
            file_out.WriteLine()
            file_out.Write(";" & txCutT)
            file_out.WriteLine()
            If ORk = 2 Then

                file_out.Write("mba_prfext_k " & P42 & " " & P11 & " " & P11)
                file_out.WriteLine()
                If Direct Then Common.AcDoc.SendCommand("mba_prfext_k " & P42 & " " & P11 & " " & P11 & " ")

            End If
            If ORk = 3 Then

                file_out.Write("mba_prfext_k " & P11 & " " & P42 & " " & P42)
                file_out.WriteLine()
                If Direct Then Common.AcDoc.SendCommand("mba_prfext_k " & P11 & " " & P42 & " " & P42 & " ")

            End If
            If OLk = 2 Then

                file_out.Write("mba_prfext_k " & P21 & " " & P12 & " " & P12)
                file_out.WriteLine()
                If Direct Then Common.AcDoc.SendCommand("mba_prfext_k " & P21 & " " & P12 & " " & P12 & " ")

            End If
            If OLk = 3 Then

                file_out.Write("mba_prfext_k " & P12 & " " & P21 & " " & P21)
                file_out.WriteLine()
                If Direct Then Common.AcDoc.SendCommand("mba_prfext_k " & P12 & " " & P21 & " " & P21 & " ")

            End If

            If ULk = 2 Then

                file_out.Write("mba_prfext_k " & P22 & " " & P31 & " " & P31)
                file_out.WriteLine()
                If Direct Then Common.AcDoc.SendCommand("mba_prfext_k " & P22 & " " & P31 & " " & P31 & " ")

            End If
            If ULk = 3 Then

                file_out.Write("mba_prfext_k " & P31 & " " & P22 & " " & P22)
                file_out.WriteLine()
                If Direct Then Common.AcDoc.SendCommand("mba_prfext_k " & P31 & " " & P22 & " " & P22 & " ")

            End If

            If URk = 2 Then

                file_out.Write("mba_prfext_k " & P41 & " " & P32 & " " & P32)
                file_out.WriteLine()
                If Direct Then Common.AcDoc.SendCommand("mba_prfext_k " & P41 & " " & P32 & " " & P32 & " ")

            End If
            If URk = 3 Then

                file_out.Write("mba_prfext_k " & P32 & " " & P41 & " " & P41)
                file_out.WriteLine()
                If Direct Then Common.AcDoc.SendCommand("mba_prfext_k " & P32 & " " & P41 & " " & P41 & " ")

            End If

            ' Post junctions with the bottom and top members. P5 steps along the posts at x = P1x
            ' + k·MasseH, starting kx4 above the base. P5a and P5c lie on the bottom member left
            ' and right of the post, and P5e lies on the post. P5b, P5d and P5f are the same
            ' points near the top, Dx below the frame height.
            If TeilungH > 1 Then

                Dim P5(2) As Object
                P5(0) = P1a(0) + MasseH
                P5(1) = P1a(1) + kx4
                P5(2) = P1a(2)

                For i1 = 1 To TeilungH - 1
                    P5a = (P5(0) - Bx3 / 2 - Versatz).ToString & ";" & P5(1).ToString & ";" & P5(2).ToString
                    P5c = (P5(0) + Bx3 / 2 + Versatz).ToString & ";" & P5(1).ToString & ";" & P5(2).ToString
                    P5e = (P5(0) - Bx3 / 2).ToString & ";" & (P5(1) + Versatz).ToString & ";" & P5(2).ToString
                    P5b = (P5(0) - Bx3 / 2 - Versatz).ToString & ";" & (P1a(1) + Hoehe - Dx).ToString & ";" & P5(2).ToString
                    P5d = (P5(0) + Bx3 / 2 + Versatz).ToString & ";" & (P1a(1) + Hoehe - Dx).ToString & ";" & P5(2).ToString
                    P5f = (P5(0) - Bx3 / 2).ToString & ";" & (P1a(1) + Hoehe - Dx - Versatz).ToString & ";" & P5(2).ToString

                    P5a = Replace(P5a, ",", ".") : P5a = Replace(P5a, ";", ",")
                    P5c = Replace(P5c, ",", ".") : P5c = Replace(P5c, ";", ",")
                    P5e = Replace(P5e, ",", ".") : P5e = Replace(P5e, ";", ",")
                    P5b = Replace(P5b, ",", ".") : P5b = Replace(P5b, ";", ",")
                    P5d = Replace(P5d, ",", ".") : P5d = Replace(P5d, ";", ",")
                    P5f = Replace(P5f, ",", ".") : P5f = Replace(P5f, ";", ",")

                    ' With the bottom split, the post runs through, so the post point comes first,
                    ' paired once with each bottom piece. Otherwise one command puts the
                    ' continuous bottom member first and the post second.
                    If UMk = 2 Then

                        file_out.Write("mba_prfext_k " & P5e & " " & P5a & " " & P5a)
                        file_out.WriteLine()
                        file_out.Write("mba_prfext_k " & P5e & " " & P5c & " " & P5c)
                        file_out.WriteLine()

                        If Direct Then

                            Common.AcDoc.SendCommand("mba_prfext_k " & P5e & " " & P5a & " " & P5a & " ")

                            Common.AcDoc.SendCommand("mba_prfext_k " & P5e & " " & P5c & " " & P5c & " ")

                        End If
                    Else

                        file_out.Write("mba_prfext_k " & P5a & " " & P5e & " " & P5e)
                        file_out.WriteLine()
                        If Direct Then Common.AcDoc.SendCommand("mba_prfext_k " & P5a & " " & P5e & " " & P5e & " ")
                    End If
                    If OMk = 2 Then

                        file_out.Write("mba_prfext_k " & P5f & " " & P5b & " " & P5b)
                        file_out.WriteLine()
                        file_out.Write("mba_prfext_k " & P5f & " " & P5d & " " & P5d)
                        file_out.WriteLine()

                        If Direct Then

                            Common.AcDoc.SendCommand("mba_prfext_k " & P5f & " " & P5b & " " & P5b & " ")

                            Common.AcDoc.SendCommand("mba_prfext_k " & P5f & " " & P5d & " " & P5d & " ")

                        End If
                    Else

                        file_out.Write("mba_prfext_k " & P5b & " " & P5f & " " & P5f)
                        file_out.WriteLine()
                        If Direct Then Common.AcDoc.SendCommand("mba_prfext_k " & P5b & " " & P5f & " " & P5f & " ")
                    End If

                    P5(0) = P5(0) + MasseH
                Next i1

            End If
            ' Rail junctions with the side members. P6 steps up the rails at y = P1y + k·MasseV,
            ' at the left member's inner face P1x + Kx. P6a and P6c lie on the left member above
            ' and below the rail, and P6e lies on the rail. P6b, P6d and P6f are the same points
            ' at the right inner face, P1x + Breite - Kx1.
            If TeilungV > 1 Then

                Dim P6(2) As Object
                P6(0) = P1a(0) + Kx
                P6(1) = P1a(1) + MasseV
                P6(2) = P1a(2)

                For i1 = 1 To TeilungV - 1
                    P6a = P6(0).ToString & ";" & (P6(1) + Kx2 / 2 + Versatz).ToString & ";" & P6(2).ToString
                    P6c = P6(0).ToString & ";" & (P6(1) - Kx2 / 2 - Versatz).ToString & ";" & P6(2).ToString
                    P6e = (P6(0) + Versatz).ToString & ";" & (P6(1) - Kx2 / 2).ToString & ";" & P6(2).ToString
                    P6b = (P1a(0) + Breite - Kx1).ToString & ";" & (P6(1) + Kx2 / 2 + Versatz).ToString & ";" & P6(2).ToString
                    P6d = (P1a(0) + Breite - Kx1).ToString & ";" & (P6(1) - Kx2 / 2 - Versatz).ToString & ";" & P6(2).ToString
                    P6f = (P1a(0) + Breite - Kx1 - Versatz).ToString & ";" & (P6(1) - Kx2 / 2).ToString & ";" & P6(2).ToString

                    P6a = Replace(P6a, ",", ".") : P6a = Replace(P6a, ";", ",")
                    P6c = Replace(P6c, ",", ".") : P6c = Replace(P6c, ";", ",")
                    P6e = Replace(P6e, ",", ".") : P6e = Replace(P6e, ";", ",")
                    P6b = Replace(P6b, ",", ".") : P6b = Replace(P6b, ";", ",")
                    P6d = Replace(P6d, ",", ".") : P6d = Replace(P6d, ";", ",")
                    P6f = Replace(P6f, ",", ".") : P6f = Replace(P6f, ";", ",")

                    If MLk = 2 Then

                        file_out.Write("mba_prfext_k " & P6e & " " & P6a & " " & P6a)
                        file_out.WriteLine()
                        file_out.Write("mba_prfext_k " & P6e & " " & P6c & " " & P6c)
                        file_out.WriteLine()

                        If Direct Then

                            Common.AcDoc.SendCommand("mba_prfext_k " & P6e & " " & P6a & " " & P6a & " ")

                            Common.AcDoc.SendCommand("mba_prfext_k " & P6e & " " & P6c & " " & P6c & " ")

                        End If
                    Else

                        file_out.Write("mba_prfext_k " & P6a & " " & P6e & " " & P6e)
                        file_out.WriteLine()
                        If Direct Then Common.AcDoc.SendCommand("mba_prfext_k " & P6a & " " & P6e & " " & P6e & " ")

                    End If

                    If MRk = 2 Then

                        file_out.Write("mba_prfext_k " & P6f & " " & P6b & " " & P6b)
                        file_out.WriteLine()
                        file_out.Write("mba_prfext_k " & P6f & " " & P6d & " " & P6d)
                        file_out.WriteLine()

                        If Direct Then

                            Common.AcDoc.SendCommand("mba_prfext_k " & P6f & " " & P6b & " " & P6b & " ")

                            Common.AcDoc.SendCommand("mba_prfext_k " & P6f & " " & P6d & " " & P6d & " ")

                        End If
                    Else

                        file_out.Write("mba_prfext_k " & P6b & " " & P6f & " " & P6f)
                        file_out.WriteLine()
                        If Direct Then Common.AcDoc.SendCommand("mba_prfext_k " & P6b & " " & P6f & " " & P6f & " ")

                    End If

                    P6(1) = P6(1) + MasseV
                Next i1
            End If

            ' Crossings of rails and posts are visited row by row, with limptr serving as the
            ' column counter. P7a and P7b lie on the rail left and right of the post, and P7c and
            ' P7d lie on the post above and below the rail. The continuous member, chosen by MMk,
            ' comes first in each command.
            If TeilungV > 1 And TeilungH > 1 Then

                Dim P7(2) As Object
                P7(0) = P1a(0) + MasseH
                P7(1) = P1a(1) + MasseV
                P7(2) = P1a(2)

                For i1 = 1 To TeilungV - 1
                    For limptr = 1 To TeilungH - 1
                        P7a = (P7(0) - Bx3 / 2 - Versatz).ToString & ";" & (P7(1) + Kx2 / 2).ToString & ";" & P7(2).ToString
                        P7b = (P7(0) + Bx3 / 2 + Versatz).ToString & ";" & (P7(1) + Kx2 / 2).ToString & ";" & P7(2).ToString
                        P7c = (P7(0) - Bx3 / 2).ToString & ";" & (P7(1) + Kx2 / 2 + Versatz).ToString & ";" & P7(2).ToString
                        P7d = (P7(0) - Bx3 / 2).ToString & ";" & (P7(1) - Kx2 / 2 - Versatz).ToString & ";" & P7(2).ToString

                        P7a = Replace(P7a, ",", ".") : P7a = Replace(P7a, ";", ",")
                        P7b = Replace(P7b, ",", ".") : P7b = Replace(P7b, ";", ",")
                        P7c = Replace(P7c, ",", ".") : P7c = Replace(P7c, ";", ",")
                        P7d = Replace(P7d, ",", ".") : P7d = Replace(P7d, ";", ",")

                        If MMk = 2 Then

                            file_out.Write("mba_prfext_k " & P7a & " " & P7c & " " & P7c)
                            file_out.WriteLine()
                            file_out.Write("mba_prfext_k " & P7a & " " & P7d & " " & P7d)
                            file_out.WriteLine()
                            If Direct Then

                                Common.AcDoc.SendCommand("mba_prfext_k " & P7a & " " & P7c & " " & P7c & " ")

                                Common.AcDoc.SendCommand("mba_prfext_k " & P7a & " " & P7d & " " & P7d & " ")

                            End If
                        Else

                            file_out.Write("mba_prfext_k " & P7c & " " & P7a & " " & P7a)
                            file_out.WriteLine()
                            file_out.Write("mba_prfext_k " & P7c & " " & P7b & " " & P7b)
                            file_out.WriteLine()
                            If Direct Then

                                Common.AcDoc.SendCommand("mba_prfext_k " & P7c & " " & P7a & " " & P7a & " ")

                                Common.AcDoc.SendCommand("mba_prfext_k " & P7c & " " & P7b & " " & P7b & " ")

                            End If

                        End If
                        P7(0) = P7(0) + MasseH
                    Next limptr
                    ' Each new row moves up by MasseV and restarts at the first post column.
                    P7(0) = P1a(0) + MasseH
                    P7(1) = P7(1) + MasseV

                Next i1
            End If

        End If

        Call AcadInit()

        strVers = Common.AcDoc.GetVariable("ACADVER")

        If chkDimensions.Checked Then
            ' The first four characters of ACADVER are compared as text with "17.0". Newer
            ' versions get a CANNOSCALE line in the script and use 1 / CANNOSCALEVALUE as the
            ' factor; older ones use DIMSCALE. Example: a scale value of 0.02 gives expscale 50
            ' and writes CANNOSCALE 1:50.
            If strVers.Substring(0, 4) > "17.0" Then

                file_out.Write(";")
                file_out.WriteLine()
                file_out.Write(";" & txLabelScale)
                file_out.WriteLine()
                expscale = 1 / System.Convert.ToDouble(Common.AcDoc.GetVariable("CANNOSCALEVALUE"))
                file_out.Write("CANNOSCALE 1:" & expscale.ToString)
                file_out.WriteLine()

            Else
                expscale = System.Convert.ToDouble(Common.AcDoc.GetVariable("DIMSCALE"))
            End If
            file_out.Write(";")
            file_out.WriteLine()
            file_out.Write(";" & txChangeLayer)
            file_out.WriteLine()
            file_out.Write("b_lay")
            file_out.WriteLine()
            file_out.Write(";")
            file_out.WriteLine()
            file_out.Write(";" & txAddDimension)
            file_out.WriteLine()

            If Direct Then Common.AcDoc.SendCommand("b_lay ")

            Dim P51(1) As Object

            ' RadioButton1 dimensions the grid. One dimension is made per MasseH along the bottom
            ' and per MasseV up the left side, 14·expscale away from the frame. An overall width
            ' or height dimension is added 21·expscale away only when there is more than one field
            ' in that direction.
            If RadioButton1.Checked Then

                P51(0) = P1a(0) + MasseH
                P51(1) = P1a(1)

                ' _dimlinear takes the two measured points and then the position of the dimension
                ' line. Example: P1 (0,0), MasseH 500 and expscale 50 give _dimlinear 0,0 500,0
                ' 0,-700.
                Dim strDim As String = "_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " & Replace(P51(0).ToString, ",", ".") & "," & Replace(P51(1).ToString, ",", ".") & " " & Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) - 14 * expscale).ToString, ",", ".")

                file_out.Write(strDim)
                file_out.WriteLine()
                If Direct Then Common.AcDoc.SendCommand(strDim & " ")

                If TeilungH > 1 Then

                    ' In the script, each continued point goes on its own line, and two empty
                    ' lines end the command. Live, the points are joined with spaces and closed
                    ' with a space and a carriage return.
                    file_out.Write("_dimcontinue")
                    file_out.WriteLine()
                    Dim strDimCont As String = ""
                    For i1 = 1 To TeilungH - 1
                        P51(0) += MasseH
                        file_out.Write(Replace(P51(0).ToString, ",", ".") & "," & Replace(P51(1).ToString, ",", "."))
                        file_out.WriteLine()
                        strDimCont += Replace(P51(0).ToString, ",", ".") & "," & Replace(P51(1).ToString, ",", ".") & " "
                    Next i1
                    file_out.Write("")
                    file_out.WriteLine()
                    file_out.Write("")
                    file_out.WriteLine()
                    If Direct Then Common.AcDoc.SendCommand("_dimcontinue " & strDimCont & " " & vbCr)

                    ' Any exception while building or sending the overall width dimension is
                    ' caught and ignored, so the vertical dimensions are still produced.
                    Try
                        Dim strDim21 As String = "_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " & Replace(P1b(0).ToString, ",", ".") & "," & Replace(P1b(1).ToString, ",", ".") & " " & Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) - 21 * expscale).ToString, ",", ".")
                        file_out.Write(strDim21)
                        file_out.WriteLine()
                        If Direct Then Common.AcDoc.SendCommand(strDim21 & " ")
                    Catch ex As System.Exception

                    End Try

                End If

                P51(0) = P1a(0)
                P51(1) = P1a(1) + MasseV

                Try
                    Dim strDim1 As String = "_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " & Replace(P51(0).ToString, ",", ".") & "," & Replace(P51(1).ToString, ",", ".") & " " & Replace((P1a(0) - 14 * expscale).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".")
                    file_out.Write(strDim1)
                    file_out.WriteLine()
                    If Direct Then Common.AcDoc.SendCommand(strDim1 & " ")
                Catch ex As System.Exception

                End Try

                If TeilungV > 1 Then
                    file_out.Write("_dimcontinue")
                    file_out.WriteLine()
                    Dim strDim1b As String = ""
                    For i1 = 1 To TeilungV - 1
                        P51(1) += MasseV
                        file_out.Write(Replace(P51(0).ToString, ",", ".") & "," & Replace(P51(1).ToString, ",", "."))
                        file_out.WriteLine()
                        strDim1b += Replace(P51(0).ToString, ",", ".") & "," & Replace(P51(1).ToString, ",", ".") & " "
                    Next i1
                    file_out.Write("")
                    file_out.WriteLine()
                    file_out.Write("")
                    file_out.WriteLine()
                    If Direct Then Common.AcDoc.SendCommand("_dimcontinue " & strDim1b & " " & vbCr)

                    Try
                        Dim strDim12 As String = "_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " & Replace(P2b(0).ToString, ",", ".") & "," & Replace(P2b(1).ToString, ",", ".") & " " & Replace((P1a(0) - 21 * expscale).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".")
                        file_out.Write(strDim12)
                        file_out.WriteLine()
                        If Direct Then Common.AcDoc.SendCommand(strDim12 & " ")
                    Catch ex As System.Exception

                    End Try

                End If

            Else

                ' Otherwise every member width is dimensioned. The chain runs from the base to the
                ' left member's face, then to both faces of each post (grid line ± Bx3/2), then to
                ' the right member's face and the outer corner. Example: Breite 1000, TeilungH 2,
                ' MasseH 500, Kx 60, Bx3 20 and Kx1 60 give x = 60, 490, 510, 940 and 1000.
                P51(0) = P1a(0) + MasseH
                P51(1) = P1a(1)

                Dim strD1 As String = "_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " & Replace((P1a(0) + Kx).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " & Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) - 14 * expscale).ToString, ",", ".")

                file_out.Write(strD1)
                file_out.WriteLine()
                If Direct Then Common.AcDoc.SendCommand(strD1 & " ")
                file_out.Write("_dimcontinue")
                file_out.WriteLine()
                Dim strD1b As String = ""
                ' The loop runs TeilungH times. Every pass but the last emits one post's two faces
                ' and steps P51 by MasseH. The last pass emits P51 - Kx1 and then P1b, closing the
                ' chain at the right edge.
                For i1 = 1 To TeilungH
                    If i1 = TeilungH Then

                        file_out.Write(Replace((P51(0) - Kx1).ToString, ",", ".") & "," & Replace(P51(1).ToString, ",", "."))
                        file_out.WriteLine()

                        file_out.Write(Replace(P1b(0).ToString, ",", ".") & "," & Replace(P1b(1).ToString, ",", "."))
                        file_out.WriteLine()
                        strD1b += Replace((P51(0) - Kx1).ToString, ",", ".") & "," & Replace(P51(1).ToString, ",", ".") & " "
                        strD1b += Replace(P1b(0).ToString, ",", ".") & "," & Replace(P1b(1).ToString, ",", ".") & " "
                    Else

                        file_out.Write(Replace((P51(0) - Bx3 / 2).ToString, ",", ".") & "," & Replace(P51(1).ToString, ",", "."))
                        file_out.WriteLine()

                        file_out.Write(Replace((P51(0) + Bx3 / 2).ToString, ",", ".") & "," & Replace(P51(1).ToString, ",", "."))
                        file_out.WriteLine()
                        strD1b += Replace((P51(0) - Bx3 / 2).ToString, ",", ".") & "," & Replace(P51(1).ToString, ",", ".") & " "
                        strD1b += Replace((P51(0) + Bx3 / 2).ToString, ",", ".") & "," & Replace(P51(1).ToString, ",", ".") & " "
                        P51(0) += MasseH

                    End If

                Next i1
                If Direct Then Common.AcDoc.SendCommand("_dimcontinue " & strD1b & " " & vbCr)

                file_out.Write("")
                file_out.WriteLine()
                file_out.Write("")
                file_out.WriteLine()
                file_out.Write("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " & Replace(P1b(0).ToString, ",", ".") & "," & Replace(P1b(1).ToString, ",", ".") & " " & Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) - 21 * expscale).ToString, ",", "."))
                file_out.WriteLine()
                If Direct Then Common.AcDoc.SendCommand("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " & Replace(P1b(0).ToString, ",", ".") & "," & Replace(P1b(1).ToString, ",", ".") & " " & Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) - 21 * expscale).ToString, ",", ".") & " ")

                ' The vertical chain mirrors the horizontal one. It runs from the base to kx4,
                ' then to both faces of each rail at grid line ± Kx2/2. An overall height
                ' dimension is then placed 21·expscale to the left.
                P51(0) = P1a(0)
                P51(1) = P1a(1) + MasseV
                file_out.Write("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " & Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) + kx4).ToString, ",", ".") & " " & Replace((P1a(0) - 14 * expscale).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", "."))
                file_out.WriteLine()
                If Direct Then Common.AcDoc.SendCommand("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " & Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) + kx4).ToString, ",", ".") & " " & Replace((P1a(0) - 14 * expscale).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " ")

                file_out.Write("_dimcontinue")
                file_out.WriteLine()
                Dim strD2 As String = ""
                For i1 = 1 To TeilungV
                    If i1 = TeilungV Then
                        ' On the last pass the top member's inner face lies Dx below P51, and the
                        ' chain closes at the top-left corner P2b.
                        file_out.Write(Replace(P51(0).ToString, ",", ".") & "," & Replace((P51(1) - Dx).ToString, ",", "."))
                        file_out.WriteLine()
                        file_out.Write(Replace(P2b(0).ToString, ",", ".") & "," & Replace(P2b(1).ToString, ",", "."))
                        file_out.WriteLine()
                        strD2 += Replace(P51(0).ToString, ",", ".") & "," & Replace((P51(1) - Dx).ToString, ",", ".") & " "
                        strD2 += Replace(P2b(0).ToString, ",", ".") & "," & Replace(P2b(1).ToString, ",", ".") & " "
                    Else
                        file_out.Write(Replace(P51(0).ToString, ",", ".") & "," & Replace((P51(1) - Kx2 / 2).ToString, ",", "."))
                        file_out.WriteLine()
                        file_out.Write(Replace(P51(0).ToString, ",", ".") & "," & Replace((P51(1) + Kx2 / 2).ToString, ",", "."))
                        file_out.WriteLine()
                        strD2 += Replace(P51(0).ToString, ",", ".") & "," & Replace((P51(1) - Kx2 / 2).ToString, ",", ".") & " "
                        strD2 += Replace(P51(0).ToString, ",", ".") & "," & Replace((P51(1) + Kx2 / 2).ToString, ",", ".") & " "
                        P51(1) += MasseV
                    End If

                Next i1
                If Direct Then Common.AcDoc.SendCommand("_dimcontinue " & strD2 & " " & vbCr)

                file_out.Write("")
                file_out.WriteLine()
                file_out.Write("")
                file_out.WriteLine()
                file_out.Write("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " & Replace(P2b(0).ToString, ",", ".") & "," & Replace(P2b(1).ToString, ",", ".") & " " & Replace((P1a(0) - 21 * expscale).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", "."))
                file_out.WriteLine()
                If Direct Then Common.AcDoc.SendCommand("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " & Replace(P2b(0).ToString, ",", ".") & "," & Replace(P2b(1).ToString, ",", ".") & " " & Replace((P1a(0) - 21 * expscale).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " ")

            End If
        End If
        ' The closing steps are the same in both paths: return to the previous view and restore
        ' PICKBOX. The script takes the value from pbo; the live document takes it from j7.
        file_out.Write(";")
        file_out.WriteLine()
        file_out.Write(";" & txZoomPrevious)
        file_out.WriteLine()
        file_out.Write("_ZOOM _P")
        file_out.WriteLine()
        file_out.Write(";")
        file_out.WriteLine()
        file_out.Write(";" & txPickbox)
        file_out.WriteLine()
        file_out.Write("(setvar " & Chr(34) & "PICKBOX" & Chr(34) & " pbo)")
        file_out.WriteLine()
        If Direct Then Common.AcDoc.SetVariable("PICKBOX", 0 + j7)

        ' Any exception while closing the writer is caught and ignored, so the XML export below
        ' still runs.
        Try
            file_out.Close()

        Catch ex As System.Exception

        End Try

        ' FillXmlRecordset is called before RsXml is written, with its schema, to AntFrame.xml in
        ' the same temp folder. Any earlier copy of that file is deleted first.
        Call FillXmlRecordset()

        Dim File2 As String = "AntFrame.xml"
        XmlFile2 = TmpPath & File2
        If System.IO.File.Exists(XmlFile2) Then System.IO.File.Delete(XmlFile2)
        RsXml.WriteXml(XmlFile2, XmlWriteMode.WriteSchema)

    End Sub

End Class
