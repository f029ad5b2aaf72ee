' Lets the user pick a sheet outline and reads its parameters from the attribute block found at
' the same pick point. It then offsets the outline by the sheet thickness and by half of it,
' fillets the mid line and offsets that back onto both faces. Their vertices are encoded as an
' axis string, a camber string and a belt string. It then gathers the side contours from Pside
' into an ordered list and hands that list and the strings to CutP. Values such as AcDoc, xCAD and
' the Lay* names are not declared in this routine, so they are shared with code outside it.
' PICKSTYLE and CMDECHO are changed at the start and restored in Finally, together with deleting
' the working selection set.
Imports System.Reflection
Imports System.ComponentModel
Imports Microsoft.VisualBasic.FileIO
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Colors
Imports ZwSoft.ZwCAD.ApplicationServices

Partial Module MbaProfil
    ''' <summary>
    ''' Takes no arguments: every input comes from the user's pick. Any exception raised along the
    ''' way is caught once and shown in a system-modal message box.
    ''' </summary>
    Public Sub MBA_Sheet2()
        ' Holds the polylines passed to CutP in a fixed order: the side contour with the lowest
        ' extreme offset, a copy of it on MBA_DEF, then PlSheet, then both sides' contours, and
        ' the highest-extreme contour last.
        Dim NewLineSheet As New System.Collections.ArrayList
        Dim crs As ICollection
        Dim eAtreebelt As Object
        Dim xdstring As String
        Dim xaxatt As String
        Dim xeltpxy As String
        Dim xeltsxy As String
        Dim strxdata4 As String
        Dim strCommand As String
        Dim strcommand2 As String
        Dim xmin_xmax As Double()
        Dim xcoor(,) As Double
        Dim ycoor(,) As Double
        Dim acoor(,) As Double
        Dim xlist As System.Collections.ArrayList
        Dim npts As Integer
        Dim kpts As Integer
        Dim lpts As Integer
        Dim AxisSymb As String
        Dim cutX As String
        Dim thicksheet As Double
        Dim AxisCalc As String
        Dim addoffs As Double
        Dim IsAxisDouble As String

        Dim filtrad As Double
        Dim offsfire As Double
        Dim offslfire As Double

        Dim depth As Double
        Dim firstseg As ZWCAD.ZcadLWPolyline
        Dim default_mba As Object
        Dim contour_area As ZWCAD.ZcadLWPolyline
        Dim baseline As ZWCAD.ZcadLine
        Dim eAtt As Object
        Dim BeltMat As String
        Dim BeltAxis As String
        Dim BeltName As String
        Dim BeltThick As String
        Dim BeltPrf As String
        Dim BeltRad As String
        Dim BeltMi As String
        Dim BeltAtt1 As String
        Dim BeltAtt2 As String
        Dim pDefine As Object
        Dim selectionSet As ZWCAD.ZcadSelectionSet
        Dim MbaSheet As Object
        Dim MbaLay As ZWCAD.ZcadLayer
        Dim MbaSheetlay As ZWCAD.ZcadLayer
        Dim EntLay As ZWCAD.ZcadLayer
        Dim pContour As Object
        Dim Sx As Object
        Dim angl As Double
        Dim angleoff As Double
        Dim distoff As Double
        Dim offsaxis As String
        Dim offset_int As ZWCAD.ZcadLWPolyline
        Dim offset_ext As ZWCAD.ZcadLWPolyline
        Dim filedaa As String
        Dim aziende As String
        Dim soglia As String
        Dim tilatura As String
        Dim cnc As String
        Dim sframework As String
        Dim NO_CONT As String
        Dim NO_EDGE As String
        Dim NO_HIDD As String
        Dim NO_HAT As String
        Dim hiddenMaterial As String
        Dim CurrLay As String
        Dim arot1 As Double
        Dim arot2 As Double
        Dim FuoriPiano As Boolean
        Dim segFuoriPiano As Boolean
        Dim plaxt() As Double
        Dim plcam() As Double
        Dim plbel() As Double
        Dim plref As Double
        Dim sBase As String
        Dim AxisAngl As Double
        Dim NormalAngle As Double
        Dim newptax As Double()
        Dim eqdist As Double
        Dim namlayc As String
        Dim imin As Integer()
        Dim rnote As Boolean
        Dim mline1 As ZWCAD.ZcadLWPolyline
        Dim tline1 As ZWCAD.ZcadLine

        Dim mcopy1 As ZWCAD.ZcadLWPolyline
        Dim mcopy2 As ZWCAD.ZcadLWPolyline
        Dim marcx As ZWCAD.ZcadLWPolyline
        Dim marcy As ZWCAD.ZcadLWPolyline
        Dim mark_bel As ZWCAD.ZcadLWPolyline
        Dim mark_ref As ZWCAD.ZcadLWPolyline
        Dim marcx_bl As ZWCAD.ZcadEntity
        Dim marcx_bl1 As ZWCAD.ZcadEntity
        Dim newcc As Double()
        Dim segreale As Double
        Dim azOff As Double
        Dim milOff As Double
        Dim boccOff As Double
        Dim bbelOff As Double
        Dim bxOff As Double
        Dim eltptemp As ZWCAD.ZcadLWPolyline
        Dim preCut As Double
        Dim pxt As System.Collections.ArrayList
        Dim eOffs As Object
        Dim pblade As System.Collections.ArrayList

        Dim epc As Object
        Dim elt1 As ZWCAD.ZcadLWPolyline
        Dim elt2 As ZWCAD.ZcadLWPolyline
        Dim strxcuts As String
        Dim listDefAlzate As System.Collections.ArrayList
        Dim sheetsdetlist As System.Collections.ArrayList
        Dim StrCurrCut As String
        Dim Listaxis As System.Collections.ArrayList
        Dim PcutBlade As System.Collections.ArrayList
        Dim ptempP As System.Collections.ArrayList
        Dim ptempN As System.Collections.ArrayList
        Dim P1LAY_Contorno As ZWCAD.ZcadLWPolyline

        Dim contornopulito As String
        Dim axfac As String
        Dim pbladeC As ZWCAD.ZcadLWPolyline
        Dim acob As Double
        Dim Plmba_def2 As ZWCAD.ZcadLWPolyline
        Dim bceif As Integer
        Dim acif As Integer
        Dim bbcb As Double
        Dim bbcE As Double
        Dim n1 As Double()
        Dim n2 As Double()
        Dim n3 As Double()
        Dim P1LAY_Cont_n1 As ZWCAD.ZcadLWPolyline
        Dim P1LAY_Cont_n2 As ZWCAD.ZcadLWPolyline
        Dim p1Contour As ZWCAD.ZcadLWPolyline
        Dim p2Contour As ZWCAD.ZcadLWPolyline
        Dim dist_sheet As Double
        Dim pRef As Double
        Dim pThk As Double
        Dim nip2 As Double
        Dim bli As Array
        Dim blf() As Double
        Dim bli2 As Array
        Dim blf2() As Double
        Dim pcx1 As System.Collections.ArrayList
        Dim pcx2 As System.Collections.ArrayList
        Dim minmat As Double
        Dim ptsdef As ZWCAD.ZcadLWPolyline
        Dim Maxz As Double
        Dim Minz As Double
        Dim str_Attributes As String
        Dim str_Attributes2 As String
        Dim blk1() As ZWCAD.ZcadLWPolyline
        Dim pdef As Double()
        Dim Ppr As System.Collections.ArrayList

        Dim nc As Integer

        Dim pPRF1 As Object
        Dim pPRF2 As Object
        Dim line_cont As Object
        Dim Ppn As System.Collections.ArrayList
        Dim Ppx As System.Collections.ArrayList
        Dim Lgconm As Double
        Dim xmax As Double
        Dim distlcorsa As Double
        Dim nomeblocco As String
        Dim keysel As String
        Dim ssp As ZWCAD.ZcadSelectionSet
        Dim o_code As Integer
        Dim c_string As String
        Dim mylist As System.Collections.ArrayList
        Dim ConturoSuperiore As ZWCAD.ZcadLWPolyline
        Dim ConturoInferiore As ZWCAD.ZcadLWPolyline
        Dim zxAx As Double
        Dim tipoProfilo As String
        Dim szprofilo As Double
        Dim Moffs As Double
        Dim LaybaseDim As String

        AcadInit()
        Dim pstyle As Object = Nothing
        Dim cmdecho As Object = Nothing

        Try
            ' The old values are read before anything is changed, and Finally restores each one
            ' only if reading it succeeded. CMDECHO 0 keeps the commands sent below from echoing.
            ' PICKSTYLE 1 turns group selection on.
            pstyle = AcDoc.GetVariable("PICKSTYLE")
            cmdecho = AcDoc.GetVariable("CMDECHO")
            AcDoc.SetVariable("CMDECHO", 0)
            AcDoc.SetVariable("PICKSTYLE", 1)

            Dim CheckLayer As Boolean

            ' Both MBA_DEF and MBA_DEF2 are made usable: an existing layer is switched on and
            ' thawed, and a missing one is created non-plottable with a fixed color.
            CheckLayer = basLayertools.CheckLayer("MBA_DEF", AcDoc, False)

            If CheckLayer Then
                MbaLay = AcDoc.Layers.Item("MBA_DEF")
                MbaLay.LayerOn = True
                MbaLay.Freeze = False
            Else
                MbaLay = AcDoc.Layers.Add("MBA_DEF")
                MbaLay.color = 43
                MbaLay.Plottable = False
            End If

            CheckLayer = basLayertools.CheckLayer("MBA_DEF2", AcDoc, False)
            If CheckLayer Then
                MbaSheetlay = AcDoc.Layers.Item("MBA_DEF2")
                MbaSheetlay.LayerOn = True
                MbaSheetlay.Freeze = False
            Else
                MbaSheetlay = AcDoc.Layers.Add("MBA_DEF2")
                MbaSheetlay.color = 43
                MbaSheetlay.Plottable = False
            End If

            EntLay = Nothing
            MbaSheet = Nothing
            pDefine = Nothing
            default_mba = Nothing
            eAtt = Nothing
            BeltMat = ""
            BeltRad = ""
            BeltName = ""
            BeltThick = ""
            BeltPrf = ""
            BeltMi = ""
            BeltAtt1 = ""
            BeltAtt2 = ""
            BeltAxis = ""

            Dim pntSelected As Object = Nothing
            ' GetEntity fills MbaSheet with the picked object and pntSelected with the pick point.
            ' The point is reused to gather everything under it.
            AcDoc.Utility.GetEntity(MbaSheet, pntSelected, txSelectSheet)

            ' The time-based suffix keeps the set name from clashing with a set left behind by an
            ' earlier run.
            selectionSet = AcDoc.SelectionSets.Add("grpsel2" & Format(Now, "mmss"))

            selectionSet.SelectAtPoint(pntSelected)

            If selectionSet Is Nothing Then
                Exit Sub
            End If

            ' Element 0 must be a polyline. If it is Nothing, the routine leaves further down,
            ' after the thickness and offset work is already done.
            Dim BeltSheet As Object = TelvovanBaseline()

            ' The Like patterns in this loop hold no wildcards, so each one is a whole-name match.
            ' Its case rule follows Option Compare. A later match overwrites an earlier one. If no
            ' polyline on MBA_DEF is found, MbaSheet keeps the entity picked by GetEntity.
            For Each ent As Object In selectionSet
                If ent.ObjectName = "AcDbLightWeightPolyline" Or ent.ObjectName = "AcDbPolyline" Then

                    EntLay = AcDoc.Layers.Item(ent.layer)

                    If EntLay.Name Like "MBA_DEF" Then
                        MbaSheet = ent
                    End If

                    ' READ ATTRIBUTES
                ElseIf ent.ObjectName = "AcDbPoint" Then

                    EntLay = AcDoc.Layers.Item(ent.layer)

                    If EntLay.Name Like "MBA_DEF" Then
                        pDefine = ent
                    End If

                ElseIf ent.ObjectName = "AcDbBlockInsert" Or ent.ObjectName = "AcDbBlockReference" Then
                    If (ent.Name Like "mba_def" Or ent.Name Like "mba_def2" Or ent.Name Like "mba_sheet") Then
                        default_mba = ent

                        eAtt = default_mba.GetAttributes

                        ' Tags outside the listed set are ignored. If a tag appears twice, its
                        ' last value wins.
                        For i As Integer = 0 To eAtt.Length - 1
                            ' Get the block reference attribute name by its tag
                            Select Case CStr(eAtt(i).TagString)
                                Case "MAT"
                                    BeltMat = eAtt(i).TextString
                                Case "RAD"
                                    BeltRad = eAtt(i).TextString
                                Case "NAME"
                                    BeltName = eAtt(i).TextString
                                Case "THICK"
                                    BeltThick = eAtt(i).TextString
                                Case "PRF"
                                    BeltPrf = eAtt(i).TextString
                                Case "MI"
                                    BeltMi = eAtt(i).TextString
                                Case "ATT1"
                                    BeltAtt1 = eAtt(i).TextString
                                Case "ATT2"
                                    BeltAtt2 = eAtt(i).TextString
                                Case "AXIS"
                                    BeltAxis = eAtt(i).TextString
                            End Select
                        Next i
                    End If
                End If
            Next ent

            ' THICK is parsed with the current culture and scaled by 1/100, so "150" gives 1.5.
            Dim sheetThick As Double = Convert.ToDouble(BeltThick) / 100
            'imposto le coordinate di Start e End della linea e l'extrusion
            Dim dP() As Double = MbaSheet.Coordinates

            ' Only the first two vertices are used; they fix the direction of the first segment.
            Dim ptst(2) As Double
            Dim pten(2) As Double
            ptst(0) = dP(0)
            ptst(1) = dP(1)
            ptst(2) = 0

            pten(0) = dP(2)
            pten(1) = dP(3)
            pten(2) = 0

            Dim AngleDimTemplate As Double = AcDoc.Utility.AngleFromXAxis(ptst, pten)

            ' The normal points 90 degrees counter-clockwise from the first segment. Pt3ex is the
            ' start vertex moved one thickness along it. Example: segment (0,0)-(10,0) with
            ' thickness 1.5 gives Pt3ex (0,1.5). A define point at (0,-1.5) lies 3 away, so the
            ' thickness turns negative and addinverso becomes "1".
            Dim norm_x As Double = AngleDimTemplate + (Math.PI / 2)
            Dim Pt3ex() As Double = AcDoc.Utility.PolarPoint(ptst, norm_x, sheetThick)
            Dim pvi() As Double = pDefine.coordinates

            Dim eadist As Double = DistanceBtween2Points(Pt3ex, pvi)
            'SE Il punto inserito è fuori dal pezzo
            Dim addinverso As String = "0"
            If eadist > 0.001 Then
                sheetThick *= -1
                addinverso = "1"
            End If

            'calcolo la mezzeria
            offset_ext = TelvovanProfil.Offset(MbaSheet, sheetThick, Nothing)
            ' The half thickness keeps the sign chosen above, so the mid line falls on the same
            ' side as the full offset.
            Dim meztick As Double = sheetThick / 2
            offset_int = TelvovanProfil.Offset(MbaSheet, meztick, Nothing)

            Dim r_fill As Double = Convert.ToDouble(BeltRad) / 100
            ' The fillet radius for the mid line is the bend radius plus half the thickness.
            ' Example: RAD "200" and thickness 1.5 give 2 + 0.75 = 2.75.
            Dim r_outfill As Double = r_fill + Math.Abs(sheetThick / 2)
            Dim r_outfillBis As Double = r_fill + Math.Abs(sheetThick)

            Dim strCommand3 As String = ""
            Dim offAss As ZWCAD.ZcadLWPolyline = Nothing

            ' Both branches fillet a mid-line offset through a FILLET command addressed by handle.
            ' Only the second branch then looks the result up again by its XData.
            If xCAD = "acad" Then

                offAss = TelvovanProfil.Offset(MbaSheet, meztick, Nothing)
                ' The invariant culture makes the radius use a decimal point, which the command
                ' line needs.
                strCommand3 = "_FILLET _R " & r_outfill.ToString(System.Globalization.CultureInfo.InvariantCulture) & " _P " & "(handent " & ChrW(34) & offAss.Handle & ChrW(34) & ")" & vbCr
                AcDoc.SendCommand(strCommand3)

            Else
                Dim eSheetThk As Object = TelvovanProfil.Offset(MbaSheet, meztick, Nothing)
                Dim XDataname2 As String = "SheetObj" & eSheetThk.Handle

                Dim XDataType2(1) As Int16
                Dim XDataValue2(1) As Object
                Dim xdAppName As String = "CALDATEC-MBA"

                ' Group code 1001 carries the registered application name and 1000 a string.
                ' Including the handle makes the string unique to this offset.
                XDataType2(0) = 1001
                XDataValue2(0) = xdAppName

                XDataType2(1) = 1000
                XDataValue2(1) = XDataname2

                eSheetThk.SetXData(XDataType2, XDataValue2)

                ' Here commas are replaced by points, because ToString uses the current culture.
                strCommand3 = "_FILLET _R " & Replace(r_outfill.ToString, ",", ".") & " _P " & "(handent " & ChrW(34) & eSheetThk.Handle & ChrW(34) & ")" & vbCr
                AcDoc.SendCommand(strCommand3)

                Dim xdataList2 As Object = Nothing
                Dim regAppName2 As Object = Nothing
                Dim xstring As String

                ' The point selection is no longer needed. It is replaced by a set holding every
                ' object in the drawing, so the tagged polyline can be found.
                selectionSet.Delete()
                selectionSet = Nothing
                selectionSet = AcDoc.SelectionSets.Add("X" & Hex(Format(Now, "yyMMddHHmmss")).ToString)
                selectionSet.Clear()

                ' select object with xdata added earlier
                selectionSet.Select(ZWCAD.ZcSelect.zcSelectionSetAll)

                'Search in all poylines in drawing edge.
                Dim indSel As Integer = 0
                Dim nSel As Integer = selectionSet.Count
                ' Each polyline's XData is read inside its own Try, so an entity whose XData
                ' cannot be read is simply skipped. The first polyline whose string matches is
                ' taken as the filleted mid line.
                For i = 0 To nSel - 1
                    Try
                        If selectionSet.Item(i).ObjectName = "AcDbPolyline" Or selectionSet.Item(i).ObjectName = "AcDbLightWeightPolyline" Then

                            Dim polyObj As Object = selectionSet.Item(i)

                            polyObj.GetXdata("", regAppName2, xdataList2)

                            If Not (xdataList2 Is Nothing) Then
                                'Select offset object added by sheet.
                                If xdataList2(1) = XDataname2 Then
                                    Dim dPfillCL() As Double = polyObj.Coordinates

                                    ' indSel stays 0, so this test only requires the matched
                                    ' polyline to have coordinates.
                                    If dPfillCL.Length > indSel Then
                                        offAss = polyObj
                                        Exit For
                                    End If

                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next

            End If

            ' Offsetting the filleted mid line by plus and minus half the thickness gives its two
            ' faces. Their coordinates are copied into arrays before the temporary entities, and
            ' offAss itself, are deleted.
            Dim kblkArr As ZWCAD.ZcadLWPolyline = TelvovanProfil.Offset(offAss, meztick, Nothing)
            Dim kblk() As Double = kblkArr.Coordinates
            Dim refArr As ZWCAD.ZcadLWPolyline = TelvovanProfil.Offset(offAss, meztick * (-1), Nothing)
            Dim refbelArr() As Double = refArr.Coordinates

            refArr.Delete()
            kblkArr.Delete()
            offAss.Delete()

            Dim mbaBlockC() As Double = MbaSheet.Coordinates
            ' The coordinates are flat x,y pairs, so half the array length is the vertex count.
            Dim rb As Integer = mbaBlockC.Length / 2
            Dim rc As Integer = refbelArr.Length / 2

            ' The format is the segment count of the original outline, then ";x,y" per vertex,
            ' rounded to 4 decimals with a decimal point in any culture, as the comma parts x from
            ' y. A two-segment outline gives "2;0,0;10,0;10,5". The header stays rb - 1 even though
            ' the filleted face has more vertices.
            Dim strCamber As String = (rb - 1).ToString
            ' The camber string is built from the face produced by the negated half offset, and
            ' the belt string from the other face.
            For I = 0 To rc - 1
                strCamber += ";" & Math.Round(refbelArr(I * 2), 4).ToString(Globalization.CultureInfo.InvariantCulture) & "," & Math.Round(refbelArr(I * 2 + 1), 4).ToString(Globalization.CultureInfo.InvariantCulture)
            Next I
            Dim rd As Integer = kblk.Length / 2
            Dim strbelt As String = (rb - 1).ToString
            For I = 0 To rd - 1
                strbelt += ";" & Math.Round(kblk(I * 2), 4).ToString(Globalization.CultureInfo.InvariantCulture) & "," & Math.Round(kblk(I * 2 + 1), 4).ToString(Globalization.CultureInfo.InvariantCulture)
            Next I

            '---------------------
            Dim strxax As String = BeltThick & "," & addinverso   ' addinverso va a 1 dovrebbe star aconterdi esterno
            For I = 0 To rb - 1
                strxax += ";" & Math.Round(mbaBlockC(I * 2), 4).ToString(Globalization.CultureInfo.InvariantCulture) & "," & Math.Round(mbaBlockC(I * 2 + 1), 4).ToString(Globalization.CultureInfo.InvariantCulture)
            Next I

            cutX = strxax
            ' The ATT1 and ATT2 values read from the block are overwritten here, so only the
            ' computed strings reach CutP.
            BeltAtt1 = strCamber
            BeltAtt2 = strbelt

            ' The coordinates are copied before the offset entities are deleted. pext is used
            ' below as the second side's input.
            Dim pssection As Double() = MbaSheet.coordinates
            Dim pext As Double() = offset_ext.Coordinates
            Dim pint As Double() = offset_int.Coordinates

            offset_ext.Delete()
            offset_int.Delete()

            Dim lenpint As Double = pssection.Length - 1
            Dim ccon As Double = 0
            Dim lengt As Double = 0
            ' The current layer is the fallback for any derived layer name that does not exist.
            Dim oldlayer As String = AcDoc.GetVariable("CLAYER")

            '***** create MBA_CONTORNO ***********************************
            Dim prf_sheet As String = Mid(BeltMat, 1, 2)
            If prf_sheet = "" Then
                prf_sheet = "DUMMY"
            End If

            LayCont = prf_sheet & "_CONT"
            LayEdge = prf_sheet & "_EDGE"
            LayHidd = prf_sheet & "_HIDD"
            LayMat = prf_sheet & "_MAT_HIDD"
            LayHatch = prf_sheet & "_HATCH"
            LayText = prf_sheet & "_TEXT"
            LayCent = prf_sheet & "_CENT"

            If Not basLayertools.CheckLayer(LayCont, AcDoc, False) Then
                LayCont = oldlayer
            End If
            If Not basLayertools.CheckLayer(LayEdge, AcDoc, False) Then
                LayEdge = oldlayer
            End If
            If Not basLayertools.CheckLayer(LayHidd, AcDoc, False) Then
                LayHidd = oldlayer
            End If
            If Not basLayertools.CheckLayer(LayHatch, AcDoc, False) Then
                LayHatch = oldlayer
            End If
            If Not basLayertools.CheckLayer(LayText, AcDoc, False) Then
                LayText = oldlayer
            End If
            If Not basLayertools.CheckLayer(LayCent, AcDoc, False) Then
                LayCent = oldlayer
            End If

            ' Leaving here still runs Finally, so the system variables and the selection set are
            ' restored.
            If BeltSheet(0) Is Nothing Then
                Exit Sub
            End If

            mline1 = Nothing

            Dim PlSheet As ZWCAD.ZcadLWPolyline
            PlSheet = BeltSheet(0)
            pContour = BeltSheet(1)
            Dim mline2 As ZWCAD.ZcadLine

            PlSheet.Layer = "MBA_DEF2"
            PlSheet.Linetype = "ByLayer"

            ' When the thickness was negated the two side indexes swap, so each Ltdef_Ble call
            ' gets the index opposite to the positive-thickness case.
            Dim ioffs1, ioffs2 As Integer

            ioffs1 = 0
            ioffs2 = 1
            If sheetThick < 0 Then
                ioffs1 = 1
                ioffs2 = 0
            End If

            Dim sheetThickAbs As Double = Math.Abs(sheetThick)
            ' The first call works from the outline, the second from the full-thickness offset.
            ' Both share the first y coordinate, the define point, the bend radius and the
            ' absolute thickness.
            Dim nm_off1() As Double = Ltdef_Ble(pssection, pssection(1), ioffs1, pvi, r_fill, sheetThickAbs)
            Dim imb1() As Integer = TelvovanHideBl(pssection, pssection, pext, sheetThickAbs)

            Dim nm_off2() As Double = Ltdef_Ble(pext, pssection(1), ioffs2, pvi, r_fill, sheetThickAbs)

            Dim imb2() As Integer = TelvovanHideBl(pext, pssection, pext, sheetThickAbs)

            ' Both offset arrays are negated before any comparison, so the tests below see the
            ' flipped signs.
            For i = 0 To nm_off1.Length - 1
                nm_off1(i) *= -1
            Next
            For i = 0 To nm_off2.Length - 1
                nm_off2(i) *= -1
            Next

            Dim ia As Integer

            Dim PcontSideL As New ArrayList
            ' PlSheet sits at index 0, which is why entry k of an offset array is matched with
            ' list entry k + 1 below.
            PcontSideL.Add(PlSheet)
            PcontSideL = Pside(PcontSideL, nm_off1, Nothing, imb1)
            ' The code uses element 0 of each result for the lowest-value comparison and element 1
            ' for the highest.
            imin = GetMinMax(nm_off1)

            Dim PcontSideR As New ArrayList
            PcontSideR.Add(PlSheet)
            PcontSideR = Pside(PcontSideR, nm_off2, Nothing, imb2)
            Dim imx As Integer() = GetMinMax(nm_off2)

            ' The width is the lower of the two low extremes plus the higher of the two high
            ' extremes, each as an absolute value. Example: side values {-3, 2} and {-1, 4} give 3
            ' + 4 = 7.
            Dim nwidth As Double = 0
            If nm_off1(imin(0)) < nm_off2(imx(0)) Then
                nwidth = Math.Abs(nm_off1(imin(0)))
            Else
                nwidth = Math.Abs(nm_off2(imx(0)))
            End If

            If nm_off1(imin(1)) > nm_off2(imx(1)) Then
                nwidth += Math.Abs(nm_off1(imin(1)))
            Else
                nwidth += Math.Abs(nm_off2(imx(1)))
            End If

            nwidth = Math.Round(nwidth, 6)

            ' The contour at the lowest extreme goes first. A copy of it is then moved to MBA_DEF.
            If nm_off1(imin(0)) < nm_off2(imx(0)) Then
                NewLineSheet.Add(PcontSideL(imin(0) + 1))
                mline1 = PcontSideL(imin(0) + 1).Copy
            Else
                NewLineSheet.Add(PcontSideR(imx(0) + 1))
                mline1 = PcontSideR(imx(0) + 1).Copy
            End If

            mline1.Layer = "MBA_DEF"
            mline1.Linetype = "ByLayer"
            NewLineSheet.Add(mline1)

            NewLineSheet.Add(PlSheet)

            ' cont_start records which side owns the highest extreme. That contour is held out of
            ' its side's run so that it is added only once, at the end.
            Dim cont_start As Boolean = False
            If nm_off1(imin(1)) > nm_off2(imx(1)) Then
                cont_start = True
            End If

            ' Both loops start at 1 to leave out PlSheet, which was already added.
            For i = 1 To PcontSideL.Count - 1
                If cont_start = True And i = imin(1) + 1 Then
                Else
                    NewLineSheet.Add(PcontSideL(i))
                End If
            Next i

            For i = 1 To PcontSideR.Count - 1
                If cont_start = False And i = imx(1) + 1 Then
                Else
                    NewLineSheet.Add(PcontSideR(i))
                End If
            Next i

            If nm_off1(imin(1)) > nm_off2(imx(1)) Then
                NewLineSheet.Add(PcontSideL(imin(1) + 1))
            Else
                NewLineSheet.Add(PcontSideR(imx(1) + 1))
            End If

            ' CutP receives the ordered contours with the radius text, the axis string, the width,
            ' the camber and belt strings, the edge layer and PRF. Its result goes to xlist.
            xlist = CutP(NewLineSheet, BeltRad, cutX, nwidth, BeltAtt1, BeltAtt2, LayEdge, BeltPrf, Nothing, "BL", True)


        Catch ex As Exception
            ' Inside a Catch, Err describes the exception being handled, so the message shows its
            ' text.
            MsgBox("mba_sheet2: " & Err.Description, MsgBoxStyle.SystemModal)
        Finally
            ' This runs on every exit, including the early Exit Sub paths.
            If selectionSet IsNot Nothing Then selectionSet.Delete()
            If pstyle IsNot Nothing Then AcDoc.SetVariable("PICKSTYLE", pstyle)
            If cmdecho IsNot Nothing Then AcDoc.SetVariable("CMDECHO", cmdecho)
        End Try

    End Sub

End Module
