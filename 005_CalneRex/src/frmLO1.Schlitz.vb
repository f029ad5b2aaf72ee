' Draws a row of slots (a straight outline with round ends) as CAD blocks, placed along the
' direction from PT to PT2. Schlitz reads its settings and the form's text boxes. It has
' Zeich_Schlitz define the slot block once per size, and uses winkel1 to turn distances along and
' across that direction into X/Y offsets. It then inserts a marker block with attributes, a point
' and the slots. It collects every entity it creates in objEnts, so its error handler can delete
' them again. winkel2 does the same offset calculation as winkel1, but keeps the across-offset in
' separate variables.
#Region "Imports"
Imports System.Math
#End Region

Partial Public Class frmLO1
    Inherits System.Windows.Forms.Form

#Region "Deklarationen"
#End Region

    ''' <summary>
    ''' Length of the slot; Schlitz reads it into Lange with CInt, so it is rounded to a whole
    ''' number.
    ''' </summary>
    Public WithEvents Text7 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Width of the slot; it is read into Breite with CInt, so 10.4 becomes 10 and also names the
    ''' block as 10.
    ''' </summary>
    Public WithEvents Text8 As System.Windows.Forms.TextBox

    '************************************************ Langlöcher ****************************************************
    Public Sub Schlitz()
        '*************************************** Langloch als Gruppe einfügen **********************************************
        On Error GoTo Ende

        ' USERS3 can name a special layer prefix, and USERi1 is a running counter that numbers the
        ' groups.
        Dim PRF As Integer, count As Object, user3 As Object = myDoc.GetVariable("USERS3"), cnt As Object = myDoc.GetVariable("USERi1")

        Dim Block As ZWCAD.ZcadBlockReference

        ' The counter goes up before drawing starts, but the group name below uses the value read
        ' before the increment.
        myDoc.SetVariable("USERi1", cnt + 1)

        Dim lay As ZWCAD.ZcadLayer
        Dim LT As LayerTyp

        lay = myDoc.ActiveLayer

        ' radWin0 keeps the start angle so that a retry does not add the 90° turn a second time.
        Dim radWin0 As Object = radWin, neuGrp As Object = Nothing, Versuch As Boolean

        ' "OFF" or an empty USERS3 means the layers come from the active layer; any other value is
        ' used as a layer prefix.
        Select Case user3
            Case "OFF", ""
                With LT
                    .currLayer = lay.Name
                    ' A layer whose name starts with "DI" keeps everything on itself; otherwise a
                    ' layer such as "AB12" gives "AB_EDGE" and "AB_CENT".
                    If Mid(lay.Name, 1, 2) = "DI" Then
                        .contLayer = lay.Name
                        .centLayer = lay.Name
                    Else
                        .contLayer = Mid(lay.Name, 1, 2) & "_EDGE"
                        .centLayer = Mid(lay.Name, 1, 2) & "_CENT"
                    End If
                End With
            Case Else ' Sonderlayer
                With LT
                    .contLayer = user3 & "_EDGE"
                    .centLayer = user3 & "_CENT"
                End With
        End Select

