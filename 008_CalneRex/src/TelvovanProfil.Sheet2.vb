' Builds the cutting data for one profiled sheet from a single pick. Every object at the pick
' point is sorted into the outline polyline, the marker point and the sheet block, and the block's
' attribute values are read. The thickness side is worked out from the marker point. Polylines
' returned by Offset at full and half thickness are read for their vertices and then deleted, and
' the vertices are turned into three point strings. The baseline is split by Pside using the value
' lists from Ltdef_Ble. The pieces are ordered by those values and passed to CutP together with
' the strings. PICKSTYLE and CMDECHO are changed for the run and restored in Finally.
Imports GrxCAD.Runtime
Imports Gfx = GrxCAD.Windows
Imports GrxCAD.DatabaseServices
Imports GrxCAD.Geometry
Imports GrxCAD.ApplicationServices
Imports GrxCAD.EditorInput
Imports gs = CalneRex.globals

Partial Module TelvovanProfil


    ''' <summary>
    ''' Only GrxCAD runtime exceptions are caught and shown in a message box. Other exception types
    ''' leave the routine after Finally has restored the system variables.
    ''' </summary>
    Sub TELVOVAN_Sheet2()


        '*************************************************************
        ' Sheet2 für Winkel Längen- und Winkelstreckungen
        ' Es werden die Längen der Seiten des TelvoVan_Sheet's ermittelt
        ' um diese dann in den Attributen anzubringen
        ' Beim Zeichen der Winkel- und Längender Vorbreiten wird Sheet2
        ' aufgerufen
        ' Die Funktion wird auch bei ausgewählten Längen oder
        ' Winkeln aufgerufen
        '*************************************************************

        Dim myCol As New ArrayList

        AcadInit()
        MyDoc = AcDoc
        ' The old values are kept so that Finally can put them back, whether the routine ends
        ' normally, leaves through Exit Sub or fails.
        Dim oldPickstyle As Integer = CInt(MyDoc.GetVariable("PICKSTYLE"))
        Dim oldCmdecho As Object = MyDoc.GetVariable("CMDECHO")
        Dim pSelSet As GcadVbaLib.GcadSelectionSet = Nothing
        Try
            ' CMDECHO 0 keeps the commands sent later from echoing, and PICKSTYLE 1 turns group
            ' selection on while picking.
            MyDoc.SetVariable("CMDECHO", 0)
            MyDoc.SetVariable("PICKSTYLE", 1)
            ' Both definition layers are made usable. An existing layer is switched on and thawed,
            ' and a missing one is created with colour 43 and marked not to plot.
            If CheckLayer("TELVOVAN_DEF", MyDoc, False) Then
                Dim DefLayer As Object = MyDoc.Layers.Item("TELVOVAN_DEF")
                DefLayer.LayerOn = True
                DefLayer.Freeze = False
            Else
                Dim TelvovanLayer As Object = MyDoc.Layers.Add("TELVOVAN_DEF")
                TelvovanLayer.color = 43
                TelvovanLayer.Plottable = False
            End If
            If CheckLayer("TELVOVAN_DEF2", MyDoc, False) Then
                Dim DefLayer As Object = MyDoc.Layers.Item("TELVOVAN_DEF2")
                DefLayer.LayerOn = True
                DefLayer.Freeze = False
            Else
                Dim TelvovanLayer As Object = MyDoc.Layers.Add("TELVOVAN_DEF2")
                TelvovanLayer.color = 43
                TelvovanLayer.Plottable = False
            End If
            Dim Layer As Object = Nothing
            Dim myBlock As Object = Nothing
            Dim LayerPoint As Object = Nothing
            Dim sheet As Object = Nothing
            Dim textAttribute As String
            Dim att0 As Object = Nothing
            Dim sOutputMat As String = ""
            Dim sOutputRad As String = ""
            Dim sOutputName As String = ""
            Dim sOutputThick As String = ""
            Dim sOutputPrf As String = ""
            Dim sMi As String = ""
            Dim sAtt1 As String = ""
            Dim sAtt2 As String = ""
            Dim sAxis As String = ""
            Dim pickpoint As Object = Nothing

            ' GetEntity waits for one pick and returns the picked object and the pick point.
            ' myBlock is overwritten below when a TELVOVAN_DEF polyline lies at that point.
            MyDoc.Utility.GetEntity(myBlock, pickpoint, txSelectSheet)
            ' The set name ends in the minutes and seconds of the current time, so runs in
            ' different seconds use different names.
            pSelSet = _
            MyDoc.SelectionSets.Add("grpsel2" & Format(Now, "mmss"))
            ' SelectAtPoint takes every object at the pick point, so the outline, the marker point
            ' and the sheet block can all come from one pick.
            pSelSet.SelectAtPoint(pickpoint)

            ' Winkel- / Längenangabe vorhanden
            If pSelSet Is Nothing Then Exit Sub

            Dim baseline As Object = TelvovanBaseline()

            ' When several objects of one kind match, each later one replaces the earlier, so the
            ' last match in the set is the one used.
            For Each sel As Object In pSelSet

                If sel.ObjectName = "AcDbLightWeightPolyline" _
                    Or sel.ObjectName = "AcDbPolyline" Then
                    Layer = sel.layer
                    ' Like without wildcards needs an exact match, so polylines and points on
                    ' TELVOVAN_DEF2 are not taken.
                    If Layer Like "TELVOVAN_DEF" Then myBlock = sel

                ElseIf sel.ObjectName = "AcDbPoint" Then
                    Layer = sel.layer
                    If Layer Like "TELVOVAN_DEF" Then LayerPoint = sel

                ElseIf sel.ObjectName = "AcDbBlockInsert" Or _
                    sel.ObjectName = "AcDbBlockReference" Then
                    ' These patterns contain no wildcards, so Like only accepts a name that
                    ' matches the whole pattern.
                    If sel.Name Like "telvovan_def" Or _
                        sel.Name Like "telvovan_def2" Or _
                        sel.Name Like "telvovan_sheet" Then

                        sheet = sel
                        ' Each known tag copies its value into its string. Unknown tags are
                        ' ignored, and a missing tag leaves its string empty.
                        att0 = sheet.GetAttributes
                        For i As Integer = 0 To att0.Length - 1
                            textAttribute = att0(i).TagString

                            If textAttribute = "MAT" Then
                                sOutputMat = att0(i).TextString
                            ElseIf textAttribute = "RAD" Then
                                sOutputRad = att0(i).TextString
                            ElseIf textAttribute = "NAME" Then
                                sOutputName = att0(i).TextString
                            ElseIf textAttribute = "THICK" Then
                                sOutputThick = att0(i).TextString
                            ElseIf textAttribute = "PRF" Then
                                sOutputPrf = att0(i).TextString
                            ElseIf textAttribute = "MI" Then
                                sMi = att0(i).TextString
                            ElseIf textAttribute = "ATT1" Then
                                sAtt1 = att0(i).TextString
                            ElseIf textAttribute = "ATT2" Then
                                sAtt2 = att0(i).TextString
                            ElseIf textAttribute = "AXIS" Then
                                sAxis = att0(i).TextString
                            End If
                        Next

                    End If
                End If

            Next

            Dim nCutThickness As Double
            nCutThickness = Convert.ToDouble(sOutputThick) / 100.0

            Dim BlOutBor As GcadVbaLib.GcadLWPolyline = myBlock
            ' Coordinates of a light polyline is a flat x,y list, so entries 0 to 3 are the first
            ' two vertices. They give the direction of the first segment.
            Dim minx As Double() = BlOutBor.Coordinates
            Dim Pt1(2), Pt2(2), abstand As Double
            Pt1(0) = minx(0)
            Pt1(1) = minx(1)
            Pt1(2) = 0
            Pt2(0) = minx(2)
            Pt2(1) = minx(3)
            Pt2(2) = 0
            Dim axang = AcDoc.Utility.AngleFromXAxis(Pt1, Pt2)

            ' The test point lies one thickness away from the first vertex, square to the left
            ' of the first segment. If the TELVOVAN_DEF point is not there (more than 0.001
            ' away), the sheet thickness is on the other side, so the thickness changes sign
            ' and direction "1" is sent on.
            Dim NewAx = axang + Math.PI / 2
            Dim newpoint As Double() = AcDoc.Utility.PolarPoint(Pt1, NewAx, nCutThickness)

            Dim PointPoint As GcadVbaLib.GcadPoint = LayerPoint
            Dim pointcoord As Double() = PointPoint.Coordinates

            ' Example: a first segment from (0,0) to (10,0) with thickness 1.5 puts the test point
            ' at (0,1.5). A marker at (0,-1.5) lies 3 away, so the thickness becomes -1.5 and the
            ' direction becomes "1".
            Dim abstandpt = DistanceBtween2Points(newpoint, pointcoord)
            Dim myDirection = "0"
            If abstandpt > 0.001 Then
                nCutThickness = nCutThickness * (-1)
                myDirection = "1"
            End If

            ' These two polylines are only read for their vertices further down and are deleted
            ' right after. The second one uses half the signed thickness.
            Dim PlineBlOutBorDef As GcadVbaLib.GcadLWPolyline = Offset(myBlock, nCutThickness, Nothing)
            ' Pline des Baselines (breiter) 
            Dim nCutThicknessDef2 = nCutThickness / 2
            Dim PlineBlOutBorDef2 As GcadVbaLib.GcadLWPolyline = Offset(myBlock, nCutThicknessDef2, Nothing)

            Dim nRadiusBl = Convert.ToDouble(sOutputRad) / 100.0
            Dim nRadiusCutOutside As Double
            ' Both radii use the absolute thickness, so the side found above does not change them.
            ' RAD 200 and THICK 150 give 2 + 0.75 = 2.75 outside and 2 + 1.5 = 3.5 inside.
            nRadiusCutOutside = nRadiusBl + Math.Abs(nCutThickness / 2.0)
            Dim nRadiusCutInside As Double
            nRadiusCutInside = nRadiusBl + Math.Abs(nCutThickness)

            Dim sFilletInside As String = ""

            Dim BasePLine As GcadVbaLib.GcadLWPolyline = Nothing

            ' xCAD selects one of two ways to obtain the base polyline. Both send FILLET as typed
            ' text with the outside radius, naming the polyline by handle through handent.
            If xCAD = "acad" Then
                BasePLine = Offset(myBlock, nCutThicknessDef2, Nothing)
                sFilletInside = "_FILLET _R " & nRadiusCutOutside.ToString & " _P (handent """ & BasePLine.Handle & """)" & Chr(13)
                MyDoc.SendCommand(sFilletInside)
            Else
                ' This polyline is tagged with extended data, the application name plus "SheetObj"
                ' and its handle. After FILLET it is found again by that tag rather than through
                ' the object held here.
                Dim objBasePLine As Object = Offset(myBlock, nCutThicknessDef2, Nothing)
                Dim sPLHandle As String = "SheetObj" & objBasePLine.Handle
                Dim oXTypeCode(1) As Short
                Dim oXValue(1) As Object
                Dim sXAppName As String = "CALDATEC-TELVOVAN"
                ' Group code 1001 must come first and name the application, and 1000 holds the
                ' string value that follows it.
                oXTypeCode(0) = 1001
                oXValue(0) = sXAppName

                oXTypeCode(1) = 1000
                oXValue(1) = sPLHandle
                objBasePLine.SetXData(oXTypeCode, oXValue)
                sFilletInside = "_FILLET _R " & nRadiusCutOutside.ToString & " _P " & "(handent " & Chr(34) & objBasePLine.Handle & Chr(34) & ")" & vbCr
                MyDoc.SendCommand(sFilletInside)
                Dim blXD As Object = Nothing
                Dim blVal As Object = Nothing
                ' The pick set is removed so that a new set, named from a hex value of the current
                ' time, can hold every object in the drawing.
                pSelSet.Delete()
                pSelSet = Nothing
                pSelSet = AcDoc.SelectionSets.Add("X" & Hex(Format(Now, "yyMMddHHmmss")).ToString)
                pSelSet.Clear()
                pSelSet.Select(GcadVbaLib.GcSelect.gcSelectionSetAll)
                Dim nEx As Integer = 0
                Dim nAnz As Integer = pSelSet.Count
                For i = 0 To nAnz - 1
                    Try
                        ' Only polylines whose second xdata value equals sPLHandle match. nEx
                        ' stays 0, so the first matching polyline with any coordinates becomes
                        ' BasePLine. Objects that raise a GrxCAD exception are skipped.
                        If pSelSet(i).ObjectName = "AcDbPolyline" Or pSelSet(i).ObjectName = "AcDbLightWeightPolyline" Then

                            Dim XD As Object = pSelSet(i)
                            XD.GetXdata("", blVal, blXD)
                            If blXD Is Nothing = False Then
                                If blXD(1) = sPLHandle Then

                                    Dim PlineB As GcadVbaLib.GcadLWPolyline = XD
                                    Dim pointcoordB As Double() = PlineB.Coordinates

                                    If pointcoordB.Length > nEx Then

                                        BasePLine = XD
                                        Exit For
                                    End If
                                End If
                            End If

                        End If
                    Catch ex As GrxCAD.Runtime.Exception
                    End Try
                Next

            End If

            ' BasePLine is offset by half the signed thickness to both sides and only the vertex
            ' lists are kept. All three polylines are then deleted, including BasePLine.
            Dim BasePLine2 As GcadVbaLib.GcadLWPolyline = Offset(BasePLine, nCutThicknessDef2, Nothing)
            Dim pointcoord5 As Double() = BasePLine2.Coordinates
            Dim BasePLine3 As GcadVbaLib.GcadLWPolyline = Offset(BasePLine, nCutThicknessDef2 * -1, Nothing)
            Dim pointcoord4 As Double() = BasePLine3.Coordinates
            BasePLine3.Delete()
            BasePLine2.Delete()
            BasePLine.Delete()

            Dim myPline As GcadVbaLib.GcadLWPolyline = myBlock
            Dim pointcoordPline As Double() = myPline.Coordinates
            ' Coordinates holds two numbers per vertex, so half its length is the vertex count.
            ' Three vertices give 6 entries and a count of 3.
            Dim anzPoint As Integer = pointcoordPline.Length / 2
            Dim anzPoint3 As Integer = pointcoord4.Length / 2

            ' Each point string starts with the segment count of the picked outline, followed
            ' by ";x,y" pairs rounded to 4 places, with a decimal point in any culture as the
            ' comma parts x from y. Three vertices give "2;0,0;10,0;10,5".
            Dim st5 As String = (anzPoint - 1).ToString

            ' The pairs come from the polyline on the negative half-thickness side. After
            ' filleting it can have more vertices than the outline, so the leading count and the
            ' number of pairs need not agree.
            For i = 0 To anzPoint3 - 1

                st5 = st5 & ";" & Math.Round(pointcoord4(i * 2), 4).ToString(Globalization.CultureInfo.InvariantCulture) _
                    & "," & Math.Round(pointcoord4(i * 2 + 1), 4).ToString(Globalization.CultureInfo.InvariantCulture)

            Next

            Dim anzPoint2 As Integer = pointcoord5.Length / 2

            ' st4 is built the same way from the positive-side polyline.
            Dim st4 As String = (anzPoint - 1).ToString

            For i = 0 To anzPoint2 - 1

                st4 = st4 & ";" & Math.Round(pointcoord5(i * 2), 4).ToString(Globalization.CultureInfo.InvariantCulture) _
                   & "," & Math.Round(pointcoord5(i * 2 + 1), 4).ToString(Globalization.CultureInfo.InvariantCulture)

            Next
            Dim st3 As String

            ' st3 starts with the THICK text exactly as read from the attribute, plus the
            ' direction flag (for example "150,1"), and then lists the vertices of the picked
            ' outline itself.
            st3 = sOutputThick & "," & myDirection

            For i = 0 To anzPoint - 1

                st3 = st3 & ";" & Math.Round(pointcoordPline(i * 2), 4).ToString(Globalization.CultureInfo.InvariantCulture) _
                    & "," & Math.Round(pointcoordPline(i * 2 + 1), 4).ToString(Globalization.CultureInfo.InvariantCulture)

            Next


            ' st, st1 and st2 are passed to CutP as the outline, negative-side and positive-side
            ' point strings.
            Dim st As String = st3
            Dim st1 As String = st5
            Dim st2 As String = st4

            Dim CoordBlOutBor As Double() = myPline.Coordinates

            Dim pointcoordTELVOVAN_DEF As Double() = PlineBlOutBorDef.Coordinates

            Dim pointcoordTELVOVAN_DEF2 As Double() = PlineBlOutBorDef2.Coordinates

            '4 Pline wird nicht mehr benötigt (gelöscht)
            PlineBlOutBorDef.Delete()
            PlineBlOutBorDef2.Delete()

            Dim BlOutBoundary As Double = CoordBlOutBor.Length - 1

            ' Baseline.Coordinates liefert Variant/Object
            Dim BasePLineBorder As Double = 0

            '****************************************************
            ' PointP ist der Abstand der Mittelpunkte bricht 
            ' zum nächst liegenden Eckpunkt telvovan_break
            ' Abstand Mittelpunkt-Rand retraktorpl-pline
            '****************************************************
            Dim PointP As Double = 0
            '****************************************************
            'Layer für die Objekte
            '****************************************************
            Dim aktLayer As String = MyDoc.GetVariable("CLAYER")
            ' The first two characters of MAT prefix the layer names, so MAT "AB12" gives AB_CONT,
            ' AB_EDGE and so on. An empty MAT uses DUMMY instead.
            Dim LayNameMat As String = Mid(sOutputMat, 1, 2)
            If LayNameMat = "" Then LayNameMat = "DUMMY"
            LayCont = LayNameMat & "_CONT" 'beim Kontur gibt es keinen Defaults' 
            LayEdge = LayNameMat & "_EDGE"
            LayHidd = LayNameMat & "_HIDD"
            LayMat = LayNameMat & "_MAT_HIDD"
            LayHatch = LayNameMat & "_HATCH"
            LayText = LayNameMat & "_TEXT"
            LayCent = LayNameMat & "_CENT"

            ' A layer that does not exist falls back to the current layer. LayMat is not tested
            ' this way.
            If Not CheckLayer(LayCont, MyDoc, False) Then LayCont = aktLayer
            If Not CheckLayer(LayEdge, MyDoc, False) Then LayEdge = aktLayer
            If Not CheckLayer(LayHidd, MyDoc, False) Then LayHidd = aktLayer
            If Not CheckLayer(LayHatch, MyDoc, False) Then LayHatch = aktLayer
            If Not CheckLayer(LayText, MyDoc, False) Then LayText = aktLayer
            If Not CheckLayer(LayCent, MyDoc, False) Then LayCent = aktLayer

            ' TelvovanBaseline was called before the selection loop. Leaving here happens after
            ' the temporary polylines have been deleted, and Finally still restores the variables.
            If baseline(0) Is Nothing Then Exit Sub

            Dim BasePLine1 As GcadVbaLib.GcadLWPolyline = Nothing

            BasePLine = baseline(0)
            Dim pntLayer As Object = baseline(1)
            ' The baseline is moved to TELVOVAN_DEF2 and takes its linetype from that layer.
            BasePLine.Layer = "TELVOVAN_DEF2"
            BasePLine.Linetype = "ByLayer"

            '****************************************************************
            Dim i3 As Integer = 0
            Dim i4 As Integer = 1
            '****************************************************************
            ' hier muss das Vorzeichen gedreht werden 
            ' Naciträglich, weil richtige Vorzeicheen verwendet werden
            ' aber beim Zeichnen vertauschte Seiten notwendig
            ' Dieser Fehler ist behoben durch unten stehende Entscheidungen
            '****************************************************************
            If nCutThickness < 0 Then
                i3 = 1
                i4 = 0
            End If

            Dim bias As Double
            Dim BlCoord As Double()

            bias = Math.Abs(nCutThickness)
            ' Ltdef_Ble runs once for the outline and once for the TELVOVAN_DEF vertices. Both
            ' calls use the y of the first outline vertex, the marker coordinates, the radius and
            ' the absolute thickness. TelvovanHideBl supplies the matching integer list for each
            ' call.
            BlCoord = Ltdef_Ble(CoordBlOutBor, CoordBlOutBor(1), i3, pointcoord, nRadiusBl, bias)

            Dim BlBoundary As Integer()

            BlBoundary = TelvovanHideBl(CoordBlOutBor, CoordBlOutBor, pointcoordTELVOVAN_DEF, bias)

            Dim BlCoord2 As Double()
            BlCoord2 = Ltdef_Ble(pointcoordTELVOVAN_DEF, CoordBlOutBor(1), i4, pointcoord, nRadiusBl, bias)
            Dim BlBoundary2 As Integer()
            BlBoundary2 = TelvovanHideBl(pointcoordTELVOVAN_DEF, CoordBlOutBor, pointcoordTELVOVAN_DEF, bias)


            ' Both lists are negated in place, so all later comparisons and GetMinMax work on the
            ' negated values.
            For i = 0 To BlCoord.Length - 1
                BlCoord(i) = BlCoord(i) * (-1)
            Next
            For i = 0 To BlCoord2.Length - 1
                BlCoord2(i) = BlCoord2(i) * (-1)
            Next

            Dim plist As ArrayList = New ArrayList
            plist.Add(BasePLine)
            ' Every later loop skips index 0 of the list Pside returns, and each GetMinMax index
            ' is used plus one. Entry k of a value list therefore belongs to item k + 1.
            plist = Pside(plist, BlCoord, Nothing, BlBoundary)

            Dim BlListMax() As Integer = GetMinMax(BlCoord)
            Dim plist1 As ArrayList = New ArrayList
            plist1.Add(BasePLine)
            plist1 = Pside(plist1, BlCoord2, Nothing, BlBoundary2)
            Dim minMax1() As Integer = GetMinMax(BlCoord2)


            Dim PlDefPoint As Double
            Dim PlineDist As Double = 0
            ' PlineDist adds the absolute value of the smaller index-0 entry and the larger
            ' index-1 entry. Entries -2 and -3 at index 0 and 4 and 5 at index 1 give 3 + 5 = 8,
            ' which is then rounded to six places.
            If BlCoord(BlListMax(0)) < BlCoord2(minMax1(0)) Then
                PlineDist = Math.Abs(BlCoord(BlListMax(0)))
            Else
                PlineDist = Math.Abs(BlCoord2(minMax1(0)))
            End If

            If BlCoord(BlListMax(1)) > BlCoord2(minMax1(1)) Then
                PlineDist += Math.Abs(BlCoord(BlListMax(1)))
            Else
                PlineDist += Math.Abs(BlCoord2(minMax1(1)))
            End If

            PlDefPoint = Math.Round(PlineDist, 6)

            ' The start piece comes from the list with the smaller minimum. A copy of it is
            ' placed on TELVOVAN_DEF, followed by the baseline itself.
            If BlCoord(BlListMax(0)) < BlCoord2(minMax1(0)) Then

                myCol.Add(plist.Item(BlListMax(0) + 1))
                BasePLine1 = plist.Item(BlListMax(0) + 1).Copy
            Else

                myCol.Add(plist1.Item(minMax1(0) + 1))
                BasePLine1 = plist1.Item(minMax1(0) + 1).Copy

            End If
            BasePLine1.Layer = "TELVOVAN_DEF"
            BasePLine1.Linetype = "ByLayer"
            myCol.Add(BasePLine1)
            myCol.Add(BasePLine)

            ' rightside marks which list holds the larger index-1 entry. That piece is skipped in
            ' the two loops and appended once at the end, so myCol always ends with it.
            Dim rightside As Boolean = False
            If BlCoord(BlListMax(1)) > BlCoord2(minMax1(1)) Then rightside = True

            For j = 1 To plist.Count - 1

                If rightside = True And j = BlListMax(1) + 1 Then

                Else
                    myCol.Add(plist.Item(j))
                End If
            Next
            For j = 1 To plist1.Count - 1

                If rightside = False And j = minMax1(1) + 1 Then

                Else

                    myCol.Add(plist1.Item(j))

                End If
            Next
            If BlCoord(BlListMax(1)) > BlCoord2(minMax1(1)) Then
                myCol.Add(plist.Item(BlListMax(1) + 1))

            Else

                myCol.Add(plist1.Item(minMax1(1) + 1))

            End If

            ' CutP receives the ordered pieces, the radius text, the three point strings,
            ' PlDefPoint, the edge layer and the profile. ColReturn is not used again in this
            ' routine.
            Dim ColReturn = CutP(myCol, sOutputRad, st, PlDefPoint, CStr(st1), CStr(st2), LayEdge, sOutputPrf, Nothing _
                                , "BL", True)

        Catch ex As GrxCAD.Runtime.Exception
            ' Err.Description carries the message of the exception caught here.
            MsgBox("telvovan_sheet2: " & Err.Description, MsgBoxStyle.SystemModal)
        Finally
            ' The selection set is removed only if it still exists. The two system variables are
            ' restored from the saved values in every case.
            If pSelSet IsNot Nothing Then pSelSet.Delete()
            MyDoc.SetVariable("PICKSTYLE", oldPickstyle)
            MyDoc.SetVariable("CMDECHO", oldCmdecho)
        End Try


    End Sub

End Module
