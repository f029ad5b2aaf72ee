' Draws one washer for screw position Nr 1 to 4 in the active drawing. It builds a block name from
' the form's text fields and Matrix entries. When that name is not already in use, it defines a
' new block holding two profile polylines, then inserts the block at Pt1 or Pt2 turned by W. The
' Blockname labels carry names from one call to the next, so a later position reuses a block
' defined for an earlier one; position 1 therefore has to be drawn before 2, 3 and 4. Any error
' ends in one message box.
Imports GcadVbaLib

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Each label keeps the block name last built for its position, and later positions compare
    ''' against these labels so an identical washer is inserted again instead of being defined
    ''' twice.
    ''' </summary>
    Public WithEvents Blockname3 As System.Windows.Forms.Label
    Public WithEvents Blockname2 As System.Windows.Forms.Label
    Public WithEvents Blockname1 As System.Windows.Forms.Label

    ''' <summary>
    ''' Pt1 and Pt2 are 3D points indexed 0 to 2, W is an angle in radians, and Matrix holds
    ''' dimensions read by index. An Nr outside 1 to 4 leaves BlockTab as Nothing, so the first
    ''' block access fails and goes to the error handler.
    ''' </summary>
    Public Sub ScheibeHV(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Nr As Short, ByRef Matrix As Object)
        Dim Tab As String = ""
        ' Nine vertices of three coordinates each, with z always 0, so the profile lies in the
        ' block's XY plane.
        Dim Pt11(26) As Double
        Dim Pt21(26) As Double
        Dim Xa As Double                                'Abstand fuer das Einfuegen der Scheibe
        Dim name As String
        Dim Kopfvar As String
        Dim SchraubeOb As String                        'Oberflaechenbehandlung
        Dim Kopf_T As Object
        Dim BlockTab As GcadBlock = Nothing
        Dim Blockname As String = ""
        Dim Scheibe As New SHdef
        Dim kl As GcadLayer                             'Contour Layer
        Dim BLk As GcadLayer
        Dim kl_hi As GcadLayer                          'Contour Layer
        Dim Schraubenspiel As GcadLayer

        ' Every failure after this point jumps to ErrorHandler instead of reaching the caller,
        ' including non-numeric text in D1 or D3.
        On Error GoTo ErrorHandler
        'erstellung die Layeren
        kl = Layer("C", "E", Nr)
        kl_hi = Layer("C", "HI", Nr)
        BLk = Layer("C", "C", Nr)
        Schraubenspiel = Layer("C", "HA", Nr)

        SchraubeOb = Mid(CStr(Matrix(3)), 2)

        ' Positions 1 and 3 sit directly at Pt1 or Pt2, so their offset is 0. Positions 2 and 4
        ' take their offset from D1 or D3.
        Select Case Nr
            Case 1
                Tab = Me.tab_So1.Text
                Xa = 0
            Case 2
                Tab = Me.tab_So2.Text
                Xa = CDbl(Me.D1.Text)
            Case 3
                Tab = Me.tab_Su1.Text
                Xa = 0
            Case 4
                Tab = Me.tab_Su2.Text
                Xa = CDbl(Me.D3.Text)
        End Select

        Scheibe.sMat = "Stahl 10.9"                                          'Material
        'Blockname definieren 
        Select Case Nr
            Case 1
                Blockname = "SC_SH_" & Me.Text_S_o1.Text & "_" & Matrix(3) & "_" & Scheibe.sMat & "_" & Matrix(20) & "_" & Nummer
                Me.Blockname1.Text = Blockname

                ' This jump skips both the block definition and the Scheibe setup. For position 1,
                ' sTxt is set only on the path that creates a new block.
                If Muttertest(Blockname) Then GoTo BlockVorhanden
                BlockTab = AcDoc.Blocks.Add(Pt1, Blockname)

                Scheibe.sTxt = Me.Text_S_o1.Text
            Case 2
                Blockname = "SC_SH_" & Me.Text_S_o2.Text & "_" & Matrix(3) & "_" & Scheibe.sMat & "_" & Matrix(20) & "_" & Nummer
                Me.Blockname2.Text = Blockname
                Scheibe.sTxt = Me.Text_S_o2.Text
                If Muttertest(Blockname) Then GoTo BlockVorhanden
                If Blockname = Me.Blockname1.Text Then GoTo BlockVorhanden
                BlockTab = AcDoc.Blocks.Add(Pt1, Blockname)
            Case 3
                Blockname = "SC_SH_" & Me.Text_S_u1.Text & "_" & Matrix(3) & "_" & Scheibe.sMat & "_" & Matrix(20) & "_" & Nummer
                Scheibe.sTxt = Me.Text_S_u1.Text
                Me.Blockname3.Text = Blockname
                If Muttertest(Blockname) Then GoTo BlockVorhanden
                If Blockname = Me.Blockname1.Text Or Blockname = Me.Blockname2.Text Then GoTo BlockVorhanden

                BlockTab = AcDoc.Blocks.Add(Pt1, Blockname)
            Case 4
                Blockname = "SC_SH_" & Me.Text_S_u2.Text & "_" & Matrix(3) & "_" & Scheibe.sMat & "_" & Matrix(20) & "_" & Nummer
                Scheibe.sTxt = Me.Text_S_u2.Text
                Me.Blockname4.Text = Blockname
                If Muttertest(Blockname) Then GoTo BlockVorhanden
                If Blockname = Me.Blockname1.Text Or Blockname = Me.Blockname2.Text Or Blockname = Me.Blockname3.Text Then GoTo BlockVorhanden
                BlockTab = AcDoc.Blocks.Add(Pt1, Blockname)
        End Select

        If Scheibe.sOberf = "" Then                         'Oberflächen beh. nicht vorhanden
            Scheibe.sOberf = Matrix(20)
            If Matrix(20).ToString = "" Then Scheibe.sOberf = "ohne Behandlung"
        End If
        Scheibe.sBN = Matrix(2)
        Scheibe.sD = Matrix(3)
        ' The text from "DIN" on; without "DIN", the whole text.
        Scheibe.sDIN = Mid(Scheibe.sTxt, Math.Max(1, InStr(1, Scheibe.sTxt, "DIN")))
        Scheibe.sName = Blockname
        Scheibe.SNR = Nr
        Scheibe.sS = Matrix(23)
        Scheibe.sTab = Tab

        ' The outer profile has width Matrix(22) and height Matrix(23), with the top corners
        ' chamfered by Matrix(320). The last three vertices return to the start and add a line
        ' across at chamfer height. With Pt1 at the origin, Matrix(22)=20, Matrix(23)=2 and
        ' Matrix(320)=0.5, the vertices are (10,0), (10,1.5), (9.5,2), (-9.5,2), (-10,1.5),
        ' (-10,0), (10,0), (10,1.5), (-10,1.5).
        Pt11(0) = Pt1(0) + Matrix(22) / 2 : Pt11(1) = Pt1(1) : Pt11(2) = 0
        Pt11(3) = Pt11(0) : Pt11(4) = Pt1(1) + Matrix(23) - Matrix(320) : Pt11(5) = 0
        Pt11(6) = Pt11(3) - Matrix(320) : Pt11(7) = Pt1(1) + Matrix(23) : Pt11(8) = 0
        Pt11(9) = Pt11(6) - Matrix(22) + 2 * Matrix(320) : Pt11(10) = Pt11(7) : Pt11(11) = 0
        Pt11(12) = Pt11(9) - Matrix(320) : Pt11(13) = Pt11(4) : Pt11(14) = 0
        Pt11(15) = Pt11(12) : Pt11(16) = Pt11(1) : Pt11(17) = 0
        Pt11(18) = Pt11(0) : Pt11(19) = Pt11(1) : Pt11(20) = 0
        Pt11(21) = Pt11(3) : Pt11(22) = Pt11(4) : Pt11(23) = 0
        Pt11(24) = Pt11(12) : Pt11(25) = Pt11(4) : Pt11(26) = 0

        ' The inner profile has width Matrix(21), and its chamfer Matrix(319) widens outward at
        ' the top. With Matrix(21)=10 and Matrix(319)=0.5, the top edge runs from 5.5 to -5.5 at
        ' y=2, and the chamfer-height line runs from 5 to -5 at y=1.5.
        Pt21(0) = Pt1(0) + Matrix(21) / 2 : Pt21(1) = Pt1(1) : Pt21(2) = 0
        Pt21(3) = Pt21(0) : Pt21(4) = Pt1(1) + Matrix(23) - Matrix(319) : Pt21(5) = 0
        Pt21(6) = Pt21(3) + Matrix(319) : Pt21(7) = Pt21(1) + Matrix(23) : Pt21(8) = 0
        Pt21(9) = Pt21(6) - Matrix(21) - 2 * Matrix(319) : Pt21(10) = Pt21(7) : Pt21(11) = 0
        Pt21(12) = Pt21(9) + Matrix(319) : Pt21(13) = Pt21(4) : Pt21(14) = 0
        Pt21(15) = Pt1(0) - Matrix(21) / 2 : Pt21(16) = Pt21(1) : Pt21(17) = 0
        Pt21(18) = Pt21(0) : Pt21(19) = Pt21(1) : Pt21(20) = 0
        Pt21(21) = Pt21(3) : Pt21(22) = Pt21(4) : Pt21(23) = 0
        Pt21(24) = Pt21(12) : Pt21(25) = Pt21(13) : Pt21(26) = 0

        Dim Polyline1 As GcadPolyline
        Dim Polyline2 As GcadPolyline

        ' Both profiles are built around Pt1, the base point given to Blocks.Add, so the washer is
        ' centred on the block's insertion point.
        Polyline1 = AcDoc.Blocks.Item(BlockTab.Name).AddPolyline(Pt11)
        Polyline2 = AcDoc.Blocks.Item(BlockTab.Name).AddPolyline(Pt21)

        ' Positions 1 and 2 keep open profiles and move only the inner one to kl_hi. Positions 3
        ' and 4 close both profiles, joining the last vertex back to the first, and put the outer
        ' one on kl.
        If Nr < 3 Then
            Polyline2.Layer = kl_hi.Name
        End If
        If Nr > 2 Then
            ' geschlossene polyline erzeugen
            Polyline1.Closed = True
            Polyline2.Closed = True

            Polyline1.Layer = kl.Name
            Polyline2.Layer = kl_hi.Name
        End If

        ' This runs only for newly defined blocks, because a reused name jumps past it.
        Attribute_Zuweisen_Sh(Scheibe, BlockTab)

        '    Text Scheibe
        name = Blocksource & "Federring.dwg"
        ' Positions 1 and 2 are turned by W+π/2 and positions 3 and 4 by W-π/2. Position 2 is
        ' moved Xa from Pt1 in direction W+π, and position 4 is moved Xa from Pt2 in direction W.
        Select Case Nr
            Case 1
                Scheibe1Block = AcDoc.ModelSpace.InsertBlock(Pt1, BlockTab.Name, 1, 1, 1, W + Math.PI / 2)
                Kopfvar = Me.Text_S_o1.Text
                Kopf_T = Math.Max(1, InStr(1, Kopfvar, "DIN"))
                Kopfvar = Mid(Kopfvar, Kopf_T)
                AcDoc.ActiveLayer = kl
            Case 2
                Scheibe2Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt1, W + Math.PI, Xa), BlockTab.Name, 1, 1, 1, W + Math.PI / 2)
                Kopfvar = Me.Text_S_o2.Text
                Kopf_T = Math.Max(1, InStr(1, Kopfvar, "DIN"))
                Kopfvar = Mid(Kopfvar, Kopf_T)
                AcDoc.ActiveLayer = kl
            Case 3
                Scheibe3Block = AcDoc.ModelSpace.InsertBlock(Pt2, BlockTab.Name, 1, 1, 1, -Math.PI / 2 + W)
                Kopfvar = Me.Text_S_u1.Text
                Kopf_T = Math.Max(1, InStr(1, Kopfvar, "DIN"))
                Kopfvar = Mid(Kopfvar, Kopf_T)
                AcDoc.ActiveLayer = kl
            Case 4
                Scheibe4Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt2, W, Xa), BlockTab.Name, 1, 1, 1, -Math.PI / 2 + W)
                Kopfvar = Me.Text_S_u2.Text
                Kopf_T = Math.Max(1, InStr(1, Kopfvar, "DIN"))
                Kopfvar = Mid(Kopfvar, Kopf_T)
                AcDoc.ActiveLayer = kl
        End Select

        Exit Sub