Anfang:


        Dim Pfad As String

        Pfad = My.Application.Info.DirectoryPath & "\zp.dwg"

        ' Option2_1 turns every slot by 90°; Option2_0 leaves the angle unchanged.
        If _Option2_1.Checked = True Then radWin = radWin + PI / 2

        If _Option2_0.Checked = True Then radWin = radWin + 0

        '*************************** Parameter zuweisen ******************************************************************

        '#################################### Teilerzahl ########################################################################
        Teiler = Text4.Text
        '########################################################################################################################
        DurchM = Text6.Text / 2
        Abstand = CDbl(Text1.Text)
        Abstand1 = CInt(Text2.Text)
        Breite = CInt(Text8.Text)
        Lange = CInt(Text7.Text)

        '*************************** Parameter zuweisen ******************************************************************

        myDoc.ActiveLayer = myDoc.Layers.Item("0") ' Layer 0 aktualisieren

        ' The block definition is built while layer 0 is active, and the user's layer is restored
        ' right after.
        Call Zeich_Schlitz(LT.contLayer, LT.centLayer)

        myDoc.ActiveLayer = lay

        ' Gives offsets of Abstand1 along the PT→PT2 direction plus Abstand across it, written to
        ' PTw2 (X) and PTw1 (Y).
        Call winkel1(PT, PT2, Abstand1, Abstand)

        Punkt1(0) = ErsterPunkt(0) + PTw2 ' Punkt 1 berechnen
        Punkt1(1) = ErsterPunkt(1) + PTw1

        Punkt1(2) = 0
        '###################################### Gruppe erzeugen #######################################################
        Dim txStr As String ' Text für Attribut

        txStr = txLong

        ' objEnts starts empty for each run; the error handler deletes whatever it holds.
        ReDim objEnts(0) ' Gruppe erzeugen

        ' The counter plus a timestamp to the second keeps names apart, e.g. cnt 7 gives "LR7_"
        ' followed by twelve digits.
        objGrp = myDoc.Groups.Add("LR" & cnt & "_" & Format(Now, "yyMMddHHmmss"))
        ' neuGrp is what tells the error handler that there is anything to clean up.
        neuGrp = objGrp


        ' Same X/Y as before, but Z now follows ErsterPunkt.
        Punkt1(0) = ErsterPunkt(0) + PTw2 ' Punkt 1 berechnen
        Punkt1(1) = ErsterPunkt(1) + PTw1

        Punkt1(2) = ErsterPunkt(2)

        ' The marker block sits at ErsterPunkt, unscaled and unrotated, and does not sit at the
        ' first slot.
        Block = myDoc.ModelSpace.InsertBlock(ErsterPunkt, "telvovan_def2.dwg", 1, 1, 1, 0) ' def.-Block 1.Untergruppe

        '##################### Attribute besetzen für LR ##############################################################
        Dim attdefn() As Object, TxS As Object

        attdefn = CType(Block.GetAttributes(), Object())

        ' Only the tags PRF, MAT and NAME are filled in. For width 10 and length 30, PRF becomes
        ' txStr & " 10x30", which is the same name the slot inserts use.
        For PRF = LBound(attdefn) To UBound(attdefn)

            TxS = attdefn(PRF).TagString


            If TxS = "PRF" Then
                attdefn(PRF).TextString = txStr & " " & Breite & "x" & Lange
            ElseIf TxS = "MAT" Then
                attdefn(PRF).TextString = LT.contLayer
            ElseIf TxS = "NAME" Then
                attdefn(PRF).TextString = objGrp.Name
            End If
        Next
        '######################### Block in Array einfügen #######################################################


        objEnts(UBound(objEnts)) = Block

        Dim deflayer As ZWCAD.ZcadLayer, hPt As ZWCAD.ZcadPoint

        ' The marker block and the point are moved onto this layer, which is given color 43.
        deflayer = myDoc.Layers.Add("TELVOVAN_DEF")

        deflayer.color = CType(43, ZWCAD.ZcColor)
        Block.Layer = "TELVOVAN_DEF"

        ' The point at endPunkt goes into objEnts right after the marker block.
        hPt = myDoc.ModelSpace.AddPoint(endPunkt)


        If CheckLayer("TELVOVAN_DEF", myDoc, False) = True Then
            Block.Layer = "TELVOVAN_DEF"
            hPt.Layer = "TELVOVAN_DEF"

        End If

        '############################ 1.Schlitz einfügen ##############################################################

        ReDim Preserve objEnts(UBound(objEnts) + 1)

        objEnts(UBound(objEnts)) = hPt

        ' The first slot goes at Punkt1, turned by radWin.
        Block = myDoc.ModelSpace.InsertBlock(Punkt1, txStr & " " & Breite & "x" & Lange, 1, 1, 1, radWin)


        '#############################################################################################################

        ReDim Preserve objEnts(UBound(objEnts) + 1)

        objEnts(UBound(objEnts)) = Block

        '#########################################################################################################

        For count = 1 To Teiler
            ' Each pass steps T_Mass along the line with no offset across it. With Teiler 3 and
            ' T_Mass 50, slots lie at 0, 50, 100 and 150 from the first slot, so there are
            ' Teiler+1 slots in all.
            Call winkel1(PT, PT2, T_Mass, 0)
            Punkt1(0) = Punkt1(0) + PTw2 ' sonst Abstand
            Punkt1(1) = Punkt1(1) + PTw1

            Punkt1(2) = 0

            Block = myDoc.ModelSpace.InsertBlock(Punkt1, txStr & " " & Breite & "x" & Lange, 1, 1, 1, radWin)

            ReDim Preserve objEnts(UBound(objEnts) + 1)

            objEnts(UBound(objEnts)) = Block
        Next count

        ' Dimensions are added only when Check1 is ticked.
        If Check1.CheckState = CheckState.Checked Then

            Call Bemassung()
        Else

        End If


