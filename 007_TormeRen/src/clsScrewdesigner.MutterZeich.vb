' Draws nut number 5 or 6 from the screw designer's data as a BricsCAD block reference.
' Mutter_zeich reads the dimension text boxes and the Matrix array and builds a block name from
' the DIN type, size, material, surface and Nummer. It then asks Muttertest whether that block
' exists. A missing block is defined by inserting the scaled DIN drawing file into a new
' definition, while an existing one is reused. Any failing step jumps to the error handler and
' shows a message box.
Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Teigha.Runtime.ErrorStatus
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.Windows
Imports Bricscad.EditorInput
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    Sub Mutter_zeich(ByRef Matrix As Object, ByRef EFP As Object, ByRef W As Object, ByRef Nr As Short)


        Dim A As Double, Damm As Double
        Dim e As Short
        Dim tmp, VIS, taby_M As String
        Dim OPm As Double
        Dim F(6) As Double
        Dim atb_V As Object
        Dim Text_V As String
        Dim ndef As BricscadDb.AcadBlock
        Dim NT_def As NTdef
        Dim PathandFile As String

        tmp = "" : Text_V = ""
        On Error GoTo Error_Renamed
        Dim GM_lay, HAT_lay, C_lay, FhaSR As BricscadDb.AcadLayer

        GM_lay = Layer("C", "E", Nr)
        FhaSR = Layer("C", "HI", Nr)
        C_lay = Layer("C", "C", Nr)
        HAT_lay = Layer("C", "HA", Nr)
        F(1) = Convert.ToDouble(D1.Text)                 'A
        F(2) = Convert.ToDouble(D2.Text)                    'B
        F(3) = Convert.ToDouble(D3.Text)                'C
        F(4) = Convert.ToDouble(D4.Text)                'D
        F(5) = Convert.ToDouble(D5.Text)                'Camm
        ' For nut 5, an empty (zero) value in the fifth box falls back to Matrix(41).
        If F(5) = 0 And Nr = 5 Then F(5) = Matrix(41)
        F(6) = Convert.ToDouble(D6.Text)                'amm
        taby_M = Mid(Matrix(3), 2)
        Select Case Nr
            Case 5
                tmp = tab_M1.Text : Text_V = Text_M_1.Text : NT_def.sName = Text_V
                OPm = F(3) + F(4)   '    bis Oberkante der Mutter
                ' InStr gives the position of "DIN", and Mid keeps the text from there, so "Mutter
                ' DIN 934" becomes "DIN 934". Without "DIN", e is 0, Mid raises an error and the
                ' drawing stops in the handler.
                e = InStr(1, Text_V, "DIN")
                Text_V = Mid(Text_V, e)
            Case 6
                tmp = tab_M2.Text
                OPm = F(3) + F(4) + Convert.ToDouble(D5.Text)           '    bis Oberkante der Scheibe
                Text_V = Text_M_2.Text : NT_def.sName = Text_V
                e = InStr(1, Text_V, "DIN")
                Text_V = Mid(Text_V, e)
        End Select
        If Matrix(19) = "St" Then NT_def.sMat = ("Stahl " & Matrix(11)) Else NT_def.sMat = Matrix(19)
        ' Matrix is passed ByRef, so cutting at the first "/" ("ab/cd" to "ab") also changes the
        ' caller's array.
        If InStr(1, Matrix(2), "/") > 0 Then Matrix(2) = Mid(Matrix(2), 1, InStr(1, Matrix(2), "/") - 1)
        NT_def.sOberf = Matrix(20)
        VIS = "SC_NT_" & Text_V & "_" & Matrix(2) & "_" & NT_def.sMat & "_" & NT_def.sOberf & "_" & Nummer
        ' Keeps Matrix(2) up to the second space, so "A B C" gives "A B". With fewer than two
        ' spaces the length goes negative and the error handler runs.
        NT_def.sBN = Mid(Matrix(2), 1, InStr(InStr(1, Matrix(2), " ") + 1, Matrix(2), " ") - 1)
        NT_def.sD = Matrix(3)       'Gewinde
        NT_def.sDIN = Text_V        'din
        NT_def.SNR = Nr
        NT_def.sTab = tmp
        NT_def.sTxt = VIS
        NT_def.sS = Matrix(41)
        ' A and Damm become the X and Y scale of the DIN drawing. Example: for DIN 439 B with
        ' Matrix(41) = 6, A = 10. DIN 6915 reuses the DIN 934 file. DIN 935 picks a "big" or
        ' "small" file. Any other type leaves both scales at 0.
        Select Case Text_V
            Case "DIN 934", "DIN 6915"
                A = Matrix(41)
                Damm = Matrix(10)
                Text_V = "DIN 934"
            Case "DIN 555"
                A = Matrix(41)
                Damm = Matrix(10)
            Case "DIN 439 B"
                A = Matrix(41) / 0.6
                Damm = Matrix(10)
            Case "DIN 985"
                A = Matrix(41) / 0.53
                Damm = Matrix(10)
            Case "DIN 982"
                A = Matrix(41)
                Damm = Matrix(10)
            Case "DIN 986"
                A = Matrix(41)
                Damm = Matrix(10)
            Case "DIN 1587"
                A = Matrix(41)
                Damm = Matrix(10)
            Case "DIN 917"
                A = Matrix(41)
                Damm = Matrix(10)
            Case "DIN 315"
                A = Matrix(41)
                Damm = Matrix(13)
            Case "DIN 582"
                A = Matrix(18)
                Damm = Matrix(17)
            Case "DIN 929"
                A = Matrix(41)
                Damm = Matrix(10)
            Case "DIN 935"
                If Matrix(13) > 10 Then Text_V = Text_V & " big" Else Text_V = Text_V & " small"
                A = Matrix(41)
                Damm = Matrix(10)
        End Select
        ' Sets the third coordinate of the insertion point to zero.
        EFP(2) = 0
        PathandFile = Blocksource & Text_V & ".dwg"
        ' References inserted below land on this layer.
        AcDoc.ActiveLayer = GM_lay
        Select Case Nr
            Case 5
                If Muttertest(VIS) = False Then
                    ' The new definition's origin is EFP. The DIN file is inserted into it at EFP,
                    ' and the model-space reference then uses scale 1 and rotation W.
                    ndef = AcDoc.Blocks.Add(EFP, VIS)
                    Attribute_Zuweisen_Sm(NT_def, ndef)
                    Mutter1Block = AcDoc.Blocks.Item(ndef.Name).InsertBlock(EFP, PathandFile, A, Damm, 1, 0)
                    Mutter1Block = AcDoc.ModelSpace.InsertBlock(EFP, ndef.Name, 1, 1, 1, W)
                Else
                    ' The definition is reused as is. Only the tenth attribute is set to the nut
                    ' number.
                    Mutter1Block = AcDoc.ModelSpace.InsertBlock(EFP, VIS, 1, 1, 1, W)
                    atb_V = Mutter1Block.GetAttributes
                    atb_V(9).TextString = "5"
                End If
            Case 6
                If Muttertest(VIS) = False Then
                    ndef = AcDoc.Blocks.Add(EFP, VIS)
                    Attribute_Zuweisen_Sm(NT_def, ndef)
                    Mutter2Block = AcDoc.Blocks.Item(ndef.Name).InsertBlock(EFP, PathandFile, A, Damm, 1, 0)
                    Mutter2Block = AcDoc.ModelSpace.InsertBlock(EFP, ndef.Name, 1, 1, 1, W)
                Else
                    Mutter2Block = AcDoc.ModelSpace.InsertBlock(EFP, VIS, 1, 1, 1, W)
                    atb_V = Mutter2Block.GetAttributes
                    atb_V(9).TextString = "6"
                End If
        End Select
' Normal completion also falls through to here, and Err.Number 0 exits without a message.
Error_Renamed:
        If Err.Number = 0 Then Exit Sub
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner & " - Mutter_zeich")
        Err.Clear()
    End Sub
    Function Muttertest(ByRef Ntname As String) As Boolean
        On Error GoTo Rewnderr
        ' Blocks.Item raises an error for an unknown name, which the handler turns into False.
        If AcDoc.Blocks.Item(Ntname).Name <> "" Then Muttertest = True
Rewnderr:
        If Err.Number = 0 Then
            Err.Clear()
            Return Muttertest
        Else
            Err.Clear()
            Return False
        End If
    End Function
End Class
