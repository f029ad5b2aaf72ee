' Builds sheet-metal profile sections inside a closed boundary in a BricsCAD drawing.
' TelvovanFillprf reads the boundary's bounding box and zooms to it. It inserts a definition block
' whose attributes it fills in. Then, for each spacing in GlbList, it cuts two vertical lines
' through the boundary, orders the intersection corners and passes them to TelvovanProfil2,
' collecting every entity into a new named group. TelvovanProfil4 splits a semicolon-delimited
' argument string into values for TelvovanProfil3. Module fields carry state across calls:
' TelvovanFillprf overwrites ATT2 and LayEdge, and reads the public MaxDist and Profile90.
Imports BricscadApp
Imports BricscadDb
Imports Teigha.Runtime
Imports Bricscad.EditorInput
Imports System.Runtime.InteropServices
Imports Bricscad.ApplicationServices
Partial Module TelvovanProfil
    Dim MyDoc As BricscadApp.AcadDocument


    ''' <summary>
    ''' ATT1 and ATT2 are copied into the block attributes of the same tag names; ATT2 is set per
    ''' call by TelvovanFillprf.
    ''' </summary>
    Dim Bp As Integer = 0, ATT1 As Integer = 0, ATT2 As Integer = 0
    Public KopfPl As Integer = 0, Gelander As Integer = 0
    Dim ZHO As Integer = 0, ZO As Integer = 0, NH1 As String = ""
    ''' <summary>
    ''' MaxDist is written into the RAD attribute, and Profile90 makes each section level its top
    ''' and bottom edges.
    ''' </summary>
    Public MaxDist As Double = 0, Profile90 As Boolean = False
    Dim Invers As Boolean = False
    ''' <summary>
    ''' LayEdge is replaced on every TelvovanFillprf call by the material prefix plus "_EDGE", for
    ''' example "CN_EDGE".
    ''' </summary>
    Dim LayCont As String = "ST_CONT", LayEdge As String = "ST_EDGE", LayHidd As String = "ST_HIDD",
        LayMat As String = "ST_MAT_HIDD", LayHatch As String = "ST_HATCH", LayText As String = "ST_TEXT",
        LayCent As String = "ST_CENT", LayDots As String = "ST_DOTS"
    'Alte Deutsche Bezeichungen
    Dim txBaseObj As String = "Basis-Objekt wählen - oder 'Enter' für neu :",
        txFirstPoint As String = "Erster Punkt: ", txNextPoint As String = "Nächster Punkt: ",
        txNotPline As String = "Objekt ist keine Polylinie", txOffset As String = "Seite, auf die versetzt werden soll: ",
        txSelectPoint As String = "Punkt wählen oder 'Enter' für Objekt ändern: ",
        txNoBoundary As String = "Keine Umgrenzung gefunden.. ", txSelectSheet As String = "Blechprofil-Schnitt wählen:"
    ''' <summary>
    ''' Maps material codes to a layer prefix with exact, case-sensitive matches, for example "A2"
    ''' to "CN" and "" to "ST"; unlisted codes come back unchanged, and with no declared return type
    ''' the result is an Object.
    ''' </summary>
    Function CheckMat(ByVal Mat As String)

        If Mat = "A2" Then Mat = "CN"
        If Mat = "CNS" Then Mat = "CN"
        If Mat = "ALU" Then Mat = "AL"
        If Mat = "" Then Mat = "ST"
        If Mat = " " Then Mat = "ST"
        If Mat = "?" Then Mat = "CN"
        If Mat = "A4" Then Mat = "ST"
        If Mat = "DI" Then Mat = "PL"

        Return Mat
    End Function
    ''' <summary>
    ''' Bound1 must expose Coordinates as flat x,y pairs and IntersectWith; GlbList(0) is the first
    ''' cut's offset from the box's left edge, and each later entry is the gap added after a section
    ''' of width B.
    ''' </summary>
    Sub TelvovanFillprf(ByVal BE As String, ByVal NH As String, ByVal TY As String, ByVal PH As Double, ByVal PB As Double, ByVal TS As Double, ByVal TF As Double, ByVal RA As Double,
                   ByVal ATTR1 As Integer, ByVal ATTR2 As Integer, ByVal MAT As String, ByVal SCH As String, ByVal TXT As String, ByVal EX As String, ByVal W1 As Integer,
                   W2 As Integer, W3 As Integer, ByVal FLI As Double, ByVal FRE As Double, ByVal PtList() As Double, ByVal Dyn As Boolean,
                   ByVal Bound1 As Object, ByVal GlbList() As Double)


        Dim ent(0) As BricscadDb.AcadEntity, AuGr As BricscadDb.AcadGroup, ZXY4(), ZXY5() As Double, zOB, zOB2 As Object, uu As Integer, ET As String
        ' ET records the current stage so the error message shows where a failure happened.
        ET = "0"
        ' With no boundary the routine returns without drawing or reporting anything.
        If Bound1 Is Nothing Then Exit Sub
        Try
            AcadInit()
            MyDoc = AcDoc
            Dim B As Double = 0
            Dim auto1
            ' Incrementing USERi1 gives each call its own group name, for example counter 7 gives
            ' "GE7_" plus a timestamp and leaves 8 behind.
            auto1 = AcDoc.GetVariable("USERi1")
            AcDoc.SetVariable("USERi1", auto1 + 1)
            AuGr = MyDoc.Groups.Add("GE" & auto1 & "_" & Format(Now, "yyMMddHHmmss"))
            ET = "1"
            ' The definition layer is reused and made visible, or created with colour 43 and set
            ' not to plot.
            If CheckLayer("TELVOVAN_DEF", AcDoc, False) = True Then
                zOB = AcDoc.Layers.Item("TELVOVAN_DEF")
                zOB.LayerOn = True
                zOB.Freeze = False
            Else : zOB = AcDoc.Layers.Add("TELVOVAN_DEF")
                zOB.color = 43
                zOB.Plottable = False
            End If
            ET = "2"
            MAT = CheckMat(MAT)
            LayEdge = MAT & "_EDGE"
            If CheckLayer(LayEdge, AcDoc, False) = True Then
                zOB2 = AcDoc.Layers.Item(LayEdge)
                zOB2.LayerOn = True
            Else : zOB2 = AcDoc.Layers.Add(LayEdge)
                zOB2.Plottable = True
            End If
            ET = "3"
            ent(0) = Bound1


            Dim ptMinB(2), ptMaxB(2), zto() As Double, xmin1, xmax1, ymin1, ymax1, X00 As Double
            zto = Bound1.Coordinates
            ' For coordinates 0,0 100,0 100,50 0,50 the box is x 0..100 and y 0..50, and the zoom
            ' window becomes -200..300 by -200..250.
            xmin1 = zto(0) : xmax1 = zto(0) : ymin1 = zto(1) : ymax1 = zto(1)

            Dim np As Integer = zto.Length() / 2
            For z = 0 To np - 1
                uu = z * 2
                If zto(uu) < xmin1 Then xmin1 = zto(uu)
                If zto(uu + 1) < ymin1 Then ymin1 = zto(uu + 1)
                If zto(uu) > xmax1 Then xmax1 = zto(uu)
                If zto(uu + 1) > ymax1 Then ymax1 = zto(uu + 1)
            Next

            ptMinB(0) = xmin1 - 200 : ptMinB(1) = ymin1 - 200 : ptMinB(2) = 0

            ptMaxB(0) = xmax1 + 200 : ptMaxB(1) = ymax1 + 200 : ptMaxB(2) = 0

            Acad.ZoomWindow(ptMinB, ptMaxB)

            ET = "4"
            ' In this single-line If both statements after Then belong to the true branch: ATTR1
            ' above 4 uses PB as the section width and sets ATT2 to 1; otherwise PH is used and
            ' ATT2 is 0.
            If ATTR1 > 4 Then ATT2 = 1 : B = PB Else ATT2 = 0 : B = PH
            X00 = GlbList(0)
            Dim zp2(1), zp1(1) As Double, zoff1 As Double
            ' zp1 and zp2 are the bottom and top of the first cut line, X00 to the right of the
            ' box's left edge.
            zp1(0) = xmin1 + X00 : zp1(1) = ymin1
            zp2(0) = xmin1 + X00 : zp2(1) = ymax1
            zoff1 = xmax1 - xmin1
            Dim zp3(2) As Double, zAttr
            ' A point at the box centre is added to the group alongside the block.
            zp3(0) = zoff1 / 2 + xmin1 : zp3(1) = (ymax1 - ymin1) / 2 + ymin1 : zp3(2) = 0
            zAttr = AcDoc.ModelSpace.AddPoint(zp3)
            Dim IntAttID As Integer, AttIDName As String
            IntAttID = AcDoc.GetVariable("USERI1") + 1
            Dim wrstring As String
            wrstring = Convert.ToInt32(AcDoc.GetVariable("tduupdate")).ToString
            ' USERI1 has already been incremented here, so this name's number is one higher than
            ' the group's number; ToInt16 throws once the counter exceeds 32767, and that lands in
            ' the Catch.
            AttIDName = "GE" & Convert.ToInt16(AcDoc.GetVariable("USERI1")) & "_" & wrstring
            Dim zp(2) As Double
            zp(0) = xmin1 : zp(1) = ymin1 : zp(2) = 0

            ET = "5"
            ' ent grows by one slot per added entity; slot 0 always holds the boundary.
            ReDim Preserve ent(UBound(ent) + 1)
            ent(UBound(ent)) = zAttr
            Dim insobj1 As BricscadDb.AcadBlockReference, ZO6 As Object, ANG7 As Double, attr6 As Integer, Att8 As String
            ANG7 = 1
            ' The block goes at the box's lower-left corner at scale 1 with no rotation, and its
            ' attributes are then filled by tag, with STK set to the section count, GlbList.Length
            ' minus one.
            insobj1 = MyDoc.ModelSpace.InsertBlock(zp, "TELVOVAN_DEF2.dwg", ANG7, ANG7, ANG7, 0)
            insobj1.Layer = "TELVOVAN_DEF"
            ZO6 = insobj1.GetAttributes
            For attr6 = 0 To ZO6.Length - 1
                Att8 = ZO6(attr6).TagString()
                If Att8 = "MAT" Then ZO6(attr6).TextString = LayEdge
                If Att8 = "NAME" Then ZO6(attr6).TextString = AttIDName
                If Att8 = "THICK" Then ZO6(attr6).TextString = NH.ToString
                If Att8 = "RAD" Then ZO6(attr6).TextString = MaxDist.ToString
                If Att8 = "MI" Then ZO6(attr6).TextString = ""
                If Att8 = "PRF" Then ZO6(attr6).TextString = NH
                If Att8 = "ATT1" Then ZO6(attr6).TextString = ATT1
                If Att8 = "ATT2" Then ZO6(attr6).TextString = ATT2
                If Att8 = "AXIS" Then ZO6(attr6).TextString = ""
                If Att8 = "STK" Then ZO6(attr6).TextString = (GlbList.Length() - 1).ToString()
            Next

            insobj1.Update()
            ET = "6"
            ReDim Preserve ent(UBound(ent) + 1)
            ent(UBound(ent)) = insobj1


            ' Each pass draws one section at the current zp1/zp2 x position, then moves that
            ' position right.
            For o = 1 To GlbList.Length() - 1
                Dim pz(3), pz1(3) As Double, line1, line2 As BricscadDb.AcadLWPolyline
                ' pz lists the upper point first; since zp2 is set to ymax it is normally the
                ' first point.
                If zp2(1) > zp1(1) Then
                    pz(0) = zp2(0) : pz(1) = zp2(1) : pz(2) = zp1(0) : pz(3) = zp1(1)
                Else : pz(0) = zp1(0) : pz(1) = zp1(1) : pz(2) = zp2(0) : pz(3) = zp2(1)
                End If
                ET = "A-" & o.ToString()
                ' pz1 is the same cut line shifted right by the section width B.
                pz1(0) = pz(0) + B : pz1(1) = pz(1) : pz1(2) = pz(2) + B : pz1(3) = pz(3)

                line1 = AcDoc.ModelSpace.AddLightWeightPolyline(pz)
                line2 = AcDoc.ModelSpace.AddLightWeightPolyline(pz1)
                Dim ZXY(7) As Double
                ' IntersectWith returns flat x,y,z triples; the temporary cut lines are deleted
                ' once these are read.
                ZXY4 = Bound1.IntersectWith(line1, 0)
                ZXY5 = Bound1.IntersectWith(line2, 0)
                ET = "B-" & o.ToString()
                line1.Delete()
                line2.Delete()
                ' When a line meets the boundary only once, a second point is made at the same x
                ' with the other line's y, for example from its second point, so both arrays hold
                ' two points.
                Dim Single4 As Boolean = (ZXY4.Length = 3)
                If ZXY4.Length = 3 Then ReDim Preserve ZXY4(5) : ZXY4(3) = ZXY4(0) : ZXY4(4) = If(ZXY5.Length = 3, ZXY5(1), ZXY5(4)) : ZXY4(5) = 0
                If ZXY5.Length = 3 Then ReDim Preserve ZXY5(5) : ZXY5(3) = ZXY5(0) : ZXY5(4) = If(Single4, ZXY4(1), ZXY4(4)) : ZXY5(5) = 0
                ' After sorting, ZXY holds the left top (0,1), right top (2,3), left bottom (4,5)
                ' and right bottom (6,7).
                If ZXY4(1) > ZXY4(4) Then
                    ZXY(0) = ZXY4(0) : ZXY(1) = ZXY4(1) : ZXY(4) = ZXY4(3) : ZXY(5) = ZXY4(4)
                Else : ZXY(0) = ZXY4(3) : ZXY(1) = ZXY4(4) : ZXY(4) = ZXY4(0) : ZXY(5) = ZXY4(1)
                End If

                If ZXY5(1) > ZXY5(4) Then
                    ZXY(2) = ZXY5(0) : ZXY(3) = ZXY5(1) : ZXY(6) = ZXY5(3) : ZXY(7) = ZXY5(4)
                Else : ZXY(2) = ZXY5(3) : ZXY(3) = ZXY5(4) : ZXY(6) = ZXY5(0) : ZXY(7) = ZXY5(1)
                End If
                ' Tops drop to the lower of the two and bottoms rise to the higher, for example
                ' tops 120 and 110 both become 110.
                If Profile90 = True Then
                    If ZXY(1) < ZXY(3) Then ZXY(3) = ZXY(1) Else ZXY(1) = ZXY(3)
                    If ZXY(7) > ZXY(5) Then ZXY(5) = ZXY(7) Else ZXY(7) = ZXY(5)
                End If


                Dim ArL6 As New ArrayList

                ' Only the first entity returned by TelvovanProfil2 is added to the group.
                ArL6 = TelvovanProfil2(BE, NH, TY, PH, PB, TS, TF, RA, ATTR1, ATTR2, MAT, SCH,
                                  TXT, EX, W1, W2, W3, FLI, FRE, pz, ZXY, Nothing, Nothing, Dyn)
                ET = "C-" & o.ToString()
                Dim PrfEnt As BricscadDb.AcadEntity = ArL6.Item(0)
                ReDim Preserve ent(UBound(ent) + 1)
                ent(UBound(ent)) = PrfEnt
                ' With xmin 0, GlbList {10, 5} and B 40, the first cut spans x 10 to 50 and the
                ' next cut would start at 10 + 5 + 40 = 55.
                X00 = GlbList(o)
                zp1(0) = zp1(0) + X00 + B
                zp1(1) = ymin1
                zp2(0) = zp2(0) + X00 + B
                zp2(1) = ymax1
            Next
            ' The entities join the group only after every section has finished.
            AuGr.AppendItems(ent)
        Catch ex1 As Exception
            ' An ET value such as "A-2" means the error came in the second section, before the
            ' intersections were taken.
            MsgBox("Fillprf: " & ET & " - " & Err.Description, MsgBoxStyle.SystemModal)
            Exit Sub
        End Try
    End Sub