Ende:

        Select Case Err().Number
            Case 0
                ' On success the form closes itself.
                Me.Close()
            ' On this error number what this run drew is removed, the edge and centre layers fall
            ' back to the active layer and the routine restarts once at Anfang; a second failure
            ' is shown. USERi1 is not counted up again, because the increment sits above the label.
            Case -2145386476
                If Not neuGrp Is Nothing Then
                    For Each ent As Object In objEnts
                        If Not ent Is Nothing Then ent.Delete()
                    Next
                    neuGrp.Delete()
                End If
                neuGrp = Nothing
                If Not Versuch Then
                    Versuch = True
                    LT.contLayer = lay.Name
                    LT.centLayer = lay.Name
                    radWin = radWin0
                    Err().Clear()
                    Resume Anfang
                End If
                MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, MsgTitel)
                Err().Clear()
                Me.Close()
            Case Else
                ' Any other error is shown, and whatever was drawn up to that point stays in the
                ' drawing.
                MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, MsgTitel)
                Err().Clear()
                Me.Close()
        End Select

    End Sub
    ''' <summary>
    ''' Builds the slot block "Langloch &lt;width&gt;x&lt;length&gt;" with Punkt1 as its base point,
    ''' and only when no block of that name exists yet, so each size is defined once and reused. For
    ''' width 10 and length 30, the arc centres lie 10 left and right of Punkt1, with radius 5. Two
    ''' lines at ±5 join the arcs, which gives a total length of 30. Centre lines reach ±18 across
    ''' the length (0.6·Lange) and ±8 across the width (0.8·Breite). Errors are shown here and are
    ''' not passed on to Schlitz.
    ''' </summary>
    Sub Zeich_Schlitz(ByRef Lay As String, ByRef Lay2 As String)

        On Error GoTo Ende

        Dim newBlock, Block As ZWCAD.ZcadBlock, sBlockName As String, Flag As Short
        Dim Linie As ZWCAD.ZcadLine

        Dim A1(), A2(), A3(), A4() As Double

        Dim P1A(2), P2A(2), P3A(2) As Double

        sBlockName = "Langloch"
        Dim BlockName As String = sBlockName & " " & Breite & "x" & Lange

        Flag = 0

        ' Every block is checked; a match on the exact name, with the size included, skips the
        ' definition.
        For Each Block In myDoc.Blocks ' 009 Überprüfung, ob Block schon eingefügt  

            If Block.Name = BlockName Then
                Flag = 1
            End If
        Next

        ReDim A1(2), A2(2), A3(2), A4(2) ' für Schlitzablage

        If Flag = 0 Then

            newBlock = myDoc.Blocks.Add(Punkt1, BlockName) ' für das Langloch


            '###################### Kontur Schlitz #################################################################
            P1A(0) = Punkt1(0) - (Lange / 2 - Breite / 2) ' Punkt1 und Punkt2 ändern sich in Abhängigkeit zu Pt1
            P1A(1) = Punkt1(1) - Breite / 2
            P1A(2) = Punkt1(2)

            P2A(0) = P1A(0) + (Lange - Breite)
            P2A(1) = P1A(1)
            P2A(2) = P1A(2)

            newBlock.AddLine(P1A, P2A) ' Kreise und Geraden zeichnen

            P3A(0) = Punkt1(0) + (Lange / 2 - Breite / 2) ' Punkt1 und Punkt2 ändern sich in Abhängigkeit zu Pt3
            P3A(1) = Punkt1(1)
            P3A(2) = Punkt1(2)

            ' Angles are in radians: 3π/2 to π/2 counter-clockwise draws the right half circle,
            ' and π/2 to 3π/2 draws the left half.
            newBlock.AddArc(P3A, Breite / 2, 4.712388, 1.570796)  '                  Bogen rechts

            P1A(0) = Punkt1(0) - (Lange / 2 - Breite / 2) ' Punkt1 und Punkt2 ändern sich in Abhängigkeit zu Pt1
            P1A(1) = Punkt1(1) + Breite / 2
            P1A(2) = Punkt1(2)

            P2A(0) = P1A(0) + (Lange - Breite)
            P2A(1) = P1A(1)
            P2A(2) = P1A(2)


            newBlock.AddLine(P1A, P2A)  '                  Gerade Oben


            P3A(0) = Punkt1(0) - (Lange / 2 - Breite / 2)  ' Punkt1 und Punkt2 ändern sich in Abhängigkeit zu Pt1
            P3A(1) = Punkt1(1)
            P3A(2) = Punkt1(2)


            newBlock.AddArc(P3A, Breite / 2, 1.570796, 4.712388) '                   Bogen links
            '#################################### Schlitzablage ####################################################

            A1(0) = -0.6 * Lange
            A1(1) = 0
            A1(2) = 0

            A2(0) = 0.6 * Lange
            A2(1) = 0
            A2(2) = 0

            A3(0) = 0
            A3(1) = -0.8 * Breite
            A3(2) = 0

            A4(0) = 0
            A4(1) = 0.8 * Breite
            A4(2) = 0

            ' The centre lines are drawn around the block origin with the dash-dot type
            ' STRICHPUNKT2 at half scale.
            Linie = newBlock.AddLine(A1, A2)

            Linie.Linetype = "STRICHPUNKT2"

            Linie.LinetypeScale = 0.5

            Linie = newBlock.AddLine(A3, A4)

            Linie.Linetype = "STRICHPUNKT2"

            Linie.LinetypeScale = 0.5

        End If

