Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Draws washer Nr (1–4) from the catalogue values in Matrix. It reuses the block when its name
    ''' already exists, and otherwise builds a block with a profile outline, a bore outline and
    ''' attributes. Washers 1 and 2 are inserted relative to Pt1, and 3 and 4 relative to Pt2, all
    ''' turned by W.
    ''' </summary>
    Sub ScheibeHV(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Nr As Short, ByRef Matrix As Object)
        Dim dist As Double
        Dim ZB As Object
        Dim TAttributes As Object
        Dim rx As String
        Dim SHsource As String
        Dim Tab As String = ""
        Dim Pts1(26) As Double
        Dim Pts2(26) As Double
        Dim Block As ZWCAD.ZcadBlock = Nothing
        Dim Blockname As String = ""
        Dim Sh As SHdef
        Dim txt As String

        ' Every runtime error jumps to L1; nothing after the failing step runs.
        On Error GoTo L1

        Dim layer1 As ZWCAD.ZcadLayer = Layer("C", "E", Nr)
        Dim layer2 As ZWCAD.ZcadLayer = Layer("C", "HI", Nr)
        Dim layer4 As ZWCAD.ZcadLayer = Layer("C", "C", Nr)
        Dim layer6 As ZWCAD.ZcadLayer = Layer("C", "HA", Nr)

        rx = Mid(Matrix(3), 2)

        ' Tab becomes the sTab attribute. dist is 0 for washers 1 and 3, and read from D1 or D3
        ' for washers 2 and 4. Text that CDbl can't convert raises an error that ends in L1.
        Select Case Nr
            Case 1
                Tab = tab_So1.Text
                dist = 0
            Case 2
                Tab = tab_So2.Text
                dist = CDbl(D1.Text)
            Case 3
                Tab = tab_Su1.Text
                dist = 0
            Case 4
                Tab = tab_Su2.Text
                dist = CDbl(D3.Text)
        End Select

        'Einfügepunkte
        'SCHEIBE-----------------------------------------
        Sh.sMat = "Stahl 10.9"
        ' sMat is fixed here and not taken from Matrix(19), so the material part of every name
        ' built below is "Stahl 10.9".
        Select Case Nr
            Case 1
                ' The name is built from the text, Matrix(3), the material, Matrix(20) and Nummer,
                ' so equal inputs give the same name and Muttertest reuses the existing block.
                Blockname = "SC_SH_" & Text_S_o1.Text & "_" & Matrix(3) & "_" & Sh.sMat & "_" & Matrix(20) & "_" & Nummer
                Blockname1.Text = Blockname
                ' An existing definition sends control to L0, which skips the geometry and
                ' attributes and only inserts the block.
                If Muttertest(Blockname) Then GoTo L0
                Block = AcDoc.Blocks.Add(Pt1, Blockname)
                Sh.sTxt = Text_S_o1.Text
            Case 2
                Blockname = "SC_SH_" & Text_S_o2.Text & "_" & Matrix(3) & "_" & Sh.sMat & "_" & Matrix(20) & "_" & Nummer
                Blockname2.Text = Blockname
                Sh.sTxt = Text_S_o2.Text
                If Muttertest(Blockname) Then GoTo L0
                ' Blockname1.Text holds the name last written for washer 1, so an equal name is
                ' inserted rather than added a second time.
                If Blockname = Blockname1.Text Then GoTo L0
                Block = AcDoc.Blocks.Add(Pt1, Blockname)
            Case 3
                Blockname = "SC_SH_" & Text_S_u1.Text & "_" & Matrix(3) & "_" & Sh.sMat & "_" & Matrix(20) & "_" & Nummer
                Sh.sTxt = Text_S_u1.Text
                Blockname3.Text = Blockname
                If Muttertest(Blockname) Then GoTo L0
                ' For the bottom washer, a name equal to a top washer's block name means that
                ' block was already built in this run, so it is only inserted.
                If Blockname = Blockname1.Text Or Blockname = Blockname2.Text Then GoTo L0
                Block = AcDoc.Blocks.Add(Pt1, Blockname)
            Case 4
                Blockname = "SC_SH_" & Text_S_u2.Text & "_" & Matrix(3) & "_" & Sh.sMat & "_" & Matrix(20) & "_" & Nummer
                Sh.sTxt = Text_S_u2.Text
                Blockname4.Text = Blockname
                If Muttertest(Blockname) Then GoTo L0
                If Blockname = Blockname1.Text Or Blockname = Blockname2.Text Or Blockname = Blockname3.Text Then GoTo L0
                ' Every new definition here gets Pt1 as its base point, washers 3 and 4 included.
                Block = AcDoc.Blocks.Add(Pt1, Blockname)
        End Select

        'vorläufig--------------------------------------------------
        If Sh.sOberf = "" Then
            ' An empty Matrix(20) gives "ohne Behandlung".
            Sh.sOberf = CStr(Matrix(20))
            If Matrix(20).ToString = "" Then Sh.sOberf = "ohne Behandlung"
        End If

        ' These fields fill the block attributes through Attribute_Zuweisen_Sh. sS is the
        ' thickness Matrix(23).
        Sh.sBN = Matrix(2)
        Sh.sD = Matrix(3)
        ' The text from "DIN" on; without "DIN", the whole text.
        Sh.sDIN = Mid(Sh.sTxt, Math.Max(1, InStr(1, Sh.sTxt, "DIN")))
        Sh.sName = Blockname
        Sh.SNR = Nr
        Sh.sS = Matrix(23)
        Sh.sTab = Tab

        'Scheibe oben
        Pts1(0) = Pt1(0) + Matrix(22) / 2
        ' Pts1 holds nine (x, y, z) points: the outer profile with both top corners cut by
        ' Matrix(320), then a line across at cut height. With Pt1 = (100, 50), Matrix(22) = 20,
        ' Matrix(23) = 2 and Matrix(320) = 0.5, the points are (110, 50), (110, 51.5), (109.5,
        ' 52), (90.5, 52), (90, 51.5), (90, 50), (110, 50), (110, 51.5), (90, 51.5).
        Pts1(1) = Pt1(1)
        Pts1(2) = 0
        Pts1(3) = Pts1(0)
        Pts1(4) = Pt1(1) + Matrix(23) - Matrix(320)
        Pts1(5) = 0
        Pts1(6) = Pts1(3) - Matrix(320)
        Pts1(7) = Pt1(1) + Matrix(23)
        Pts1(8) = 0
        Pts1(9) = Pts1(6) - Matrix(22) + 2 * Matrix(320)
        Pts1(10) = Pts1(7)
        Pts1(11) = 0
        Pts1(12) = Pts1(9) - Matrix(320)
        Pts1(13) = Pts1(4)
        Pts1(14) = 0
        Pts1(15) = Pts1(12)
        Pts1(16) = Pts1(1)
        Pts1(17) = 0
        Pts1(18) = Pts1(0)
        Pts1(19) = Pts1(1)
        Pts1(20) = 0
        Pts1(21) = Pts1(3)
        Pts1(22) = Pts1(4)
        Pts1(23) = 0
        Pts1(24) = Pts1(12)
        Pts1(25) = Pts1(4)
        Pts1(26) = 0

        'Scheibe unten
        Pts2(0) = Pt1(0) + Matrix(21) / 2
        ' Pts2 is the bore of width Matrix(21), and its top corners flare outward by Matrix(319).
        ' With Matrix(21) = 10, Matrix(319) = 0.5 and the same Pt1, the points are (105, 50),
        ' (105, 51.5), (105.5, 52), (94.5, 52), (95, 51.5), (95, 50), (105, 50), (105, 51.5), (95,
        ' 51.5).
        Pts2(1) = Pt1(1)
        Pts2(2) = 0
        Pts2(3) = Pts2(0)
        Pts2(4) = Pt1(1) + Matrix(23) - Matrix(319)
        Pts2(5) = 0
        Pts2(6) = Pts2(3) + Matrix(319)
        Pts2(7) = Pts2(1) + Matrix(23)
        Pts2(8) = 0
        Pts2(9) = Pts2(6) - Matrix(21) - 2 * Matrix(319)
        Pts2(10) = Pts2(7)
        Pts2(11) = 0
        Pts2(12) = Pts2(9) + Matrix(319)
        Pts2(13) = Pts2(4)
        Pts2(14) = 0
        Pts2(15) = Pt1(0) - Matrix(21) / 2
        Pts2(16) = Pts2(1)
        Pts2(17) = 0
        Pts2(18) = Pts2(0)
        Pts2(19) = Pts2(1)
        Pts2(20) = 0
        Pts2(21) = Pts2(3)
        Pts2(22) = Pts2(4)
        Pts2(23) = 0
        Pts2(24) = Pts2(12)
        Pts2(25) = Pts2(13)
        Pts2(26) = 0

        'Kontur
        Dim PLID As ZWCAD.ZcadPolyline = AcDoc.Blocks.Item(Block.Name).AddPolyline(Pts1)
        ' Both polylines go into the block definition and not into model space, so every reference
        ' to this block shows them.
        Dim PLUD As ZWCAD.ZcadPolyline = AcDoc.Blocks.Item(Block.Name).AddPolyline(Pts2)
        ' For top positions both contours stay open and only the second is moved to layer2.
        If Nr < 3 Then PLUD.Layer = layer2.Name
        ' For washers 3 and 4, Closed also joins the last point back to the first, and the outer
        ' profile goes to layer1.
        If Nr > 2 Then
            PLID.Closed = True
            PLUD.Closed = True
            PLID.Layer = layer1.Name
            PLUD.Layer = layer2.Name
        End If

        ' Attributes go into the block definition before insertion, so the inserted reference
        ' carries them.
        Attribute_Zuweisen_Sh(Sh, Block)

        'Scheibe einfügen --------------------------------------------------------
        SHsource = Blocksource & "Federring.dwg"
        ' Each case stores its reference in its own Scheibe field. Schnittstelle deletes these
        ' fields and collects them into the group.
        Select Case Nr
            Case 1
                ' Top washers are rotated W plus a quarter turn and bottom washers W minus a
                ' quarter turn, half a turn apart.
                Scheibe1Block = AcDoc.ModelSpace.InsertBlock(Pt1, Block.Name, 1, 1, 1, W + 1.5707963267948966)
                txt = Text_S_o1.Text
                ZB = Math.Max(1, InStr(1, txt, "DIN"))
                txt = Mid(txt, ZB)
                ' The active layer is set only after the insertion, so it affects what is drawn
                ' later, not this washer.
                AcDoc.ActiveLayer = layer1
            Case 2
                ' The point lies dist from Pt1 against the direction W. For example, Pt1 = (0, 0),
                ' W = 0 and dist = 3 give (−3, 0).
                Scheibe2Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt1, W + 3.141592653589793, dist), Block.Name, 1, 1, 1, W + 1.5707963267948966)
                txt = Text_S_o2.Text
                ZB = Math.Max(1, InStr(1, txt, "DIN"))
                txt = Mid(txt, ZB)
                AcDoc.ActiveLayer = layer1
            Case 3
                ' The bottom washers sit at Pt2, or for washer 4 at dist from Pt2 along W.
                Scheibe3Block = AcDoc.ModelSpace.InsertBlock(Pt2, Block.Name, 1, 1, 1, -1.5707963267948966 + W)
                txt = Text_S_u1.Text
                ZB = Math.Max(1, InStr(1, txt, "DIN"))
                txt = Mid(txt, ZB)
                AcDoc.ActiveLayer = layer1
            Case 4
                Scheibe4Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt2, W, dist), Block.Name, 1, 1, 1, -1.5707963267948966 + W)
                txt = Text_S_u2.Text
                ZB = Math.Max(1, InStr(1, txt, "DIN"))
                txt = Mid(txt, ZB)
                AcDoc.ActiveLayer = layer1
        End Select

        ' Without this exit, a freshly built washer would run on into L0 and be inserted a second
        ' time.
        Exit Sub

