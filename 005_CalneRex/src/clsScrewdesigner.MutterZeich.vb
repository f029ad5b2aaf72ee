' Places a nut as a named block reference in the drawing, for nut position 5 or 6. Mutter_zeich
' takes sizes from the form's text fields and the Matrix array and builds a block name from these
' values and Nummer. It then calls Muttertest to choose between building a new definition from a
' library drawing and reusing an existing one. Errors are reported or cleared rather than thrown.
Imports ZWCAD

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' EFP is the insertion point and W the model-space rotation; Nr picks the form fields and
    ''' Mutter1Block or Mutter2Block, and any other value draws nothing.
    ''' </summary>
    Public Sub Mutter_zeich(ByRef Matrix As Object, ByRef EFP As Object, ByRef W As Object, ByRef Nr As Short)

        Dim S, T As Double
        Dim Laenge As Double
        Dim D As Short
        Dim Att As Object
        Dim Block As ZcadBlock
        Dim Tab_Ebene, Text_Ebene, Komplett_Ebene, Hatch_Ebene As ZcadLayer
        Dim Ntname, WkzName As String
        Dim Tab_Txt As String = ""
        Dim DIN_Txt As String = ""
        Dim Schr(0 To 6) As Double
        Dim Ntdata As NTdef
        On Error GoTo ErrorHandler

        Tab_Ebene = Layer("C", "E", Nr)
        Text_Ebene = Layer("C", "HI", Nr)
        Komplett_Ebene = Layer("C", "C", Nr)
        Hatch_Ebene = Layer("C", "HA", Nr)

        Schr(1) = Convert.ToDouble(D1.Text)
        Schr(2) = Convert.ToDouble(D2.Text)
        Schr(3) = Convert.ToDouble(D3.Text)
        Schr(4) = Convert.ToDouble(D4.Text)
        Schr(5) = Convert.ToDouble(D5.Text)
        ' For nut 5, an empty fifth dimension falls back to Matrix(41).
        If Schr(5) = 0 And Nr = 5 Then Schr(5) = Matrix(41)
        'Mutter (FlanschNuts)
        Schr(6) = Convert.ToDouble(D6.Text)

        ' Bezeichnung der Schraube
        WkzName = Mid(Matrix(3), 2)
        '  Mutter EQ_Nut
        Select Case Nr
        Case 5
            Tab_Txt = tab_M1.Text
            DIN_Txt = Text_M_1.Text
            Ntdata.sName = DIN_Txt
            Laenge = Schr(3) + Schr(4)
            ' Without "DIN" in the text, InStr gives 0 and Mid with start 0 raises an error, so
            ' the handler runs and nothing is drawn.
            D = InStr(1, DIN_Txt, "DIN")
            DIN_Txt = Mid(DIN_Txt, D)
        Case 6
            Tab_Txt = tab_M2.Text
            Laenge = Schr(3) + Schr(4) + Convert.ToDouble(D5.Text)
            DIN_Txt = Text_M_2.Text
            Ntdata.sName = DIN_Txt
            D = InStr(1, DIN_Txt, "DIN")
            DIN_Txt = Mid(DIN_Txt, D)
        End Select

        If Matrix(19) = "St" Then
            Ntdata.sMat = "Stahl " & Matrix(11)
        Else
            Ntdata.sMat = Matrix(19)
        End If

        ' The cut at the first slash is visible in the caller's array.
        If InStr(1, Matrix(2), "/") > 0 Then Matrix(2) = Mid(Matrix(2), 1, InStr(1, Matrix(2), "/") - 1)

        Ntdata.sOberf = Matrix(20)

        Ntname = "SC_NT_" & DIN_Txt & "_" & Matrix(2) & "_" & Ntdata.sMat & "_" & Ntdata.sOberf & "_" & Nummer
        ' Keeps Matrix(2) up to its second space, e.g. "A B C" gives "A B"; with fewer than two
        ' spaces the length is negative and the handler runs.
        Ntdata.sBN = Mid(Matrix(2), 1, InStr(InStr(1, Matrix(2), " ") + 1, Matrix(2), " ") - 1)

        Ntdata.sD = Matrix(3)
        Ntdata.sDIN = DIN_Txt
        Ntdata.SNR = Nr
        Ntdata.sTab = Tab_Txt
        Ntdata.sTxt = Ntname
        Ntdata.sS = Matrix(41)

        ' S and T are the X and Y scales of the library drawing; an unlisted standard leaves both
        ' at zero.
        Select Case DIN_Txt
            Case "DIN 934", "DIN 6915"
                S = Matrix(41)
                T = Matrix(10)
                DIN_Txt = "DIN 934"
            Case "DIN 555"
                S = Matrix(41)
                T = Matrix(10)
            Case "DIN 439 B"
                ' Thinner nut drawings are stretched: for Matrix(41)=6, DIN 439 B gives S=10 and
                ' DIN 985 about 11.3.
                S = Matrix(41) / 0.6
                T = Matrix(10)
            Case "DIN 985"
                S = Matrix(41) / 0.53
                T = Matrix(10)
            Case "DIN 982"
                S = Matrix(41)
                T = Matrix(10)
            Case "DIN 986"
                S = Matrix(41)
                T = Matrix(10)
            Case "DIN 1587"
                S = Matrix(41)
                T = Matrix(10)
            Case "DIN 917"
                S = Matrix(41)
                T = Matrix(10)
            Case "DIN 315"
                S = Matrix(41)
                T = Matrix(13)
            Case "DIN 582"
                S = Matrix(18)
                T = Matrix(17)
            Case "DIN 929"
                S = Matrix(41)
                T = Matrix(10)
            Case "DIN 935"
                ' Picks one of two library drawings by whether Matrix(13) exceeds 10.
                If Matrix(13) > 10 Then DIN_Txt += " big" Else DIN_Txt += " small"
                S = Matrix(41)
                T = Matrix(10)
        End Select

        ' Flattens the insertion point to Z=0, also in the caller's array.
        EFP(2) = 0
        'zeichnnen
        Dim DwgName As String = Blocksource & DIN_Txt & ".dwg"
        AcDoc.ActiveLayer = Tab_Ebene
        Select Case Nr
            Case 5
                ' A definition is built once per name: attributes first, then the library drawing
                ' inside it at scales S and T, then a model-space reference.
                If Muttertest(Ntname) = False Then
                    Block = AcDoc.Blocks.Add(EFP, Ntname) ' add Block
                    ' attr
                    Attribute_Zuweisen_Sm(Ntdata, Block)
                    Mutter1Block = AcDoc.Blocks.Item(Block.Name).InsertBlock(EFP, DwgName, S, T, 1, 0)
                    Mutter1Block = AcDoc.ModelSpace.InsertBlock(EFP, Block.Name, 1, 1, 1, W)
                Else
                    ' A reused definition keeps its old attributes; only attribute 9 is set to the
                    ' nut number.
                    Mutter1Block = AcDoc.ModelSpace.InsertBlock(EFP, Ntname, 1, 1, 1, W)
                    Att = Mutter1Block.GetAttributes()
                    Att(9).TextString = "5"
                End If

            Case 6
                If Muttertest(Ntname) = False Then
                    Block = AcDoc.Blocks.Add(EFP, Ntname) ' add Block
                    ' attr
                    Attribute_Zuweisen_Sm(Ntdata, Block)
                    Mutter2Block = AcDoc.Blocks.Item(Block.Name).InsertBlock(EFP, DwgName, S, T, 1, 0)
                    Mutter2Block = AcDoc.ModelSpace.InsertBlock(EFP, Block.Name, 1, 1, 1, W)
                Else
                    Mutter2Block = AcDoc.ModelSpace.InsertBlock(EFP, Ntname, 1, 1, 1, W)
                    Att = Mutter2Block.GetAttributes()
                    Att(9).TextString = "6"
                End If

        End Select
        Exit Sub

ErrorHandler:
        ' The error is cleared, not rethrown, so the caller carries on.
        MsgBox("" & Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Mutter_zeich")
        Err.Clear()
    End Sub

    ''' <summary>
    ''' A missing name makes the lookup raise an error, which is cleared, leaving the default False.
    ''' </summary>
    Public Function Muttertest(ByRef Ntname As String) As Boolean
        On Error GoTo ErrorHandler

        If AcDoc.Blocks.Item(Ntname).Name <> "" Then
            Muttertest = True
        End If
        Err.Clear() : Exit Function
ErrorHandler: : Err.Clear()
    End Function

End Class
