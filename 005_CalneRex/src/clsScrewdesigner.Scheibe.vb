' Draws a washer as a named CAD block and inserts it at one of four positions around a screw
' joint, upper (1, 2) or lower (3, 4). The block name is built from the washer selection,
' diameter, material and surface. If that name already exists, no geometry is drawn: the code
' jumps to BlockVorhanden, inserts the existing block and writes the position number into an
' attribute. Otherwise it creates the block, adds outer and inner outlines, fills an SHdef through
' Attribute_Zuweisen_Sh, inserts the block, and may nest Federring.dwg inside it. Every error, and
' the normal end of the reuse path, ends in Err_Scheibe.
Option Strict Off
Option Explicit On

Imports ZWCAD

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' W is the joint angle in radians. Pt1 is the base for positions 1 and 2, and Pt2 for
    ''' positions 3 and 4. If Nr is outside 1 to 4, Retname stays Nothing, so Retname.Name raises an
    ''' error that ends in the generic message box.
    ''' </summary>
    Sub Scheibe(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Nr As Short, ByRef Matrix As Object)
        Dim DinPos As Object, Attribs As Object, Federring As Object

        Dim Layer1 As ZcadLayer, Layer2 As ZcadLayer, Layer3 As ZcadLayer, Layer4 As ZcadLayer
        Dim Spt01 As String = "", Nummer As String, Pt As Object
        Dim Outerrad() As Double = New Double(11) {}, Innerrad() As Double = New Double(11) {}
        Dim APLRadius As Double, Obj3 As ZcadPolyline, KK As Object, Obj4 As ZcadPolyline
        Dim datum As String, Retname As ZcadBlock = Nothing
        Dim Abstand As Double
        Dim Blockname As String = ""
        Dim h As SHdef = New SHdef

        On Error GoTo Err_Scheibe

        ' Layer1 gets the outer outline and becomes the active layer before any spring washer is
        ' inserted. Layer2 gets the inner outline.
        Layer1 = Layer("C", "E", Nr)
        Layer2 = Layer("C", "HI", Nr)
        Layer3 = Layer("C", "C", Nr)
        Layer4 = Layer("C", "HA", Nr)
        ' Nummer drops the first character of Matrix(3), so "M10" would give "10".
        Nummer = Mid$(Matrix(3), 2)

        Select Case Nr
            Case 1
                Spt01 = tab_So1.Text
                Abstand = 0
            Case 2
                Spt01 = tab_So2.Text
                Abstand = Convert.ToDouble(D1.Text)
            Case 3
                Spt01 = tab_Su1.Text
                Abstand = 0
            Case 4
                Spt01 = tab_Su2.Text
                Abstand = Convert.ToDouble(D3.Text)
        End Select
        'Material aufschlüsseln
        Select Case Matrix(19)
            Case "St"
                h.sMat = "Stahl"
            Case "PA"
                h.sMat = "Polyamid"
            Case "Al"
                h.sMat = "Aluminium"
            Case "Ms"
                h.sMat = "Messing"
            Case "FSt"
                h.sMat = "Federstahl"
            Case Else
                ' Unknown material codes are kept unchanged for the block name and the attribute.
                h.sMat = Matrix(19)
        End Select

        'Blockname für Block festlegen
        Select Case Nr
            Case 1
                ' For example, selection "X", Matrix(3) "M8", steel and surface "vz" give
                ' "SC_SH_X_M8_Stahl_vz_8". Equal inputs give equal names, and equal names share
                ' one block definition.
                Blockname = "SC_SH_" & Text_S_o1.Text & "_" & Matrix(3) & "_" & h.sMat & "_" & Matrix(20) & "_" & Nummer
                Blockname1.Text = Blockname
                If Muttertest(Blockname) Then GoTo BlockVorhanden
                Retname = AcDoc.Blocks.Add(Pt1, Blockname)
                h.sTxt = Text_S_o1.Text
            Case 2
                Blockname = "SC_SH_" & Text_S_o2.Text & "_" & Matrix(3) & "_" & h.sMat & "_" & Matrix(20) & "_" & Nummer
                Blockname2.Text = Blockname
                h.sTxt = Text_S_o2.Text
                If Muttertest(Blockname) Then GoTo BlockVorhanden
                ' Blockname1 to Blockname3 keep the names written by earlier calls for lower
                ' positions. A later position with the same washer reuses that definition instead
                ' of adding a duplicate.
                If Blockname = Blockname1.Text Then GoTo BlockVorhanden
                Retname = AcDoc.Blocks.Add(Pt1, Blockname)
            Case 3
                Blockname = "SC_SH_" & Text_S_u1.Text & "_" & Matrix(3) & "_" & h.sMat & "_" & Matrix(20) & "_" & Nummer
                h.sTxt = Text_S_u1.Text
                Blockname3.Text = Blockname
                If Muttertest(Blockname) Then GoTo BlockVorhanden
                If Blockname = Blockname1.Text Or Blockname = Blockname2.Text Then GoTo BlockVorhanden
                Retname = AcDoc.Blocks.Add(Pt2, Blockname)
            Case 4
                Blockname = "SC_SH_" & Text_S_u2.Text & "_" & Matrix(3) & "_" & h.sMat & "_" & Matrix(20) & "_" & Nummer
                h.sTxt = Text_S_u2.Text
                Blockname4.Text = Blockname
                If Muttertest(Blockname) Then GoTo BlockVorhanden
                If Blockname = Blockname1.Text Or Blockname = Blockname2.Text Or Blockname = Blockname3.Text Then GoTo BlockVorhanden
                Retname = AcDoc.Blocks.Add(Pt2, Blockname)
        End Select

        ' The surface falls back to Matrix(20), and to "ohne Behandlung" when that is empty too.
        If h.sOberf = "" Then
            h.sOberf = Matrix(20)
            If Matrix(20).ToString = "" Then
                h.sOberf = "ohne Behandlung"
            End If
        End If

        h.sBN = Matrix(2)
        h.sD = Matrix(3)
        ' InStr returns 0 when "DIN" is absent. Math.Max turns that into 1, so the whole text is
        ' kept; "Scheibe DIN 125" gives "DIN 125".
        h.sDIN = Mid$(h.sTxt, Math.Max(1, InStr(1, h.sTxt, "DIN")))

        h.sName = Blockname
        h.SNR = Nr
        h.sS = Matrix(23)
        h.sTab = Spt01

        ' Outer section as four x,y,z points: Matrix(22) wide, centred on Pt1's x, and Matrix(23)
        ' high above Pt1's y. With Pt1 (0,0), width 20 and height 2, the points are (10,0),
        ' (10,2), (-10,2), (-10,0).
        Outerrad(0) = Pt1(0) + (Matrix(22) / 2)
        Outerrad(1) = Pt1(1)
        Outerrad(2) = 0
        Outerrad(3) = Outerrad(0)
        Outerrad(4) = Pt1(1) + Matrix(23)
        Outerrad(5) = 0
        Outerrad(6) = Pt1(0) - (Matrix(22) / 2)
        Outerrad(7) = Pt1(1) + Matrix(23)
        Outerrad(8) = 0
        Outerrad(9) = Pt1(0) - (Matrix(22) / 2)
        Outerrad(10) = Pt1(1)

        Outerrad(11) = 0

        ' Same rectangle, using the Matrix(21) width for the inner outline.
        Innerrad(0) = Pt1(0) + (Matrix(21) / 2)
        Innerrad(1) = Pt1(1)
        Innerrad(2) = 0
        Innerrad(3) = Innerrad(0)
        Innerrad(4) = Pt1(1) + Matrix(23)
        Innerrad(5) = 0
        Innerrad(6) = Pt1(0) - (Matrix(21) / 2)
        Innerrad(7) = Pt1(1) + Matrix(23)
        Innerrad(8) = 0
        Innerrad(9) = Pt1(0) - (Matrix(21) / 2)
        Innerrad(10) = Pt1(1)

        Innerrad(11) = 0

        ' Both outlines are always drawn around Pt1 inside the block definition, whichever
        ' position is being drawn.
        Obj3 = AcDoc.Blocks.Item(Retname.Name).AddPolyline(Outerrad)
        Obj4 = AcDoc.Blocks.Item(Retname.Name).AddPolyline(Innerrad)

        If Nr < 3 Then
            Obj3.Layer = Layer1.Name
            Obj3.Closed = True
            Obj4.Layer = Layer2.Name
            Obj4.Closed = True
        End If

        ' Lower blocks use Pt2 as their base point, so the outlines are moved by the vector from
        ' Pt1 to Pt2. Without this move they would sit away from the insertion point.
        If Nr > 2 Then
            Obj3.Closed = True
            Obj4.Closed = True

            Obj3.Layer = Layer1.Name
            Obj3.Closed = True
            Obj3.Move(Pt1, Pt2)

            Obj4.Layer = Layer2.Name
            Obj4.Closed = True
            Obj4.Move(Pt1, Pt2)

        End If

        'Attribute zuweisen
        Attribute_Zuweisen_Sh(h, Retname)

        Dim Source As String = Blocksource & "Federring.dwg"

        Select Case Nr

            Case 1
                ' Upper washers are rotated by W plus 90 degrees, and lower ones (positions 3 and
                ' 4) by W minus 90 degrees, so the two sides face opposite ways.
                Scheibe1Block = AcDoc.ModelSpace.InsertBlock(Pt1, Retname.Name, _
                    1, 1, 1, W + 0.5 * Math.PI)

                datum = Text_S_o1.Text
                ' Only the four listed spring-washer standards get Federring.dwg. It is scaled in
                ' x and y by the thickness Matrix(23) and added to the washer's block definition,
                ' so every reference of that block shows it.
                DinPos = Math.Max(1, InStr(1, datum, "DIN"))
                datum = Mid(datum, CInt(DinPos))
                AcDoc.ActiveLayer = Layer1

                Select Case datum
                    Case "DIN 127 A", "DIN 127 B", "DIN 128 A", "DIN 128 B"
                        Federring = AcDoc.Blocks.Item(Scheibe1Block.Name).InsertBlock(Pt1, _
        Source, _
        Matrix(23), Matrix(23), 1, _
        0.5 * Math.PI)
                End Select

            Case 2

                ' Position 2 lies Abstand from Pt1 in direction W plus pi. Position 4 (below) lies
                ' Abstand from Pt2 in direction W.
                Scheibe2Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt1, W + Math.PI, Abstand), _
                Retname.Name, 1, 1, 1, W + 0.5 * Math.PI)

                datum = Text_S_o2.Text
                DinPos = Math.Max(1, InStr(1, datum, "DIN"))
                datum = Mid(datum, CInt(DinPos))
                AcDoc.ActiveLayer = Layer1

                Select Case datum
                    Case "DIN 127 A", "DIN 127 B", "DIN 128 A", "DIN 128 B"
                        Federring = AcDoc.Blocks.Item(Scheibe2Block.Name).InsertBlock(Pt1, _
        Source, _
        Matrix(23), Matrix(23), 1, _
        0.5 * Math.PI)
                End Select

            Case 3

                Scheibe3Block = AcDoc.ModelSpace.InsertBlock(Pt2, Retname.Name, _
       1, 1, 1, (-(0.5 * Math.PI) + W))

                datum = Text_S_u1.Text
                DinPos = Math.Max(1, InStr(1, datum, "DIN"))
                datum = Mid(datum, CInt(DinPos))
                AcDoc.ActiveLayer = Layer1

                Select Case datum
                    Case "DIN 127 A", "DIN 127 B", "DIN 128 A", "DIN 128 B"
                        Federring = AcDoc.Blocks.Item(Scheibe3Block.Name).InsertBlock(Pt2, _
        Source, _
        Matrix(23), Matrix(23), 1, _
        0.5 * Math.PI)
                End Select

            Case 4

                Scheibe4Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt2, W, _
                Abstand), Retname.Name, _
       1, 1, 1, (-(0.5 * Math.PI) + W))
                datum = Text_S_u2.Text
                DinPos = Math.Max(1, InStr(1, datum, "DIN"))
                datum = Mid(datum, CInt(DinPos))
                AcDoc.ActiveLayer = Layer1

                Select Case datum
                    Case "DIN 127 A", "DIN 127 B", "DIN 128 A", "DIN 128 B"
                        Federring = AcDoc.Blocks.Item(Scheibe4Block.Name).InsertBlock(Pt2, _
        Source, _
        Matrix(23), Matrix(23), 1, _
        0.5 * Math.PI)
                End Select

        End Select

        Exit Sub
' The reuse path only inserts the existing block and writes the position number into the tenth
' attribute, index 9. A block with fewer attributes raises an error that goes to the handler.
BlockVorhanden:

        Select Case Nr
            Case 1
                Scheibe1Block = AcDoc.ModelSpace.InsertBlock(Pt1, Blockname, _
                    1, 1, 1, W + 0.5 * Math.PI)
                Attribs = Scheibe1Block.GetAttributes

                Attribs(9).TextString = "1"
            Case 2

                Scheibe2Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt1, W + _
                Math.PI, Abstand), Blockname, 1, 1, 1, W + 0.5 * Math.PI)
                Attribs = Scheibe2Block.GetAttributes

                Attribs(9).TextString = "2"

            Case 3

                Scheibe3Block = AcDoc.ModelSpace.InsertBlock(Pt2, Blockname, _
        1, 1, 1, (-(0.5 * Math.PI)) + W)
                Attribs = Scheibe3Block.GetAttributes

                Attribs(9).TextString = "3"

            Case 4

                Scheibe4Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt2, W, Abstand), _
                Blockname, 1, 1, 1, (-(0.5 * Math.PI) + W))
                Attribs = Scheibe4Block.GetAttributes

                Attribs(9).TextString = "4"
        End Select

' The reuse path falls through to here with Err.Number 0 and simply exits. Error 3021 shows an
' input-data message, and any other error shows its number and description.
Err_Scheibe:
        Select Case Err.Number
            Case 3021
                MsgBox("Fehler in den Eingabedaten, Zeichnen nicht möglich!")
                Err.Clear()
            Case 0
                Exit Sub
            Case Else
                MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txScrewdesigner & " - Scheibe")
                Err.Clear()
        End Select
    End Sub

End Class
