' Draws sheet-profile cuts into a ZWCAD drawing through its COM automation objects.
' TelvovanFillprf takes a contour polyline and a list of spacings. It marks the contour with a
' centre point and an attributed definition block. It then walks across the contour with pairs of
' vertical probe lines and hands the four corner points found at each pair to TelvovanProfil2. The
' contour, the point, the block and the first entity of each profile are put into one new group.
' TelvovanProfil4 splits a semicolon-delimited parameter string into an ordered list for
' TelvovanProfil3, and module fields such as Profile90, MaxDist and LayEdge carry settings into
' these calls.
Imports ZwSoft.ZwCAD
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Runtime
Imports System.Runtime.InteropServices


Imports ZwSoft.ZwCAD.GraphicsInterface

Partial Module TelvovanProfil

    Dim Bp As Integer = 0
    Dim ATT1 As Integer = 0
    ''' <summary>
    ''' Set by TelvovanFillprf to 1 when ATTR1 is above 4, otherwise 0, and then written to the
    ''' block's ATT2 attribute.
    ''' </summary>
    Dim ATT2 As Integer = 0
    Public KopfPl As Integer = 0
    Public Gelander As Integer = 0
    Dim ZHO As Integer = 0
    Dim ZO As Integer = 0
    Dim NH1 As String = ""
    ''' <summary>
    ''' Written as text into the RAD attribute of the definition block.
    ''' </summary>
    Public MaxDist As Double = 0.0
    ''' <summary>
    ''' When True, TelvovanFillprf levels each pair of top corners and each pair of bottom corners
    ''' before building a profile.
    ''' </summary>
    Public Profile90 As Boolean = False
    Dim Invers As Boolean = False
    Friend LayCont As String = "ST_CONT"
    ''' <summary>
    ''' Overwritten on every TelvovanFillprf call with the normalised material plus "_EDGE", e.g.
    ''' MAT "ALU" becomes "AL_EDGE", so the value persists into later calls.
    ''' </summary>
    Friend LayEdge As String = "ST_EDGE"
    Friend LayHidd As String = "ST_HIDD"
    Friend LayMat As String = "ST_MAT_HIDD"
    Friend LayHatch As String = "ST_HATCH"
    Friend LayText As String = "ST_TEXT"
    Friend LayCent As String = "ST_CENT"
    Dim LayDots As String = "ST_DOTS"

    Dim txBaseObj As String = "Basis-Objekt wählen - oder 'Enter' für neu :"
    Dim txFirstPoint As String = "Erster Punkt: "
    Dim txNextPoint As String = "Nächster Punkt: "
    Dim txNotPline As String = "Objekt ist keine Polylinie"
    Dim txOffset As String = "Seite, auf die versetzt werden soll: "
    Dim txSelectPoint As String = "Punkt wählen oder 'Enter' für Objekt ändern: "
    Dim txNoBoundary As String = "Keine Umgrenzung gefunden.. "
    Friend txSelectSheet As String = "Blechprofil-Schnitt wählen:"

    ''' <summary>
    ''' Maps material aliases onto the codes used for layer names. No target (CN, AL, ST, PL)
    ''' matches a later rule, so the order of the Ifs does not matter. For example "A2" gives "CN",
    ''' "" or " " gives "ST", and an unlisted code is returned unchanged.
    ''' </summary>
    Public Function CheckMat(ByVal Mat As String) As Object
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
    ''' Builds one profile for each spacing after the first in GlbList. It finds the bounding box of
    ''' Bound1 and places probe-line pairs Distx apart, moving right by spacing plus Distx. It
    ''' intersects both lines with Bound1, reduces the hits to four corners and calls
    ''' TelvovanProfil2 for each slice. PtList and Dyn are not used for positioning; Dyn is only
    ''' passed through.
    ''' </summary>
    Public Sub TelvovanFillprf(ByVal BE As String, ByVal NH As String, ByVal TY As String, ByVal PH As Double,
                ByVal PB As Double, ByVal TS As Double, ByVal TF As Double, ByVal RA As Double,
                ByVal ATTR1 As Integer, ByVal ATTR2 As Integer, ByVal MAT As String,
                ByVal SCH As String, ByVal TXT As String, ByVal EX As String, ByVal W1 As Integer,
                ByVal W2 As Integer, ByVal W3 As Integer, ByVal FLI As Double, ByVal FRE As Double,
                ByVal PtList() As Double, ByVal Dyn As Boolean, ByVal Bound1 As Object,
                ByVal GlbList() As Double)
        ' Collects every entity for the group. Slot 0 is the contour, and each later entity grows
        ' the array by one with ReDim Preserve.
        Dim Teil(0) As ZWCAD.ZcadEntity
        ' Holds the stage reached, shown in the error message. Inside the loop the stage carries
        ' the slice number, e.g. "B-3".
        Dim Log As String = "0"
        ' Without a contour the method returns before the counter, layers or group are touched.
        If Bound1 Is Nothing Then
            Exit Sub
        End If
        Try
            AcadInit()
            Dim RB As ZWCAD.ZcadBlockReference
            Dim Distx As Double = 0.0
            Dim Atts As Object
            Dim Value As Double
            Dim Breite As Double
            Dim i As Integer
            Dim PP() As Double
            Dim p2() As Double
            Dim p3() As Double
            Dim Temp As Object
            Dim Kpl As Integer

            Dim BE1 As String
            Dim blay As Boolean
            Dim acEdgeLayer As ZWCAD.ZcadLayer
            Dim coll As ArrayList
            Dim ent1 As ZWCAD.ZcadEntity
            Dim ent2 As ZWCAD.ZcadLWPolyline
            Dim ent3 As ZWCAD.ZcadLWPolyline
            Dim p4() As Double
            Dim p5() As Double
            Dim PPXX() As Double
            Dim px1 As Double
            Dim px2 As Double
            Dim py1 As Double
            Dim py2 As Double
            Dim ix As Integer
            Dim iy As Integer
            Dim Btag As String
            Dim StrUpd As String
            Dim ptl() As Double
            Dim PX3() As Double
            Dim Scale As Double
            Dim bound2() As Double
            Dim Boundary1() As Double
            Dim Boundary2() As Double
            Dim Anzhelferp As Integer
            Dim kx As Integer
            Dim group As ZWCAD.ZcadGroup
            Dim Group1 As Object

            '1.) Gruppe zur Zuordnung der Beschriftungen wikelt Profilteil
            '    und Schnittdarstellung gemeinsam

            Group1 = AcDoc.GetVariable("USERi1")
            ' Incrementing USERi1 gives each call a new number. The group name pairs the value
            ' before the increment with a yyMMddHHmmss timestamp.
            AcDoc.SetVariable("USERi1", Group1 + 1)
            group = AcDoc.Groups.Add("GE" & Group1 & "_" & Format(Now(), "yyMMddHHmmss"))

            Log = "1"

            Dim acDefLayer As ZWCAD.ZcadLayer

            'Layer TELVOVAN_DEF prüfen/anlegen (für Blockdefinitions-Layer)
            blay = CheckLayer("TELVOVAN_DEF", AcDoc, False)
            ' An existing definition layer is turned on and thawed. A new one gets colour 43 and
            ' is made non-plottable, so the definition block does not print.
            If blay = True Then
                acDefLayer = AcDoc.Layers.Item("TELVOVAN_DEF")
                acDefLayer.LayerOn = True
                acDefLayer.Freeze = False
            Else
                With AcDoc.Layers
                    acDefLayer = .Add("TELVOVAN_DEF")

                    acDefLayer.color = CType(43, ZWCAD.ZcColor)

                    acDefLayer.Plottable = False

                End With
            End If

            Log = "2"
            MAT = CheckMat(MAT)
            LayEdge = MAT & "_EDGE"

            blay = CheckLayer(LayEdge, AcDoc, False)
            ' An existing edge layer is only turned on. A newly added one is explicitly plottable.
            If blay = True Then
                acEdgeLayer = AcDoc.Layers.Item(LayEdge)
                acEdgeLayer.LayerOn = True
            Else
                With AcDoc.Layers
                    acEdgeLayer = .Add(LayEdge)

                    acEdgeLayer.Plottable = True

                End With
            End If

            Log = "3"

            Teil(0) = Bound1 ' Der Contouren-Schnitt der Bohle

            ReDim bound2(2)
            ReDim Boundary2(2)
            ' The lightweight polyline's Coordinates is a flat x,y list, so Anzhelferp is the
            ' vertex count. The loop keeps min x/y in px1/py1 and max x/y in px2/py2.
            Boundary1 = Bound1.Coordinates
            px1 = Boundary1(0)
            px2 = Boundary1(0)
            py1 = Boundary1(1)
            py2 = Boundary1(1)
            Anzhelferp = Boundary1.Length / 2

            ' Analyse der Bohle-Contur-Polylinie
            For ix = 0 To Anzhelferp - 1
                iy = ix * 2
                'BOUND2 is der Min-Punkt und Boundary2 der Max-Punkt
                If Boundary1(iy) < px1 Then px1 = Boundary1(iy)
                If Boundary1(iy + 1) < py1 Then py1 = Boundary1(iy + 1)
                If Boundary1(iy) > px2 Then px2 = Boundary1(iy)

                If Boundary1(iy + 1) > py2 Then py2 = Boundary1(iy + 1)

            Next
            ' The zoom window is the bounding box widened by 200 units on each side.
            bound2(0) = px1 - 200
            bound2(1) = py1 - 200
            bound2(2) = 0
            Boundary2(0) = px2 + 200
            Boundary2(1) = py2 + 200
            Boundary2(2) = 0

            Acad.ZoomWindow(bound2, Boundary2)

            Log = "4"

            ' ATTR1 above 4 makes PB the slice width, otherwise PH. ATT2 records which one was
            ' chosen.
            If ATTR1 > 4 Then
                ATT2 = 1
                Distx = PB
            Else
                ATT2 = 0
                Distx = PH
            End If


            ' The first probe sits at px1 plus GlbList(0). p3 is on the box's bottom edge and p2
            ' on its top edge.
            Value = GlbList(0)
            ReDim p3(1)
            ReDim p2(1)
            p3(0) = px1 + Value
            p3(1) = py1

            p2(0) = px1 + Value
            p2(1) = py2

            Breite = px2 - px1
            ReDim PP(2)
            PP(0) = (Breite / 2) + px1
            ' Centre of the bounding box, e.g. a box from (0,0) to (400,100) gives (200,50).
            PP(1) = ((py2 - py1) / 2) + py1
            PP(2) = 0.0

            Temp = AcDoc.ModelSpace.AddPoint(PP)
            Kpl = AcDoc.GetVariable("USERI1") + 1

            Dim Zst As Integer
            Zst = Convert.ToInt32(AcDoc.GetVariable("tduupdate"))
            StrUpd = Zst.ToString
            ' Built from USERI1 after the increment, so it differs by one from the number used in
            ' the group name.
            BE1 = "GE" & Convert.ToInt16(AcDoc.GetVariable("USERI1")) & "_" & StrUpd

            '-------------------------------------------------------------------------------
            'Versuch Blockreferenz 'TELVOVAN_DEF2.dwg einzufügen
            '-------------------------------------------------------------------------------

            ReDim PPXX(2)
            PPXX(0) = px1
            PPXX(1) = py1
            PPXX(2) = 0
            Log = "5"

            ReDim Preserve Teil(UBound(Teil) + 1)
            Teil(UBound(Teil)) = Temp

            Scale = 1
            ' The block is inserted at the box's lower-left corner with scale 1 and no rotation,
            ' then moved to the definition layer.
            RB = AcDoc.ModelSpace.InsertBlock(PPXX, "TELVOVAN_DEF2.dwg", Scale, Scale, Scale, 0)
            RB.Layer = "TELVOVAN_DEF"
            Atts = RB.GetAttributes

            ' Attributes are matched by tag, and tags not listed keep their defaults. STK receives
            ' the number of profiles, which is GlbList.Length - 1.
            For i = 0 To Atts.Length - 1
                Btag = Atts(i).TagString
                If Btag = "MAT" Then
                    Atts(i).TextString = LayEdge
                End If
                If Btag = "NAME" Then
                    Atts(i).TextString = BE1
                End If
                If Btag = "THICK" Then
                    Atts(i).TextString = NH.ToString
                End If
                If Btag = "RAD" Then
                    Atts(i).TextString = MaxDist.ToString
                End If
                If Btag = "MI" Then
                    Atts(i).TextString = ""
                End If
                If Btag = "PRF" Then
                    Atts(i).TextString = NH
                End If
                If Btag = "ATT1" Then
                    Atts(i).TextString = ATT1
                End If
                If Btag = "ATT2" Then
                    Atts(i).TextString = ATT2
                End If
                If Btag = "AXIS" Then
                    Atts(i).TextString = ""
                End If
                If Btag = "STK" Then
                    Atts(i).TextString = (GlbList.Length - 1).ToString
                End If
            Next
            RB.Update()
            Log = "6"

            ReDim Preserve Teil(UBound(Teil) + 1)
            Teil(UBound(Teil)) = RB

            ' A GlbList of one element draws no profiles. With px1 = 0, GlbList = {50, 20, 30} and
            ' Distx = 100, slices run 50..150 and 170..270.
            For kx = 1 To GlbList.Length - 1 'Kx der Abstands-Zähler!
                ReDim ptl(3)
                ' ptl is ordered top point first. The Else branch is taken only when the box has
                ' no height (py2 = py1).
                If p2(1) > p3(1) Then
                    ptl(0) = p2(0)
                    ptl(1) = p2(1)
                    ptl(2) = p3(0)
                    ptl(3) = p3(1)
                Else
                    ptl(0) = p3(0)
                    ptl(1) = p3(1)
                    ptl(2) = p2(0)
                    ptl(3) = p2(1)
                End If
                Log = "A-" & kx.ToString
                ' PX3 is ptl shifted right by Distx, so the two lines bound one slice.
                ReDim PX3(3)
                PX3(0) = ptl(0) + Distx
                PX3(1) = ptl(1)
                PX3(2) = ptl(2) + Distx
                PX3(3) = ptl(3)
                ' Both lines exist only to be intersected with the contour and are deleted right
                ' after.
                ent2 = AcDoc.ModelSpace.AddLightWeightPolyline(ptl)
                ent3 = AcDoc.ModelSpace.AddLightWeightPolyline(PX3)

                ReDim bound2(7)

                ' Mode 0 intersects without extending either object. The result is flat x,y,z
                ' triples, so Length 3 means one hit and 6 means two.
                p4 = Bound1.IntersectWith(ent2, 0)
                p5 = Bound1.IntersectWith(ent3, 0)
                Log = "B-" & kx.ToString
                ent2.Delete()
                ent3.Delete()

                ' With only one hit, a second point is made at the same x, taking its y from the
                ' other line's second hit, or its only one. p4 is completed before p5 because
                ' completing p5 reads p4(4).
                If p4.Length = 3 Then

                    ReDim Preserve p4(5)
                    p4(3) = p4(0)
                    p4(4) = p5(Math.Min(4, p5.Length - 2))
                    p4(5) = 0

                End If

                If p5.Length = 3 Then

                    ReDim Preserve p5(5)

                    p5(3) = p5(0)
                    p5(4) = p4(4)
                    p5(5) = 0

                End If
                ' bound2 layout: (0,1) upper hit on the left line, (2,3) upper hit on the right
                ' line, (4,5) lower left, (6,7) lower right.
                If p4(1) > p4(4) Then
                    bound2(0) = p4(0)
                    bound2(1) = p4(1)
                    bound2(4) = p4(3)
                    bound2(5) = p4(4)

                Else
                    bound2(0) = p4(3)
                    bound2(1) = p4(4)
                    bound2(4) = p4(0)
                    bound2(5) = p4(1)

                End If
                If p5(1) > p5(4) Then
                    bound2(2) = p5(0)
                    bound2(3) = p5(1)
                    bound2(6) = p5(3)
                    bound2(7) = p5(4)
                Else
                    bound2(2) = p5(3)
                    bound2(3) = p5(4)
                    bound2(6) = p5(0)
                    bound2(7) = p5(1)
                End If
                ' The top pair takes the lower y and the bottom pair the higher y, e.g. tops 100
                ' and 95 both become 95, bottoms 0 and 5 both become 5.
                If Profile90 = True Then
                    If bound2(1) < bound2(3) Then
                        bound2(3) = bound2(1)

                    Else
                        bound2(1) = bound2(3)
                    End If
                    If bound2(7) > bound2(5) Then
                        bound2(5) = bound2(7)

                    Else
                        bound2(7) = bound2(5)
                    End If
                End If
                coll = New ArrayList
                ' The left probe line ptl and the four corners are passed on, together with all
                ' profile parameters unchanged.
                coll = TelvovanProfil2(BE, NH, TY, PH, PB, TS, TF, RA, ATTR1, ATTR2, MAT, SCH, TXT, EX, W1, W2, W3, FLI, FRE,
                ptl, bound2, Nothing, Nothing, Dyn)
                Log = "C-" & kx.ToString
                ' Only the first entity returned by TelvovanProfil2 is added to the group.
                ent1 = coll(0)

                ReDim Preserve Teil(UBound(Teil) + 1)
                Teil(UBound(Teil)) = ent1

                Value = GlbList(kx)

                ' Advances both probe points by the next spacing plus the slice width. In the
                ' example above, the final spacing 30 only moves the position after the last
                ' slice.
                p3(0) = p3(0) + Value + Distx
                p3(1) = py1
                p2(0) = p2(0) + Value + Distx
                p2(1) = py2

            Next

            ' The items are appended once at the end. An exception earlier leaves the group
            ' created but empty.
            group.AppendItems(Teil)

        Catch exc As System.Exception
            ' Errors are not rethrown. The stage in Log shows how far drawing got.
            MsgBox("Fillprf: " & Log & " - " & Err.Description, MsgBoxStyle.SystemModal)

        End Try

    End Sub

    ''' <summary>
    ''' Parses an 18-field parameter string in which every field, the last included, ends with ";".
    ''' The values are collected in fixed order and passed to TelvovanProfil3.
    ''' </summary>
    Public Sub TelvovanProfil4(ByVal Args As String)
        '=================================
        Dim colls As New ArrayList

        Try


            Dim aug As String = Args

            ' Verschiedene Variablen der NC Parameter Liste


            Dim BE As String
            Dim NH As String
            Dim TY As String


            ' Mid is 1-based and IndexOf 0-based. For "A;B;..." IndexOf is 1, so Mid(aug, 1, 1)
            ' gives "A" and Mid(aug, 3) continues at "B;...".
            BE = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(BE)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            NH = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(NH)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            TY = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(TY)
            aug = Mid(aug, aug.IndexOf(";") + 2)

            ' The implicit String-to-Double conversion uses the current culture's number format.
            ' Non-numeric text throws and ends in the Catch.
            Dim PH As Double = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(PH)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            Dim PB As Double = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(PB)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            Dim TS As Double = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(TS)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            Dim TF As Double = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(TF)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            Dim RA As Double = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(RA)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            Dim ATTR1 As Integer = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(ATTR1)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            Dim ATTR2 As Integer = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(ATTR2)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            Dim MAT As String = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(MAT)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            Dim SCH As String = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(SCH)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            Dim TXT As String = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(TXT)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            Dim EX As String = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(EX)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            Dim W1 As Integer = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(W1)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            Dim W2 As Integer = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(W2)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            Dim W3 As Integer = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(W3)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            Dim FLI As Double = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(FLI)
            aug = Mid(aug, aug.IndexOf(";") + 2)
            ' FRE also needs a trailing ";". Without it IndexOf returns -1 and Mid throws on the
            ' negative length.
            Dim FRE As Double = Mid(aug, 1, aug.IndexOf(";"))
            colls.Add(FRE)

            ' TelvovanProfil3 receives the values by position, so colls must keep the field order
            ' above.
            TelvovanProfil3(colls)


        Catch ex As System.Exception

            ' Failures during parsing or inside TelvovanProfil3 end here in a system-modal message
            ' box.
            MsgBox("Call MBP_Profil2:" & Err.Description, MsgBoxStyle.SystemModal)

        End Try

    End Sub
End Module
