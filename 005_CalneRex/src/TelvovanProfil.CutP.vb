' Cuts a profile strip, bounded by two outline polylines, into one block per vertex interval, and
' returns the inserted block references. For each interval, CutP draws a cut line at each end and
' breaks every polyline in the list at its second vertex with _BREAK, keeping the remainder for
' the next pass. It joins the cut lines with the first and last pieces into one outline with
' _PEDIT, and adds a marker point and an attributed TELVOVAN_DEF2 reference. It then moves all the
' pieces into a new block definition, which it reinserts at the original position and angle. The
' command line, the USERI1 counter and the OSMODE/OSNAPCOORD settings are shared, drawing-wide
' state.
Imports System.Math
Imports System.Array
Imports System.Reflection
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors

Imports ZWCAD
Imports ZwSoft.ZwCAD.Application
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Colors

Imports LimitÜbersicht
Imports ANT_Trans.IniFile
Imports ANT_CheckReg
Imports MBS_BlockDyn
Imports MBS_SetDyn
Imports MBS_ExportDyn

Imports System.Runtime.InteropServices.Marshal

Partial Module TelvovanProfil


#Region "----------------------------------------Profil zuschneiden----------------------------------------------------------------------"
    ''' <summary>
    ''' Objlist(1) and the last entry supply the vertices for the cut lines, and every AcDbPolyline
    ''' entry is cut. PtList2, when given, holds two lines as x1,y1,x2,y2 each: they replace the
    ''' first start cut and the last end cut. Objlist is changed in place, because each entry is
    ''' replaced by its remainder after a break.
    ''' </summary>
    Friend Function CutP(ByVal Objlist As arrayList, ByVal RAD As String, ByVal AXIS As String, ByVal Thick As Double, ByVal ATT1x As String, ByVal ATT2x As String, ByVal Layer As String, ByVal NH As String, Optional ByVal PtList2() As Double = Nothing, Optional ByVal Prefix As String = "PR", Optional ByVal Dyn As Boolean = True) As arrayList

        ' Collects one block reference per finished section, and is still returned, partly filled,
        ' if an exception stops the loop.
        Dim ObjectIdArray As arrayList = New arrayList

        ' Saves the snap settings so that Finally can restore them after success or error.
        Dim OSMODE As Integer = AcDoc.GetVariable("OSMODE")
        Dim OSNAPCOORD As Integer = AcDoc.GetVariable("OSNAPCOORD")


        Try
            ' 33 is the endpoint (1) and intersection (32) snap bits combined, and is in force
            ' while the command strings are sent.
            AcDoc.SetVariable("OSMODE", 33)
            AcDoc.SetVariable("OSNAPCOORD", 2)

            ' V2 must have at least as many vertices as V1, because each section reads V2 at the
            ' same indices as V1.
            Dim V1 As ZcadLWPolyline = Objlist(1)
            Dim V2 As ZcadLWPolyline = Objlist(Objlist.Count - 1)
            Dim V0 As ZcadLWPolyline = Objlist(0)
            Dim Layer0 As String = V0.Layer

            Dim PtListV1() As Double = V1.Coordinates
            Dim PtListV2() As Double = V2.Coordinates

            ' A closed polyline gets its first vertex repeated at the end so that the closing
            ' segment also becomes a section: a closed rectangle gives 10 values, Verb = 5, and so
            ' sections i = 0 to 3.
            If V1.Closed Then
                ReDim Preserve PtListV1(PtListV1.Length + 1)
                PtListV1(PtListV1.Length - 2) = PtListV1(0)
                PtListV1(PtListV1.Length - 1) = PtListV1(1)
            End If

            If V2.Closed Then
                ReDim Preserve PtListV2(PtListV2.Length + 1)
                PtListV2(PtListV2.Length - 2) = PtListV2(0)
                PtListV2(PtListV2.Length - 1) = PtListV2(1)
            End If

            'Anzahl der Verbindungslinen bzw. Anzahl Schnitte zw V1 und V2

            Dim Verb As Integer = PtListV1.Length / 2
            ' Anf and Ende mark whether the start cut or the end cut of the current section comes
            ' from PtList2 and so needs the pieces trimmed to it.
            Dim Anf As Boolean = False
            Dim Ende As Boolean = False

            'Aktuelle Nummerkreis Profilabschnitte

            Dim ProfilCounter As Integer = AcDoc.GetVariable("USERI1")
            ' Increments USERI1 in the drawing and in the local counter, so the next call starts
            ' from a new number.
            AcDoc.SetVariable("USERI1", ProfilCounter + 1)
            ProfilCounter = ProfilCounter + 1

            'Blockname: Prefix_counter_NH-Counter
            'Blockauswertung Layer PR Blockname, RAD, AXIS, HÖHE, LÄNGE

            Dim ProfilCounterTxt As String = Math.Round(AcDoc.GetVariable("TDUUPDATE"), 0).ToString
            ' TDINDWG is editing time in days, so multiplying by 86400 gives whole seconds, which
            ' makes the name differ between calls.
            Dim NHTxt As String = Math.Round(86400 * AcDoc.GetVariable("TDINDWG"), 0).ToString
            Dim ProfilName As String = Prefix & "_" & ProfilCounterTxt & ProfilCounter.ToString & "E" & NHTxt


            ' Section i lies between vertex i and vertex i+1 of V1/V2, so there are Verb - 1
            ' sections.
            For i As Integer = 0 To Verb - 2

                'Schleife über alle Punktpaare von V1 und V2 (schneided Paare)
                Dim PtListNeu As ArrayList = New arrayList
                Dim PtList10(3) As Double
                Dim PtList11(3) As Double
                Dim PtIndex As Integer = i * 2

                ' Start cut: the line from V1 vertex i to V2 vertex i, or PtList2 values 0 to 3
                ' for the first section.
                If i = 0 And PtList2 IsNot Nothing Then
                    PtList10(0) = PtList2(0)
                    PtList10(1) = PtList2(1)
                    PtList10(2) = PtList2(2)
                    PtList10(3) = PtList2(3)
                    Anf = True
                Else
                    Anf = False
                    PtList10(0) = PtListV1(PtIndex)
                    PtList10(1) = PtListV1(PtIndex + 1)
                    PtList10(2) = PtListV2(PtIndex)
                    PtList10(3) = PtListV2(PtIndex + 1)
                End If

                ' End cut: the line through vertex i+1 of both outlines, or PtList2 values 4 to 7
                ' for the last section.
                If i = Verb - 2 And PtList2 IsNot Nothing Then
                    PtList11(0) = PtList2(4)
                    PtList11(1) = PtList2(5)
                    PtList11(2) = PtList2(6)
                    PtList11(3) = PtList2(7)
                    Ende = True
                Else
                    PtList11(0) = PtListV1(PtIndex + 2)
                    PtList11(1) = PtListV1(PtIndex + 3)
                    PtList11(2) = PtListV2(PtIndex + 2)
                    PtList11(3) = PtListV2(PtIndex + 3)
                End If

                ' Rounds to 8 decimals, the same as the polyline vertices below, so that the
                ' endpoints meet exactly for the later join.
                For i1 As Integer = 0 To PtList10.Length - 1
                    PtList10(i1) = Math.Round(PtList10(i1), 8)
                Next

                For i2 As Integer = 0 To PtList11.Length - 1
                    PtList11(i2) = Math.Round(PtList11(i2), 8)
                Next

                ' Each cut line is a two-vertex polyline on layer 0, so that once it is in the
                ' block it takes the layer of the reference.
                Dim V10 As ZcadLWPolyline = AcDoc.ModelSpace.AddLightWeightPolyline(PtList10)
                V10.Layer = "0"
                V10.Update()
                V10.Linetype = "BYBLOCK"
                Dim V11 As ZcadLWPolyline = AcDoc.ModelSpace.AddLightWeightPolyline(PtList11)
                V11.Layer = "0"
                V11.Update()

                PtListNeu.Add(V10)
                PtListNeu.Add(V11)

                ' Cuts every polyline in the list for the current section and adds the pieces to
                ' PtListNeu after the two cut lines.
                For i3 As Integer = 0 To Objlist.Count - 1

                    Debug.Print("Segment: " & i3.ToString)
                    Dim ent As ZcadEntity = Objlist(i3)
                    Dim V As ZcadLWPolyline = Nothing
                    Try
                        ' Skips entries that are not lightweight polylines, or that throw when
                        ' read, so they add no pieces.
                        If ent.ObjectName = "AcDbPolyline" Then
                            V = ent
                        Else
                            Continue For
                        End If

                    Catch ex As Exception
                        Continue For
                    End Try

                    Dim pV_H As String = V.Handle

                    Dim PtList As Double() = V.Coordinates

                    ' Rewrites each vertex rounded to 8 decimals through the vertex indexer before
                    ' the break point is read.
                    For i4 As Integer = 0 To PtList.Length / 2 - 1

                        Dim x_New As Double = Math.Round(V(i4)(0), 8)
                        Dim y_New As Double = Math.Round(V(i4)(1), 8)

                        Dim VertexPt As Object = V(i4)

                        VertexPt(0) = x_New
                        VertexPt(1) = y_New
                        V(i4) = VertexPt

                    Next

                    V.Update()

                    Dim Pt_BRK() As Double = V.Coordinates
                    Dim DBCommand As String

                    ' Before the last section, splits the polyline at its second vertex; the last
                    ' section uses what is left as it is.
                    If i < Verb - 2 Then

                        ' Builds the break point with dots as decimal separators, because the
                        ' command line reads commas as coordinate separators under a comma-decimal
                        ' culture.
                        Dim PtXText As String = Replace(Pt_BRK(2).ToString, ",", ".") & "," & Replace(Pt_BRK(3).ToString, ",", ".") & ",0.0"
                        DBCommand = "_BREAK (handent """ & pV_H & """)" & vbCr & PtXText & vbCr & "@" & vbCr

                        ' The "@" second point repeats the first point, so BREAK splits the
                        ' polyline at that vertex without removing any of it.
                        Acad.ActiveDocument.SendCommand(DBCommand)

                        ' Takes the entity created last, the part after the break point, as the
                        ' remainder; the set name combines time and loop indices to keep it
                        ' unique.
                        Dim sstemp As ZcadSelectionSet = AcDoc.SelectionSets.Add(TimeOfDay & i.ToString & i3.ToString)
                        sstemp.Select(ZcSelect.zcSelectionSetLast)

                        Dim V_Break As ZcadLWPolyline = sstemp(0)

                        ' The last polyline gets an extra copy ahead of its piece and the first
                        ' polyline gets one after it, so PtListNeu reads: cut lines, first piece,
                        ' its copy, middle pieces, last copy, last piece.
                        If i3 = Objlist.Count - 1 Then
                            Dim V_kopie As ZcadLWPolyline = V.Copy
                            V_kopie.Layer = "0"
                            V_kopie.Linetype = "BYBLOCK"
                            PtListNeu.Add(V_kopie)
                        End If

                        PtListNeu.Add(V)

                        If i3 = 0 Then
                            Dim V_kopie As ZcadLWPolyline = V.Copy
                            V_kopie.Layer = "0"
                            V_kopie.Linetype = "BYBLOCK"
                            PtListNeu.Add(V_kopie)
                        End If

                        sstemp.Delete()

                        ' The remainder replaces the entry so that the next section breaks it
                        ' again at its new second vertex.
                        Objlist.Item(i3) = V_Break
                    Else
                        If i3 = Objlist.Count - 1 Then
                            Dim V_kopie As ZcadLWPolyline = V.Copy
                            V_kopie.Layer = "0"
                            V_kopie.Linetype = "BYBLOCK"
                            PtListNeu.Add(V_kopie)
                        End If

                        PtListNeu.Add(V)

                        If i3 = 0 Then
                            Dim V_kopie As ZcadLWPolyline = V.Copy
                            V_kopie.Layer = "0"
                            V_kopie.Linetype = "BYBLOCK"
                            PtListNeu.Add(V_kopie)
                        End If


                    End If

                Next

                'PEDIT Join
                If Anf = True Then
                    ' Moves the first vertex of every piece to where it meets the start cut line;
                    ' option 3 extends both objects, so pieces that stop short still meet it.
                    For i5 As Integer = 2 To PtListNeu.Count - 1 'Ausschnitt A, repeat bis IntersectWith V10,3 und V11,3

                        Dim Vv As Object = PtListNeu(i5)
                        Dim PtListV As Double() = Vv.Coordinates
                        Dim PtListI() As Double
                        ' Only the first intersection point is used, which assumes one crossing
                        ' per piece.
                        PtListI = Vv.IntersectWith(PtListNeu(0), 3)

                        PtListV(0) = PtListI(0)
                        PtListV(1) = PtListI(1)

                        Vv.Coordinates = PtListV
                        Vv.Update()

                    Next

                End If

                If Ende = True Then

                    ' Moves the second vertex of each piece onto the end cut line in the same way.
                    For i6 As Integer = 2 To PtListNeu.Count - 1 'Ausschnitt A, repeat bis IntersectWith V10,3 und V11,3

                        Dim Vv As Object = PtListNeu(i6)
                        Dim PtListV As Double() = Vv.Coordinates
                        Dim PtListI() As Double
                        PtListI = Vv.IntersectWith(PtListNeu(1), 3)

                        PtListV(2) = PtListI(0)
                        PtListV(3) = PtListI(1)

                        Vv.Coordinates = PtListV
                        Vv.Update()

                    Next

                End If


                Debug.Print("Kontur: " & Now.ToString)


                Dim aryOfObjId As ArrayList = New arrayList

                ' Sets later entries whose handle has already appeared to Nothing, so no entity is
                ' handled twice.
                For i7 As Integer = 0 To PtListNeu.Count - 1

                    If Not PtListNeu.Item(i7) Is Nothing Then
                        Try
                            Dim obj_pol_k As ZcadEntity = PtListNeu.Item(i7)
                            Dim pol_kHand As String = PtListNeu.Item(i7).Handle
                            If Not aryOfObjId.Contains(pol_kHand) Then
                                aryOfObjId.Add(pol_kHand)
                            Else
                                PtListNeu.Item(i7) = Nothing
                            End If
                        Catch ex As Exception
                        End Try

                    End If

                Next

                ' Index 2 is the first polyline's piece and the last index is the last polyline's
                ' piece; with both cut lines they form the closed section outline.
                Dim Handle1 As String = PtListNeu.Item(0).Handle
                Dim Handle2 As String = PtListNeu.Item(1).Handle
                Dim Handle3 As String = PtListNeu.Item(2).Handle
                Dim Handle4 As String = PtListNeu.Item(PtListNeu.Count - 1).Handle

                Debug.Print(Handle1)
                Debug.Print(Handle2)
                Debug.Print(Handle3)
                Debug.Print(Handle4)

                ' Joins the start cut, the first piece, the end cut and the last piece onto the
                ' start cut line; the trailing returns end PEDIT.
                Dim DBCmd As String = "_PEDIT (handent """ & Handle1 & """) _J" & vbCr & "(handent """ & Handle3 & """)" & vbCr & "(handent """ & Handle2 & """)" & vbCr & "(handent """ & Handle4 & """)" & vbCr & vbCr & vbCr

                ' The escape characters cancel any command still pending before and after the
                ' join.
                AcDoc.SendCommand(Chr(27))
                AcDoc.SendCommand(Chr(27))
                Acad.ActiveDocument.SendCommand(DBCmd)
                AcDoc.SendCommand(Chr(27))
                AcDoc.SendCommand(Chr(27))

                Debug.Print("Pedit Verbinden: " & Now.ToString)
                ' These three entries were joined into the start cut line, so they are cleared and
                ' not copied into the block.
                PtListNeu.Item(1) = Nothing
                PtListNeu.Item(2) = Nothing
                PtListNeu.Item(PtListNeu.Count - 1) = Nothing

                ' PtHelper0 is the V1 end of the start cut and becomes the block insertion point;
                ' PtHelper is its other end and gets a marker point.
                Dim PtHelper0(2) As Double
                Dim PtHelper(2) As Double
                PtHelper0(0) = Math.Round(PtList10(0), 7)
                PtHelper0(1) = Math.Round(PtList10(1), 7)
                PtHelper0(2) = 0
                PtHelper(0) = Math.Round(PtList10(2), 7)
                PtHelper(1) = Math.Round(PtList10(3), 7)
                PtHelper(2) = 0

                ' The marker point goes into the block together with the outline.
                Dim P_Er1 As Object = AcDoc.ModelSpace.AddPoint(PtHelper)
                P_Er1.Layer = "TELVOVAN_DEF"
                PtListNeu.Add(P_Er1)

                Dim PtHelper2(2) As Double
                PtHelper2(0) = 0
                PtHelper2(1) = 0
                PtHelper2(2) = 0

                ' If the name is taken, the counter goes up and the name is rebuilt as Prefix,
                ' counter, "_", time number, "-" and i, and USERI1 is kept in step.
                Dim BlockName As String = ProfilName & "-" & i.ToString

                Try
                    For ctr As Integer = 0 To 100000
                        If IsBlockExist(BlockName) Then
                            ProfilCounter = ProfilCounter + 1
                            ProfilName = Prefix & ProfilCounter.ToString & "_" & ProfilCounterTxt
                            BlockName = Prefix & ProfilCounter.ToString & "_" & ProfilCounterTxt & "-" & i.ToString
                            AcDoc.SetVariable("USERI1", ProfilCounter)
                        Else
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try


                ' The block definition has its base point at the origin, and the entities are
                ' moved there before copying.
                Dim PR_Block As ZcadBlock = AcDoc.Blocks.Add(PtHelper2, BlockName)

                Dim refBlock As ZcadBlockReference
                Dim BlkScale As Double = 1

                Try
                    ' Inserts the attributed TELVOVAN_DEF2 reference at the insertion point; any
                    ' failure here is swallowed, and the section goes on without it.
                    refBlock = AcDoc.ModelSpace.InsertBlock(PtHelper0, "TELVOVAN_DEF2.dwg", BlkScale, BlkScale, BlkScale, 0)

                    refBlock.Layer = "TELVOVAN_DEF"

                    Dim AttDef As Object 'Object Array
                    AttDef = refBlock.GetAttributes

                    ' Fills the attributes by tag from the arguments; MI is cleared, STK is set to
                    ' "1", and tags not listed keep their defaults.
                    For attnr As Integer = 0 To AttDef.Length - 1
                        Dim Tagi As String = AttDef(attnr).TagString

                        If Tagi = "MAT" Then
                            AttDef(attnr).TextString = Layer
                        End If

                        If Tagi = "NAME" Then
                            AttDef(attnr).TextString = BlockName
                        End If

                        If Tagi = "THICK" Then
                            AttDef(attnr).TextString = Thick.ToString
                        End If

                        If Tagi = "RAD" Then
                            AttDef(attnr).TextString = RAD
                        End If

                        If Tagi = "MI" Then
                            AttDef(attnr).TextString = ""
                        End If

                        If Tagi = "PRF" Then
                            AttDef(attnr).TextString = NH
                        End If

                        If Tagi = "ATT1" Then
                            AttDef(attnr).TextString = ATT1x
                        End If

                        If Tagi = "ATT2" Then
                            AttDef(attnr).TextString = ATT2x
                        End If

                        If Tagi = "AXIS" Then
                            AttDef(attnr).TextString = AXIS
                        End If

                        If Tagi = "STK" Then
                            AttDef(attnr).TextString = "1"
                        End If


                    Next


                    refBlock.Update()
                    PtListNeu.Add(refBlock)

                Catch ex As Exception

                End Try


                Debug.Print("TELVOVAN_DEF2 inserted: " & Now.ToString)


                ' Builds a typed entity array of the remaining distinct entities, as CopyObjects
                ' needs.
                Dim ObjIdList2 As ArrayList = New arrayList
                Dim ObjIdList(-1) As ZcadEntity
                Dim indexOflist As Integer = -1

                For i7 As Integer = 0 To PtListNeu.Count - 1

                    If Not PtListNeu.Item(i7) Is Nothing Then
                        Try

                            Dim obj_pol_k As ZcadEntity = PtListNeu.Item(i7)
                            Dim pol_kHand As String = PtListNeu.Item(i7).Handle
                            If Not ObjIdList2.Contains(pol_kHand) Then
                                indexOflist = indexOflist + 1
                                ReDim Preserve ObjIdList(indexOflist)
                                ObjIdList(indexOflist) = obj_pol_k
                                ObjIdList2.Add(pol_kHand)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next

                Dim scale As Double = 1

                ' Pn is the V1 end of the end cut, so Angle0 is the direction of the V1 segment of
                ' this section.
                Dim Pn(2) As Double
                Pn(0) = PtList11(0)
                Pn(1) = PtList11(1)
                Pn(2) = PtHelper0(2)

                ' Example: PtHelper0 (10,5) and Pn (10,15) give Angle0 = π/2.
                Dim Angle0 As Double = AcDoc.Utility.AngleFromXAxis(PtHelper0, Pn)

                ' Rotating by -Angle0 and moving PtHelper0 to the origin lays the V1 segment along
                ' +X. With the example, (10,15) becomes (20,5) after the rotation and (10,0) after
                ' the move.
                For i8 As Integer = 0 To ObjIdList.Count - 1
                    ObjIdList(i8).Rotate(PtHelper0, (Angle0 * -1))
                    ObjIdList(i8).Move(PtHelper0, PtHelper2)
                Next

                ' Copies the entities, now in local coordinates, into the block definition.
                AcDoc.CopyObjects(ObjIdList, PR_Block, Missing.Value)

                ' Deletes the model-space originals, so only the block reference remains.
                For i9 As Integer = 0 To ObjIdList.Count - 1
                    ObjIdList(i9).Delete()
                Next

                'drehen, skalieren 
                Dim refBlock2 As ZcadBlockReference = Nothing
                ' Inserting at PtHelper0 with rotation Angle0 reverses the earlier rotation and
                ' move, putting the geometry back in place.
                refBlock2 = AcDoc.ModelSpace.InsertBlock(PtHelper0, BlockName, scale, scale, scale, Angle0)

                refBlock2.Layer = Layer
                refBlock2.Update()
                ObjectIdArray.Add(refBlock2)

                Debug.Print("Block inserted: " & Now.ToString)


            Next

        Catch ex As System.Exception

            ' Reports the error and stops the remaining sections; blocks inserted so far stay in
            ' the drawing.
            MsgBox("CutP: " & Err.Description, MsgBoxStyle.SystemModal)

        Finally

            ' Restores the saved snap settings in every case.
            AcDoc.SetVariable("OSMODE", OSMODE)
            AcDoc.SetVariable("OSNAPCOORD", OSNAPCOORD)

        End Try


        ' Holds one block reference per section completed, in section order.
        Return ObjectIdArray
    End Function


#End Region

End Module
