' Builds a bent profile from one picked group of drawing objects. The group must hold a base
' polyline and a marker point on TELVOVAN_DEF, plus a block whose attributes give thickness,
' radius, material and names. The first base segment and the marker point decide which side the
' material lies on. The base line is then offset and filleted to get the centre line and the two
' rounded faces, and their coordinates are packed into semicolon-separated strings. Left and right
' offset pieces built around a separate baseline are put in a fixed order and passed, with those
' strings, to CutP. PICKSTYLE and CMDECHO are changed for the run and restored in Finally, also on
' early exits and errors.
Imports System
Imports System.Text
Imports System.Collections
Imports System.Reflection

Partial Module TelvovanProfil

    Sub TELVOVAN_Sheet2()
        ' Collects, in a fixed order, the pieces handed to CutP at the end.
        Dim MBAprofil As New ArrayList


        AcadInit()
        MyDoc = AcDoc
        ' Hold the user's values so Finally can restore them; if reading fails they stay Nothing
        ' and nothing is restored.
        Dim PickStyle As Object = Nothing
        Dim CmdEcho As Object = Nothing
        Dim ssetObj2 As BricscadApp.AcadSelectionSet = Nothing


        Try


            ' preparo variabili di sistema.
            PickStyle = MyDoc.GetVariable("PICKSTYLE")
            CmdEcho = MyDoc.GetVariable("CMDECHO")

            ' Echo off keeps the FILLET commands sent below quiet. PICKSTYLE 1 makes one pick
            ' select the whole group, which the loop below needs to find every part of the
            ' definition from a single click.
            MyDoc.SetVariable("CMDECHO", 0)

            MyDoc.SetVariable("PICKSTYLE", 1)


            ' Both definition layers are made visible and thawed so their objects can be picked; a
            ' missing one is created with color 43 and marked not plottable.
            If basLayertools.CheckLayer("TELVOVAN_DEF", MyDoc, False) Then
                With MyDoc.Layers.Item("TELVOVAN_DEF")
                    .LayerOn = True
                    .Freeze = False
                End With
            Else
                With MyDoc.Layers.Add("TELVOVAN_DEF")
                    .color = 43
                    .Plottable = False
                End With

            End If

            If basLayertools.CheckLayer("TELVOVAN_DEF2", MyDoc, False) Then
                With MyDoc.Layers.Item("TELVOVAN_DEF2")
                    .LayerOn = True
                    .Freeze = False
                End With
            Else
                With MyDoc.Layers.Add("TELVOVAN_DEF2")
                    .color = 43
                    .Plottable = False
                End With

            End If

            Dim Obj1, ObjX, ObjR, ObjNam, OBJA, ObjM As String
            Dim ObjN, blk, ObjAtt, AreaCent As Object

            ' trovo lo spessore del profilo
            Dim SurfTag As String

            ObjN = Nothing
            Dim MBAsheet As Object = Nothing
            AreaCent = Nothing
            blk = Nothing
            ObjAtt = Nothing
            ObjX = ""
            ObjR = ""
            ObjNam = ""
            ObjM = ""
            OBJA = ""
            Obj1 = ""
            Dim mBatt1 = ""
            Dim mBatt2 = ""
            Dim mAxis = ""


            Dim CBpick As Object = Nothing

            ' Only the pick point is used afterwards; MBAsheet is overwritten when the loop finds
            ' a polyline on TELVOVAN_DEF.
            MyDoc.Utility.GetEntity(MBAsheet, CBpick, txSelectSheet)

            ' creo il gruppo di selezione
            ' The minutes-and-seconds suffix gives each run a new selection set name.
            ssetObj2 = MyDoc.SelectionSets.Add("grpsel2" & Format(Now, "mmss"))

            ' With PICKSTYLE 1, selecting at the pick point also brings in the rest of the group
            ' that holds the picked object.
            ssetObj2.SelectAtPoint(CBpick, Missing.Value, Missing.Value)

            If ssetObj2 Is Nothing Then
                Exit Sub
            End If

            ' Called before the loop; its result is checked only further down, where an empty
            ' first element ends the command.
            Dim BaseLine As Object = TelvovanBaseline()


            For Each ObjFOR As Object In ssetObj2
                ' Only objects on TELVOVAN_DEF are used; Like without wildcards acts as an exact
                ' match, and a later match overwrites an earlier one.
                If ObjFOR.ObjectName = "AcDbLightWeightPolyline" Or ObjFOR.ObjectName = "AcDbPolyline" Then
                    ' leggo layer 
                    ObjN = ObjFOR.layer

                    ' cerco la linea dello star con spessore
                    If ObjN Like "TELVOVAN_DEF" Then
                        MBAsheet = ObjFOR
                    End If

                ElseIf ObjFOR.ObjectName = "AcDbPoint" Then
                    ' leggo layer 
                    ObjN = ObjFOR.layer

                    ' cerco il punto di centro-area
                    If ObjN Like "TELVOVAN_DEF" Then
                        AreaCent = ObjFOR
                    End If

                ElseIf ObjFOR.ObjectName = "AcDbBlockInsert" Or ObjFOR.ObjectName = "AcDbBlockReference" Then

                    ' leggo i tag del blocco con Spessore, area e centro. 

                    If ObjFOR.Name Like "telvovan_def" Or ObjFOR.Name Like "telvovan_def2" Or ObjFOR.Name Like "telvovan_sheet" Then
                        ' Any of the three block names is accepted; if several such blocks are in
                        ' the group, later ones overwrite the tags they share.
                        blk = ObjFOR


                        ObjAtt = blk.GetAttributes

                        ' Tags not listed are ignored; a tag that is absent leaves its variable at
                        ' the empty string.
                        For xx As Integer = 0 To ObjAtt.Length - 1
                            SurfTag = ObjAtt(xx).TagString

                            If SurfTag = "MAT" Then
                                ObjX = ObjAtt(xx).TextString
                            ElseIf SurfTag = "RAD" Then
                                ObjR = ObjAtt(xx).TextString
                            ElseIf SurfTag = "NAME" Then
                                ObjNam = ObjAtt(xx).TextString
                            ElseIf SurfTag = "THICK" Then
                                ObjM = ObjAtt(xx).TextString
                            ElseIf SurfTag = "PRF" Then
                                OBJA = ObjAtt(xx).TextString

                            ElseIf SurfTag = "MI" Then
                                Obj1 = ObjAtt(xx).TextString ' leggiamo Matricola Infisso 
                            ElseIf SurfTag = "ATT1" Then
                                mBatt1 = ObjAtt(xx).TextString                 ' leggiamo attributo Grata
                            ElseIf SurfTag = "ATT2" Then
                                mBatt2 = ObjAtt(xx).TextString
                            ElseIf SurfTag = "AXIS" Then
                                mAxis = ObjAtt(xx).TextString
                            End If


                        Next
                    End If
                End If
            Next

            ' leggo i valori
            Dim mBthick As Double = System.Convert.ToDouble(ObjM) / 100 ' spessore da inserire CAD e da mettere nel EXCEL

            Dim t4 As BricscadDb.AcadLWPolyline
            Dim Handle2Pline As BricscadDb.AcadLWPolyline
            Dim OBJpoint As Double()
            Dim Obj0 As Double()
            Dim OBJCC As Double()
            Dim OBJneg As Double()
            Dim bmod As Double()
            Dim NewpicT As Double()
            Dim DisT As Double
            Dim mBoffset2 As String

            ' THICK was divided by 100 above, so "200" gives a thickness of 2.0; an empty or
            ' non-numeric THICK throws and ends in the Catch. Only the first two vertices are used
            ' here, as the first segment of the base.
            bmod = MBAsheet.Coordinates

            Dim cBp1T As Double() = New Double(2) {}

            Dim cBp2T As Double() = New Double(2) {}

            cBp1T(0) = bmod(0)
            cBp1T(1) = bmod(1)
            cBp1T(2) = 0

            cBp2T(0) = bmod(2)
            cBp2T(1) = bmod(3)
            cBp2T(2) = 0

            ' Direction of the first segment. Adding a quarter turn gives its left-hand normal,
            ' and the point at thickness distance along that normal is compared with the marker
            ' point.
            Dim mBangRad As Double = AcDoc.Utility.AngleFromXAxis(cBp1T, cBp2T)


            Dim mBangLD As Double = mBangRad + (Math.PI * 0.5)

            NewpicT = AcDoc.Utility.PolarPoint(cBp1T, mBangLD, mBthick)

            ' With no point on TELVOVAN_DEF, AreaCent is Nothing and this line throws.
            OBJCC = AreaCent.coordinates

            DisT = DistanceBtween2Points(NewpicT, OBJCC)

            mBoffset2 = "0"

            ' Example: a first segment from (0,0) to (10,0) with thickness 2 gives NewpicT (0,2).
            ' A marker at (0,2) has distance 0, so the thickness stays positive and the flag is
            ' "0". A marker farther than 0.001 makes the thickness -2 and the flag "1", moving the
            ' material to the other side.
            If DisT > 0.001 Then
                mBthick = mBthick * -1
                mBoffset2 = "1"
            End If

            ' Offset della linea di inizio per la creazione del mare rosso
            Dim apolC As BricscadDb.AcadLWPolyline = Offset(MBAsheet, mBthick, Nothing)

            'offset per fare la polyline di intersezione
            Dim OffSet2P As Double = mBthick / 2

            ' apolC is the full-thickness offset and this one the half-thickness offset of the
            ' unfilleted base; both are read for coordinates further down and then deleted.
            Dim mBoffset2Pline As BricscadDb.AcadLWPolyline = Offset(MBAsheet, OffSet2P, Nothing)


            ' arrotondo le polilinee
            Dim mBRSheetCalc As Double = System.Convert.ToDouble(ObjR) / 100

            ' Fillet radius for the mid-thickness line is RAD/100 plus half the thickness, so the
            ' two faces offset from it keep radii of RAD/100 and RAD/100 plus the thickness.
            ' Example: RAD "300" with thickness 2 gives 4, and the faces end with radii 3 and 5.
            Dim OffsetR2 As Double = mBRSheetCalc + Math.Abs(mBthick / 2)
            Dim OffsetR As Double = mBRSheetCalc + Math.Abs(mBthick)


            ' arrotondo gli spigoli
            Dim NomeLinePos As String = ""
            Dim APolX As BricscadDb.AcadLWPolyline = Nothing

            ' In the "acad" branch the offset polyline itself is filleted through handent and used
            ' as APolX. The other branch first tags the offset with xdata, then searches the
            ' drawing for the polyline carrying that tag and uses it as APolX.
            If Common.xCAD = "acad" Then
                APolX = Offset(MBAsheet, OffSet2P, Nothing)
                ' The radius uses the invariant culture so the command line always gets a decimal
                ' point; vbCr ends the command.
                NomeLinePos = "_FILLET _R " & OffsetR2.ToString(System.Globalization.CultureInfo.InvariantCulture) & " _P (handent """ & APolX.Handle & """)" & vbCr
                MyDoc.SendCommand(NomeLinePos)
            Else

                Dim mOffsetPline As Object = Offset(MBAsheet, OffSet2P, Nothing)


                ' The tag includes the offset's handle, so it is unique for this offset.
                Dim MySheetobjX As String = "SheetObj" & mOffsetPline.Handle
                Dim mArray(1) As Short
                Dim mValue(1) As Object

                Dim MyAppName As String = "CALDATEC-TELVOVAN"

                ' Group code 1001 carries the application name and 1000 the string tag, in the
                ' order xdata expects.
                mArray(0) = 1001
                mValue(0) = MyAppName
                mArray(1) = 1000
                mValue(1) = MySheetobjX

                mOffsetPline.SetXData(mArray, mValue)

                NomeLinePos = "_FILLET _R " & OffsetR2.ToString(System.Globalization.CultureInfo.InvariantCulture) & " _P " & "(handent " & """" & mOffsetPline.Handle & Chr(34) & ")" & vbCr



                MyDoc.SendCommand(NomeLinePos)

                Dim mVarname As Object = Nothing
                Dim XDObject As Object = Nothing

                Dim ssetObj10 As BricscadApp.AcadSelectionSet
                ' The name is built from the current time to the second, converted to hex, so
                ' repeated runs do not reuse a set name.
                ssetObj10 = AcDoc.SelectionSets.Add("X" & Hex(Format(Now, "yyMMddHHmmss")).ToString)

                ssetObj10.Clear()

                ' Every entity in the drawing is scanned, not only the picked group.
                ssetObj10.Select(BricscadDb.AcSelect.acSelectionSetAll)

                Dim Extent As Integer = 0
                Dim Nsel As Integer = ssetObj10.Count

                For xx As Integer = 0 To Nsel - 1


                    ' Entities that throw while being read are skipped silently.
                    Try

                        'controllo che sia una polilinea
                        If ssetObj10.Item(xx).ObjectName = "AcDbPolyline" Or ssetObj10.Item(xx).ObjectName = "AcDbLightWeightPolyline" Then

                            ' leggo l'xdata e mi fermo al primo tipo.
                            Dim tempSheet As Object = ssetObj10.Item(xx)

                            ' An empty application name asks for all xdata; index 1 is the tag
                            ' string only when this application's group comes first on the entity.
                            tempSheet.GetXdata("", XDObject, mVarname)


                            ' Ciclo le polilinee per cercare quelle che hanno un X-Data uguale


                            ' ottengo X-Data
                            If Not mVarname Is Nothing Then

                                If mVarname(1) = MySheetobjX Then
                                    Dim tempCoords As Double() = tempSheet.Coordinates
                                    ' Extent stays 0, so the first polyline with a matching tag
                                    ' and any vertices is taken and the search stops.
                                    If tempCoords.Length > Extent Then
                                        APolX = tempSheet
                                        Exit For
                                    End If
                                End If
                            End If
                        End If

                    Catch ex As Exception

                    End Try

                Next xx

                ssetObj10.Delete()


            End If

            ' Offsetting the filleted mid line by plus and minus half the thickness gives the two
            ' rounded faces. Only their coordinates are kept, and all three temporary polylines
            ' are deleted.
            Handle2Pline = Offset(APolX, OffSet2P, Nothing)

            OBJpoint = Handle2Pline.Coordinates

            t4 = Offset(APolX, OffSet2P * -1, Nothing)

            OBJneg = t4.Coordinates


            t4.Delete()
            Handle2Pline.Delete()
            APolX.Delete()

            Obj0 = MBAsheet.Coordinates

            Dim linepoints1, LinePoints2 As Integer

            ' LWPolyline coordinates are flat x,y pairs, so half the array length is the vertex
            ' count.
            linepoints1 = CInt(Obj0.Length / 2)
            LinePoints2 = CInt(OBJneg.Length / 2)
            ' Every string starts with the segment count of the base line, then "x,y" pairs
            ' rounded to 4 places (a decimal point in any culture, as the comma parts x from y)
            ' and joined by ";". For example, 3 base vertices give "2;0,0;10,0;10,5".
            Dim Stringa1l As String = (linepoints1 - 1).ToString
            ' leggo le coordinate per costruire la linea piana 
            For kh As Integer = 0 To LinePoints2 - 1           ' coordinate x e y
                Stringa1l = Stringa1l & ";" & Math.Round(OBJneg(kh * 2), 4).ToString(Globalization.CultureInfo.InvariantCulture) & "," & Math.Round(OBJneg(kh * 2 + 1), 4).ToString(Globalization.CultureInfo.InvariantCulture)
            Next
            ' carico poly1
            Dim linepoints1OBJ As Integer

            linepoints1OBJ = CInt(OBJpoint.Length / 2)
            ' Uses the same header as PolyCentr, the base line's segment count, even though the
            ' filleted face has more vertices.
            Dim Stringa1OBJ As String = (linepoints1 - 1).ToString
            ' leggo le coordinate per costruire la linea piana 
            For ky As Integer = 0 To linepoints1OBJ - 1           ' coordinate x e y
                Stringa1OBJ = Stringa1OBJ & ";" & Math.Round(OBJpoint(ky * 2), 4).ToString(Globalization.CultureInfo.InvariantCulture) & "," & Math.Round(OBJpoint(ky * 2 + 1), 4).ToString(Globalization.CultureInfo.InvariantCulture)

            Next
            ' carico poly 1
            ' POLY1
            Dim Stringa0 As String = ObjM & "," & mBoffset2

            ' Poly1 differs from the other two strings. Its header is the raw THICK text and the
            ' side flag, for example "200,1", followed by the unfilleted base vertices.
            For gk As Integer = 0 To linepoints1 - 1           ' coordinate x e y
                Stringa0 = Stringa0 & ";" & Math.Round(Obj0(gk * 2), 4).ToString(Globalization.CultureInfo.InvariantCulture) & "," & Math.Round(Obj0(gk * 2 + 1), 4).ToString(Globalization.CultureInfo.InvariantCulture)
            Next

            Dim Poly1 As String = Stringa0
            Dim PolyCentr As String = Stringa1l
            Dim PolyOBJ2 As String = Stringa1OBJ


            ' TaglioU is the full-thickness offset; both offset polylines are deleted once their
            ' coordinates have been copied.
            Dim basePoints() As Double = MBAsheet.coordinates
            Dim TaglioU() As Double = apolC.Coordinates
            Dim TaglioU2() As Double = mBoffset2Pline.Coordinates
            apolC.Delete()
            mBoffset2Pline.Delete()

            Dim mTriangPrime As Double = basePoints.Length - 1

            Dim PosSDXCont As Double = 0
            Dim p2dx As Double = 0
            Dim mACadLayer As String


            mACadLayer = MyDoc.GetVariable("CLAYER")


            ' The first two characters of MAT pick the layer family, so a material starting "AL"
            ' gives AL_CONT, and an empty MAT uses DUMMY. Each checked layer that does not exist
            ' falls back to the current layer. These names are module-level, so they keep their
            ' values after this call.
            Dim SubStrLayer As String = Mid(ObjX, 1, 2)
            If SubStrLayer = "" Then SubStrLayer = "DUMMY"

            LayCont = SubStrLayer & "_CONT"
            LayEdge = SubStrLayer & "_EDGE"
            LayHidd = SubStrLayer & "_HIDD"
            LayMat = SubStrLayer & "_MAT_HIDD"
            LayHatch = SubStrLayer & "_HATCH"
            LayText = SubStrLayer & "_TEXT"
            LayCent = SubStrLayer & "_CENT"

            If basLayertools.CheckLayer(LayCont, MyDoc, False) = False Then
                LayCont = mACadLayer
            End If

            If basLayertools.CheckLayer(LayEdge, MyDoc, False) = False Then
                LayEdge = mACadLayer
            End If

            If basLayertools.CheckLayer(LayHidd, MyDoc, False) = False Then
                LayHidd = mACadLayer
            End If
            If basLayertools.CheckLayer(LayHatch, MyDoc, False) = False Then
                LayHatch = mACadLayer
            End If


            If basLayertools.CheckLayer(LayText, MyDoc, False) = False Then
                LayText = mACadLayer
            End If

            If basLayertools.CheckLayer(LayCent, MyDoc, False) = False Then
                LayCent = mACadLayer

            End If


            ' CREO LA LINEA PIU esterna 
            If BaseLine(0) Is Nothing Then Exit Sub
            ' Will hold a copy of the piece with the lowest extreme, placed on TELVOVAN_DEF.
            Dim lcOffLn As BricscadDb.AcadLWPolyline = Nothing

            ' Exit Sub just above still runs Finally. The baseline at index 0 is moved to
            ' TELVOVAN_DEF2 with a ByLayer linetype.
            Dim lcBaseLn As BricscadDb.AcadLWPolyline = BaseLine(0)
            Dim lpBaseLn As Object = BaseLine(1)
            lcBaseLn.Layer = "TELVOVAN_DEF2"
            lcBaseLn.Linetype = "ByLayer"
            Dim mcSide, mpSide As Integer
            mcSide = 0
            mpSide = 1
            ' VEDIAMO SE offset è negativo
            ' INVERTO LE COORDINATE

            If mBthick < 0 Then
                ' A negative thickness swaps the side codes given to the two Ltdef_Ble calls, so
                ' the left set follows the material side.
                mcSide = 1
                mpSide = 0
            End If
            Dim mBthickCS As Double = Math.Abs(mBthick)

            ' The left set is computed from the base vertices and the right set from the
            ' full-thickness offset TaglioU. Each call gets its side code, the marker point, the
            ' radius and the absolute thickness. TelvovanHideBl gives a matching integer array for
            ' each set, which is passed to Pside.
            Dim mOffS1CS() As Double = Ltdef_Ble(basePoints, basePoints(1), mcSide, OBJCC, mBRSheetCalc, mBthickCS)

            Dim mSideUL As Integer() = TelvovanHideBl(basePoints, basePoints, TaglioU, mBthickCS)

            Dim LeftBase, RightBase As ArrayList
            Dim mOfsRet() As Double = Ltdef_Ble(TaglioU, basePoints(1), mpSide, OBJCC, mBRSheetCalc, mBthickCS)

            Dim mSideUR As Integer() = TelvovanHideBl(TaglioU, basePoints, TaglioU, mBthickCS)


            ' Each value is negated before GetMinMax and the extreme comparisons below, so those
            ' comparisons see the opposite sign.
            For yk As Integer = 0 To mOffS1CS.Length - 1
                mOffS1CS(yk) = mOffS1CS(yk) * -1
            Next

            For yk As Integer = 0 To mOfsRet.Length - 1
                mOfsRet(yk) = mOfsRet(yk) * -1
            Next


            Dim m_srciL2 As New ArrayList

            ' non uso list.reverse perchè qualche volta è buggato !
            m_srciL2.Add(lcBaseLn)
            ' Pside gets a list seeded with the base line. The code below treats entry k+1 of its
            ' result as the piece for value k, and its loops start at 1.
            LeftBase = Pside(m_srciL2, mOffS1CS, Nothing, mSideUL)

            Dim PIICal As Integer() = GetMinMax(mOffS1CS)

            Dim PIJCal As Integer()

            Dim m_srciR1 As New ArrayList

            m_srciR1.Add(lcBaseLn)
            RightBase = Pside(m_srciR1, mOfsRet, Nothing, mSideUR)

            PIJCal = GetMinMax(mOfsRet)

            ' CONTROLLO DISTANZE ESTREME PER TAGLIO 

            Dim p2dxjust As Double = 0

            'PIICal(0) = Index minimo X
            'PIICal(1) = Index MASSIMO X
            If mOffS1CS(PIICal(0)) < mOfsRet(PIJCal(0)) Then
                ' p2dxjust adds the magnitude of the lower of the two minima to that of the higher
                ' of the two maxima. Example: minima -3 (left) and -5 (right) give 5, maxima 4 and
                ' 2 give 4, and the total 9 is rounded to six places and passed to CutP.
                p2dxjust = Math.Abs(mOffS1CS(PIICal(0)))
            Else
                p2dxjust = Math.Abs(mOfsRet(PIJCal(0)))
            End If


            If mOffS1CS(PIICal(1)) > mOfsRet(PIJCal(1)) Then
                p2dxjust = p2dxjust + Math.Abs(mOffS1CS(PIICal(1)))
            Else
                p2dxjust = p2dxjust + Math.Abs(mOfsRet(PIJCal(1)))
            End If

            p2dxjust = Math.Round(p2dxjust, 6)


            If mOffS1CS(PIICal(0)) < mOfsRet(PIJCal(0)) Then
                ' The piece with the lower minimum goes first in the list, and a copy of it on
                ' TELVOVAN_DEF becomes the second entry.
                MBAprofil.Add(LeftBase(PIICal(0) + 1))
                lcOffLn = LeftBase(PIICal(0) + 1).Copy
            Else
                MBAprofil.Add(RightBase(PIJCal(0) + 1))
                lcOffLn = RightBase(PIJCal(0) + 1).Copy
            End If


            lcOffLn.Layer = "TELVOVAN_DEF"
            lcOffLn.Linetype = "ByLayer"

            ' CutP gets the pieces in this order: the extreme-minimum piece and its copy on
            ' TELVOVAN_DEF, the base line, left pieces, right pieces, and last the extreme-maximum
            ' piece.
            MBAprofil.Add(lcOffLn)

            MBAprofil.Add(lcBaseLn)
            Dim mpcont As Boolean = False

            ' mpcont marks which side owns the higher maximum; that piece is skipped in its side's
            ' loop and appended last.
            If mOffS1CS(PIICal(1)) > mOfsRet(PIJCal(1)) Then
                mpcont = True
            End If

            ' aggiungo antera sx
            For sxt As Integer = 1 To LeftBase.Count - 1
                If mpcont And sxt = PIICal(1) + 1 Then
                Else
                    MBAprofil.Add(LeftBase(sxt))
                End If
            Next

            ' aggiungo anterwa DX

            For dxt As Integer = 1 To RightBase.Count - 1
                If Not mpcont And dxt = PIJCal(1) + 1 Then
                Else
                    MBAprofil.Add(RightBase(dxt))
                End If
            Next

            If mOffS1CS(PIICal(1)) > mOfsRet(PIJCal(1)) Then
                MBAprofil.Add(LeftBase(PIICal(1) + 1))
            Else
                MBAprofil.Add(RightBase(PIJCal(1) + 1))
            End If

            Dim PosLeft As ArrayList
            ' CutP gets the ordered pieces, the raw RAD text, the three coordinate strings, the
            ' total width, the edge layer and the PRF text; the list it returns is not used here.
            PosLeft = CutP(MBAprofil, ObjR, Poly1, p2dxjust, PolyCentr, PolyOBJ2, LayEdge, OBJA, Nothing, "BL", True)

        Catch ex As Exception
            ' Any error, including a missing attribute, marker point or base polyline in the
            ' group, ends here with a modal message.
            MsgBox("telvovan_sheet2: " & Err.Description, MsgBoxStyle.SystemModal)
        Finally
            ' Runs on a normal end, on an early Exit Sub and on errors: it frees the pick
            ' selection set and restores the saved system variables.
            If ssetObj2 IsNot Nothing Then ssetObj2.Delete()
            If PickStyle IsNot Nothing Then MyDoc.SetVariable("PICKSTYLE", PickStyle)
            If CmdEcho IsNot Nothing Then MyDoc.SetVariable("CMDECHO", CmdEcho)
        End Try
    End Sub


End Module