' L0 is reached only through the GoTo jumps above, when the block name is already in use. Here
' Block is still Nothing, so Blockname is used for the insertion.
L0:     'Scheibe bereits vorhanden --------------------------------------------

        Select Case Nr
            Case 1
                ' A reused block still needs the current position number, written into the tenth
                ' attribute.
                Scheibe1Block = AcDoc.ModelSpace.InsertBlock(Pt1, Blockname, 1, 1, 1, W + 1.5707963267948966)
                ' GetAttributes returns the reference's attributes as an array indexed from 0.
                TAttributes = Scheibe1Block.GetAttributes()
                TAttributes(9).TextString = "1"

            Case 2
                Scheibe2Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt1, W + 3.141592653589793, dist), Blockname, 1, 1, 1, W + 1.5707963267948966)
                TAttributes = Scheibe2Block.GetAttributes()
                TAttributes(9).TextString = "2"

            Case 3
                Scheibe3Block = AcDoc.ModelSpace.InsertBlock(Pt2, Blockname, 1, 1, 1, -1.5707963267948966 + W)
                TAttributes = Scheibe3Block.GetAttributes()
                TAttributes(9).TextString = "3"

            Case 4
                Scheibe4Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt2, W, dist), Blockname, 1, 1, 1, -1.5707963267948966 + W)
                TAttributes = Scheibe4Block.GetAttributes()
                TAttributes(9).TextString = "4"
        End Select

        ' Leaving here keeps the reused insertion from running on into the error handler.
        Exit Sub

L1:
        Select Case Err.Number
            ' 3021 is reported as bad input data. Any other nonzero number is shown with its
            ' description.
            Case 3021
                MsgBox("Fehler in den Eingabedaten, Zeichnen nicht möglich!")
                Err.Clear()
            ' Err.Number 0 means no error, so nothing is shown.
            Case 0
            Case Else
                ' The message shows the number and description, and the title names this routine
                ' as "Scheibe". Err.Clear then resets the error before the Sub ends.
                MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txScrewdesigner & " - Scheibe")
                Err.Clear()
        End Select
    End Sub
End Class
