' Turns a run of long polylines into a row of block references, one for each span between
' consecutive vertices of the second and last polylines in the list. For each span it draws two
' cross lines and cuts the current piece of every polyline at its second vertex with a sent _BREAK
' command, keeping the remainder in the list for the next span. It then joins the cross lines and
' the outer pieces into one outline with _PEDIT, adds a marker point and an attributed
' TELVOVAN_DEF2 insert, and moves the entities into a new block. That block is inserted back,
' rotated along the span. The caller's list is changed in place, and the snap variables are
' restored when the work ends.
Imports CalneRex.MyDefaultModule

Imports GcadVbaLib

Imports GrxCAD.DatabaseServices
Imports GrxCAD.EditorInput
Imports GrxCAD.Geometry
Imports GrxCAD.Runtime

Imports Microsoft.Win32

Partial Module TelvovanProfil

    ''' <summary>
    ''' Objlist(1) and the last entry are the two bounding polylines whose vertices give the cut
    ''' positions. PtList2, when given, holds eight numbers: the start cross line (x1,y1,x2,y2)
    ''' followed by the end cross line. Returns one block reference for each finished span.
    ''' </summary>
    Private Function CutP(ByVal Objlist As ArrayList, ByVal RAD As String, ByVal AXIS As String, ByVal Thick As Double, ByVal ATT1x As String, ByVal ATT2x As String, ByVal Layer As String, ByVal NH As String, Optional ByVal PtList2() As Double = Nothing, Optional ByVal Prefix As String = "PR", Optional ByVal Dyn As Boolean = True) As ArrayList
        ' The snap settings are saved here so the Finally block can restore them even when a span
        ' fails.
        Dim OS1 As Integer = MyDoc.GetVariable("OSMODE")
        Dim OS2 As Integer = MyDoc.GetVariable("OSNAPCOORD")
        Dim MyReturn As New ArrayList

        Debug.Print("CutP1 " & Now.ToString)

        Try
            ' 33 sets the endpoint (1) and intersection (32) snap bits, so the points typed into
            ' the sent commands snap to geometry that already exists.
            MyDoc.SetVariable("OSMODE", 33)
            MyDoc.SetVariable("OSNAPCOORD", 2)

            ' Objlist(0) is only read for its layer, and it may not be a polyline; the segment
            ' loop below skips any entry that is not an AcDbPolyline.
            Dim PL1 As GcadLWPolyline = Objlist(1)
            Dim PL2 As GcadLWPolyline = Objlist(Objlist.Count - 1)
            Dim Obj0 As Object = Objlist(0)

            Dim CT1layer As String = Obj0.Layer

            Dim CT1() As Double = PL1.Coordinates
            Dim CT2() As Double = PL2.Coordinates

            ' For a closed polyline the first vertex is appended again at the end, so the closing
            ' edge becomes one more span. Example: 4 vertices give 8 coordinates; ReDim Preserve
            ' CT1(9) makes 10, and indices 8 and 9 copy indices 0 and 1.
            If PL1.Closed = True Then
                ReDim Preserve CT1(CT1.Length + 1)
                CT1(CT1.Length - 2) = CT1(0)
                CT1(CT1.Length - 1) = CT1(1)
            End If

            If PL2.Closed = True Then
                ReDim Preserve CT2(CT2.Length + 1)
                CT2(CT2.Length - 2) = CT2(0)
                CT2(CT2.Length - 1) = CT2(1)
            End If

            ' This counts vertices of the first polyline only; CT2 is indexed with the same
            ' offsets, so it needs at least as many vertices.
            Dim CTAnz As Integer = CInt(CT1.Length / 2)

            Dim setKey1 As Boolean = False 'true wenn punkt1 angegeben
            Dim setKey2 As Boolean = False 'true wenn punkt2 angegeben

            Debug.Print("CutP2 " & Now.ToString)

            ' USERI1 is a per-drawing counter, raised by one on every call so that each call
            ' produces different block names.
            Dim Ui1 As Integer = MyDoc.GetVariable("USERI1")
            MyDoc.SetVariable("USERI1", Ui1 + 1)

            Ui1 = Ui1 + 1

            ' TDUUPDATE is rounded to a whole day number. TDINDWG is total editing time in days,
            ' so multiplying it by 86400 gives whole seconds.
            Dim Datum As String = Math.Round(MyDoc.GetVariable("TDUUPDATE"), 0).ToString
            Dim Zeit As String = Math.Round(86400 * Common.AcDoc.GetVariable("TDINDWG"), 0).ToString
            Dim Blockname As String = Prefix & "_" & Datum & Ui1.ToString & "E" & Zeit

            Debug.Print("CutP3 " & Now.ToString)

            'für Punkte der Profile
            For kk = 0 To CTAnz - 2

                Dim ConNew As New ArrayList

                Dim PTL1(3) As Double
                Dim PTL2(3) As Double

                ' AddI is the coordinate offset of vertex kk; vertex kk starts at index 2*kk in a
                ' flat x,y array.
                Dim AddI As Integer = kk * 2

                ' The first cross line of the first span joins vertex kk of both bounding
                ' polylines, unless PtList2 supplies a start line. In that case setKey1 marks that
                ' every piece must later be stretched to meet that line.
                If kk = 0 And PtList2 IsNot Nothing Then
                    'punktliste für verlegung auf zeichnungsplatte 
                    PTL1(0) = PtList2(0)
                    PTL1(1) = PtList2(1)

                    PTL1(2) = PtList2(2)
                    PTL1(3) = PtList2(3)
                    setKey1 = True
                Else
                    PTL1(0) = CT1(0 + AddI)
                    PTL1(1) = CT1(1 + AddI)

                    PTL1(2) = CT2(0 + AddI)
                    PTL1(3) = CT2(1 + AddI)

                End If


                ' The end cross line of the last span can likewise come from PtList2(4..7), and
                ' setKey2 marks it.
                If kk = CTAnz - 2 And PtList2 IsNot Nothing Then
                    'punktliste für verlegung auf zeichnungsplatte 
                    PTL2(0) = PtList2(4)
                    PTL2(1) = PtList2(5)

                    PTL2(2) = PtList2(6)
                    PTL2(3) = PtList2(7)
                    setKey2 = True
                Else

                    PTL2(0) = CT1(2 + AddI)
                    PTL2(1) = CT1(3 + AddI)

                    PTL2(2) = CT2(2 + AddI)
                    PTL2(3) = CT2(3 + AddI)
                End If

                ' Rounding to 8 decimals matches the rounding applied to the polyline vertices
                ' below, so snaps and intersections meet the same numbers.
                For i = 0 To PTL1.Length - 1
                    PTL1(i) = Math.Round(PTL1(i), 8)
                Next

                For i = 0 To PTL2.Length - 1
                    PTL2(i) = Math.Round(PTL2(i), 8)
                Next

                Debug.Print("CutP4 " & Now.ToString)

                ' Cross line a goes to ConNew(0) and cross line b to ConNew(1). The join and the
                ' intersection code below depend on these two positions.
                Dim PL1l As GcadLWPolyline = MyDoc.ModelSpace.AddLightWeightPolyline(PTL1)
                PL1l.Layer = "0"
                PL1l.Update()
                PL1l.Linetype = "BYBLOCK"

                Dim PL2l As GcadLWPolyline = MyDoc.ModelSpace.AddLightWeightPolyline(PTL2)
                PL2l.Layer = "0"
                PL2l.Update()

                ConNew.Add(PL1l)
                ConNew.Add(PL2l)

                Debug.Print("CutP5 " & Now.ToString)

                ' S1 is read again for each span, because Objlist(i) is replaced by the remainder
                ' piece after every break.
                Dim S1 As Integer = Objlist.Count

                For i = 0 To S1 - 1
                    Debug.Print("Segment: " & i.ToString)

                    Dim Segment As GcadEntity = Objlist(i)
                    Dim PLX As GcadLWPolyline = Nothing

                    Try
                        ' Entries that are not lightweight polylines, or that fail the check, jump
                        ' to label 1 and add nothing to ConNew.
                        If Segment.ObjectName = "AcDbPolyline" Then PLX = Segment Else GoTo 1
                    Catch ex As Exception
                        GoTo 1
                    End Try

                    Dim myhandle As String = PLX.Handle

                    Dim CTS() As Double
                    With PLX
                        Dim CT() As Double = .Coordinates

                        ' Every vertex is rounded in place through the Coordinate property, and
                        ' the rounded array is then read back into CTS.
                        For i2 As Integer = 0 To CT.Length / 2 - 1
                            Dim a As Double = Math.Round(.Coordinate(i2)(0), 8)

                            Dim b As Double = Math.Round(.Coordinate(i2)(1), 8)

                            Dim pnt As Object = .Coordinate(i2)
                            pnt(0) = a
                            pnt(1) = b

                            .Coordinate(i2) = pnt
                        Next

                        PLX.Update()

                        CTS = .Coordinates

                    End With

                    ' Every span except the last cuts the current piece at its second vertex. The
                    ' last span uses the piece that is left as it is.
                    If kk < CTAnz - 2 Then


                        'Segmente 
                        Dim s As String = Replace(CTS(2).ToString, ",", ".") & "," & Replace(CTS(3).ToString, ",", ".") & ",0.0"

                        ' The break point comes from CTS(2), CTS(3), and commas become dots so a
                        ' decimal-comma culture still sends valid coordinates; for example 10,5
                        ' gives "10.5". The "@" second point repeats the first, so the polyline
                        ' splits at that vertex without losing a part.
                        Dim SendString As String = "_BREAK (handent """ & myhandle & """)" & vbCr & s & vbCr & "@" & vbCr

                        MyDoc.SendCommand(SendString)

                        ' The set name combines time of day, kk and i so that names differ within
                        ' one run. Selecting the last entity picks the remainder created by the
                        ' break.
                        Dim SSS As GcadSelectionSet = MyDoc.SelectionSets.Add(CStr(TimeOfDay) & kk.ToString & i.ToString)

                        SSS.Select(GcSelect.gcSelectionSetLast)

                        Dim PL As GcadLWPolyline = SSS.Item(0)


                        ' Copies keep layer 0 and BYBLOCK linetype, while the original outer
                        ' pieces are consumed by the join. The copy of the last piece goes in
                        ' before it and the copy of the first piece after it. This keeps the last
                        ' original at the end of ConNew and the first processed piece at
                        ' ConNew(2).
                        If i = S1 - 1 Then
                            Dim PLL As GcadLWPolyline = PLX.Copy

                            PLL.Layer = "0"
                            PLL.Linetype = "BYBLOCK"

                            ConNew.Add(PLL)

                        End If

                        ConNew.Add(PLX)

                        If i = 0 Then
                            Dim PLL As GcadLWPolyline = PLX.Copy

                            PLL.Layer = "0"
                            PLL.Linetype = "BYBLOCK"

                            ConNew.Add(PLL)

                        End If

                        SSS.Delete()

                        ' The list now holds the remainder, so the next span starts at the vertex
                        ' where this span ended.
                        Objlist(i) = PL

                    Else

                        If i = Objlist.Count - 1 Then
                            Dim PLL As GcadLWPolyline = PLX.Copy

                            PLL.Layer = "0"
                            PLL.Linetype = "BYBLOCK"

                            ConNew.Add(PLL)

                        End If
                        ConNew.Add(PLX)

                        If i = 0 Then
                            Dim PLL As GcadLWPolyline = PLX.Copy

                            PLL.Layer = "0"
                            PLL.Linetype = "BYBLOCK"

                            ConNew.Add(PLL)

                        End If

                    End If


1:
                Next


                ' Each piece's start point is moved to where the piece, extended both ways, meets
                ' the given start cross line in ConNew(0). After the break a piece has one
                ' segment, so indices 0 and 1 are its start point and 2 and 3 its end point.
                If setKey1 = True Then
                    'die anfangs- und endpunkte der profile sind auf einer Schnittlinie verlegt => Neuberechnung des Schnittpunktes
                    For i = 2 To ConNew.Count - 1
                        Dim testl As Object = ConNew(i)
                        Dim ConL As GcadLWPolyline = testl
                        Dim CoL() As Double = ConL.Coordinates

                        Dim resul() As Double = ConL.IntersectWith(ConNew(0), GcExtendOption.gcExtendBoth)

                        CoL(0) = resul(0)
                        CoL(1) = resul(1)

                        ConL.Coordinates = CoL

                        testl.Update()

                    Next

                End If

                ' The same is done for end points against the end cross line in ConNew(1).
                If setKey2 = True Then
                    For i = 2 To ConNew.Count - 1
                        Dim testl As Object = ConNew(i)
                        Dim ConL As GcadLWPolyline = testl
                        Dim CoL() As Double = ConL.Coordinates

                        Dim resul() As Double = ConL.IntersectWith(ConNew(1), GcExtendOption.gcExtendBoth)

                        CoL(2) = resul(0)
                        CoL(3) = resul(1)


                        ConL.Coordinates = CoL

                        testl.Update()

                    Next

                End If


                'asuüsieben der nothing
                Dim handlex As New ArrayList

                ' A piece that appears twice in ConNew is cleared after its first entry, by
                ' handle. This keeps it from being joined or copied twice.
                For i = 0 To ConNew.Count - 1
                    If ConNew(i) IsNot Nothing Then

                        Try
                            Dim ent As GcadEntity = ConNew(i)
                            Dim handle As String = ConNew(i).Handle

                            If handlex.Contains(handle) = False Then
                                handlex.Add(handle)
                            Else
                                ConNew(i) = Nothing
                            End If

                        Catch ex As Exception
                        End Try
                    End If
                Next

                Debug.Print("Kontur: " & Now.ToString)

                Debug.Print("CutP6 " & Now.ToString)

                ' The join order is cross line a, first piece, cross line b, last piece, which
                ' traces the four sides of the span outline. The escapes cancel any command still
                ' pending.
                Dim hand1 As String = ConNew(0).Handle
                Dim hand2 As String = ConNew(1).Handle
                Dim hand3 As String = ConNew(2).Handle
                Dim hand4 As String = ConNew(ConNew.Count - 1).Handle


                Debug.Print(hand1)
                Debug.Print(hand2)
                Debug.Print(hand3)
                Debug.Print(hand4)

                Dim ss6 As String = "_PEDIT (handent """ & hand1 & """) _J" & vbCr & _
                "(handent """ & hand3 & """)" & vbCr & _
                "(handent """ & hand2 & """)" & vbCr & _
                "(handent """ & hand4 & """)" & vbCr & vbCr & vbCr
                MyDoc.SendCommand(Chr(27))
                MyDoc.SendCommand(Chr(27))
                MyDoc.SendCommand(ss6)
                MyDoc.SendCommand(Chr(27))
                MyDoc.SendCommand(Chr(27))

                ' These three entities are now merged into the polyline of hand1, so their slots
                ' are cleared and skipped when the block contents are gathered.
                ConNew(1) = Nothing

                ConNew(2) = Nothing

                ConNew(ConNew.Count - 1) = Nothing

                Debug.Print("Pedit Verbinden: " & Now.ToString)

                'für punkteliste PTL1 ist Punkt a
                'für punkteliste PTL2 ist Punkt b

                Debug.Print("CutP7 " & Now.ToString)

                'anfangspunkte der profile
                Dim PTL11(2) As Double
                ' PTL11 is the span start on the first bounding polyline and becomes the insertion
                ' point. PTL21 is the matching point on the other polyline and is marked with a
                ' point entity.
                PTL11(0) = Math.Round(PTL1(0), 7)
                PTL11(1) = Math.Round(PTL1(1), 7)
                PTL11(2) = 0

                Dim PTL21(2) As Double
                PTL21(0) = Math.Round(PTL1(2), 7)
                PTL21(1) = Math.Round(PTL1(3), 7)
                PTL21(2) = 0

                Dim ddd As Object = Common.AcDoc.ModelSpace.AddPoint(PTL21)

                ddd.Layer = "TELVOVAN_DEF"

                ConNew.Add(ddd)

                Dim BasePt As Double() = {0, 0, 0}

                ' The span index is appended so that every span of one call gets its own block.
                Dim Blockname1 As String = Blockname & "-" & kk.ToString

                Try
                    ' While the name already exists, the counter is raised and the name is rebuilt
                    ' in a shorter Prefix+counter_date form. The new counter is written back to
                    ' USERI1.
                    For i = 0 To 100000
                        Dim ex As Boolean = IsBlockExist(Blockname1)
                        If ex = True Then
                            Ui1 = Ui1 + 1
                            Blockname = Prefix & Ui1.ToString & "_" & Datum
                            Blockname1 = Prefix & Ui1.ToString & "_" & Datum & "-" & kk.ToString
                            MyDoc.SetVariable("USERI1", Ui1)
                        Else
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try

                ' The definition is created empty with its base at the origin; its contents are
                ' copied in after they have been moved.
                Dim blx As GcadBlock = MyDoc.Blocks.Add(BasePt, Blockname1)


                Debug.Print("CutP8 " & Now.ToString)

                Dim blx1 As GcadBlockReference

                Try
                    Dim scale As Double = 1

                    ' The attributed insert is filled by tag: MAT takes Layer and NAME takes the
                    ' block name. Any failure here only leaves the insert out of the block.
                    blx1 = MyDoc.ModelSpace.InsertBlock(PTL11, "TELVOVAN_DEF2.dwg", scale, scale, scale, 0)

                    blx1.Layer = "TELVOVAN_DEF"

                    Dim attlist As Object = blx1.GetAttributes

                    For i = 0 To attlist.Length - 1
                        Dim tagS As String = attlist(i).TagString

                        If tagS = "MAT" Then attlist(i).TextString = Layer

                        If tagS = "NAME" Then attlist(i).TextString = Blockname1

                        If tagS = "THICK" Then attlist(i).TextString = Thick.ToString

                        If tagS = "RAD" Then attlist(i).TextString = RAD

                        If tagS = "MI" Then attlist(i).TextString = ""

                        If tagS = "PRF" Then attlist(i).TextString = NH

                        If tagS = "ATT1" Then attlist(i).TextString = ATT1x

                        If tagS = "ATT2" Then attlist(i).TextString = ATT2x

                        If tagS = "AXIS" Then attlist(i).TextString = AXIS

                        If tagS = "STK" Then attlist(i).TextString = "1"

                    Next

                    blx1.Update()
                    ConNew.Add(blx1)

                Catch ex As Exception
                End Try


                Debug.Print("TELVOVAN_DEF2 inserted: " & Now.ToString)

                '-----------------------------------------------------------------
                'erstellen des Blocks

                Debug.Print("CutP9 " & Now.ToString)

                ' Entities are gathered only once each, by handle, and cleared slots are skipped.
                Dim handlex1 As New ArrayList

                Dim Objects1(-1) As GcadEntity
                Dim Z1 As Integer = -1

                For i = 0 To ConNew.Count - 1
                    If ConNew(i) IsNot Nothing Then

                        Try
                            Dim ent As GcadEntity = ConNew(i)
                            Dim handle As String = ConNew(i).Handle

                            If handlex1.Contains(handle) = False Then
                                Z1 = Z1 + 1
                                ReDim Preserve Objects1(Z1)
                                Objects1(Z1) = ent
                                handlex1.Add(handle)
                            End If

                        Catch ex As Exception
                        End Try
                    End If
                Next

                Dim Scale1 As Double = 1

                'erstellen eines punktes in richtung zum zweiten queprofil
                Dim PTL22 As Double() = {PTL2(0), PTL2(1), PTL11(2)}

                'winkel zum richtungspunkt ptl22
                Dim myang As Double = MyDoc.Utility.AngleFromXAxis(PTL11, PTL22)

                Debug.Print("CutP10 " & Now.ToString)

                ' Each entity is rotated by minus the span angle about PTL11 and then moved from
                ' PTL11 to the origin. The span then lies along the block's X axis. Example: a
                ' span pointing at 90° is turned by -90°.
                For i = 0 To Objects1.Count - 1
                    Objects1(i).Rotate(PTL11, myang * -1)
                    Objects1(i).Move(PTL11, BasePt)
                Next

                ' Once they are copied into the definition, the model-space originals are deleted
                ' so only the block reference stays.
                MyDoc.CopyObjects(Objects1, blx)

                For i = 0 To Objects1.Count - 1
                    Objects1(i).Delete()
                Next

                Debug.Print("CutP11 " & Now.ToString)

                Dim MS As GcadBlockReference = Nothing
                ' Inserting at PTL11 with angle myang reverses the earlier move and rotation, so
                ' the block appears where the entities were.
                MS = MyDoc.ModelSpace.InsertBlock(PTL11, Blockname1, Scale1, Scale1, Scale1, myang, Type.Missing)

                MS.Layer = Layer
                MS.Update()

                Debug.Print("CutP12 " & Now.ToString)

                MyReturn.Add(MS)

                Try
                    ' On the "acad" platform the span length (PP1 to PP3) and width (PP1 to PP2)
                    ' are handed on with the block name. Errors here do not stop the loop.
                    If xCAD = "acad" And Dyn = True Then
                        Dim PP1() As Double = {PTL1(0), PTL1(1), 0}
                        Dim PP2() As Double = {PTL1(2), PTL1(3), 0}
                        Dim PP3() As Double = {PTL2(0), PTL2(1), 0}

                        Dim Lange As Double = DistanceBtween2Points(PP1, PP3)
                        Dim breite As Double = DistanceBtween2Points(PP1, PP2)

                        MakeDynBlkX(Lange, breite, Blockname1)

                    End If
                Catch ex As Exception
                End Try

                Debug.Print("Block inserted: " & Now.ToString)

                Debug.Print("CutP13 " & Now.ToString)

            Next

        Catch ex As Exception
            ' Any error ends the remaining spans, and the blocks made so far are still returned.
            MsgBox("CutP: " & Err.Description, MsgBoxStyle.SystemModal)
        Finally
            ' The snap settings are restored whether the loop finished or failed.
            MyDoc.SetVariable("OSMODE", OS1)
            MyDoc.SetVariable("OSNAPCOORD", OS2)
        End Try

        Return MyReturn


    End Function

End Module
