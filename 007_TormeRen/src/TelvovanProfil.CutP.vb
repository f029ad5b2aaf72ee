' Cuts a strip between two boundary polylines into one block per boundary segment, using the
' contour polylines that lie between them. For each pair of neighbouring boundary vertices, CutP
' draws two cross lines and splits every contour at its next vertex with BREAK, keeping the piece
' before the break. It closes the outline with PEDIT, adds a TELVOVAN_DEF2 attribute block and a
' marker point, and moves everything into a new block aligned to the X axis. That block is then
' inserted back at the segment's position and rotation. The contours in Objlist are replaced by
' their remainders after each split, so segments must be processed strictly in order.
Imports HostMgd.ApplicationServices
Imports BricscadApp
Imports Teigha.DatabaseServices
Imports HostMgd.EditorInput
Imports BricscadDb
Imports Teigha.LayerManagement


Partial Module TelvovanProfil


#Region "Profil"

    ''' <summary>
    ''' Objlist(1) and the last item must be lightweight polylines, and the last one needs at least
    ''' as many vertices as Objlist(1). PtList2, when given, holds eight values: two replacement
    ''' cross lines, the first used for segment 0 and the second for the last segment. Returns one
    ''' block reference per processed segment; if an error occurs it shows a message box and returns
    ''' the references made so far.
    ''' </summary>
    Private Function CutP(Objlist As ArrayList, RAD As String, AXIS As String, Thick As Double, ATT1x As String, ATT2x As String, _
                     Layer As String, NH As String, Optional ByVal PtList2() As Double = Nothing, _
                     Optional ByVal Prefix As String = "PR", Optional ByVal Dyn As Boolean = True) As ArrayList

        Dim osmode As Integer = MyDoc.GetVariable("OSMODE")
        Dim OSNAPCOORD As Integer = MyDoc.GetVariable("OSNAPCOORD")
        ' Collects the inserted block reference of each segment and is returned even after an
        ' error.
        Dim KontResult As New ArrayList
        Debug.Print("CutP1 " & Now.ToString)
        '***************************************************************
        '***************************************************************
        Dim BlockName As String
        '***************************************************************
        '***************************************************************

        Try

            ' The boundary coordinates are captured once here, so the later splitting of these
            ' same polylines inside Objlist does not change which vertices define the segments.
            Dim br As BricscadDb.AcadLWPolyline = Objlist(1)
            Dim br1 As BricscadDb.AcadLWPolyline = Objlist(Objlist.Count - 1)
            Dim callent As Object = Objlist(0)
            Dim layerP As String = callent.Layer
            Dim BrPt() As Double = br.Coordinates
            Dim BrPt1() As Double = br1.Coordinates

            ' A closed polyline gets its first vertex appended again, so the closing edge becomes
            ' a segment of its own.
            If br.Closed Then
                ReDim Preserve BrPt(BrPt.Length + 1)
                BrPt(BrPt.Length - 2) = BrPt(0)
                BrPt(BrPt.Length - 1) = BrPt(1)
            End If
            If br1.Closed Then
                ReDim Preserve BrPt1(BrPt1.Length + 1)
                BrPt1(BrPt1.Length - 2) = BrPt1(0)
                BrPt1(BrPt1.Length - 1) = BrPt1(1)
            End If


            ' Counts boundary vertices; a closed rectangle has 8 coordinates, 10 after closing, so
            ' Bogencount is 5 and the loop handles segments 0 to 3.
            Dim Bogencount As Integer = BrPt.Length / 2
            Dim UpDownOK As Boolean = False
            Dim UpDownOK2 As Boolean = False

            Debug.Print("CutP2 " & Now.ToString)

            '***********************************************
            'createDef

            Dim Systemzeit As String

            ' USERI1 is a drawing variable used as a running counter, so numbers keep increasing
            ' across calls in the same drawing.
            Dim iNr As Integer = MyDoc.GetVariable("USERI1")
            MyDoc.SetVariable("USERI1", iNr + 1)
            iNr = iNr + 1

            Systemzeit = Math.Round(MyDoc.GetVariable("TDUUPDATE"), 0).ToString
            ' TDINDWG is total editing time in days, so multiplying by 86400 gives seconds. With
            ' prefix PR, a rounded TDUUPDATE of 2460000, iNr 7 and 3600 seconds, the name is
            ' PR_24600007E3600.
            Dim Systemzeit2 As String = Math.Round((86400 * Common.AcDoc.GetVariable("TDINDWG")), 0).ToString
            BlockName = Prefix & "_" & Systemzeit & iNr.ToString & "E" & Systemzeit2

            Debug.Print("CutP3 " & Now.ToString)

            For i As Integer = 0 To Bogencount - 2
                REM *************************************************************************
                REM Split Boundaries into 2 parts

                Dim BreakList As New ArrayList
                Dim BrPt2(3) As Double
                Dim BrPt3(3) As Double

                ' Index of the X value of vertex i in both flat coordinate arrays, so vertex 3
                ' starts at position 6.
                Dim PtListPos As Integer = i * 2

                ' BrPt2 is the start cross line of segment i, from the first boundary to the
                ' second, unless the caller supplied its own first cut.
                If i = 0 And PtList2 IsNot Nothing Then
                    BrPt2(0) = PtList2(0)
                    BrPt2(1) = PtList2(1)
                    BrPt2(2) = PtList2(2)
                    BrPt2(3) = PtList2(3)
                    UpDownOK = True
                Else
                    UpDownOK = False
                    BrPt2(0) = BrPt(PtListPos)
                    BrPt2(1) = BrPt(PtListPos + 1)
                    BrPt2(2) = BrPt1(PtListPos)
                    BrPt2(3) = BrPt1(PtListPos + 1)
                End If
                ' BrPt3 is the matching end cross line at vertex i+1, optionally replaced by the
                ' caller's second cut on the last segment.
                If i = (Bogencount - 2) And PtList2 IsNot Nothing Then
                    BrPt3(0) = PtList2(4)
                    BrPt3(1) = PtList2(5)
                    BrPt3(2) = PtList2(6)
                    BrPt3(3) = PtList2(7)
                    UpDownOK2 = True
                Else
                    BrPt3(0) = BrPt(PtListPos + 2)
                    BrPt3(1) = BrPt(PtListPos + 3)
                    BrPt3(2) = BrPt1(PtListPos + 2)
                    BrPt3(3) = BrPt1(PtListPos + 3)
                End If

                ' Same 8-decimal rounding as is applied to the contour vertices below, so cut
                ' lines and contour pieces carry matching coordinate values.
                For ix As Integer = 0 To BrPt2.Length - 1
                    BrPt2(ix) = Math.Round(BrPt2(ix), 8)
                Next

                For ix As Integer = 0 To BrPt3.Length - 1
                    BrPt3(ix) = Math.Round(BrPt3(ix), 8)
                Next


                Debug.Print("CutP4 " & Now.ToString)

                'Splithandling
                Dim br2 As BricscadDb.AcadLWPolyline = MyDoc.ModelSpace.AddLightWeightPolyline(BrPt2)
                ' Entities on layer 0 take the layer of the block reference once they are inside
                ' the block.
                br2.Layer = "0"
                br2.Update()
                br2.Linetype = "BYBLOCK"
                Dim br3 As BricscadDb.AcadLWPolyline = MyDoc.ModelSpace.AddLightWeightPolyline(BrPt3)
                br3.Layer = "0"
                br3.Update()

                ' BreakList index 0 is always the start cross line and index 1 the end cross line;
                ' the joining and trimming below rely on this order.
                BreakList.Add(br2)
                BreakList.Add(br3)

                Debug.Print("CutP5 " & Now.ToString)

                Dim SegmentAnz As Integer = Objlist.Count
                For j As Integer = 0 To SegmentAnz - 1
                    Debug.Print("Segment: " & j.ToString)
                    Dim Entity As BricscadDb.AcadEntity = Objlist.Item(j)

                    Dim brKont As BricscadDb.AcadLWPolyline = Nothing

                    Try
                        ' Only lightweight polylines are cut; any other entity, or one whose
                        ' ObjectName cannot be read, is skipped through nXt2.
                        If Entity.ObjectName = "AcDbPolyline" Then
                            brKont = Entity
                        Else
                            GoTo nXt2
                        End If

                    Catch ex As Exception
                        GoTo nXt2
                    End Try

                    Dim BrKOntHandle As String = brKont.Handle
                    Dim ContPoints() As Double = brKont.Coordinates
                    ' Every vertex is rounded in place so that the break point string below is
                    ' built from the same rounded values.
                    For ppo As Integer = 0 To (ContPoints.Length / 2) - 1
                        Dim RoundX As Double = Math.Round(brKont.Coordinate(ppo)(0), 8)
                        Dim RoundY As Double = Math.Round(brKont.Coordinate(ppo)(1), 8)
                        Dim VertexPt As Object = brKont.Coordinate(ppo)
                        VertexPt(0) = RoundX
                        VertexPt(1) = RoundY
                        brKont.Coordinate(ppo) = VertexPt
                    Next

                    brKont.Update()
                    Dim Pt11() As Double = brKont.Coordinates

                    ' Every segment except the last splits each contour at its second vertex; the
                    ' last segment takes the whole remaining contour.
                    If i < (Bogencount - 2) Then

                        ' Decimal commas are turned into dots so the command line reads the
                        ' numbers correctly under cultures that use a comma separator.
                        Dim strDist1 As String = Replace(Pt11(2).ToString, ",", ".") & "," & Replace(Pt11(3).ToString, ",", ".") & ",0.0"

                        ' Giving the break point and then "@" breaks at a single point with no
                        ' gap; handent selects the polyline by its handle.
                        Dim cmdBreak As String = "_BREAK (handent " & Chr(34) & BrKOntHandle & Chr(34) & ")" & Chr(13) & strDist1 & Chr(13) & "@" & Chr(13)

                        MyDoc.SendCommand(cmdBreak)
                        ' The selection set name mixes time of day with i and j to avoid clashing
                        ' names; the set is deleted again after use.
                        Dim SS As BricscadApp.AcadSelectionSet = MyDoc.SelectionSets.Add(CStr(TimeOfDay) & i.ToString & j.ToString)

                        SS.Select(BricscadDb.AcSelect.acSelectionSetLast)

                        ' The most recently created entity is taken as the remainder beyond the
                        ' break, while brKont is treated as the piece up to the break point.
                        Dim br4 As AcadLWPolyline = SS.Item(0)


                        ' For the last contour, a copy goes in before the original, so the
                        ' original ends up last in BreakList; for the first contour, the copy
                        ' follows the original, which stays at index 2.
                        If j = SegmentAnz - 1 Then
                            Dim brCopy1 As AcadLWPolyline = brKont.Copy
                            brCopy1.Layer = "0"
                            brCopy1.Linetype = "BYBLOCK"
                            BreakList.Add(brCopy1)
                        End If


                        BreakList.Add(brKont)

                        If j = 0 Then
                            Dim brCopy1 As AcadLWPolyline = brKont.Copy
                            brCopy1.Layer = "0"
                            brCopy1.Linetype = "BYBLOCK"
                            BreakList.Add(brCopy1)
                        End If

                        SS.Delete()
                        ' The next segment works on the remainder, so each contour shrinks by one
                        ' vertex per iteration.
                        Objlist.Item(j) = br4
                    Else
                        If j = Objlist.Count - 1 Then
                            Dim brCopy1 As AcadLWPolyline = brKont.Copy
                            brCopy1.Layer = "0"
                            brCopy1.Linetype = "BYBLOCK"
                            BreakList.Add(brCopy1)
                        End If
                        BreakList.Add(brKont)

                        If j = 0 Then
                            Dim brCopy1 As AcadLWPolyline = brKont.Copy
                            brCopy1.Layer = "0"
                            brCopy1.Linetype = "BYBLOCK"
                            BreakList.Add(brCopy1)
                        End If
                    End If
nXt2:
                Next


                REM  *******************************************************
                REM  *******************************************************

                If UpDownOK Then
                    ' Starting at 2 skips both cross lines; option 3 extends both objects, so each
                    ' piece's first vertex is moved onto the caller's start cut even if it does
                    ' not reach it.
                    For k = 2 To BreakList.Count - 1
                        Dim o1 As Object = BreakList.Item(k)
                        Dim pt11() As Double = o1.Coordinates
                        Dim pt12() As Double = o1.IntersectWith(BreakList.Item(0), 3)
                        pt11(0) = pt12(0)
                        pt11(1) = pt12(1)
                        o1.Coordinates = pt11
                        o1.Update()
                    Next
                End If

                If UpDownOK2 Then
                    ' Same adjustment against the end cross line, moving the second vertex of each
                    ' piece.
                    For k = 2 To BreakList.Count - 1
                        Dim o1 As Object = BreakList.Item(k)
                        Dim pt11() As Double = o1.Coordinates
                        Dim pt12() As Double = o1.IntersectWith(BreakList.Item(1), 3)
                        pt11(2) = pt12(0)
                        pt11(3) = pt12(1)
                        o1.Coordinates = pt11
                        o1.Update()
                    Next
                End If

                ' Entries repeating a handle already seen are set to Nothing, so no entity is
                ' handled twice; entries that throw are left as they are.
                Dim BreakListClean As New ArrayList
                For k As Integer = 0 To BreakList.Count - 1
                    If BreakList.Item(k) IsNot Nothing Then

                        Try
                            Dim bc As BricscadDb.AcadEntity = BreakList.Item(k)
                            Dim HandleK As String = BreakList.Item(k).Handle
                            If BreakListClean.Contains(HandleK) = False Then
                                BreakListClean.Add(HandleK)
                            Else
                                BreakList.Item(k) = Nothing

                            End If

                        Catch ex As Exception

                        End Try
                    End If

                Next

                Debug.Print("Kontur: " & Now.ToString)
                '*****************************************************************************************
                '**** Contur Zusammensetzen                                       ***********************
                '*****************************************************************************************

                Debug.Print("CutP6 " & Now.ToString)


                ' Handle3 is the first contour original and Handle4 the last one, given the order
                ' built above.
                Dim Handle1 As String = BreakList(0).Handle
                Dim Handle2 As String = BreakList(1).Handle
                Dim Handle3 As String = BreakList(2).Handle
                Dim Handle4 As String = BreakList(BreakList.Count - 1).Handle

                ' PEDIT verbinden mehrere Konturen

                Dim SendstringJoin As String = "_PEDIT (handent " & Chr(34) & Handle1 & Chr(34) & ") _J" & Chr(13) & _
                "(handent " & Chr(34) & Handle3 & Chr(34) & ")" & Chr(13) & _
                "(handent " & Chr(34) & Handle2 & Chr(34) & ")" & Chr(13) & _
                "(handent " & Chr(34) & Handle4 & Chr(34) & ")" & Chr(13) & Chr(13) & Chr(13)
                MyDoc.SendCommand(SendstringJoin)

                ' These three were absorbed by the join, so they are cleared to stop them being
                ' copied or deleted again.
                BreakList.Item(1) = Nothing
                BreakList.Item(2) = Nothing
                BreakList.Item(BreakList.Count - 1) = Nothing

                Debug.Print("Pedit Verbinden: " & Now.ToString)

                '*****************************************************************************************
                '*****************************************************************************************
                '*****************************************************************************************
                '*****************************************************************************************
                '*****************************************************************************************

                Debug.Print("CutP7 " & Now.ToString)

                REM ****************************************************************************
                REM Block erzeugen
                '***********************************************
                'createDef

                Dim MinVertex1(2) As Double
                ' MinVertex1 is the block's insertion point and rotation center. MinVertex2 is
                ' only marked by a point on TELVOVAN_DEF.
                MinVertex1(0) = Math.Round(BrPt2(0), 7)
                MinVertex1(1) = Math.Round(BrPt2(1), 7)
                MinVertex1(2) = 0

                Dim MinVertex2(2) As Double
                MinVertex2(0) = Math.Round(BrPt2(2), 7)
                MinVertex2(1) = Math.Round(BrPt2(3), 7)
                MinVertex2(2) = 0
                Dim pt1 As Object
                ' The marker point at the far end of the start cross line is put in BreakList, so
                ' it ends up inside the block.
                pt1 = Common.AcDoc.ModelSpace.AddPoint(MinVertex2)
                pt1.Layer = "TELVOVAN_DEF"

                BreakList.Add(pt1)

                ' Origin used both as the block's base point and as the target of the move below.
                Dim BasePt(2) As Double
                BasePt(0) = 0
                BasePt(1) = 0
                BasePt(2) = 0

                Dim blockname1 As String
                blockname1 = BlockName & "-" & i.ToString

                Try

                    Dim j As Integer = 0
                    Do

                        ' On a name clash the counter is raised and the name rebuilt in a shorter
                        ' form without the editing time, for at most 100001 tries; the new counter
                        ' is saved to USERI1 and also changes BlockName for later segments.
                        If IsBlockExist(blockname1) Then
                            iNr = iNr + 1

                            BlockName = Prefix & iNr.ToString & "_" & Systemzeit

                            blockname1 = Prefix & iNr.ToString & "_" & Systemzeit & "-" & i.ToString
                            MyDoc.SetVariable("USERI1", iNr)
                        Else

                            Exit Do
                        End If
                        j = j + 1
                    Loop Until j > 100000
                Catch ex As Exception

                End Try
                Dim MyBlock As BricscadDb.AcadBlock = MyDoc.Blocks.Add(BasePt, blockname1)

                Debug.Print("CutP8 " & Now.ToString)

                Try

                    Dim scale As Double = 1
                    Dim MyBlockRef As BricscadDb.AcadBlockReference

                    ' If inserting TELVOVAN_DEF2 or filling its attributes throws, the block is
                    ' built without this reference.
                    MyBlockRef = MyDoc.ModelSpace.InsertBlock(MinVertex1, "TELVOVAN_DEF2.dwg", scale, scale, scale, 0)
                    MyBlockRef.Layer = "TELVOVAN_DEF"

                    Dim Attr As Object = MyBlockRef.GetAttributes()
                    ' Tags not matched below keep their default values; MI is cleared and STK is
                    ' set to 1.
                    For y3 As Integer = 0 To Attr.Length - 1
                        Dim Dummx As String = Attr(y3).TagString

                        Select Case Dummx
                            Case "MAT"
                                Attr(y3).TextString = Layer

                            Case "NAME"

                                Attr(y3).TextString = blockname1
                            Case "THICK"
                                Attr(y3).TextString = Thick.ToString
                            Case "RAD"
                                Attr(y3).TextString = RAD
                            Case "MI"
                                Attr(y3).TextString = ""
                            Case "PRF"
                                Attr(y3).TextString = NH
                            Case "ATT1"
                                Attr(y3).TextString = ATT1x
                            Case "ATT2"
                                Attr(y3).TextString = ATT2x
                            Case "AXIS"
                                Attr(y3).TextString = AXIS
                            Case "STK"
                                Attr(y3).TextString = "1"
                        End Select
                    Next
                    MyBlockRef.Update()
                    BreakList.Add(MyBlockRef)
                Catch ex As Exception

                End Try

                Debug.Print("TELVOVAN_DEF2 inserted: " & Now.ToString)
                '****************************************************************************
                '****************************************************************************

                Debug.Print("CutP9 " & Now.ToString)


                Dim BreakList2 As New ArrayList
                Dim Entities2(-1) As AcadEntity
                Dim zz4 As Integer = -1

                ' Collects each remaining distinct entity into the typed array needed by
                ' CopyObjects; entries whose handle cannot be read are dropped.
                For jd As Integer = 0 To BreakList.Count - 1
                    If BreakList.Item(jd) IsNot Nothing Then

                        Try

                            Dim bc As BricscadDb.AcadEntity = BreakList.Item(jd)
                            Dim HandleJd As String = BreakList.Item(jd).Handle
                            If BreakList2.Contains(HandleJd) = False Then
                                zz4 = zz4 + 1
                                ReDim Preserve Entities2(zz4)
                                Entities2(zz4) = bc
                                BreakList2.Add(HandleJd)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next

                '****************************************************************************

                REM Block rotieren Verschieben

                Dim Xscale As Double = 1

                Dim BasePt2(2) As Double
                ' BasePt2 is the start of the end cross line, so the angle follows the boundary
                ' segment from vertex i to vertex i+1.
                BasePt2(0) = BrPt3(0)
                BasePt2(1) = BrPt3(1)
                BasePt2(2) = MinVertex1(2)

                Dim ang As Double
                ang = MyDoc.Utility.AngleFromXAxis(MinVertex1, BasePt2)

                Debug.Print("CutP10 " & Now.ToString)

                ' Turning by minus ang around MinVertex1 and then moving that point to the origin
                ' lays the segment along the X axis. With MinVertex1 (10,5) and BasePt2 (13,9),
                ' ang is about 0.9273 and (13,9) ends up at (5,0).
                For j = 0 To Entities2.Count - 1
                    Entities2(j).Rotate(MinVertex1, ang * -1)
                    Entities2(j).Move(MinVertex1, BasePt)
                Next

                ' The entities are copied into the block definition and the model space originals
                ' are deleted, so the drawing keeps only the reference inserted next.
                MyDoc.CopyObjects(Entities2, MyBlock)
                For j = 0 To Entities2.Count - 1
                    Entities2(j).Delete()
                Next

                '****************************************************************************
                Debug.Print("CutP11 " & Now.ToString)
                Dim BlKref As BricscadDb.AcadBlockReference = Nothing
                ' Inserting at MinVertex1 with rotation ang undoes the earlier rotate and move, so
                ' the geometry appears where it was cut.
                BlKref = MyDoc.ModelSpace.InsertBlock(MinVertex1, blockname1, Xscale, Xscale, Xscale, ang, System.Reflection.Missing.Value)
                BlKref.Layer = Layer
                BlKref.Update()

                '****************************************************************************

                Debug.Print("CutP12 " & Now.ToString)
                '****************************************************************************
                KontResult.Add(BlKref)

                Try

                    ' D1 is the segment length along the first boundary and D2 the length of the
                    ' start cross line; both are passed with the block name to MakeDynBlkX, and
                    ' any error there is ignored.
                    If Common.xCAD = "acad" And Dyn = True Then

                        Dim P1(2) As Double
                        P1(0) = BrPt2(0)
                        P1(1) = BrPt2(1)
                        P1(2) = 0

                        Dim P2(2) As Double
                        P2(0) = BrPt2(2)
                        P2(1) = BrPt2(3)
                        P2(2) = 0

                        Dim P3(2) As Double
                        P3(0) = BrPt3(0)
                        P3(1) = BrPt3(1)
                        P3(2) = 0

                        Dim D1 As Double = DistanceBtween2Points(P1, P3)
                        Dim D2 As Double = DistanceBtween2Points(P1, P2)
                        MakeDynBlkX(D1, D2, blockname1)

                    End If

                Catch ex As Exception

                End Try
                Debug.Print("Block inserted: " & Now.ToString)

                Debug.Print("CutP13 " & Now.ToString)

            Next
        Catch ex As Exception
            ' Any error stops the remaining segments; the blocks already made are still returned.
            MsgBox("CutP: " & Err.Description, MsgBoxStyle.SystemModal)
        Finally
        End Try

        Return KontResult

    End Function


#End Region


End Module
