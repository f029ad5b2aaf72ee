' Draws one washer of a screw assembly as a block and places it at one of four positions chosen by
' Nr. Positions 1 and 2 go at the upper point Pt1 and positions 3 and 4 at the lower point Pt2.
' The block name is built from form texts and Matrix entries. If Muttertest accepts the name, or
' an earlier position's Blockname label already holds it, that block is inserted again and
' numbered. Otherwise a new block gets an outer and a bore polyline and attributes from a filled
' SHdef record.
Option Strict Off
Option Explicit On

Imports BricscadApp
Imports BricscadDb
Imports Teigha.Core


Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Each label's Text keeps the block name built for positions 1 to 3. Later positions compare
    ''' against these names to reuse a matching washer instead of building it again.
    ''' </summary>
    Public WithEvents Blockname3 As System.Windows.Forms.Label
    Public WithEvents Blockname2 As System.Windows.Forms.Label
    Public WithEvents Blockname1 As System.Windows.Forms.Label


#Region "Scheibe"
    ''' <summary>
    ''' W is the axis angle in radians. Matrix supplies the size texts at 2, 3 and 20 and the
    ''' dimensions at 21 to 23, 319 and 320.
    ''' </summary>
    Sub ScheibeHV(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Nr As Short, ByRef Matrix As Object)
        'Pt1 oben
        'Pt2 unten
        Dim Pos As Object
        Dim Atts As Object
        Dim SL As AcadLayer
        Dim SL2 As AcadLayer
        Dim SL3 As AcadLayer
        Dim SL4 As AcadLayer
        Dim Tab As String
        Dim Winkel As Double
        Dim Pt(26) As Double
        Dim Pt_O(26) As Double
        Dim Blockobjekt As AcadBlock = Nothing
        Dim Blockname As String = ""
        Dim SH As SHdef = New SHdef, Mat As String

        Tab = ""

        ' Any runtime error below ends the drawing at L1, which reports it in a message box.
        On Error GoTo L1
        SL = Layer("C", "E", Nr)
        SL2 = Layer("C", "HI", Nr)
        SL3 = Layer("C", "C", Nr)
        SL4 = Layer("C", "HA", Nr)

        Mat = Mid(Matrix(3), 2)
        ' Winkel is later passed as the distance argument of PolarPoint. Positions 2 and 4
        ' therefore sit that far from Pt1 or Pt2, while positions 1 and 3 sit on the points
        ' themselves.
        Select Case (Nr - 1)
            Case 0
                Tab = tab_So1.Text
                Winkel = 0
            Case 1
                Tab = tab_So2.Text
                Winkel = CDbl(D1.Text)
            Case = 2
                Tab = tab_Su1.Text
                Winkel = 0
            Case 3
                Tab = tab_Su2.Text
                Winkel = CDbl(D3.Text)
        End Select


        SH.sMat = "Stahl 10.9"
        Select Case (Nr - 1)
            Case 0
                ' The name joins text, bore size, material, surface and Nummer, so washers that
                ' differ in any of these get separate blocks.
                Blockname = "SC_SH_" & Text_S_o1.Text & "_" & Matrix(3) & "_" & SH.sMat & "_" & Matrix(20) & "_" & Nummer
                Blockname1.Text = Blockname
                If Muttertest(Blockname) = True Then GoTo label_M
                Blockobjekt = AcDoc.Blocks.Add(Pt1, Blockname)
                SH.sTxt = Text_S_o1.Text
            Case 1
                Blockname = "SC_SH_" & Text_S_o2.Text & "_" & Matrix(3) & "_" & SH.sMat & "_" & Matrix(20) & "_" & Nummer
                Blockname2.Text = Blockname
                SH.sTxt = Text_S_o2.Text
                If Muttertest(Blockname) = True Then GoTo label_M
                ' The name check relies on position 1 having been drawn earlier in the same run,
                ' so that its label is current.
                If Blockname = Blockname1.Text Then GoTo label_M
                Blockobjekt = AcDoc.Blocks.Add(Pt1, Blockname)
            Case = 2
                Blockname = "SC_SH_" & Text_S_u1.Text & "_" & Matrix(3) & "_" & SH.sMat & "_" & Matrix(20) & "_" & Nummer
                SH.sTxt = Text_S_u1.Text
                Blockname3.Text = Blockname
                If Muttertest(Blockname) = True Then GoTo label_M
                If Blockname = Blockname1.Text Or Blockname = Blockname2.Text Then GoTo label_M
                Blockobjekt = AcDoc.Blocks.Add(Pt1, Blockname)
            Case 3
                Blockname = "SC_SH_" & Text_S_u2.Text & "_" & Matrix(3) & "_" & SH.sMat & "_" & Matrix(20) & "_" & Nummer
                SH.sTxt = Text_S_u2.Text
                Blockname4.Text = Blockname
                If Muttertest(Blockname) = True Then GoTo label_M
                If Blockname = Blockname1.Text Or Blockname = Blockname2.Text Or Blockname = Blockname3.Text Then GoTo label_M
                Blockobjekt = AcDoc.Blocks.Add(Pt1, Blockname)
        End Select

        ' The surface falls back to Matrix(20), or to "ohne Behandlung" when that is empty too.
        If SH.sOberf = "" Then
            SH.sOberf = Matrix(20)
            If Matrix(20).ToString = "" Then SH.sOberf = "ohne Behandlung"
        End If

        SH.sBN = Matrix(2) ' Dickenmaß
        SH.sD = Matrix(3) ' Bohrungsgröße
        ' Keeps the text from "DIN" on. Without "DIN", the whole text is kept.
        SH.sDIN = Mid(SH.sTxt, Math.Max(1, InStr(1, SH.sTxt, "DIN", vbBinaryCompare)))
        SH.sName = Blockname
        SH.SNR = Nr
        SH.sS = Matrix(23)
        SH.sTab = Tab

        ' The outer section has width Matrix(22) and height Matrix(23), centred on Pt1's x, with
        ' its top corners chamfered by Matrix(320). After returning to the start, the last two
        ' vertices draw a line across at chamfer height. With Pt1 = (0,0), width 20, height 3 and
        ' chamfer 0.5, the vertices are (10,0), (10,2.5), (9.5,3), (-9.5,3), (-10,2.5), (-10,0),
        ' (10,0), (10,2.5), (-10,2.5).
        Pt(0) = Pt1(0) + (Matrix(22) / 2)
        Pt(1) = Pt1(1)
        Pt(2) = 0
        Pt(3) = Pt(0)
        Pt(4) = Pt1(1) + Matrix(23) - Matrix(320)
        Pt(5) = 0
        Pt(6) = Pt(3) - Matrix(320)
        Pt(7) = Pt1(1) + Matrix(23)
        Pt(8) = 0
        Pt(9) = Pt(6) - Matrix(22) + (2 * Matrix(320))
        Pt(10) = Pt(7)
        Pt(11) = 0
        Pt(12) = Pt(9) - Matrix(320)
        Pt(13) = Pt(4)
        Pt(14) = 0
        Pt(15) = Pt(12)
        Pt(16) = Pt(1)
        Pt(17) = 0
        Pt(18) = Pt(0)
        Pt(19) = Pt(1)
        Pt(20) = 0
        Pt(21) = Pt(3)
        Pt(22) = Pt(4)
        Pt(23) = 0
        Pt(24) = Pt(12)
        Pt(25) = Pt(4)
        Pt(26) = 0

        ' The bore section has width Matrix(21) and widens outward by Matrix(319) at the top edge,
        ' following the same vertex order as Pt. With width 10.5 and 0.5, x runs 5.25, 5.25, 5.75,
        ' -5.75, -5.25, -5.25, 5.25, 5.25, -5.25, at the heights used in Pt.
        Pt_O(0) = Pt1(0) + (Matrix(21) / 2)
        Pt_O(1) = Pt1(1)
        Pt_O(2) = 0
        Pt_O(3) = Pt_O(0)
        Pt_O(4) = Pt1(1) + Matrix(23) - Matrix(319)
        Pt_O(5) = 0
        Pt_O(6) = Pt_O(3) + Matrix(319)
        Pt_O(7) = Pt_O(1) + Matrix(23)
        Pt_O(8) = 0
        Pt_O(9) = Pt_O(6) - Matrix(21) - (2 * Matrix(319))
        Pt_O(10) = Pt_O(7)
        Pt_O(11) = 0
        Pt_O(12) = Pt_O(9) + Matrix(319)
        Pt_O(13) = Pt_O(4)
        Pt_O(14) = 0
        Pt_O(15) = Pt1(0) - (Matrix(21) / 2)
        Pt_O(16) = Pt_O(1)
        Pt_O(17) = 0
        Pt_O(18) = Pt_O(0)
        Pt_O(19) = Pt_O(1)
        Pt_O(20) = 0
        Pt_O(21) = Pt_O(3)
        Pt_O(22) = Pt_O(4)
        Pt_O(23) = 0
        Pt_O(24) = Pt_O(12)
        Pt_O(25) = Pt_O(13)
        Pt_O(26) = 0

        Dim KL As AcadPolyline = AcDoc.Blocks.Item(Blockobjekt.Name).AddPolyline(Pt)
        Dim KL_O As AcadPolyline = AcDoc.Blocks.Item(Blockobjekt.Name).AddPolyline(Pt_O)
        ' Positions 1 and 2 leave both polylines open and the outer one on its default layer.
        ' Positions 3 and 4 close both, which adds a segment from the last vertex back to the
        ' first, and put the outer one on SL.
        If Nr < 3 Then KL_O.Layer = SL2.Name
        If Nr > 2 Then KL.Closed = True : KL_O.Closed = True : KL.Layer = SL.Name : KL_O.Layer = SL2.Name
        ' Attributes are written only for a newly built block. The reuse path sets only the
        ' position number.
        Attribute_Zuweisen_Sh(SH, Blockobjekt)

        Dim Dateiname As String = Blocksource & "Federring.dwg"
        ' Upper washers are rotated W+π/2 and lower ones W−π/2, so the two face opposite ways
        ' along the axis. Position 2 is shifted from Pt1 in direction W+π, and position 4 from Pt2
        ' in direction W.
        Select Case (Nr - 1)
            Case 0
                Scheibe1Block = AcDoc.ModelSpace.InsertBlock(Pt1, Blockobjekt.Name, 1, 1, 1, W + (Math.PI / 2))
                Dim NT As String = Text_S_o1.Text
                Pos = Math.Max(1, InStr(1, NT, "DIN", vbBinaryCompare))
                NT = Mid(NT, Pos)
                AcDoc.ActiveLayer = SL
            Case 1
                Scheibe2Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt1, W + Math.PI, Winkel), Blockobjekt.Name, 1, 1, 1, W + (Math.PI / 2))
                Dim NT As String = Text_S_o2.Text
                Pos = Math.Max(1, InStr(1, NT, "DIN", vbBinaryCompare))
                NT = Mid(NT, Pos)
                AcDoc.ActiveLayer = SL
            Case 2
                Scheibe3Block = AcDoc.ModelSpace.InsertBlock(Pt2, Blockobjekt.Name, 1, 1, 1, -(Math.PI / 2) + W)
                Dim NT As String = Text_S_u1.Text
                Pos = Math.Max(1, InStr(1, NT, "DIN", vbBinaryCompare))
                NT = Mid(NT, Pos)
                AcDoc.ActiveLayer = SL
            Case 3
                Scheibe4Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt2, W, Winkel), Blockobjekt.Name, 1, 1, 1, -(Math.PI / 2) + W)
                Dim NT As String = Text_S_u2.Text
                Pos = Math.Max(1, InStr(1, NT, "DIN", vbBinaryCompare))
                NT = Mid(NT, Pos)
                AcDoc.ActiveLayer = SL
        End Select

        Exit Sub

