' Builds a rectangular frame, with optional inner horizontal and vertical bars, from the form's
' text boxes and the Par parameter array, and turns it into CAD commands. First the four outer
' members and both bar groups are computed as flat arrays, six values per straight piece. Pieces
' are shortened at corners and split around bars according to the corner and edge codes. These
' arrays are then written as Lisp profile calls to a temporary script file, followed by corner cut
' commands, optional bar joint cuts and optional linear dimensions. When Direct is True, each step
' is also applied to the open document at once, with PICKBOX restored in a Finally; an XML record
' is saved last.
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.DatabaseServices
Imports System.IO
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Runtime

Partial Public Class clsFrame
    Inherits System.Windows.Forms.UserControl

#Region "Create Data"
    'Create the script
    Private Sub CreateScript(ByVal Direct As Boolean)
        ' FrameStreckeStart is the number of pieces a member is split into, and FrameStrecke is
        ' the grid length of one piece; both are set again before each member below.
        Dim FrameStrecke As Double
        Dim FrameStreckeStart As Integer
        ' Widths of the four outer members and of the inner horizontal and vertical bars; wHorz
        ' and wVert stay 0 when no bar part is set, so the half-width offsets below then vanish.
        Dim wTop, wLeft, wRight, wBottom As Double
        Dim wHorz As Double = 0
        Dim wVert As Double = 0
        Dim thorzp As Integer = 0
        Dim tvertp As Integer = 0
        ' PointStart is the grid point along a member before any offset, while PointSeg is the
        ' start of the current piece after corner and bar offsets; z is carried from P1
        ' throughout.
        Dim PointStart As Object() = New Object(2) {}

        ' Par is read only after Read_Param() runs; it is used as six blocks of 18 entries
        ' starting at 1, 19, 37, 55, 73 and 91, the same stride k2 walks when the profiles are
        ' written.
        Read_Param()
        ' Convert.ToInt16 throws on an empty, non-numeric or out-of-Int16-range entry, so the four
        ' outer part numbers must be present; this happens before the script file is touched.
        Dim tmpp As Integer = Convert.ToInt16(Par(1))    'top part parameter
        Dim tleftp As Integer = Convert.ToInt16(Par(19)) 'left part parameter
        Dim trightp As Integer = Convert.ToInt16(Par(37)) 'right part parameter
        Dim tdownp As Integer = Convert.ToInt16(Par(55)) 'bottom part parameter

        ' The bar part numbers are optional: an empty entry leaves 0, and a 0 keeps the matching
        ' bar width at 0 below.
        If Par(73) <> "" Then thorzp = Convert.ToInt16(Par(73))
        If Par(91) <> "" Then tvertp = Convert.ToInt16(Par(91))

        ' Each width comes from one of two slots in its block: a part number below 5 takes the
        ' sixth entry of the block (Par(6) for the top), and 5 or more takes the fifth (Par(5));
        ' every member follows the same rule.
        If tmpp < 5 Then
            wTop = Convert.ToDouble(Par(6))
        Else
            wTop = Convert.ToDouble(Par(5))
        End If

        If tleftp < 5 Then
            wLeft = Convert.ToDouble(Par(24))
        Else
            wLeft = Convert.ToDouble(Par(23))
        End If

        If trightp < 5 Then
            wRight = Convert.ToDouble(Par(42))
        Else
            wRight = Convert.ToDouble(Par(41))
        End If

        If tdownp < 5 Then
            wBottom = Convert.ToDouble(Par(60))
        Else
            wBottom = Convert.ToDouble(Par(59))
        End If

        ' Only a bar part number above 0 reads a width, so 0 or a negative number leaves wHorz at
        ' 0.
        If thorzp > 0 Then
            If thorzp < 5 Then
                wHorz = Convert.ToDouble(Par(78))
            Else
                wHorz = Convert.ToDouble(Par(77))
            End If
        End If

        If tvertp > 0 Then
            If tvertp < 5 Then
                wVert = Convert.ToDouble(Par(96))
            Else
                wVert = Convert.ToDouble(Par(95))
            End If
        End If

        ' Overall width and height, the spacing between bar centres and the field counts come from
        ' the text boxes and are parsed in the current culture; xt2 and yt2 are the numbers of
        ' fields across and up.
        Dim x2 As Double = Convert.ToDouble(txtBreite.Text)
        Dim y1 As Double = Convert.ToDouble(txtHoehe.Text)
        Dim xt1 As Double = Convert.ToDouble(txtMassH.Text)
        Dim yt1 As Double = Convert.ToDouble(txtMassV.Text)
        Dim xt2 As Integer = Convert.ToInt16(txtTeilungH.Text)
        Dim yt2 As Integer = Convert.ToInt16(txtTeilungV.Text)

        Dim PointUR As Object() = New Object(2) {} 'lower right corner
        Dim PointOR As Object() = New Object(2) {} 'upper right corner
        Dim PointOL As Object() = New Object(2) {} 'upper left corner
        ' P1a is a copy of the insertion point P1, taken as the lower left corner; all later
        ' pieces, pick points and dimensions are measured from it.
        P1a(0) = P1(0)
        P1a(1) = P1(1)
        P1a(2) = P1(2)

        ' The other corners follow from width x2 and height y1 at the same z; for example, P1 =
        ' (0,0,0), x2 = 1000 and y1 = 800 give UR (1000,0), OR (1000,800) and OL (0,800).
        PointUR(0) = P1(0) + x2
        PointUR(1) = P1(1)
        PointUR(2) = P1(2)

        PointOR(0) = P1(0) + x2
        PointOR(1) = P1(1) + y1
        PointOR(2) = P1(2)

        PointOL(0) = P1(0)
        PointOL(1) = P1(1) + y1
        PointOL(2) = P1(2)

        ' Pline is the scratch buffer reused for every member; each member's finished values are
        ' copied into its own Obj array.
        Dim Pline As Object() = New Object(2) {}
        Pline(2) = P1(2)
        Dim PointSeg As Object() = New Object(2) {}
        PointSeg(2) = P1(2)

        '-----------------------------------------------------
        'Top, from the upper right corner to the left
        Dim ObjTop As Object() = New Object(2) {}
        ' The top member is traced from right to left, starting at the upper right corner.
        PointOR.CopyTo(PointSeg, 0)
        PointOR.CopyTo(PointStart, 0)

        ' Corner code 2 here shortens the top member by the right member's width, so the right
        ' member runs through the corner; other codes start on the corner, and code 3 shortens the
        ' right member at its upper end instead.
        If ORk = 2 Then  'fügen
            'startpoint not on the corner
            PointSeg(0) = PointSeg(0) - wRight
        End If

        ' Edge code 2 splits the top into xt2 pieces of xt1, one per field, so the inner vertical
        ' bars run through it; any other code draws the top as one piece of length x2.
        If OMk = 2 Then
            FrameStreckeStart = xt2
            FrameStrecke = xt1
        Else
            FrameStreckeStart = 1
            FrameStrecke = x2
        End If

        ' Six values per piece are stored: start x, y and z, then end x, y and z. ReDim without
        ' Preserve drops the earlier contents of Pline.
        ReDim Pline(FrameStreckeStart * 6 - 1)
        Dim cnt As Integer = 0
        ' Worked example with P1 at 0, x2 = 1000, xt2 = 2, xt1 = 500, wVert = 20 and no corner
        ' shortening: piece 0 runs from 1000 to 510, the start moves to 490 and PointStart to 500,
        ' and the last piece runs from 490 to 0. This leaves a 20-wide gap centred on the bar at
        ' 500.
        For i As Integer = 0 To FrameStreckeStart - 1
            Pline(cnt) = PointSeg(0)
            cnt = cnt + 1
            Pline(cnt) = PointSeg(1)
            cnt = cnt + 1
            Pline(cnt) = PointSeg(2)
            cnt = cnt + 1

            ' Only the last piece gets the rule for the far corner; inner pieces stop half a bar
            ' width before the bar centre.
            If i = FrameStreckeStart - 1 Then
                'Endpoint
                If OLk = 2 Then
                    Pline(cnt) = PointStart(0) - FrameStrecke + wLeft
                    cnt = cnt + 1
                    Pline(cnt) = PointStart(1)
                    cnt = cnt + 1
                    Pline(cnt) = P1(2)
                    cnt = cnt + 1
                ElseIf OLk = 3 Then
                    Pline(cnt) = PointStart(0) - FrameStrecke
                    cnt = cnt + 1
                    Pline(cnt) = PointStart(1)
                    cnt = cnt + 1
                    Pline(cnt) = P1(2)
                    cnt = cnt + 1
                Else
                    Pline(cnt) = PointStart(0) - FrameStrecke
                    cnt = cnt + 1
                    Pline(cnt) = PointStart(1)
                    cnt = cnt + 1
                    Pline(cnt) = P1(2)
                    cnt = cnt + 1
                End If
            Else
                Pline(cnt) = PointStart(0) - FrameStrecke + wVert / 2
                cnt = cnt + 1
                Pline(cnt) = PointStart(1)
                cnt = cnt + 1
                Pline(cnt) = P1(2)
                cnt = cnt + 1
                'new startpoint
                PointSeg(0) = PointStart(0) - FrameStrecke - wVert / 2
                PointSeg(1) = PointStart(1)
                PointSeg(2) = P1(2)
                'orig point rebuild
                PointStart(0) = PointStart(0) - FrameStrecke
            End If
        Next

        ' ObjTop keeps exactly the values just built, before Pline is reallocated for the next
        ' member.
        ReDim ObjTop(FrameStreckeStart * 6 - 1)
        Pline.CopyTo(ObjTop, 0)

        '-----------------------------------------------------
        'Left, from the upper left corner down
        Dim ObjLeft As Object() = New Object(2) {}
        ' The left member is traced downward from the upper left corner.
        PointOL.CopyTo(PointSeg, 0)
        PointOL.CopyTo(PointStart, 0)

        ' Code 2 at this corner leaves the left member running through the corner, since the top
        ' was shortened above; code 3 starts it one top width lower.
        If OLk = 2 Then 'fügen
            'startpoint stays on the corner
        ElseIf OLk = 3 Then
            PointSeg(1) = PointSeg(1) - wTop
        End If

        ' Edge code 2 splits the left member at each inner horizontal bar into yt2 pieces of yt1;
        ' otherwise it is one piece of height y1.
        If MLk = 2 Then
            FrameStreckeStart = yt2
            FrameStrecke = yt1
        Else
            FrameStreckeStart = 1
            FrameStrecke = y1
        End If

        ReDim Pline(FrameStreckeStart * 6 - 1)
        cnt = 0
        For i As Integer = 0 To FrameStreckeStart - 1
            Pline(cnt) = PointSeg(0)
            cnt = cnt + 1
            Pline(cnt) = PointSeg(1)
            cnt = cnt + 1
            Pline(cnt) = PointSeg(2)
            cnt = cnt + 1

            If i = FrameStreckeStart - 1 Then
                'Endpoint
                If ULk = 2 Then
                    Pline(cnt) = PointStart(0)
                    cnt = cnt + 1
                    Pline(cnt) = PointStart(1) - FrameStrecke
                    cnt = cnt + 1
                    Pline(cnt) = P1(2)
                    cnt = cnt + 1
                ElseIf ULk = 3 Then
                    Pline(cnt) = PointStart(0)
                    cnt = cnt + 1
                    Pline(cnt) = PointStart(1) - FrameStrecke + wBottom
                    cnt = cnt + 1
                    Pline(cnt) = P1(2)
                    cnt = cnt + 1
                Else
                    Pline(cnt) = PointStart(0)
                    cnt = cnt + 1
                    Pline(cnt) = PointStart(1) - FrameStrecke
                    cnt = cnt + 1
                    Pline(cnt) = P1(2)
                    cnt = cnt + 1
                End If
            Else
                ' Inner pieces end half a horizontal bar width above the bar line, and the next
                ' piece starts half a width below it, as on the top member but along y.
                Pline(cnt) = PointStart(0)
                cnt = cnt + 1
                Pline(cnt) = PointStart(1) - FrameStrecke + wHorz / 2
                cnt = cnt + 1
                Pline(cnt) = P1(2)
                cnt = cnt + 1
                'new startpoint
                PointSeg(0) = PointStart(0)
                PointSeg(1) = PointStart(1) - FrameStrecke - wHorz / 2
                PointSeg(2) = P1(2)
                'orig rebuild
                PointStart(1) = PointStart(1) - FrameStrecke
            End If
        Next

        ReDim ObjLeft(FrameStreckeStart * 6 - 1)
        Pline.CopyTo(ObjLeft, 0)

        '-----------------------------------------------------
        'Bottom, from the lower left corner to the right
        Dim ObjBottom As Object() = New Object(2) {}
        ' The bottom member runs left to right from the lower left corner.
        P1a.CopyTo(PointSeg, 0)
        P1a.CopyTo(PointStart, 0)

        ' Code 2 at the lower left corner starts the bottom after the left member's width,
        ' matching the left member reaching the corner above.
        If ULk = 2 Then 'fügen
            'startpoint not on the corner
            PointSeg(0) = PointSeg(0) + wLeft
        End If

        ' The bottom uses edge code UMk in the same way the top uses OMk.
        If UMk = 2 Then
            FrameStreckeStart = xt2
            FrameStrecke = xt1
        Else
            FrameStreckeStart = 1
            FrameStrecke = x2
        End If

        ReDim Pline(FrameStreckeStart * 6 - 1)
        cnt = 0
        For i As Integer = 0 To FrameStreckeStart - 1
            Pline(cnt) = PointSeg(0)
            cnt = cnt + 1
            Pline(cnt) = PointSeg(1)
            cnt = cnt + 1
            Pline(cnt) = PointSeg(2)
            cnt = cnt + 1

            If i = FrameStreckeStart - 1 Then
                'Endpoint
                If URk = 2 Then
                    Pline(cnt) = PointStart(0) + FrameStrecke - wRight
                    cnt = cnt + 1
                    Pline(cnt) = PointStart(1)
                    cnt = cnt + 1
                    Pline(cnt) = P1(2)
                    cnt = cnt + 1
                ElseIf URk = 3 Then
                    Pline(cnt) = PointStart(0) + FrameStrecke
                    cnt = cnt + 1
                    Pline(cnt) = PointStart(1)
                    cnt = cnt + 1
                    Pline(cnt) = P1(2)
                    cnt = cnt + 1
                Else
                    Pline(cnt) = PointStart(0) + FrameStrecke
                    cnt = cnt + 1
                    Pline(cnt) = PointStart(1)
                    cnt = cnt + 1
                    Pline(cnt) = P1(2)
                    cnt = cnt + 1
                End If
            Else
                Pline(cnt) = PointStart(0) + FrameStrecke - wVert / 2
                cnt = cnt + 1
                Pline(cnt) = PointStart(1)
                cnt = cnt + 1
                Pline(cnt) = P1(2)
                cnt = cnt + 1
                'new startpoint
                PointSeg(0) = PointStart(0) + FrameStrecke + wVert / 2
                PointSeg(1) = PointStart(1)
                PointSeg(2) = P1(2)
                'orig rebuild
                PointStart(0) = PointStart(0) + FrameStrecke
            End If
        Next

        ' ObjBottom keeps the bottom member's pieces.
        ReDim ObjBottom(FrameStreckeStart * 6 - 1)
        Pline.CopyTo(ObjBottom, 0)

        '-----------------------------------------------------
        'Right, from the lower right corner up
        Dim ObjRight As Object() = New Object(2) {}
        ' The right member runs upward from the lower right corner, so each of its ends mirrors
        ' the rule used by the bottom and the top.
        PointUR.CopyTo(PointSeg, 0)
        PointUR.CopyTo(PointStart, 0)

        ' Code 3 lifts the start by the bottom width; code 2 leaves it on the corner, because the
        ' bottom was shortened there.
        If URk = 2 Then 'fügen
            'startpoint stays on the corner
        ElseIf URk = 3 Then
            PointSeg(1) = PointSeg(1) + wBottom
        End If

        If MRk = 2 Then
            FrameStreckeStart = yt2
            FrameStrecke = yt1
        Else
            FrameStreckeStart = 1
            FrameStrecke = y1
        End If

        ReDim Pline(FrameStreckeStart * 6 - 1)
        cnt = 0
        For i As Integer = 0 To FrameStreckeStart - 1
            Pline(cnt) = PointSeg(0)
            cnt = cnt + 1
            Pline(cnt) = PointSeg(1)
            cnt = cnt + 1
            Pline(cnt) = PointSeg(2)
            cnt = cnt + 1

            If i = FrameStreckeStart - 1 Then
                'Endpoint
                If ORk = 2 Then
                    Pline(cnt) = PointStart(0)
                    cnt = cnt + 1
                    Pline(cnt) = PointStart(1) + FrameStrecke
                    cnt = cnt + 1
                    Pline(cnt) = P1(2)
                    cnt = cnt + 1
                ElseIf ORk = 3 Then
                    Pline(cnt) = PointStart(0)
                    cnt = cnt + 1
                    Pline(cnt) = PointStart(1) + FrameStrecke - wTop
                    cnt = cnt + 1
                    Pline(cnt) = P1(2)
                    cnt = cnt + 1
                Else
                    Pline(cnt) = PointStart(0)
                    cnt = cnt + 1
                    Pline(cnt) = PointStart(1) + FrameStrecke
                    cnt = cnt + 1
                    Pline(cnt) = P1(2)
                    cnt = cnt + 1
                End If
            Else
                Pline(cnt) = PointStart(0)
                cnt = cnt + 1
                Pline(cnt) = PointStart(1) + FrameStrecke - wHorz / 2
                cnt = cnt + 1
                Pline(cnt) = P1(2)
                cnt = cnt + 1
                'new startpoint
                PointSeg(0) = PointStart(0)
                PointSeg(1) = PointStart(1) + FrameStrecke + wHorz / 2
                PointSeg(2) = P1(2)
                'orig point rebuild
                PointStart(1) = PointStart(1) + FrameStrecke
            End If
        Next

        ' ObjRight keeps the right member's pieces.
        ReDim ObjRight(FrameStreckeStart * 6 - 1)
        Pline.CopyTo(ObjRight, 0)

        '-----------------------------------------------------
        'inner horizontal bars
        Dim PointCenter As Object() = New Object(2) {}
        Dim ObjCenterH As Object() = New Object(2) {}

        If yt2 > 1 Then
            ' MMk decides which bars run through at crossings. Code 2 makes each horizontal bar
            ' one piece across the frame; any other code splits it into xt2 field pieces around
            ' the vertical bars.
            If MMk = 2 Then
                FrameStreckeStart = 1
                FrameStrecke = x2
            Else
                FrameStreckeStart = xt2
                FrameStrecke = xt1
            End If

            ' Room for yt2 - 1 bars of FrameStreckeStart pieces each; for example, yt2 = 3 and xt2
            ' = 2 with MMk not 2 give 2 × 2 × 6 = 24 values.
            ReDim ObjCenterH(FrameStreckeStart * (yt2 - 1) * 6 - 1)
            ReDim Pline(FrameStreckeStart * (yt2 - 1) * 6 - 1)
            cnt = 0

            P1a.CopyTo(PointCenter, 0) 'first point

            ' Bar i lies at P1a's y plus i times yt1, and its line is drawn half a bar width below
            ' that, so all its pieces share PointStart's y.
            For i As Integer = 1 To yt2 - 1
                PointCenter(1) = PointCenter(1) + yt1
                PointStart(0) = PointCenter(0)
                PointStart(1) = PointCenter(1) - wHorz / 2
                PointStart(2) = PointCenter(2)

                ' Left edge code 2 means the left member is split at the bars, so the bar starts
                ' on the outer edge; otherwise it starts inside the left member's width.
                If MLk = 2 Then
                    PointSeg(0) = PointCenter(0)
                    PointSeg(1) = PointCenter(1) - wHorz / 2
                Else
                    PointSeg(0) = PointCenter(0) + wLeft
                    PointSeg(1) = PointCenter(1) - wHorz / 2
                End If

                For k As Integer = 0 To FrameStreckeStart - 1
                    Pline(cnt) = PointSeg(0)
                    cnt = cnt + 1
                    Pline(cnt) = PointSeg(1)
                    cnt = cnt + 1
                    Pline(cnt) = PointSeg(2)
                    cnt = cnt + 1

                    If k = FrameStreckeStart - 1 Then
                        ' In the same way, right edge code 2 runs the bar to the outer right edge;
                        ' otherwise it stops one right-member width short of it.
                        If MRk = 2 Then
                            Pline(cnt) = PointStart(0) + FrameStrecke
                            cnt = cnt + 1
                            Pline(cnt) = PointStart(1)
                            cnt = cnt + 1
                            Pline(cnt) = P1(2)
                            cnt = cnt + 1
                        Else
                            Pline(cnt) = PointStart(0) + FrameStrecke - wRight
                            cnt = cnt + 1
                            Pline(cnt) = PointStart(1)
                            cnt = cnt + 1
                            Pline(cnt) = P1(2)
                            cnt = cnt + 1
                        End If
                    Else
                        Pline(cnt) = PointStart(0) + FrameStrecke - wVert / 2
                        cnt = cnt + 1
                        Pline(cnt) = PointStart(1)
                        cnt = cnt + 1
                        Pline(cnt) = P1(2)
                        cnt = cnt + 1

                        PointSeg(0) = PointStart(0) + FrameStrecke + wVert / 2
                        PointSeg(1) = PointStart(1)
                        PointSeg(2) = P1(2)

                        PointStart(0) = PointStart(0) + FrameStrecke
                    End If
                Next
            Next

            ' All bars of one direction end up in one array, bar after bar, each with its pieces
            ' in order.
            Pline.CopyTo(ObjCenterH, 0)
        End If

        '-----------------------------------------------------
        'inner vertical bars
        Dim ObjCenterV As Object() = New Object(2) {}
        ' Inner vertical bars mirror the horizontal ones: with MMk = 2 they are split into yt2
        ' pieces around the horizontal bars; otherwise each runs as one piece of height y1.
        If xt2 > 1 Then
            If MMk = 2 Then
                FrameStreckeStart = yt2
                FrameStrecke = yt1
            Else
                FrameStreckeStart = 1
                FrameStrecke = y1
            End If

            ReDim ObjCenterV(FrameStreckeStart * (xt2 - 1) * 6 - 1)
            ReDim Pline(FrameStreckeStart * (xt2 - 1) * 6 - 1)
            cnt = 0

            P1a.CopyTo(PointCenter, 0)

            For i As Integer = 1 To xt2 - 1
                ' Bar i is centred at P1a's x plus i times xt1, and its line runs half a bar width
                ' to the right of that centre.
                PointCenter(0) = PointCenter(0) + xt1
                PointCenter(1) = PointCenter(1)
                PointCenter(2) = 0

                PointStart(0) = PointCenter(0) + wVert / 2
                PointStart(1) = PointCenter(1)
                PointStart(2) = PointCenter(2)

                ' Bottom edge code 2 starts the bar at the outer bottom edge; any other code
                ' starts it above the bottom member's width.
                If UMk = 2 Then
                    PointSeg(0) = PointCenter(0) + wVert / 2
                    PointSeg(1) = PointCenter(1)
                Else
                    PointSeg(0) = PointCenter(0) + wVert / 2
                    PointSeg(1) = PointCenter(1) + wBottom
                End If

                For k As Integer = 0 To FrameStreckeStart - 1
                    Pline(cnt) = PointSeg(0)
                    cnt = cnt + 1
                    Pline(cnt) = PointSeg(1)
                    cnt = cnt + 1
                    Pline(cnt) = PointSeg(2)
                    cnt = cnt + 1

                    If k = FrameStreckeStart - 1 Then
                        ' Top edge code 2 runs the bar to the outer top edge; otherwise it ends
                        ' one top width below it.
                        If OMk = 2 Then
                            Pline(cnt) = PointStart(0)
                            cnt = cnt + 1
                            Pline(cnt) = PointStart(1) + FrameStrecke
                            cnt = cnt + 1
                            Pline(cnt) = P1(2)
                            cnt = cnt + 1
                        Else
                            Pline(cnt) = PointStart(0)
                            cnt = cnt + 1
                            Pline(cnt) = PointStart(1) + FrameStrecke - wTop
                            cnt = cnt + 1
                            Pline(cnt) = P1(2)
                            cnt = cnt + 1
                        End If
                    Else
                        Pline(cnt) = PointStart(0)
                        cnt = cnt + 1
                        Pline(cnt) = PointStart(1) + FrameStrecke - wHorz / 2
                        cnt = cnt + 1
                        Pline(cnt) = P1(2)
                        cnt = cnt + 1

                        PointSeg(0) = PointStart(0)
                        PointSeg(1) = PointStart(1) + FrameStrecke + wHorz / 2
                        PointSeg(2) = P1(2)

                        PointStart(1) = PointStart(1) + FrameStrecke
                    End If
                Next
            Next

            Pline.CopyTo(ObjCenterV, 0)
        End If

        ' The script and the XML file share the user's temp folder; the script path is kept in
        ' File1, which is not local to this method.
        Dim FileName As String = Path.GetTempPath
        Dim TempFile As String

        'Write to the script file
        TempFile = "AntFrame.scr"
        File1 = FileName & TempFile
        ' Any earlier script is deleted so the file holds only this run.
        If File.Exists(File1) Then
            File.Delete(File1)
        End If

        ' The Try below begins only once the file is open, so its Finally always has a writer to
        ' close.
        Dim writer As New StreamWriter(File1)
        ' oldpickbox and pickSet record the live PICKBOX value, so the Finally puts it back only
        ' when it was actually changed.
        Dim oldpickbox As Integer = 0
        Dim pickSet As Boolean = False
        Try
        ' Lines starting with a semicolon are comment lines in the script; the tx fields supply
        ' their text.
        writer.Write(";Script created by Northwind-MBA Frame - Copyright 2014 Northwind Ltd, Sampletown")
        writer.WriteLine()
        writer.Write(";")
        writer.WriteLine()
        writer.Write(";" & txVariants)
        writer.WriteLine()
        ' Each setting is written to the script as a Lisp setvar and, in Direct mode, also set on
        ' the live document, so both paths start from the same state.
        writer.Write("(setvar ""OSNAPCOORD"" 1)")
        writer.WriteLine()
        writer.Write("(setvar ""PLINEGEN"" 0)")
        writer.WriteLine()
        If Direct = True Then
            AcDoc.SetVariable("OSNAPCOORD", 1)
            AcDoc.SetVariable("PLINEGEN", 0)
        End If

        writer.Write(";")
        writer.WriteLine()
        writer.Write(";" & txZoom)
        writer.WriteLine()
        ' This zoom window has a 100-unit margin around the frame, with culture decimal commas
        ' turned into points; for example, P1 at (0,0) and OR at (1000,800) give _ZOOM _W
        ' -100,-100 1100,900.
        Dim s3 As String = "_ZOOM _W " & Replace((P1a(0) - 100).ToString, ",", ".") & "," &
            Replace((P1a(1) - 100).ToString, ",", ".") & " " &
            Replace((PointOR(0) + 100).ToString, ",", ".") & "," &
            Replace((PointOR(1) + 100).ToString, ",", ".")
        writer.WriteLine(s3)
        writer.WriteLine()
        writer.Write(";" & txSendToDesigner)
        writer.WriteLine()
        writer.Write(";")
        writer.WriteLine()
        If Direct = True Then
            ' vbCr ends the command when it is sent directly, as the line end does in the script.
            AcDoc.SendCommand(s3 & vbCr)
        End If

        writer.Write(";" & txPickboxSettings)
        writer.WriteLine()
        writer.Write(";")
        writer.WriteLine()
        ' The script saves PICKBOX in the Lisp variable pbo and sets it to 0 before the profiles
        ' are drawn; it is restored from pbo at the end.
        writer.Write("(setq pbo (getvar ""PICKBOX""))")
        writer.WriteLine()
        writer.Write("(setvar ""PICKBOX"" 0)")
        writer.WriteLine()
        If Direct = True Then
            ' In Direct mode the current value is kept in oldpickbox before PICKBOX is changed for
            ' the profile commands.
            oldpickbox = CInt(AcDoc.GetVariable("PICKBOX"))
            pickSet = True
            AcDoc.SetVariable("PICKBOX", 1)
        End If

        ' cnt indexes into the current part's values, and k2 is the offset of the part's block in
        ' Par; both change at the end of each part.
        cnt = 0
        Dim k2 As Integer = 0
        Dim pl1, pl2, pl3, pl4, pl5, pl6, pl7, pl8 As String
        pl1 = ""
        pl2 = ""
        pl3 = ""
        pl4 = ""
        pl5 = ""
        pl6 = ""
        pl7 = ""
        pl8 = ""
        ' Parts are taken in the order top, left, right, bottom, horizontal bars, vertical bars,
        ' which matches the Par blocks at 1, 19, 37, 55, 73 and 91 as k2 steps by 18.
        For i As Integer = 0 To 5
            'all parts
            If i = 0 Then
                ' New Object(n) holds n + 1 slots, so Pline gets one trailing empty slot after the
                ' copied values.
                Pline = New Object(ObjTop.Length) {}
                ObjTop.CopyTo(Pline, 0)
            End If
            If i = 1 Then
                Pline = New Object(ObjLeft.Length) {}
                ObjLeft.CopyTo(Pline, 0)
            End If
            If i = 2 Then
                Pline = New Object(ObjRight.Length) {}
                ObjRight.CopyTo(Pline, 0)
            End If
            If i = 3 Then
                Pline = New Object(ObjBottom.Length) {}
                ObjBottom.CopyTo(Pline, 0)
            End If
            If i = 4 Then
                Pline = New Object(ObjCenterH.Length) {}
                ObjCenterH.CopyTo(Pline, 0)
            End If
            If i = 5 Then
                Pline = New Object(ObjCenterV.Length) {}
                ObjCenterV.CopyTo(Pline, 0)
            End If

            ' Parts with fewer than six values have no piece: an unused bar array has three slots
            ' plus the extra one, four in all, and is skipped.
            If Pline.Length >= 6 Then
                ' The trailing slot makes Length / 6 - 1 end in one sixth, which the integer loop
                ' bound rounds away. For example, ObjTop with 12 values gives Pline 13 slots, and
                ' 13 / 6 - 1 ≈ 1.17, so k runs 0 to 1: one profile per piece.
                For k As Integer = 0 To (Pline.Length / 6) - 1
                    ' One MBP_PROFIL2 Lisp call is written per piece. Its arguments are taken from
                    ' fixed offsets within the part's 18-entry block, plus the constants 1 and
                    ' three 0s, with decimal commas in numeric entries turned into points.
                    writer.Write("(C:MBP_PROFIL2 """ & Par(k2 + 2) & """ """ & Par(k2 + 18) &
                        """ """ & Replace(Par(k2 + 17), ",", ".") & """ " &
                        Replace(Par(k2 + 6), ",", ".") & " " &
                        Replace(Par(k2 + 5), ",", ".") & " " &
                        Replace(Par(k2 + 9), ",", ".") & " " &
                        Replace(Par(k2 + 8), ",", ".") & " " &
                        Replace(Par(k2 + 10), ",", ".") & " " &
                        Replace(Par(k2 + 1), ",", ".") & " 1 """ & Par(k2 + 3) & """ 0 0 0 " &
                        Replace(Par(k2 + 12), ",", ".") & " " &
                        Replace(Par(k2 + 13), ",", ".") & " " &
                        Replace(Par(k2 + 14), ",", ".") & " " &
                        Replace(Par(k2 + 15), ",", ".") & " " &
                        Replace(Par(k2 + 16), ",", ".") & ")")
                    writer.WriteLine()
                    writer.Write("")
                    writer.WriteLine()
                    ' The call is followed by the piece's start point as x,y,z and its end point
                    ' as x,y, with blank lines around them.
                    writer.Write(Replace(Pline(cnt + 0), ",", ".") & "," & Replace(Pline(cnt + 1), ",", ".") &
                        "," & Replace(Pline(cnt + 2), ",", ".") & " " & Replace(Pline(cnt + 3), ",", ".") & "," & Replace(Pline(cnt + 4), ",", "."))
                    writer.WriteLine()
                    writer.Write("")
                    writer.WriteLine()
                    ' In Direct mode the same profile is drawn at once by TelvovanProfil2 with the
                    ' same arguments; the piece is passed as x1, y1, x2, y2, without z.
                    If Direct = True Then
                        Dim parpoint3(3) As Double
                        parpoint3(0) = Pline(cnt + 0)
                        parpoint3(1) = Pline(cnt + 1)
                        parpoint3(2) = Pline(cnt + 3)
                        parpoint3(3) = Pline(cnt + 4)

                        TelvovanProfil.TelvovanProfil2(Par(k2 + 2),
                               Par(k2 + 18),
                               Replace(Par(k2 + 17), ",", "."),
                               Replace(Par(k2 + 6), ",", "."),
                               Replace(Par(k2 + 5), ",", "."),
                               Replace(Par(k2 + 9), ",", "."),
                               Replace(Par(k2 + 8), ",", "."),
                               Replace(Par(k2 + 10), ",", "."),
                               Replace(Par(k2 + 1), ",", "."),
                               1,
                               Par(k2 + 3),
                               "0",
                               "0",
                               "0",
                               Replace(Par(k2 + 12), ",", "."),
                               Replace(Par(k2 + 13), ",", "."),
                               Replace(Par(k2 + 14), ",", "."),
                               Replace(Par(k2 + 15), ",", "."),
                               Replace(Par(k2 + 16), ",", "."),
                               parpoint3,
                               Nothing,
                               Nothing,
                               Nothing,
                               True)
                    End If
                    ' Move on to the next six values.
                    cnt = cnt + 6
                Next
            End If

            k2 = k2 + 18
            cnt = 0
        Next

        ' labeltext is the fixed 8-unit offset that places pick points just inside a member, next
        ' to a corner or a bar.
        Dim labeltext As Double = 8

        ' With txtPoint2 equal to "1", the corner pick points sit at the frame's inner edges;
        ' otherwise they sit on its outer edges. pl8 and pl1 lie on the right and top members at
        ' the upper right corner, pl2 and pl3 on top and left, pl4 and pl5 on left and bottom, and
        ' pl6 and pl7 on bottom and right.
        If txtPoint2.Text = "1" Then
            pl1 = (P1a(0) + x2 - wRight - labeltext).ToString & ";" & (P1a(1) + y1 - wTop).ToString & ";" & P1a(2).ToString
            pl2 = (P1a(0) + wLeft + labeltext).ToString & ";" & (P1a(1) + y1 - wTop).ToString & ";" & P1a(2).ToString
            pl3 = (P1a(0) + wLeft).ToString & ";" & (P1a(1) + y1 - wTop - labeltext).ToString & ";" & P1a(2).ToString
            pl4 = (P1a(0) + wLeft).ToString & ";" & (P1a(1) + wBottom + labeltext).ToString & ";" & P1a(2).ToString
            pl5 = (P1a(0) + wLeft + labeltext).ToString & ";" & (P1a(1) + wBottom).ToString & ";" & P1a(2).ToString
            pl6 = (P1a(0) + x2 - wRight - labeltext).ToString & ";" & (P1a(1) + wBottom).ToString & ";" & P1a(2).ToString
            pl7 = (P1a(0) + x2 - wRight).ToString & ";" & (P1a(1) + wBottom + labeltext).ToString & ";" & P1a(2).ToString
            pl8 = (P1a(0) + x2 - wRight).ToString & ";" & (P1a(1) + y1 - wTop - labeltext).ToString & ";" & P1a(2).ToString
        Else
            pl1 = (P1a(0) + x2 - wRight - labeltext).ToString & ";" & (P1a(1) + y1).ToString & ";" & P1a(2).ToString
            pl2 = (P1a(0) + wLeft + labeltext).ToString & ";" & (P1a(1) + y1).ToString & ";" & P1a(2).ToString
            pl3 = P1a(0).ToString & ";" & (P1a(1) + y1 - wTop - labeltext).ToString & ";" & P1a(2).ToString
            pl4 = P1a(0).ToString & ";" & (P1a(1) + wBottom + labeltext).ToString & ";" & P1a(2).ToString
            pl5 = (P1a(0) + wLeft + labeltext).ToString & ";" & P1a(1).ToString & ";" & P1a(2).ToString
            pl6 = (P1a(0) + x2 - wRight - labeltext).ToString & ";" & P1a(1).ToString & ";" & P1a(2).ToString
            pl7 = (P1a(0) + x2).ToString & ";" & (P1a(1) + wBottom + labeltext).ToString & ";" & P1a(2).ToString
            pl8 = (P1a(0) + x2).ToString & ";" & (P1a(1) + y1 - wTop - labeltext).ToString & ";" & P1a(2).ToString
        End If

        ' Decimal commas become points first, and the ; placeholders then become coordinate
        ' commas; doing it the other way round would mix the two. For example, 12,5;30;0 becomes
        ' 12.5;30;0 and then 12.5,30,0.
        pl1 = Replace(pl1, ",", ".")
        pl1 = Replace(pl1, ";", ",")
        pl2 = Replace(pl2, ",", ".")
        pl2 = Replace(pl2, ";", ",")
        pl3 = Replace(pl3, ",", ".")
        pl3 = Replace(pl3, ";", ",")
        pl4 = Replace(pl4, ",", ".")
        pl4 = Replace(pl4, ";", ",")
        pl5 = Replace(pl5, ",", ".")
        pl5 = Replace(pl5, ";", ",")
        pl6 = Replace(pl6, ",", ".")
        pl6 = Replace(pl6, ";", ",")
        pl7 = Replace(pl7, ",", ".")
        pl7 = Replace(pl7, ";", ",")
        pl8 = Replace(pl8, ",", ".")
        pl8 = Replace(pl8, ";", ",")

        ' A corner code of 0 is treated as 1 from here on; ORk and the other codes are not local,
        ' so the change remains after the method returns.
        If ORk = 0 Then
            ORk = 1
        End If

        If OLk = 0 Then
            OLk = 1
        End If

        If ULk = 0 Then
            ULk = 1
        End If

        If URk = 0 Then
            URk = 1
        End If

        ' The heading for plain corner cuts is written only if at least one corner uses code 1.
        If ORk = 1 Or OLk = 1 Or ULk = 1 Or URk = 1 Then
            writer.Write(";" & txCut)
            writer.WriteLine()
            writer.Write(";")
            writer.WriteLine()
        End If

        '-----------------------------------
        If ORk = 1 Then
            ' A code 1 corner gets one mba_prfext2 command with the two pick points on the members
            ' meeting there; in Direct mode the trailing space ends the command.
            writer.Write("mba_prfext2 " & pl8 & " " & pl1)
            writer.WriteLine()
            If Direct = True Then
                AcDoc.SendCommand("mba_prfext2 " & pl8 & " " & pl1 & " ")
            End If
        End If

        If OLk = 1 Then
            writer.Write("mba_prfext2 " & pl2 & " " & pl3)
            writer.WriteLine()
            If Direct = True Then
                AcDoc.SendCommand("mba_prfext2 " & pl2 & " " & pl3 & " ")
            End If
        End If

        If ULk = 1 Then
            writer.Write("mba_prfext2 " & pl4 & " " & pl5)
            writer.WriteLine()
            If Direct = True Then
                AcDoc.SendCommand("mba_prfext2 " & pl4 & " " & pl5 & " ")
            End If
        End If

        If URk = 1 Then
            writer.Write("mba_prfext2 " & pl6 & " " & pl7)
            writer.WriteLine()
            If Direct = True Then
                AcDoc.SendCommand("mba_prfext2 " & pl6 & " " & pl7 & " ")
            End If
        End If

        '*************************************************
        If chkKlinkung.Checked = True Then
            ' Joint cuts for corner codes 2 and 3 and for the inner bars are written only when
            ' chkKlinkung is checked.
            writer.Write(";")
            writer.WriteLine()
            writer.Write(";" & txCutT)
            writer.WriteLine()

            '------------------------------ORk--------------------
            If ORk = 2 Then
                ' mba_prfext_k takes three points; codes 2 and 3 swap which member's point comes
                ' first and which point is repeated, in line with which member was shortened at
                ' that corner when the pieces were built.
                writer.Write("mba_prfext_k " & pl8 & " " & pl1 & " " & pl1)
                writer.WriteLine()
                If Direct = True Then
                    AcDoc.SendCommand("mba_prfext_k " & pl8 & " " & pl1 & " " & pl1 & " ")
                End If
            End If

            If ORk = 3 Then
                writer.Write("mba_prfext_k " & pl1 & " " & pl8 & " " & pl8)
                writer.WriteLine()
                If Direct = True Then
                    AcDoc.SendCommand("mba_prfext_k " & pl1 & " " & pl8 & " " & pl8 & " ")
                End If
            End If
            '-OLK-------------------------
            If OLk = 2 Then
                writer.Write("mba_prfext_k " & pl3 & " " & pl2 & " " & pl2)
                writer.WriteLine()
                If Direct = True Then
                    AcDoc.SendCommand("mba_prfext_k " & pl3 & " " & pl2 & " " & pl2 & " ")
                End If
            End If
            If OLk = 3 Then
                writer.Write("mba_prfext_k " & pl2 & " " & pl3 & " " & pl3)
                writer.WriteLine()
                If Direct = True Then
                    AcDoc.SendCommand("mba_prfext_k " & pl2 & " " & pl3 & " " & pl3 & " ")
                End If
            End If
            '-ULK-------------------------
            If ULk = 2 Then
                writer.Write("mba_prfext_k " & pl4 & " " & pl5 & " " & pl5)
                writer.WriteLine()
                If Direct = True Then
                    AcDoc.SendCommand("mba_prfext_k " & pl4 & " " & pl5 & " " & pl5 & " ")
                End If
            End If
            If ULk = 3 Then
                writer.Write("mba_prfext_k " & pl5 & " " & pl4 & " " & pl4)
                writer.WriteLine()
                If Direct = True Then
                    AcDoc.SendCommand("mba_prfext_k " & pl5 & " " & pl4 & " " & pl4 & " ")
                End If
            End If
            '-URK-------------------------
            If URk = 2 Then
                writer.Write("mba_prfext_k " & pl7 & " " & pl6 & " " & pl6)
                writer.WriteLine()
                If Direct = True Then
                    AcDoc.SendCommand("mba_prfext_k " & pl7 & " " & pl6 & " " & pl6 & " ")
                End If
            End If
            If URk = 3 Then
                writer.Write("mba_prfext_k " & pl6 & " " & pl7 & " " & pl7)
                writer.WriteLine()
                If Direct = True Then
                    AcDoc.SendCommand("mba_prfext_k " & pl6 & " " & pl7 & " " & pl7 & " ")
                End If
            End If

            '*************************************************************************
            'vertical bars
            If xt2 > 1 Then
                ' locpoint starts at the first vertical bar's centre, at the top face of the
                ' bottom member, and moves right by xt1 for each bar.
                Dim locpoint(2) As Object
                locpoint(0) = P1a(0) + xt1
                locpoint(1) = P1a(1) + wBottom
                locpoint(2) = P1a(2)
                For d As Integer = 1 To xt2 - 1
                    ' For each vertical bar, pb1 and pb2 lie on the bottom member on either side
                    ' of it and pb3 lies on the bar just above; pb4, pb5 and pb6 are the same
                    ' three at the top member.
                    Dim pb1 As String = (locpoint(0) - wVert / 2 - labeltext).ToString & ";" & locpoint(1).ToString & ";" & locpoint(2).ToString
                    Dim pb2 As String = (locpoint(0) + wVert / 2 + labeltext).ToString & ";" & locpoint(1).ToString & ";" & locpoint(2).ToString
                    Dim pb3 As String = (locpoint(0) - wVert / 2).ToString & ";" & (locpoint(1) + labeltext).ToString & ";" & locpoint(2).ToString
                    Dim pb4 As String = (locpoint(0) - wVert / 2 - labeltext).ToString & ";" & (P1a(1) + y1 - wTop).ToString & ";" & locpoint(2).ToString
                    Dim pb5 As String = (locpoint(0) + wVert / 2 + labeltext).ToString & ";" & (P1a(1) + y1 - wTop).ToString & ";" & locpoint(2).ToString
                    Dim pb6 As String = (locpoint(0) - wVert / 2).ToString & ";" & (P1a(1) + y1 - wTop - labeltext).ToString & ";" & locpoint(2).ToString

                    pb1 = Replace(pb1, ",", ".")
                    pb1 = Replace(pb1, ";", ",")
                    pb2 = Replace(pb2, ",", ".")
                    pb2 = Replace(pb2, ";", ",")
                    pb3 = Replace(pb3, ",", ".")
                    pb3 = Replace(pb3, ";", ",")
                    pb4 = Replace(pb4, ",", ".")
                    pb4 = Replace(pb4, ";", ",")
                    pb5 = Replace(pb5, ",", ".")
                    pb5 = Replace(pb5, ";", ",")
                    pb6 = Replace(pb6, ",", ".")
                    pb6 = Replace(pb6, ";", ",")
                    '---------------
                    If UMk = 2 Then
                        ' With the bottom split at the bars (UMk = 2), the bar is cut against the
                        ' bottom piece on each side, bar point first; otherwise a single cut lists
                        ' the bottom point first.
                        writer.Write("mba_prfext_k " & pb3 & " " & pb1 & " " & pb1)
                        writer.WriteLine()
                        writer.Write("mba_prfext_k " & pb3 & " " & pb2 & " " & pb2)
                        writer.WriteLine()
                        If Direct = True Then
                            AcDoc.SendCommand("mba_prfext_k " & pb3 & " " & pb1 & " " & pb1 & " ")
                            AcDoc.SendCommand("mba_prfext_k " & pb3 & " " & pb2 & " " & pb2 & " ")
                        End If
                    Else
                        writer.Write("mba_prfext_k " & pb1 & " " & pb3 & " " & pb3)
                        writer.WriteLine()
                        If Direct = True Then
                            AcDoc.SendCommand("mba_prfext_k " & pb1 & " " & pb3 & " " & pb3 & " ")
                        End If
                    End If

                    ' The top end follows the same rule, using OMk and pb4 to pb6.
                    If OMk = 2 Then
                        writer.Write("mba_prfext_k " & pb6 & " " & pb4 & " " & pb4)
                        writer.WriteLine()
                        writer.Write("mba_prfext_k " & pb6 & " " & pb5 & " " & pb5)
                        writer.WriteLine()
                        If Direct = True Then
                            AcDoc.SendCommand("mba_prfext_k " & pb6 & " " & pb4 & " " & pb4 & " ")
                            AcDoc.SendCommand("mba_prfext_k " & pb6 & " " & pb5 & " " & pb5 & " ")
                        End If
                    Else
                        writer.Write("mba_prfext_k " & pb4 & " " & pb6 & " " & pb6)
                        writer.WriteLine()
                        If Direct = True Then
                            AcDoc.SendCommand("mba_prfext_k " & pb4 & " " & pb6 & " " & pb6 & " ")
                        End If
                    End If

                    locpoint(0) = locpoint(0) + xt1
                Next
            End If

            '**************************************************
            'horizontal bars
            If yt2 > 1 Then
                Dim locpoint(2) As Object
                ' locpoint starts at the left member's inner face on the first horizontal bar line
                ' and moves up by yt1 for each bar.
                locpoint(0) = P1a(0) + wLeft
                locpoint(1) = P1a(1) + yt1
                locpoint(2) = P1a(2)
                For d As Integer = 1 To yt2 - 1
                    ' For each horizontal bar, ph1 and ph2 lie on the left member above and below
                    ' it and ph3 lies on the bar; ph4 to ph6 are the same three at the right
                    ' member.
                    Dim ph1 As String = locpoint(0).ToString & ";" & (locpoint(1) + wHorz / 2 + labeltext).ToString & ";" & locpoint(2).ToString
                    Dim ph2 As String = locpoint(0).ToString & ";" & (locpoint(1) - wHorz / 2 - labeltext).ToString & ";" & locpoint(2).ToString
                    Dim ph3 As String = (locpoint(0) + labeltext).ToString & ";" & (locpoint(1) - wHorz / 2).ToString & ";" & locpoint(2).ToString
                    Dim ph4 As String = (P1a(0) + x2 - wRight).ToString & ";" & (locpoint(1) + wHorz / 2 + labeltext).ToString & ";" & locpoint(2).ToString
                    Dim ph5 As String = (P1a(0) + x2 - wRight).ToString & ";" & (locpoint(1) - wHorz / 2 - labeltext).ToString & ";" & locpoint(2).ToString
                    Dim ph6 As String = (P1a(0) + x2 - wRight - labeltext).ToString & ";" & (locpoint(1) - wHorz / 2).ToString & ";" & locpoint(2).ToString

                    ph1 = Replace(ph1, ",", ".")
                    ph1 = Replace(ph1, ";", ",")
                    ph2 = Replace(ph2, ",", ".")
                    ph2 = Replace(ph2, ";", ",")
                    ph3 = Replace(ph3, ",", ".")
                    ph3 = Replace(ph3, ";", ",")
                    ph4 = Replace(ph4, ",", ".")
                    ph4 = Replace(ph4, ";", ",")
                    ph5 = Replace(ph5, ",", ".")
                    ph5 = Replace(ph5, ";", ",")
                    ph6 = Replace(ph6, ",", ".")
                    ph6 = Replace(ph6, ";", ",")
                    '-----------------------------
                    If MLk = 2 Then
                        ' Left edge code 2 gives two cuts, bar point first, one per left piece;
                        ' otherwise there is one cut with the left member's point first. MRk below
                        ' does the same on the right.
                        writer.Write("mba_prfext_k " & ph3 & " " & ph1 & " " & ph1)
                        writer.WriteLine()
                        writer.Write("mba_prfext_k " & ph3 & " " & ph2 & " " & ph2)
                        writer.WriteLine()
                        If Direct = True Then
                            AcDoc.SendCommand("mba_prfext_k " & ph3 & " " & ph1 & " " & ph1 & " ")
                            AcDoc.SendCommand("mba_prfext_k " & ph3 & " " & ph2 & " " & ph2 & " ")
                        End If
                    Else
                        writer.Write("mba_prfext_k " & ph1 & " " & ph3 & " " & ph3)
                        writer.WriteLine()
                        If Direct = True Then
                            AcDoc.SendCommand("mba_prfext_k " & ph1 & " " & ph3 & " " & ph3 & " ")
                        End If
                    End If

                    If MRk = 2 Then
                        writer.Write("mba_prfext_k " & ph6 & " " & ph4 & " " & ph4)
                        writer.WriteLine()
                        writer.Write("mba_prfext_k " & ph6 & " " & ph5 & " " & ph5)
                        writer.WriteLine()
                        If Direct = True Then
                            AcDoc.SendCommand("mba_prfext_k " & ph6 & " " & ph4 & " " & ph4 & " ")
                            AcDoc.SendCommand("mba_prfext_k " & ph6 & " " & ph5 & " " & ph5 & " ")
                        End If
                    Else
                        writer.Write("mba_prfext_k " & ph4 & " " & ph6 & " " & ph6)
                        writer.WriteLine()
                        If Direct = True Then
                            AcDoc.SendCommand("mba_prfext_k " & ph4 & " " & ph6 & " " & ph6 & " ")
                        End If
                    End If

                    locpoint(1) = locpoint(1) + yt1
                Next
            End If

            '***************************************************************************
            'crossings of the bars
            If yt2 > 1 And xt2 > 1 Then
                ' Every bar crossing is visited row by row, column by column.
                Dim locpoint(2) As Object
                locpoint(0) = P1a(0) + xt1
                locpoint(1) = P1a(1) + yt1
                locpoint(2) = P1a(2)
                For d As Integer = 1 To yt2 - 1
                    For s As Integer = 1 To xt2 - 1
                        ' pc1 and pc2 lie on the horizontal bar to the left and right of the
                        ' vertical bar; pc3 and pc4 lie on the vertical bar above and below the
                        ' horizontal one.
                        Dim pc1 As String = (locpoint(0) - wVert / 2 - labeltext).ToString & ";" & (locpoint(1) + wHorz / 2).ToString & ";" & locpoint(2).ToString
                        Dim pc2 As String = (locpoint(0) + wVert / 2 + labeltext).ToString & ";" & (locpoint(1) + wHorz / 2).ToString & ";" & locpoint(2).ToString
                        Dim pc3 As String = (locpoint(0) - wVert / 2).ToString & ";" & (locpoint(1) + wHorz / 2 + labeltext).ToString & ";" & locpoint(2).ToString
                        Dim pc4 As String = (locpoint(0) - wVert / 2).ToString & ";" & (locpoint(1) - wHorz / 2 - labeltext).ToString & ";" & locpoint(2).ToString

                        pc1 = Replace(pc1, ",", ".")
                        pc1 = Replace(pc1, ";", ",")
                        pc2 = Replace(pc2, ",", ".")
                        pc2 = Replace(pc2, ";", ",")
                        pc3 = Replace(pc3, ",", ".")
                        pc3 = Replace(pc3, ";", ",")
                        pc4 = Replace(pc4, ",", ".")
                        pc4 = Replace(pc4, ";", ",")
                        '-------------------
                        If MMk = 2 Then
                            writer.Write("mba_prfext_k " & pc1 & " " & pc3 & " " & pc3)
                            writer.WriteLine()
                            writer.Write("mba_prfext_k " & pc1 & " " & pc4 & " " & pc4)
                            writer.WriteLine()
                            If Direct = True Then
                                AcDoc.SendCommand("mba_prfext_k " & pc1 & " " & pc3 & " " & pc3 & " ")
                                AcDoc.SendCommand("mba_prfext_k " & pc1 & " " & pc4 & " " & pc4 & " ")
                            End If
                        Else
                            writer.Write("mba_prfext_k " & pc3 & " " & pc1 & " " & pc1)
                            writer.WriteLine()
                            writer.Write("mba_prfext_k " & pc3 & " " & pc2 & " " & pc2)
                            writer.WriteLine()
                            If Direct = True Then
                                AcDoc.SendCommand("mba_prfext_k " & pc3 & " " & pc1 & " " & pc1 & " ")
                                AcDoc.SendCommand("mba_prfext_k " & pc3 & " " & pc2 & " " & pc2 & " ")
                            End If
                        End If

                        locpoint(0) = locpoint(0) + xt1
                    Next
                    ' Back to the first column for the next row.
                    locpoint(0) = P1a(0) + xt1
                    locpoint(1) = locpoint(1) + yt1
                Next
            End If
        End If
        '-----------------------------------------------------------------------------
        AcadInit()
        Dim acadver As String
        acadver = CStr(AcDoc.GetVariable("ACADVER"))

        Dim dimscale As Double
        ' Dimensions need a scale. With xCAD equal to "acad" it is the reciprocal of the
        ' annotation scale, also written to the script as CANNOSCALE; otherwise it is the live
        ' DIMSCALE. For example, CANNOSCALEVALUE 0.5 gives dimscale 2 and CANNOSCALE 1:2.
        If chkDimensions.Checked = True Then
            If xCAD = "acad" Then
                writer.Write(";")
                writer.WriteLine()
                writer.Write(";" & txLabelScale)
                writer.WriteLine()
                dimscale = 1 / Convert.ToDouble(AcDoc.GetVariable("CANNOSCALEVALUE"))
                writer.Write("CANNOSCALE 1:" & dimscale.ToString)
                writer.WriteLine()
            Else
                dimscale = Convert.ToDouble(AcDoc.GetVariable("DIMSCALE"))
            End If

            writer.Write(";")
            writer.WriteLine()
            writer.Write(";" & txChangeLayer)
            writer.WriteLine()
            ' b_lay is sent before the dimensions, both in the script and directly, so the
            ' dimensions follow it.
            writer.Write("b_lay")
            writer.WriteLine()
            writer.Write(";")
            writer.WriteLine()
            writer.Write(";" & txAddDimension)
            writer.WriteLine()
            If Direct = True Then
                AcDoc.SendCommand("b_lay ")
            End If

            ' Pworklin is the moving dimension point. Chain dimensions sit 14 scaled units below
            ' or left of the frame and overall dimensions 21, so the two rows stay apart; for
            ' example, dimscale 2 gives offsets 28 and 42.
            Dim Pworklin As Object() = New Object(1) {}

            '-------------------------------------------------------
            If RadioButton1.Checked = True Then
                'first line with the field width
                Pworklin(0) = P1a(0) + xt1
                ' With RadioButton1 checked, the width chain measures whole fields from P1a: the
                ' first field width, then one _dimcontinue point per further field, then the
                ' overall width.
                Pworklin(1) = P1a(1)

                Dim s99 As String = "_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " &
                    Replace(Pworklin(0).ToString, ",", ".") & "," & Replace(Pworklin(1).ToString, ",", ".") & " " &
                    Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) - 14 * dimscale).ToString, ",", ".")
                writer.Write(s99)
                writer.WriteLine()
                If Direct = True Then
                    AcDoc.SendCommand(s99 & " ")
                End If

                'more than one field
                If xt2 > 1 Then
                    ' In the script, _dimcontinue takes one point per line and two empty lines end
                    ' it; directly, all points go in one string, cliste, ended by a space and
                    ' vbCr.
                    writer.Write("_dimcontinue")
                    writer.WriteLine()

                    Dim cliste As String = ""
                    For k As Integer = 1 To xt2 - 1
                        Pworklin(0) = Pworklin(0) + xt1
                        writer.Write(Replace(Pworklin(0).ToString, ",", ".") & "," & Replace(Pworklin(1).ToString, ",", "."))
                        writer.WriteLine()

                        'cliste contains the whole string for the direct command
                        cliste = cliste & Replace(Pworklin(0).ToString, ",", ".") & "," & Replace(Pworklin(1).ToString, ",", ".") & " "
                    Next

                    'ends the command
                    writer.Write("")
                    writer.WriteLine()
                    writer.Write("")
                    writer.WriteLine()

                    If Direct = True Then
                        AcDoc.SendCommand("_dimcontinue " & cliste & " " & vbCr)
                    End If

                    'overall width
                    Try
                        ' The overall width, from P1a to the lower right corner, is drawn only
                        ' with more than one field; an exception inside this Try is swallowed and
                        ' the run goes on.
                        Dim s100 As String = "_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " &
                            Replace(PointUR(0).ToString, ",", ".") & "," & Replace(PointUR(1).ToString, ",", ".") & " " &
                            Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) - 21 * dimscale).ToString, ",", ".")
                        writer.Write(s100)
                        writer.WriteLine()
                        If Direct = True Then
                            AcDoc.SendCommand(s100 & " ")
                        End If
                    Catch ex1 As System.Exception
                    End Try
                End If
                '------------------------------------------------

                'field height
                Pworklin(0) = P1a(0)
                ' The height chain is built the same way up the left side, with its dimension
                ' lines offset to the left.
                Pworklin(1) = P1a(1) + yt1
                Try
                    Dim s101 As String = "_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " &
                        Replace(Pworklin(0).ToString, ",", ".") & "," & Replace(Pworklin(1).ToString, ",", ".") & " " &
                        Replace((P1a(0) - 14 * dimscale).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".")
                    writer.Write(s101)
                    writer.WriteLine()
                    If Direct = True Then
                        AcDoc.SendCommand(s101 & " ")
                    End If
                Catch ex As System.Exception
                End Try

                If yt2 > 1 Then
                    writer.Write("_dimcontinue")
                    writer.WriteLine()

                    Dim cliste As String = ""
                    For k As Integer = 1 To yt2 - 1
                        Pworklin(1) = Pworklin(1) + yt1
                        writer.Write(Replace(Pworklin(0).ToString, ",", ".") & "," & Replace(Pworklin(1).ToString, ",", "."))
                        writer.WriteLine()

                        'cliste contains the whole string for the direct command
                        cliste = cliste & Replace(Pworklin(0).ToString, ",", ".") & "," & Replace(Pworklin(1).ToString, ",", ".") & " "
                    Next
                    'ends the command
                    writer.Write("")
                    writer.WriteLine()
                    writer.Write("")
                    writer.WriteLine()

                    If Direct = True Then
                        AcDoc.SendCommand("_dimcontinue " & cliste & " " & vbCr)
                    End If

                    'overall height
                    Try
                        Dim s102 As String = "_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " &
                            Replace(PointOL(0).ToString, ",", ".") & "," & Replace(PointOL(1).ToString, ",", ".") & " " &
                            Replace((P1a(0) - 21 * dimscale).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".")
                        writer.Write(s102)
                        writer.WriteLine()
                        If Direct = True Then
                            AcDoc.SendCommand(s102 & " ")
                        End If
                    Catch ex2 As System.Exception
                    End Try
                End If
                '----------------------------------------------------------------------------
            Else
                ' Otherwise the chain measures clear openings: first the left member's width, then
                ' both faces of each vertical bar, and finally the right member's inner face and
                ' the outer corner. For example, xt2 = 2, xt1 = 500, wLeft = wRight = 40 and wVert
                ' = 20 give points 0, 40, 490, 510, 960 and 1000.
                Pworklin(0) = P1a(0) + xt1
                Pworklin(1) = P1a(1)

                Dim s103 As String = "_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " &
                    Replace((P1a(0) + wLeft).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " &
                    Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) - 14 * dimscale).ToString, ",", ".")
                writer.Write(s103)
                writer.WriteLine()
                If Direct = True Then
                    AcDoc.SendCommand(s103 & " ")
                End If

                writer.Write("_dimcontinue")
                writer.WriteLine()

                Dim cliste As String = ""
                ' The last pass uses the grid position reached after xt2 - 1 steps, minus the
                ' right width; earlier passes add the two bar faces and advance by xt1.
                For k As Integer = 1 To xt2
                    If k = xt2 Then
                        writer.Write(Replace((Pworklin(0) - wRight).ToString, ",", ".") & "," & Replace(Pworklin(1).ToString, ",", "."))
                        writer.WriteLine()
                        writer.Write(Replace(PointUR(0).ToString, ",", ".") & "," & Replace(PointUR(1).ToString, ",", "."))
                        writer.WriteLine()

                        'cliste contains the whole string for the direct command
                        cliste = cliste & Replace((Pworklin(0) - wRight).ToString, ",", ".") & "," & Replace(Pworklin(1).ToString, ",", ".") & " "
                        cliste = cliste & Replace(PointUR(0).ToString, ",", ".") & "," & Replace(PointUR(1).ToString, ",", ".") & " "
                    Else
                        writer.Write(Replace((Pworklin(0) - wVert / 2).ToString, ",", ".") & "," & Replace(Pworklin(1).ToString, ",", "."))
                        writer.WriteLine()
                        writer.Write(Replace((Pworklin(0) + wVert / 2).ToString, ",", ".") & "," & Replace(Pworklin(1).ToString, ",", "."))
                        writer.WriteLine()

                        'cliste contains the whole string for the direct command
                        cliste = cliste & Replace((Pworklin(0) - wVert / 2).ToString, ",", ".") & "," & Replace(Pworklin(1).ToString, ",", ".") & " "
                        cliste = cliste & Replace((Pworklin(0) + wVert / 2).ToString, ",", ".") & "," & Replace(Pworklin(1).ToString, ",", ".") & " "
                        Pworklin(0) = Pworklin(0) + xt1
                    End If
                Next
                If Direct = True Then
                    AcDoc.SendCommand("_dimcontinue " & cliste & " " & vbCr)
                End If

                'ends the command
                writer.Write("")
                writer.WriteLine()
                writer.Write("")
                writer.WriteLine()
                '--------------------------------------------------
                'overall width
                writer.Write("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " &
                    Replace(PointUR(0).ToString, ",", ".") & "," & Replace(PointUR(1).ToString, ",", ".") & " " &
                    Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) - 21 * dimscale).ToString, ",", "."))
                writer.WriteLine()
                ' In this branch the overall width is written for any field count and is not
                ' wrapped in a Try.
                If Direct = True Then
                    AcDoc.SendCommand("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " &
                        Replace(PointUR(0).ToString, ",", ".") & "," & Replace(PointUR(1).ToString, ",", ".") & " " &
                        Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) - 21 * dimscale).ToString, ",", ".") & " ")
                End If
                '------------------------------------------------
                'field height
                Pworklin(0) = P1a(0)
                ' The height chain repeats this up the left side with the bottom width, both faces
                ' of each horizontal bar, the top width and the upper left corner.
                Pworklin(1) = P1a(1) + yt1

                writer.Write("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " &
                    Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) + wBottom).ToString, ",", ".") & " " &
                    Replace((P1a(0) - 14 * dimscale).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", "."))
                writer.WriteLine()
                If Direct = True Then
                    AcDoc.SendCommand("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " &
                        Replace(P1a(0).ToString, ",", ".") & "," & Replace((P1a(1) + wBottom).ToString, ",", ".") & " " &
                        Replace((P1a(0) - 14 * dimscale).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " ")
                End If

                writer.Write("_dimcontinue")
                writer.WriteLine()

                Dim ccliste As String = ""
                For k As Integer = 1 To yt2
                    If k = yt2 Then
                        writer.Write(Replace(Pworklin(0).ToString, ",", ".") & "," & Replace((Pworklin(1) - wTop).ToString, ",", "."))
                        writer.WriteLine()
                        writer.Write(Replace(PointOL(0).ToString, ",", ".") & "," & Replace(PointOL(1).ToString, ",", "."))
                        writer.WriteLine()

                        'ccliste contains the whole string for the direct command
                        ccliste = ccliste & Replace(Pworklin(0).ToString, ",", ".") & "," & Replace((Pworklin(1) - wTop).ToString, ",", ".") & " "
                        ccliste = ccliste & Replace(PointOL(0).ToString, ",", ".") & "," & Replace(PointOL(1).ToString, ",", ".") & " "
                    Else
                        writer.Write(Replace(Pworklin(0).ToString, ",", ".") & "," & Replace((Pworklin(1) - wHorz / 2).ToString, ",", "."))
                        writer.WriteLine()
                        writer.Write(Replace(Pworklin(0).ToString, ",", ".") & "," & Replace((Pworklin(1) + wHorz / 2).ToString, ",", "."))
                        writer.WriteLine()

                        'ccliste contains the whole string for the direct command
                        ccliste = ccliste & Replace(Pworklin(0).ToString, ",", ".") & "," & Replace((Pworklin(1) - wHorz / 2).ToString, ",", ".") & " "
                        ccliste = ccliste & Replace(Pworklin(0).ToString, ",", ".") & "," & Replace((Pworklin(1) + wHorz / 2).ToString, ",", ".") & " "
                        Pworklin(1) = Pworklin(1) + yt1
                    End If
                Next
                If Direct = True Then
                    AcDoc.SendCommand("_dimcontinue " & ccliste & " " & vbCr)
                End If

                'ends the command
                writer.Write("")
                writer.WriteLine()
                writer.Write("")
                writer.WriteLine()

                'overall height
                writer.Write("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " &
                    Replace(PointOL(0).ToString, ",", ".") & "," & Replace(PointOL(1).ToString, ",", ".") & " " &
                    Replace((P1a(0) - 21 * dimscale).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", "."))
                writer.WriteLine()
                If Direct = True Then
                    AcDoc.SendCommand("_dimlinear " & Replace(P1a(0).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " " &
                        Replace(PointOL(0).ToString, ",", ".") & "," & Replace(PointOL(1).ToString, ",", ".") & " " &
                        Replace((P1a(0) - 21 * dimscale).ToString, ",", ".") & "," & Replace(P1a(1).ToString, ",", ".") & " ")
                End If
            End If

        End If

        ' The script ends by zooming back and restoring PICKBOX from pbo, matching the values it
        ' saved at its start.
        writer.Write(";")
        writer.WriteLine()
        writer.Write(";" & txZoomPrevious)
        writer.WriteLine()
        writer.Write("_ZOOM _P")
        writer.WriteLine()
        writer.Write(";")
        writer.WriteLine()
        writer.Write(";" & txPickbox)
        writer.WriteLine()
        writer.Write("(setvar ""PICKBOX"" pbo)")
        writer.WriteLine()
        Finally
        If pickSet Then
            ' Restore the PICKBOX value read before the drawing started, also when a step failed.
            AcDoc.SetVariable("PICKBOX", 0 + oldpickbox)
        End If

        ' Close errors are ignored so the Finally itself does not throw; an exception from the Try
        ' still propagates afterwards, and the XML step below is then skipped.
        Try
            writer.Close()
        Catch ex3 As System.Exception
        End Try
        End Try
        ' After the script is closed, FillXmlRecordset() runs and RsXml is saved with its schema
        ' as AntFrame.xml in the same temp folder, replacing any earlier file.
        FillXmlRecordset()
        'Create Xml File
        TempFile = "AntFrame.xml"
        Dim XmlFile As String = FileName & TempFile
        If File.Exists(XmlFile) Then
            File.Delete(XmlFile)
        End If
        RsXml.WriteXml(XmlFile, XmlWriteMode.WriteSchema)
    End Sub

#End Region

End Class
