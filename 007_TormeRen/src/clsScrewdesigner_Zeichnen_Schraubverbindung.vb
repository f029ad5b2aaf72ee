' Draws one washer of a screw joint into the active BricsCAD drawing as a named block and inserts
' it at one of four positions. Scheibe takes a row of washer data and a position number, and
' builds a block name from the form's texts and that data. If a block with that name already
' exists, or was already drawn at a lower position, the existing definition is inserted again.
' Otherwise a new definition is built: two closed rectangles, attributes from an SHdef record and,
' for spring-washer norms, an inserted Federring drawing. The block is then placed in model space.
Imports System.Globalization.CultureInfo
Imports System.Reflection
Imports BricsCad.ApplicationServices
Imports BricsCad.EditorInput
Imports BricscadApp
Imports BricscadDb
Imports Teigha.Geometry

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Nr selects the position: 1 and 2 are placed from Pt1, and 3 and 4 from Pt2. W is the
    ''' rotation in radians. Matrix is read by index: 2 and 3 give designation and size, 19 the
    ''' material code, 20 the surface, 21 and 22 the widths of the two outlines, and 23 their
    ''' height.
    ''' </summary>
    Public Sub Scheibe(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Nr As Short, ByRef Matrix As Object)

        Dim ScheibeDatei As String
        Dim XData As Object
        Dim Attribs As Object
        Dim ScheibeZBBlock As Object
        Dim LBund As BricscadDb.AcadLayer
        Dim LKopf As BricscadDb.AcadLayer
        Dim LKopfh As BricscadDb.AcadLayer
        Dim LSch As BricscadDb.AcadLayer
        Dim su As String
        Dim S As String = ""
        Dim SNorm As String
        Dim PtArr(11) As Double
        Dim PtArr1(11) As Double
        Dim Schtest As String = ""
        Dim PLine As BricscadDb.AcadPolyline
        Dim PLineZb As BricscadDb.AcadPolyline
        Dim SHblock As BricscadDb.AcadBlock = Nothing
        Dim T As New SHdef

        ' Any runtime error, including a failed number conversion below, jumps to Fehler, which
        ' reports it and leaves. Anything already drawn stays in the drawing.
        On Error GoTo Fehler

        ' Layerzuweisung
        LKopf = Layer("C", "E", Nr)
        LKopfh = Layer("C", "HI", Nr)
        LBund = Layer("C", "C", Nr)
        LSch = Layer("C", "HA", Nr)

        su = Mid(Matrix(3), 2) ' Umbau auf größe, keine näherungswerte verwenden

        Dim S_offset As Double
        ' S becomes the table text later stored in T.sTab. S_offset shifts the second washer of
        ' each side by the value in D1 or D3. An Nr outside 1 to 4 leaves S empty and the offset
        ' at 0.
        Select Case Nr
            Case 1
                S = tab_So1.Text
                S_offset = 0
            Case 2
                S = tab_So2.Text
                S_offset = System.Convert.ToDouble(D1.Text)
            Case 3
                S = tab_Su1.Text
                S_offset = 0
            Case 4
                S = tab_Su2.Text
                S_offset = System.Convert.ToDouble(D3.Text)
        End Select

        ' Werkstoff
        Select Case Matrix(19)
            Case "St" : T.sMat = "Stahl"
            Case "PA" : T.sMat = "Polyamid"
            Case "Al" : T.sMat = "Aluminium"
            Case "Ms" : T.sMat = "Messing"
            Case "FSt" : T.sMat = "Federstahl"
            Case Else : T.sMat = Matrix(19)
        End Select

        'Setzen der Blockname
        Select Case Nr
            Case 1
                Schtest = "SC_SH_" & Text_S_o1.Text & "_" & Matrix(3) & "_" & T.sMat & "_" & Matrix(20) & "_" & Nummer
                Blockname1.Text = Schtest
                If Muttertest(Schtest) = True Then GoTo Mutter_Vorhanden
                ' Blockreferenz setzen
                SHblock = Common.AcDoc.Blocks.Add(Pt1, Schtest)

                T.sTxt = Text_S_o1.Text
            Case 2
                Schtest = "SC_SH_" & Text_S_o2.Text & "_" & Matrix(3) & "_" & T.sMat & "_" & Matrix(20) & "_" & Nummer
                Blockname2.Text = Schtest
                T.sTxt = Text_S_o2.Text
                If Muttertest(Schtest) = True Then GoTo Mutter_Vorhanden
                If Schtest = Blockname1.Text Then GoTo Mutter_Vorhanden
                ' Blockreferenz setzen
                SHblock = Common.AcDoc.Blocks.Add(Pt1, Schtest)
            Case 3
                Schtest = "SC_SH_" & Text_S_u1.Text & "_" & Matrix(3) & "_" & T.sMat & "_" & Matrix(20) & "_" & Nummer

                T.sTxt = Text_S_u1.Text
                Blockname3.Text = Schtest
                If Muttertest(Schtest) = True Then GoTo Mutter_Vorhanden
                If Schtest = Blockname1.Text Or Schtest = Blockname2.Text Then GoTo Mutter_Vorhanden
                ' Blockreferenz setzen
                SHblock = Common.AcDoc.Blocks.Add(Pt2, Schtest)
            Case 4
                Schtest = "SC_SH_" & Text_S_u2.Text & "_" & Matrix(3) & "_" & T.sMat & "_" & Matrix(20) & "_" & Nummer

                T.sTxt = Text_S_u2.Text
                Blockname4.Text = Schtest
                If Muttertest(Schtest) = True Then GoTo Mutter_Vorhanden
                If Schtest = Blockname1.Text Or Schtest = Blockname2.Text Or Schtest = Blockname3.Text Then GoTo Mutter_Vorhanden
                ' Blockreferenz setzen
                SHblock = Common.AcDoc.Blocks.Add(Pt2, Schtest)

        End Select

        ' An empty surface falls back to Matrix(20). If that is also empty, it becomes "ohne
        ' Behandlung".
        If T.sOberf = "" Then
            T.sOberf = Matrix(20)
            If Matrix(20).ToString = "" Then T.sOberf = "ohne Behandlung"
        End If

        T.sBN = Matrix(2)
        T.sD = Matrix(3)
        ' Keeps the text from "DIN" on. Without "DIN", the whole text is kept.
        T.sDIN = Mid(T.sTxt, Math.Max(1, InStr(1, T.sTxt, "DIN")))
        T.sName = Schtest

        T.SNR = Nr
        T.sS = Matrix(23)
        T.sTab = S

        ' The outer rectangle starts at the lower right corner and runs anticlockwise. For
        ' example, Pt1=(0,0), Matrix(22)=10 and Matrix(23)=2 give (5,0), (5,2), (-5,2), (-5,0).
        PtArr(0) = Pt1(0) + (Matrix(22) / 2)
        PtArr(1) = Pt1(1)
        PtArr(2) = 0
        PtArr(3) = PtArr(0)
        PtArr(4) = Pt1(1) + Matrix(23)
        PtArr(5) = 0
        PtArr(6) = Pt1(0) - (Matrix(22) / 2)
        PtArr(7) = Pt1(1) + Matrix(23)
        PtArr(8) = 0
        PtArr(9) = Pt1(0) - (Matrix(22) / 2)
        PtArr(10) = Pt1(1)
        PtArr(11) = 0

        ' This is the same rectangle with width Matrix(21). Both outlines share the base line and
        ' the height, so one lies centred inside the other.
        PtArr1(0) = Pt1(0) + (Matrix(21) / 2)
        PtArr1(1) = Pt1(1)
        PtArr1(2) = 0
        PtArr1(3) = PtArr1(0)
        PtArr1(4) = Pt1(1) + Matrix(23)
        PtArr1(5) = 0
        PtArr1(6) = Pt1(0) - (Matrix(21) / 2)
        PtArr1(7) = Pt1(1) + Matrix(23)
        PtArr1(8) = 0
        PtArr1(9) = Pt1(0) - (Matrix(21) / 2)
        PtArr1(10) = Pt1(1)
        PtArr1(11) = 0

        ' Block zeichnen
        PLine = Common.AcDoc.Blocks.Item(SHblock.Name).AddPolyline(PtArr)
        PLineZb = Common.AcDoc.Blocks.Item(SHblock.Name).AddPolyline(PtArr1)

        If Nr < 3 Then
            ' linke Seite Zeichnen 
            PLine.Layer = LKopf.Name
            PLine.Closed = True

            ' Kopfdurchmesser
            PLineZb.Layer = LKopfh.Name
            PLineZb.Closed = True
        End If

        ' For positions 3 and 4 the corners were computed around Pt1, but the definition's base
        ' point is Pt2. Move shifts both outlines by Pt2 minus Pt1 so they sit on the base point.
        ' Without it, every reference would show them displaced by that distance.
        If Nr > 2 Then
            ' linke Seite Zeichnen 
            PLine.Closed = True
            PLineZb.Closed = True

            PLine.Layer = LKopf.Name
            PLine.Closed = True

            PLine.Move(Pt1, Pt2)

            ' Kopfdurchmesser
            PLineZb.Layer = LKopfh.Name
            PLineZb.Closed = True

            PLineZb.Move(Pt1, Pt2)
        End If

        ' The attribute data from T is added to the definition after its geometry.
        Attribute_Zuweisen_Sh(T, SHblock)

        ScheibeDatei = Blocksource & "Federring.dwg"

        ' The upper positions are rotated by W plus π/2 and the lower ones by W minus π/2, so the
        ' two sides face opposite ways. Position 2 is moved S_offset from Pt1 in direction W plus
        ' π, and position 4 is moved S_offset from Pt2 in direction W.
        Select Case Nr
            Case 1
                ' Die SchmalSeiten hinzufügen
                Scheibe1Block = Common.AcDoc.ModelSpace.InsertBlock(Pt1, SHblock.Name, 1, 1, 1, W + Math.PI / 2, Missing.Value)

                SNorm = Text_S_o1.Text
                XData = Math.Max(1, InStr(1, SNorm, "DIN"))
                SNorm = Mid(SNorm, XData)

                Common.AcDoc.ActiveLayer = LKopf
                Select Case SNorm
                    ' For the four spring-washer norms, Federring.dwg is inserted into the
                    ' definition named like the reference, on the layer LKopf set just before. It
                    ' is scaled by Matrix(23) in X and Y. Because it goes into the definition,
                    ' every reference of that name shows it.
                    Case "DIN 127 A", "DIN 127 B", "DIN 128 A", "DIN 128 B" : ScheibeZBBlock = Common.AcDoc.Blocks.Item(Scheibe1Block.Name).InsertBlock(Pt1, ScheibeDatei, Matrix(23), Matrix(23), 1, Math.PI / 2)
                End Select

            Case 2

                Scheibe2Block = Common.AcDoc.ModelSpace.InsertBlock(Common.AcDoc.Utility.PolarPoint(Pt1, W + Math.PI, S_offset), SHblock.Name, 1, 1, 1, W + Math.PI / 2, Missing.Value)

                SNorm = Text_S_o2.Text
                XData = Math.Max(1, InStr(1, SNorm, "DIN"))
                SNorm = Mid(SNorm, XData)

                Common.AcDoc.ActiveLayer = LKopf
                Select Case SNorm
                    Case "DIN 127 A", "DIN 127 B", "DIN 128 A", "DIN 128 B" : ScheibeZBBlock = Common.AcDoc.Blocks.Item(Scheibe2Block.Name).InsertBlock(Pt1, ScheibeDatei, Matrix(23), Matrix(23), 1, Math.PI / 2)
                End Select

                'Das selbe wie oben, jedoch nur für Die Drehrichtung im Uhrzeigersinn
            Case 3

                Scheibe3Block = Common.AcDoc.ModelSpace.InsertBlock(Pt2, SHblock.Name, 1, 1, 1, -Math.PI / 2 + W, Missing.Value)

                SNorm = Text_S_u1.Text
                XData = Math.Max(1, InStr(1, SNorm, "DIN"))
                SNorm = Mid(SNorm, XData)
                Common.AcDoc.ActiveLayer = LKopf
                Select Case SNorm
                    Case "DIN 127 A", "DIN 127 B", "DIN 128 A", "DIN 128 B" : ScheibeZBBlock = Common.AcDoc.Blocks.Item(Scheibe3Block.Name).InsertBlock(Pt2, ScheibeDatei, Matrix(23), Matrix(23), 1, Math.PI / 2)
                End Select

            Case 4
                Scheibe4Block = Common.AcDoc.ModelSpace.InsertBlock(Common.AcDoc.Utility.PolarPoint(Pt2, W, S_offset), SHblock.Name, 1, 1, 1, -Math.PI / 2 + W, Missing.Value)

                SNorm = Text_S_u2.Text
                XData = Math.Max(1, InStr(1, SNorm, "DIN"))
                SNorm = Mid(SNorm, XData)
                Common.AcDoc.ActiveLayer = LKopf
                Select Case SNorm
                    Case "DIN 127 A", "DIN 127 B", "DIN 128 A", "DIN 128 B" : ScheibeZBBlock = Common.AcDoc.Blocks.Item(Scheibe4Block.Name).InsertBlock(Pt2, ScheibeDatei, Matrix(23), Matrix(23), 1, Math.PI / 2)
                End Select
        End Select

        Exit Sub