' The reuse path inserts the named block with the same placement as above. It writes the position
' number into the attribute at index 9, which the block must have.
label_M:
        Select Case (Nr - 1)
            Case 0
                Scheibe1Block = AcDoc.ModelSpace.InsertBlock(Pt1, Blockname, 1, 1, 1, W + (Math.PI / 2))
                Atts = Scheibe1Block.GetAttributes()
                Atts(9).TextString = "1"
            Case 1
                Scheibe2Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt1, W + Math.PI, Winkel), Blockname, 1, 1, 1, W + (Math.PI / 2))
                Atts = Scheibe2Block.GetAttributes()
                Atts(9).TextString = "2"
            Case 2
                Scheibe3Block = AcDoc.ModelSpace.InsertBlock(Pt2, Blockname, 1, 1, 1, -(Math.PI / 2) + W)
                Atts = Scheibe3Block.GetAttributes()
                Atts(9).TextString = "3"
            Case 3
                Scheibe4Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt2, W, Winkel), Blockname, 1, 1, 1, -(Math.PI / 2) + W)
                Atts = Scheibe4Block.GetAttributes()
                Atts(9).TextString = "4"
        End Select

        Exit Sub
L1:
        ' Error 3021 is reported as faulty input data. Any other error shows its number and
        ' description, titled with txScrewdesigner.
        Select Case Err.Number
            Case Is = 0

            Case Is = 3021
                MsgBox("Fehler in den Eingabedaten, Zeichnen nicht möglich!")
                Err.Clear()
            Case Else
                MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal, txScrewdesigner & " - Scheibe")
                Err.Clear()
        End Select

    End Sub
#End Region

End Class