Ende:

        Select Case Err().Number
            Case 0
                Exit Sub
            Case Else
                MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, MsgTitel)
                Err().Clear()
        End Select

    End Sub
    ''' <summary>
    ''' Turns a distance wab along the direction wp→wp1 into PTw2 (X) and PTw1 (Y), and adds wab1 at
    ''' a right angle to the left. At angle 0 with wab 100 and wab1 20, this gives PTw2=100 and
    ''' PTw1=20. At 90° it gives PTw2=-20 and PTw1=100. A wab1 of zero or less adds nothing across
    ''' the line. On error, the message is shown and the old PTw values stay.
    ''' </summary>
    Private Sub winkel1(ByRef wp As Object, ByRef wp1 As Object, ByRef wab As Object, Optional ByRef wab1 As Double = 0)
        ' *******************************
        On Error GoTo Ende
        Dim winkel As Object

        winkel = myDoc.Utility.AngleFromXAxis(wp, wp1)

        PTw1 = wab * Sin(winkel)
        PTw2 = wab * Cos(winkel)
        If wab1 > 0 Then
            PTw2 = PTw2 - wab1 * Sin(winkel)
            PTw1 = PTw1 + wab1 * Cos(winkel)
        End If

Ende:

        Select Case Err().Number
            Case 0
                Exit Sub
            Case Else
                MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, MsgTitel)
                Err().Clear()
        End Select

    End Sub
    ''' <summary>
    ''' Works like winkel1, but the result with the cross-offset goes to PTw22/PTw11. This leaves
    ''' PTw1/PTw2 as the pure along-line offset, so the caller has both.
    ''' </summary>
    Private Sub winkel2(ByRef wp As Object, ByRef wp1 As Object, ByRef wab As Object, ByRef wab1 As Double)
        ' *******************************
        On Error GoTo Ende
        Dim winkel As Object

        winkel = myDoc.Utility.AngleFromXAxis(wp, wp1)

        PTw1 = wab * Sin(winkel)
        PTw2 = wab * Cos(winkel)
        If wab1 > 0 Then
            PTw22 = PTw2 - wab1 * Sin(winkel)
            PTw11 = PTw1 + wab1 * Cos(winkel)
        End If

Ende:

        Select Case Err().Number
            Case 0
                Exit Sub
            Case Else
                MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, MsgTitel)
                Err().Clear()
        End Select

    End Sub
End Class
