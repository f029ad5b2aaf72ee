' Draws a row of sheet-metal profile sections inside a closed lightweight polyline and ties them,
' with a marker block, into one named group. TelvovanFillprf finds the boundary's extents and
' inserts the marker block with attribute values. It then steps a pair of vertical probe lines
' across the boundary using the offsets in GlbList. For each step it intersects the probes with
' the boundary and hands the resulting four-corner frame to TelvovanProfil2. Every created entity
' is collected and added to the group at the end. TelvovanProfil4 splits a semicolon-separated
' parameter string for TelvovanProfil3, and the module fields ATT2, MaxDist and Profile90 carry
' state between callers and TelvovanFillprf.
Imports GrxCAD.DatabaseServices
Imports GrxCAD.EditorInput
Imports GrxCAD.Geometry
Imports GrxCAD.ApplicationServices
Imports GrxCAD.Runtime
Imports GcadVbaLib
Imports GcadHostMgd
Imports GrxCADDatamanager
Imports GcadMgd

Imports System.Math
Imports System.Convert

Partial Module TelvovanProfil

    ''' <summary>
    ''' Set from Common.AcDoc at the start of each TelvovanFillprf call, then used for the group and
    ''' the block insert.
    ''' </summary>
    Dim MyDoc As GcadVbaLib.GcadDocument
    Dim Bp As Integer = 0
    Dim ATT1 As Integer = 0
    ''' <summary>
    ''' Set by TelvovanFillprf to 1 when ATTR1 &gt; 4 and to 0 otherwise, then written to the
    ''' block's ATT2 attribute.
    ''' </summary>
    Dim ATT2 As Integer = 0

    Public KopfPl As Integer = 0
    Public Gelander As Integer = 0
    Dim ZHO As Integer = 0
    Dim ZO As Integer = 0

    Dim NH1 As String = ""
    ''' <summary>
    ''' Written as text into the marker block's RAD attribute.
    ''' </summary>
    Public MaxDist As Double = 0
    ''' <summary>
    ''' When True, the section frame is squared off: both top corners take the lower of the two top
    ''' Y values and both bottom corners take the higher bottom Y. For example, tops 500 and 480
    ''' both become 480, and bottoms 0 and 20 both become 20.
    ''' </summary>
    Public Profile90 As Boolean = False

    Private Invers As Boolean = False

    Dim LayCont As String = "ST_CONT"
    ''' <summary>
    ''' TelvovanFillprf replaces this with the material prefix plus "_EDGE", so this initial value
    ''' lasts only until the first call.
    ''' </summary>
    Dim LayEdge As String = "ST_EDGE"
    Dim LayHidd As String = "ST_HIDD"
    Dim LayMat As String = "ST_MAT_HIDD"
    Dim LayHatch As String = "ST_HATCH"
    Dim LayText As String = "ST_TEXT"
    Dim LayCent As String = "ST_CENT"
    Dim LayDots As String = "ST_DOTS"

    Dim txBaseObj As String = "Basis-Objekt wählen - oder 'Enter' für neu :"
    Dim txFirstPoint As String = "Erster Punkt: "
    Dim txNextPoint As String = "Nächster Punkt: "
    Dim txNotPline As String = "Objekt ist keine Polylinie"
    Dim txOffset As String = "Seite, auf die versetzt werden soll: "
    Dim txSelectPoint As String = "Punkt wählen oder 'Enter' für Objekt ändern: "
    Dim txNoBoundary As String = "Keine Umgrenzung gefunden.. "
    Dim txSelectSheet As String = "Blechprofil-Schnitt wählen:"

    ''' <summary>
    ''' Maps material codes to the prefix used for the edge layer name: A2, CNS and ? give CN; ALU
    ''' gives AL; empty, a single space and A4 give ST; DI gives PL. Any other code passes through
    ''' unchanged. No output is also a later input, so each code is mapped at most once.
    ''' </summary>
    Public Function CheckMat(ByVal Mat As String)

        If Mat = "A2" Then
            Mat = "CN"
        End If

        If Mat = "CNS" Then
            Mat = "CN"
        End If

        If Mat = "ALU" Then
            Mat = "AL"
        End If

        If Mat = "" Then
            Mat = "ST"
        End If
        If Mat = " " Then
            Mat = "ST"
        End If

        If Mat = "?" Then
            Mat = "CN"
        End If

        If Mat = "A4" Then
            Mat = "ST"
        End If
        If Mat = "DI" Then
            Mat = "PL"
        End If

        Return Mat
    End Function


#Region "Profile Simple"

    ''' <summary>
    ''' Bound1 is treated as a lightweight polyline boundary, and nothing is drawn when it is
    ''' Nothing. GlbList(0) is the offset of the first section from the boundary's left edge, and
    ''' each later entry is the gap added before the next section. The section count is
    ''' GlbList.Length - 1. Most other parameters are passed unchanged to TelvovanProfil2.
    ''' </summary>
    Public Sub TelvovanFillprf(ByVal BE As String, ByVal NH As String, ByVal TY As String, ByVal PH As Double,
                          ByVal PB As Double, ByVal TS As Double, ByVal TF As Double, ByVal RA As Double, ByVal ATTR1 As Integer,
                          ByVal ATTR2 As Integer, ByVal MAT As String, ByVal SCH As String, ByVal TXT As String, ByVal EX As String,
                          ByVal W1 As Integer, ByVal W2 As Integer, ByVal W3 As Integer,
                          ByVal FLI As Double, ByVal FRE As Double, ByVal PtList() As Double, ByVal Dyn As Boolean,
                          ByVal Bound1 As Object, ByVal GlbList() As Double)

        ' Collects the boundary, the insertion point, the marker block and one entity per section;
        ' it grows one slot at a time and becomes the group's contents.
        Dim ee(0) As GcadVbaLib.GcadEntity
        ' Stage marker shown in the error message, so a failure can be traced to a step; the loop
        ' stages A-, B- and C- carry the section index.
        Dim SS As String = "0"

        If Bound1 Is Nothing Then Return

        Dim pta() As Double
        Dim Verschieb As Double
        Dim NahX As Double
        Dim Block As GcadVbaLib.GcadBlockReference
        Dim Pl1Cor() As Double
        Dim Pl2Cor() As Double

        Dim BlAtt1 As Object

        Dim TypAttCount As Integer
        Dim AttTag As String
        Dim GrName As String

        Dim Dx As Double

        Dim Pl1 As GcadVbaLib.GcadLWPolyline
        Dim Pl2 As GcadVbaLib.GcadLWPolyline

        Dim trl As Integer

        Dim Layer01 As Object
        Dim Layer02 As Object

        Dim YMin As Double
        Dim YMax As Double
        Dim XMin As Double
        Dim XMax As Double

        Dim Punkt1() As Double
        Dim pt1() As Double

        Dim DrawPl1() As Double
        Dim DrawPl2() As Double

        Dim LenPl1() As Double


        Try

            AcadInit()

            MyDoc = Common.AcDoc

            Dx = 0
            Dim SymGroup As GcadVbaLib.GcadGroup
            ' The USERi1 system variable is used as a running counter and incremented on each
            ' call. Together with the seconds timestamp, this keeps group names from repeating.
            Dim CurG As Object = Common.AcDoc.GetVariable("USERi1")
            Common.AcDoc.SetVariable("USERi1", CurG + 1)

            SymGroup = MyDoc.Groups.Add("GE" & CurG & "_" & Format(Now, "yyMMddHHmmss"))

            SS = "1"

            ' An existing TELVOVAN_DEF layer is switched on and thawed so the marker block shows.
            ' A new one is made non-plottable, so the block does not print.
            If CheckLayer("TELVOVAN_DEF", Common.AcDoc, False) Then
                Layer01 = Common.AcDoc.Layers.Item("TELVOVAN_DEF")
                Layer01.LayerOn = True
                Layer01.Freeze = False
            Else
                Layer01 = Common.AcDoc.Layers.Add("TELVOVAN_DEF")
                Layer01.color = 43
                Layer01.Plottable = False
            End If

            SS = "2"

            MAT = CheckMat(MAT)

            ' Edge layer per material, e.g. MAT "ALU" becomes "AL_EDGE".
            LayEdge = MAT & "_EDGE"

            If CheckLayer(LayEdge, Common.AcDoc, False) Then
                Layer02 = Common.AcDoc.Layers.Item(LayEdge)
                Layer02.LayerOn = True
            Else
                Layer02 = Common.AcDoc.Layers.Add(LayEdge)
                Layer02.Plottable = True
            End If

            SS = "3"

            ee(0) = Bound1
            Dim pt1r(2) As Double
            Dim pt2r(2) As Double
            Pl1 = Bound1
            Pl1Cor = Pl1.Coordinates
            XMin = Pl1Cor(0)
            XMax = Pl1Cor(0)
            YMax = Pl1Cor(1)
            YMin = Pl1Cor(1)
            ' The Coordinates property holds flat X,Y pairs, so half its length is the vertex
            ' count.
            Dim Pl1CorLen As Integer = (Pl1Cor.Length / 2) 'entspricht Anzahl der Punkte
            Dim CorInd As Integer
            For CorInd = 0 To Pl1CorLen - 1
                Dim Ind As Integer = CorInd * 2
                If Pl1Cor(Ind) < XMin Then XMin = Pl1Cor(Ind)
                If Pl1Cor(Ind + 1) < YMin Then YMin = Pl1Cor(Ind + 1)
                If Pl1Cor(Ind) > XMax Then XMax = Pl1Cor(Ind)
                If Pl1Cor(Ind + 1) > YMax Then YMax = Pl1Cor(Ind + 1)
            Next CorInd
            ' The zoom window is the boundary's bounding box padded by 200 drawing units on every
            ' side.
            pt1r(0) = XMin - 200
            pt1r(1) = YMin - 200
            pt1r(2) = 0
            pt2r(0) = XMax + 200
            pt2r(1) = YMax + 200
            pt2r(2) = 0
            Common.Acad.ZoomWindow(pt1r, pt2r)

            SS = "4"

            ' ATTR1 selects the section width. With ATTR1 = 5 and PB = 40, Dx is 40 and ATT2 is 1;
            ' with ATTR1 = 4, Dx takes PH.
            If ATTR1 > 4 Then
                ATT2 = 1
                Dx = PB
            Else
                ATT2 = 0
                Dx = PH
            End If


            Verschieb = GlbList(0)

            ReDim DrawPl2(0 To 1)
            ReDim DrawPl1(0 To 1)

            ' DrawPl1 and DrawPl2 are the top and bottom ends of the left probe line. That line
            ' sits at the first offset and spans the full bounding-box height.
            DrawPl2(0) = XMin + Verschieb
            DrawPl2(1) = YMin
            DrawPl1(0) = XMin + Verschieb
            DrawPl1(1) = YMax
            NahX = XMax - XMin
            ReDim pta(0 To 2)

            ' The point is placed at the bounding-box centre and becomes a group member.
            pta(0) = NahX / 2 + XMin
            pta(1) = (YMax - YMin) / 2 + YMin

            pta(2) = 0

            'einfügepunkt für neuen block
            Dim NewPoint As Object = Common.AcDoc.ModelSpace.AddPoint(pta)

            Dim BpNr As Integer = Common.AcDoc.GetVariable("USERI1") + 1
            Dim upde As String = ToInt32(Common.AcDoc.GetVariable("tduupdate")).ToString

            ' USERI1 already holds the incremented value here, so if it was 7, the group is named
            ' GE7_<timestamp> while the NAME attribute reads GE8_<tduupdate as integer>.
            GrName = "GE" & ToInt16(Common.AcDoc.GetVariable("USERI1")) & "_" & upde

            ' Pl1Cor is reused as the 3D insertion point at the bounding-box lower-left corner.
            ReDim Pl1Cor(0 To 2)

            Pl1Cor(0) = XMin
            Pl1Cor(1) = YMin

            Pl1Cor(2) = 0

            SS = "5"

            ReDim Preserve ee(UBound(ee) + 1)
            'neuen punkt an position  nachrücken lassen. array muss um eins vergrößert werden!
            ee(UBound(ee)) = NewPoint

            Dim tx As Double

            tx = 1
            'Block mit platzhaltern einfügen.... skalieren...
            Block = MyDoc.ModelSpace.InsertBlock(Pl1Cor, "TELVOVAN_DEF2.dwg", tx, tx, tx, 0)
            Block.Layer = "TELVOVAN_DEF"

            BlAtt1 = Block.GetAttributes

            ' Attributes are filled by tag, and tags not named here keep their block defaults.
            ' THICK and PRF both receive NH, and STK receives the section count.
            For TypAttCount = 0 To BlAtt1.Length - 1
                AttTag = BlAtt1(TypAttCount).TagString
                If AttTag = "MAT" Then
                    BlAtt1(TypAttCount).TextString = LayEdge
                End If
                If AttTag = "NAME" Then
                    BlAtt1(TypAttCount).TextString = GrName
                End If
                If AttTag = "THICK" Then
                    BlAtt1(TypAttCount).TextString = NH.ToString
                End If
                If AttTag = "RAD" Then
                    BlAtt1(TypAttCount).TextString = MaxDist.ToString
                End If
                If AttTag = "MI" Then
                    BlAtt1(TypAttCount).TextString = ""
                End If
                If AttTag = "PRF" Then
                    BlAtt1(TypAttCount).TextString = NH
                End If
                If AttTag = "ATT1" Then
                    BlAtt1(TypAttCount).TextString = ATT1
                End If
                If AttTag = "ATT2" Then
                    BlAtt1(TypAttCount).TextString = ATT2
                End If
                If AttTag = "AXIS" Then
                    BlAtt1(TypAttCount).TextString = ""
                End If
                If AttTag = "STK" Then
                    BlAtt1(TypAttCount).TextString = (GlbList.Length - 1).ToString
                End If

            Next

            Block.Update()

            SS = "6"

            ReDim Preserve ee(UBound(ee) + 1)
            'neuen punkt an position  nachrücken lassen. array muss um eins vergrößert werden!
            ee(UBound(ee)) = Block

            ' One section per GlbList entry after the first. A single-entry GlbList draws no
            ' section, but the group still gets the boundary, the point and the block.
            For trl = 1 To GlbList.Length - 1

                ReDim Punkt1(0 To 3)

                ' Orders Punkt1 as top point first, then bottom, so later steps can rely on that
                ' order.
                If DrawPl1(1) > DrawPl2(1) Then
                    Punkt1(0) = DrawPl1(0)
                    Punkt1(1) = DrawPl1(1)
                    Punkt1(2) = DrawPl2(0)
                    Punkt1(3) = DrawPl2(1)

                Else
                    Punkt1(0) = DrawPl2(0)
                    Punkt1(1) = DrawPl2(1)
                    Punkt1(2) = DrawPl1(0)
                    Punkt1(3) = DrawPl1(1)

                End If

                SS = "A-" & trl.ToString

                ReDim pt1(0 To 3)

                ' The same probe line shifted right by Dx, which marks the section's right edge.
                pt1(0) = Punkt1(0) + Dx
                pt1(1) = Punkt1(1)
                pt1(2) = Punkt1(2) + Dx
                pt1(3) = Punkt1(3)

                ' These temporary lines exist only to be intersected with the boundary and are
                ' deleted right after.
                Pl1 = Common.AcDoc.ModelSpace.AddLightWeightPolyline(Punkt1)
                Pl2 = Common.AcDoc.ModelSpace.AddLightWeightPolyline(pt1)

                ReDim LenPl1(0 To 7)

                ' Extend option 0 extends neither entity. The result is a flat list of X,Y,Z
                ' triples, so 3 values means one hit and 6 means two.
                Pl1Cor = Bound1.IntersectWith(Pl1, 0)
                Pl2Cor = Bound1.IntersectWith(Pl2, 0)

                SS = "B-" & trl.ToString

                Pl1.Delete()
                Pl2.Delete()

                ' With a single hit, a second point is made at the same X using the other probe's
                ' second Y. This relies on the other probe having two hits.
                If Pl1Cor.Length = 3 Then
                    ReDim Preserve Pl1Cor(0 To 5)
                    Pl1Cor(3) = Pl1Cor(0)
                    Pl1Cor(4) = Pl2Cor(4)
                    Pl1Cor(5) = 0.0#
                End If

                If Pl2Cor.Length = 3 Then
                    ReDim Preserve Pl2Cor(0 To 5)
                    Pl2Cor(3) = Pl2Cor(0)
                    Pl2Cor(4) = Pl1Cor(4)
                    Pl2Cor(5) = 0.0#
                End If

                ' LenPl1 holds the frame as left top (0,1), right top (2,3), left bottom (4,5),
                ' right bottom (6,7), with each probe's hits sorted by Y.
                If Pl1Cor(1) > Pl1Cor(4) Then
                    LenPl1(0) = Pl1Cor(0)
                    LenPl1(1) = Pl1Cor(1)
                    LenPl1(4) = Pl1Cor(3)
                    LenPl1(5) = Pl1Cor(4)
                Else
                    LenPl1(0) = Pl1Cor(3)
                    LenPl1(1) = Pl1Cor(4)
                    LenPl1(4) = Pl1Cor(0)
                    LenPl1(5) = Pl1Cor(1)
                End If

                If Pl2Cor(1) > Pl2Cor(4) Then
                    LenPl1(2) = Pl2Cor(0)
                    LenPl1(3) = Pl2Cor(1)
                    LenPl1(6) = Pl2Cor(3)
                    LenPl1(7) = Pl2Cor(4)
                Else
                    LenPl1(2) = Pl2Cor(3)
                    LenPl1(3) = Pl2Cor(4)
                    LenPl1(6) = Pl2Cor(0)
                    LenPl1(7) = Pl2Cor(1)
                End If

                If Profile90 Then

                    If LenPl1(1) < LenPl1(3) Then
                        LenPl1(3) = LenPl1(1)
                    Else
                        LenPl1(1) = LenPl1(3)
                    End If
                    If LenPl1(7) > LenPl1(5) Then
                        LenPl1(5) = LenPl1(7)
                    Else
                        LenPl1(7) = LenPl1(5)
                    End If
                End If

                Dim ExProf As New ArrayList

                ' Passes the left probe line and the four-corner frame. The first element of the
                ' returned list is the entity added to the group.
                ExProf = TelvovanProfil2(BE, NH, TY, PH, PB, TS, TF, RA, ATTR1, ATTR2, MAT, SCH, TXT, EX,
                                   W1, W2, W3, FLI, FRE, Punkt1, LenPl1, Nothing, Nothing, Dyn)

                SS = "C-" & trl.ToString

                Dim AxPl2 As GcadVbaLib.GcadEntity = ExProf(0)

                ReDim Preserve ee(UBound(ee) + 1)
                'neuen punkt an position  nachrücken lassen. array muss um eins vergrößert werden!
                ee(UBound(ee)) = AxPl2

                ' Next left edge = previous left edge + gap + Dx. With XMin 0, GlbList {10, 5, 5}
                ' and Dx 40, sections span 10–50 and 55–95; the last entry only moves the edge
                ' after the final section.
                Verschieb = GlbList(trl)

                DrawPl2(0) = DrawPl2(0) + Verschieb + Dx
                ' Y values are reset to the box extents because the ordering step above reads them
                ' each pass.
                DrawPl2(1) = YMin

                DrawPl1(0) = DrawPl1(0) + Verschieb + Dx
                DrawPl1(1) = YMax


            Next

            ' All collected entities are added to the group in one call.
            SymGroup.AppendItems(ee)

        Catch exc As GrxCAD.Runtime.Exception
            ' Only GrxCAD runtime exceptions are handled here, and others pass to the caller.
            MsgBox("Fillprf: " & SS & " - " & Err.Description, vbSystemModal)
        End Try

    End Sub

    ''' <summary>
    ''' Splits a semicolon-separated parameter string into an ArrayList for TelvovanProfil3, which
    ''' gets the values in string order: NH, MBE, TYP, FLI, FRE, RA, PB, PH, ATTR1, ATTR2, MAT, SCH,
    ''' EX, TXT, W1, W2, W3, Dx, S. Numeric fields go through Visual Basic's implicit conversion,
    ''' which uses the current culture's number format.
    ''' </summary>
    Sub TelvovanProfil4(ByVal Args As String)

        Dim Arr As New ArrayList

        Try
            Dim ABE As String = Args
            ' Mid is 1-based and IndexOf is 0-based, so this takes the text before the first
            ' semicolon. With "12;AB;…", IndexOf is 2 and the field is "12".
            Dim NH As String = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(NH)

            ' Mid from IndexOf + 2 starts just past the semicolon, giving "AB;…". Every field,
            ' including the last, must therefore end with a semicolon.
            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim MBE As String = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(MBE)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim TYP As String = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(TYP)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            ' Assigning the string to a Double converts it implicitly. Text that is not a number
            ' raises a conversion error, which the GrxCAD catch below does not handle.
            Dim FLI As Double = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(FLI)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim FRE As Double = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(FRE)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim RA As Double = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(RA)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim PB As Double = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(PB)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim PH As Double = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(PH)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim ATTR1 As Integer = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(ATTR1)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim ATTR2 As Integer = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(ATTR2)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim MAT As String = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(MAT)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim SCH As String = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(SCH)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim EX As String = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(EX)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim TXT As String = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(TXT)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim W1 As Integer = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(W1)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim W2 As Integer = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(W2)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim W3 As Integer = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(W3)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            Dim Dx As Double = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(Dx)

            ABE = Mid(ABE, ABE.IndexOf(";") + 2)
            ' Reading S also needs a trailing semicolon; without one, IndexOf returns -1 and Mid
            ' rejects the negative length.
            Dim S As Double = Mid(ABE, 1, ABE.IndexOf(";"))
            Arr.Add(S)

            ' The list carries 19 values in string order.
            TelvovanProfil3(Arr)

        Catch ex As GrxCAD.Runtime.Exception
            MsgBox("Call MBP_Profil2:" & Err.Description, vbSystemModal)
        End Try

    End Sub

#End Region

End Module
