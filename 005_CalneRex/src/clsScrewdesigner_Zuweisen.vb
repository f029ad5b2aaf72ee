' Draws a facade screw with a sealing washer as a new CAD block and inserts it into model space.
' The header text and the Matrix parameter row fill a Scdef record and the block name. Outline
' points are computed along direction W from Pt1. Each half-outline line is mirrored across the
' axis Pt1–Pt2, and layers are chosen by concealment (Verd) and overhang. A washer drawing is
' added, attributes are attached, and any error jumps to one message-box handler.
Imports System.Math
Imports ZWCAD

Partial Public Class clsScrewdesigner
    Inherits UserControl

    Function Fassadenschraub(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix As Object)
        On Error GoTo Fehler
        Dim Layer3 = Layer("S", "E", 0)
        Dim Layer7 = Layer("S", "HI", 0)
        Dim Layer1 = Layer("S", "C", 0)
        Dim Layer5 = Layer("S", "HA", 0)
        Dim Layer8 As Object = Layer("S", "Ce", 0)
        Dim DIN As String
        DIN = Text_Kopf.Text
        ' Only the two facade header texts are shortened to DIN codes; any other text passes
        ' through unchanged and is trimmed at its first "DIN" below.
        Select Case DIN
            Case "Fassadenschrauben mit Spitze mit mont. Dichtscheibe"
                DIN = "DIN FaSpDi"
            Case "Fassadenschrauben ohne Spitze mit mont. Dichtscheibe"
                DIN = "DIN FaStDi"
        End Select
        Dim TAB As Object = Tab_SC.Text
        Dim Scdef As New Scdef
        Scdef.sBN = Matrix(2)
        Scdef.sTab = TAB
        Scdef.sü = Ueberstand
        Scdef.sD = Matrix(3)
        Scdef.sL = Matrix(14)
        Scdef.sOberf = Matrix(20)
        Scdef.SNR = 0
        Scdef.sTxt = Text_Kopf.Text
        ' Keeps the text from the first "DIN" onward, so a header such as "Schraube DIN 933"
        ' becomes "DIN 933".
        Dim i As Int16 = InStr(1, DIN, "DIN")
        DIN = Mid(DIN, i)
        Scdef.sDIN = DIN
        ' "St" becomes "Stahl", followed by Matrix(11) when that entry is present and non-empty;
        ' any other material code is used as it stands.
        Select Case Matrix(19)
            Case "St"
                If Not IsNothing(Matrix(11)) Then
                    If Not Matrix(11).ToString = "" Then
                        Scdef.sMat = "Stahl " & Matrix(11)
                    Else
                        Scdef.sMat = "Stahl"
                    End If
                Else
                    Scdef.sMat = "Stahl"
                End If
            Case Else
                Scdef.sMat = Matrix(19)
        End Select
        ' The name ends with whole seconds since midnight (DateAndTime.Timer) plus Nummer, so runs
        ' at different times give different block names.
        Dim Name As String = "SC_SC_" & DIN & "_" & Matrix(3) & "_" & Matrix(14) & "_" & Scdef.sMat & "_" & Scdef.sOberf & "_" & Fix(DateAndTime.Timer) & "_" & Nummer
        Scdef.sName = Name
        '----------------------------CReate LineS 
        Dim Flag1 As Boolean = True
        ' Flag1 is false only for the pointed variant, which pulls Sumfix back from Zentrum.
        Select Case DIN
            Case "DIN FaSpDi"
                Flag1 = False
        End Select
        Dim Dicke3(2) As Double
        Dim PtInsert(2) As Double
        Dim PtInsert2(2) As Double
        Dicke3(1) = Convert.ToDouble(D1.Text)
        Dicke3(2) = Convert.ToDouble(D2.Text)
        'Mittelpunkt des KL
        Dim Mitte = AcDoc.Utility.PolarPoint(Pt1, W - PI, Dicke3(1) + Dicke3(2))
        'Halbkreis zentrum
        Dim Zentrum = AcDoc.Utility.PolarPoint(Mitte, W, Matrix(14))
        Dim PtEnde = Pt2
        ' Every Pk point is offset sideways (W + PI/2) by half of Matrix(4) or Matrix(3), which
        ' gives the upper half-outline; the mirroring below produces the lower half.
        Dim Pk3 = AcDoc.Utility.PolarPoint(Mitte, W + PI / 2, Matrix(4) / 2)
        'Kreis screwpoint
        'Pk1 Entspricht dem Punkt A 
        Dim Pk1 = AcDoc.Utility.PolarPoint(Pt1, W + PI / 2, Matrix(4) / 2)
        Dim Pk2 = AcDoc.Utility.PolarPoint(PtEnde, W + PI / 2, Matrix(4) / 2)
        Dim Pk4 = AcDoc.Utility.PolarPoint(Mitte, W, Matrix(14) - Matrix(49))
        Dim Sumfix
        If Not Flag1 Then
            ' Evaluated left to right: with Matrix(14)=50, Matrix(49)=6, Matrix(3)=6 and
            ' Matrix(4)=4, Sumfix lies 50 - 6/6*4 = 46 from Mitte along W.
            Sumfix = AcDoc.Utility.PolarPoint(Mitte, W, Matrix(14) - Matrix(49) / Matrix(3) * Matrix(4))
        Else
            Sumfix = Zentrum
        End If
        Dim Pk5 = AcDoc.Utility.PolarPoint(Sumfix, W + PI / 2, Matrix(4) / 2)
        Dim Pk9 = AcDoc.Utility.PolarPoint(Mitte, W + PI / 2, Matrix(3) / 2)
        Dim Pk6 = AcDoc.Utility.PolarPoint(Pt1, W + PI / 2, Matrix(3) / 2)
        Dim Pk7 = AcDoc.Utility.PolarPoint(PtEnde, W + PI / 2, Matrix(3) / 2)
        Dim Pk8 = AcDoc.Utility.PolarPoint(Pk4, W + PI / 2, Matrix(3) / 2)
        ' The points are compared along the screw direction W, so Pk7 becomes Pk8 whenever Pk8 lies nearer the head.
        If (Pk8(0) - Pk7(0)) * Cos(W) + (Pk8(1) - Pk7(1)) * Sin(W) < 0 Then
            Pk7 = Pk8
        End If
        ' Uses the same projection onto W: when Sumfix lies before PtEnde, the concealed line from
        ' Pk2 starts at Pk5 instead.
        If (Sumfix(0) - PtEnde(0)) * Cos(W) + (Sumfix(1) - PtEnde(1)) * Sin(W) < 0 Then
            Pk2 = Pk5
        End If

        ' Pt1 is copied into a Double array that serves as the base point for both the block
        ' definition and its reference.
        For k As Int16 = 0 To 2
            PtInsert(k) = Pt1(k)
        Next
        ' Pt_Mo sits Matrix(18)+3 behind Mitte, and Lin7 ends 3 beyond Matrix(14), so the centre
        ' line overhangs both ends by 3.
        Dim Pt_Mo = AcDoc.Utility.PolarPoint(Mitte, W + PI, Matrix(18) + 3)
        ' The block base equals the later insertion point, with scale 1 and rotation 0, so
        ' geometry drawn in world coordinates lands exactly where it was computed.
        Dim Block = AcDoc.Blocks.Add(PtInsert, Name)
        Dim Lin11 As ZcadLine = AcDoc.Blocks.Item(Block.Name).AddLine(Zentrum, Pk5)
        ' Each line is drawn on one side and mirrored across Pt1–Pt2 for the other side; both
        ' copies must receive the same layer.
        Dim Lin1 As ZcadLine = Lin11.Mirror(Pt1, Pt2)
        Dim Lin21 As ZcadLine = AcDoc.Blocks.Item(Block.Name).AddLine(Pk5, Pk8)
        Dim Lin2 As ZcadLine = Lin21.Mirror(Pt1, Pt2)
        Dim Lin31 As ZcadLine = AcDoc.Blocks.Item(Block.Name).AddLine(Pk7, Pk8)
        Dim Lin3 As ZcadLine = Lin31.Mirror(Pt1, Pt2)
        Dim Lin41 As ZcadLine
        ' A concealed screw's line starts at PtEnde (Pk2); otherwise it starts at Pt1 (Pk1).
        If Not Verd Then
            Lin41 = AcDoc.Blocks.Item(Block.Name).AddLine(Pk1, Pk5)
        Else
            Lin41 = AcDoc.Blocks.Item(Block.Name).AddLine(Pk2, Pk5)
        End If
        Dim Lin4 As ZcadLine = Lin41.Mirror(Pt1, Pt2)
        Lin41.Layer = Layer5.Name
        Lin4.Layer = Layer5.Name
        Dim Lin51 As ZcadLine = AcDoc.Blocks.Item(Block.Name).AddLine(Pk6, Pk7)
        Dim Lin5 As ZcadLine = Lin51.Mirror(Pt1, Pt2)
        Dim Lin61 As ZcadLine = AcDoc.Blocks.Item(Block.Name).AddLine(Pk9, Pk6)
        Lin61.Layer = Layer7.Name
        Dim Lin6 As ZcadLine = Lin61.Mirror(Pt1, Pt2)
        Lin6.Layer = Layer7.Name

        ' The shaft lines go on Layer3 when visible and on Layer7 when concealed.
        If Not Verd Then
            Lin51.Layer = Layer3.Name
            Lin5.Layer = Layer3.Name
        Else
            Lin51.Layer = Layer7.Name
            Lin5.Layer = Layer7.Name
        End If

        ' A concealed screw is hidden to its tip when it ends inside the parts (negative overhang).
        If Ueberstand < 0 Then
            If Verd Then
                Lin11.Layer = Layer7.Name
                Lin1.Layer = Layer7.Name
                Lin21.Layer = Layer7.Name
                Lin2.Layer = Layer7.Name
                Lin31.Layer = Layer7.Name
                Lin3.Layer = Layer7.Name
            Else
                Lin11.Layer = Layer3.Name
                Lin1.Layer = Layer3.Name
                Lin21.Layer = Layer3.Name
                Lin2.Layer = Layer3.Name
                Lin31.Layer = Layer3.Name
                Lin3.Layer = Layer3.Name
            End If
        Else
            Lin11.Layer = Layer3.Name
            Lin1.Layer = Layer3.Name
            Lin21.Layer = Layer3.Name
            Lin2.Layer = Layer3.Name
            Lin31.Layer = Layer3.Name
            Lin3.Layer = Layer3.Name
        End If

        '-----------------------erstellen der Dichtscheibe

        Select Case DIN
            ' The washer drawing is inserted at Mitte, scaled by Matrix(18) and Matrix(10) and
            ' rotated by W; Layer3 remains the active layer after this function returns.
            Case "DIN FaSpDi", "DIN FaStDi"
                AcDoc.ActiveLayer = Layer3
                Dim Source = Blocksource & "Fassade Dicht.dwg"
                Dim block1 = AcDoc.Blocks.Item(Block.Name)
                Dim BlockRef = block1.InsertBlock(Mitte, Source, Matrix(18), Matrix(10), 1, W)
        End Select
        Dim Lin7 = AcDoc.Blocks.Item(Block.Name).AddLine(Pt_Mo, AcDoc.Utility.PolarPoint(Mitte, W, Matrix(14) + 3))
        Lin7.Layer = Layer8.name
        ' Attributes are assigned to the definition before the reference is inserted into model
        ' space.
        Attribute_Zuweisen(Scdef, Block)
        SchraubeBlock = AcDoc.ModelSpace.InsertBlock(PtInsert, Block.Name, 1, 1, 1, 0)
' Successful runs also fall through to this label; with Err.Number at 0, no message appears.
Fehler:
        If Not Err.Number = 0 Then
            ' 16 + 4096 combines the critical icon with the system-modal flag.
            MsgBox(Err.Number & Space(1) & Err.Description, 16 + 4096, txScrewdesigner & " - Fassadenschraub")
            Err.Clear()
        End If
    End Function
End Class