#Region "Profileerstellen  2D MBP"


    ''' <summary>
    ''' Each field, the last one included, must end with ";", because Mid is 1-based while IndexOf
    ''' is 0-based: for "A;B;" the index is 1, so Mid takes "A" and then resumes at "B;".
    ''' </summary>
    Sub TelvovanProfil4(ByVal Args As String)
        Dim ARL As New ArrayList

        Try
            Dim NH As String
            Dim KopfP As Integer, GelP As Integer, TO1 As Double, ME1 As Double, RE1 As Double,
                TY As String, AT1 As Integer, AT2 As Integer, FL As Double, FR As Double, MAT As String,
                PB As Double, PH As Double
            Dim p0 As String
            p0 = Args
            NH = Mid(p0, 1, p0.IndexOf(";")) : ARL.Add(NH)
            p0 = Mid(p0, p0.IndexOf(";") + 2) : TY = Mid(p0, 1, p0.IndexOf(";")) : ARL.Add(TY)
            p0 = Mid(p0, p0.IndexOf(";") + 2) : Dim MI As String
            MI = Mid(p0, 1, p0.IndexOf(";")) : ARL.Add(MI) 'Mitte1

            ' CDbl and CInt parse using the current culture, and any bad field raises an error
            ' that the Catch reports.
            p0 = Mid(p0, p0.IndexOf(";") + 2) : FL = CDbl(Mid(p0, 1, p0.IndexOf(";"))) : ARL.Add(FL) 'Flansch links
            p0 = Mid(p0, p0.IndexOf(";") + 2) : FR = CDbl(Mid(p0, 1, p0.IndexOf(";"))) : ARL.Add(FR) 'Flasch rechts
            p0 = Mid(p0, p0.IndexOf(";") + 2) : RE1 = CDbl(Mid(p0, 1, p0.IndexOf(";"))) : ARL.Add(RE1) 'Radius
            p0 = Mid(p0, p0.IndexOf(";") + 2) : ME1 = CDbl(Mid(p0, 1, p0.IndexOf(";"))) : ARL.Add(ME1) 'mitte
            p0 = Mid(p0, p0.IndexOf(";") + 2) : TO1 = CDbl(Mid(p0, 1, p0.IndexOf(";"))) : ARL.Add(TO1) 'top
            p0 = Mid(p0, p0.IndexOf(";") + 2) : KopfP = CInt(Mid(p0, 1, p0.IndexOf(";"))) : ARL.Add(KopfP) 'kopfp
            p0 = Mid(p0, p0.IndexOf(";") + 2) : GelP = CInt(Mid(p0, 1, p0.IndexOf(";"))) : ARL.Add(GelP) 'gelp
            p0 = Mid(p0, p0.IndexOf(";") + 2) : Dim sch As String : sch = Mid(p0, 1, p0.IndexOf(";")) : ARL.Add(sch)
            p0 = Mid(p0, p0.IndexOf(";") + 2) : MAT = Mid(p0, 1, p0.IndexOf(";")) : ARL.Add(MAT)
            p0 = Mid(p0, p0.IndexOf(";") + 2) : Dim txt As String : txt = Mid(p0, 1, p0.IndexOf(";")) : ARL.Add(txt)
            p0 = Mid(p0, p0.IndexOf(";") + 2) : Dim exTxt As String : exTxt = Mid(p0, 1, p0.IndexOf(";")) : ARL.Add(exTxt)
            p0 = Mid(p0, p0.IndexOf(";") + 2) : AT1 = CInt(Mid(p0, 1, p0.IndexOf(";"))) : ARL.Add(AT1)
            p0 = Mid(p0, p0.IndexOf(";") + 2) : AT2 = CInt(Mid(p0, 1, p0.IndexOf(";"))) : ARL.Add(AT2)
            p0 = Mid(p0, p0.IndexOf(";") + 2) : Dim w3 As Integer = CInt(Mid(p0, 1, p0.IndexOf(";"))) : ARL.Add(w3)
            p0 = Mid(p0, p0.IndexOf(";") + 2) : PB = CDbl(Mid(p0, 1, p0.IndexOf(";"))) : ARL.Add(PB)
            p0 = Mid(p0, p0.IndexOf(";") + 2) : PH = CDbl(Mid(p0, 1, p0.IndexOf(";"))) : ARL.Add(PH)
            ' TelvovanProfil3 receives the 19 values in exactly this positional order.
            TelvovanProfil3(ARL)

        Catch ex As Exception
            ' A parse error or an error from TelvovanProfil3 shows this message and ends the call
            ' without drawing.
            MsgBox("Call MBP_Profil2:" & Err.Description, MsgBoxStyle.SystemModal)
            Exit Sub
        End Try
    End Sub

#End Region

End Module