' When reusing a block, no geometry is built. The block is inserted with the same placement rules
' as above, and the tenth attribute returned by GetAttributes gets the position number.
Mutter_Vorhanden:

        ' Sonst blöcke hinzufügen
        Select Case Nr
            'Einzeichnen der Scheibe im Uhrzeigersinn 
            Case 1
                Scheibe1Block = Common.AcDoc.ModelSpace.InsertBlock(Pt1, Schtest, 1, 1, 1, W + Math.PI / 2, Missing.Value)
                Attribs = Scheibe1Block.GetAttributes
                Attribs(9).TextString = "1"


                ' Das selbe wie oben, jedoch nur für Die Drehrichtung entgegen des Uhrzeigersinn
            Case 2
                'Einzeichnen der Scheibe entgegen des Uhrzeigersinn 

                Scheibe2Block = Common.AcDoc.ModelSpace.InsertBlock(Common.AcDoc.Utility.PolarPoint(Pt1, W + Math.PI, S_offset), Schtest, 1, 1, 1, W + Math.PI / 2, Missing.Value)
                Attribs = Scheibe2Block.GetAttributes
                Attribs(9).TextString = "2"


                'Hinzufügen der Scheibe
            Case 3
                Scheibe3Block = Common.AcDoc.ModelSpace.InsertBlock(Pt2, Schtest, 1, 1, 1, -Math.PI / 2 + W, Missing.Value)
                Attribs = Scheibe3Block.GetAttributes
                Attribs(9).TextString = "3"

            Case 4

                Scheibe4Block = Common.AcDoc.ModelSpace.InsertBlock(Common.AcDoc.Utility.PolarPoint(Pt2, W, S_offset), Schtest, 1, 1, 1, -Math.PI / 2 + W, Missing.Value)
                Attribs = Scheibe4Block.GetAttributes
                Attribs(9).TextString = "4"
        End Select


        Exit Sub
Fehler:

        ' Error 3021 gets a plain message about the input data. Any other error shows its number
        ' and description in a critical, system-modal box titled with txScrewdesigner. Number 0
        ' passes silently.
        Select Case Err.Number
            Case 0
            Case 3021
                MsgBox("Fehler in den Eingabedaten, Zeichnen nicht möglich!")
                Err.Clear()
            Case Else
                MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Scheibe")
                Err.Clear()
        End Select
        Exit Sub

    End Sub

End Class