' The existing block is inserted at the same point and rotation as a new one, and attribute 9 of
' the insert receives the position number. Cases 1 and 2 have no Exit Sub and run on into
' ErrorHandler, where Err.Number is 0 and the method returns.
BlockVorhanden:
        Dim Attr As Object
        Select Case Nr
            Case 1
                Scheibe1Block = AcDoc.ModelSpace.InsertBlock(Pt1, Blockname, 1, 1, 1, W + Math.PI / 2)
                Attr = Scheibe1Block.GetAttributes
                Attr(9).TextString = "1"
            Case 2
                Scheibe2Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt1, W + Math.PI, Xa), Blockname, 1, 1, 1, W + Math.PI / 2)
                Attr = Scheibe2Block.GetAttributes
                Attr(9).TextString = "2"
            Case 3
                Scheibe3Block = AcDoc.ModelSpace.InsertBlock(Pt2, Blockname, 1, 1, 1, -Math.PI / 2 + W)
                Attr = Scheibe3Block.GetAttributes
                Attr(9).TextString = "3"
                Exit Sub
            Case 4
                Scheibe4Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt2, W, Xa), Blockname, 1, 1, 1, -Math.PI / 2 + W)
                Attr = Scheibe4Block.GetAttributes
                Attr(9).TextString = "4"
                Exit Sub
        End Select

ErrorHandler:
        ' Err.Number 0 means a normal fall-through from BlockVorhanden, not a failure. After a
        ' message, the error is cleared and the method ends without drawing the remaining steps.
        Select Case Err.Number
            Case 0
                Exit Sub
            Case 3021                   'Error: Objekt wird im gleichen Zeichnungsumfang schon verwendet
                MsgBox("Fehler in den Eingabedaten, Zeichnen nicht möglich!")
                Err.Clear()
            Case Else
                MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Scheibe")
                Err.Clear()
        End Select
    End Sub
End Class
