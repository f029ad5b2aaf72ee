' Draws one of two nuts (position Nr 5 or 6) into the active drawing. Mutter_zeich reads
' dimensions from the form fields and nut data from the passed Matrix, then builds a block name,
' description fields and a per-standard X/Y scale. Muttertest checks whether a block with that
' name already exists, which decides the path taken. A new block gets its attributes and the
' standard nut drawing inside it; an existing one is simply reused. Errors in drawing are shown in
' a message box, while lookup errors are swallowed.
Imports GcadVbaLib

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

#Region "Loading"

    ''' <summary>
    ''' Only Nr 5 or 6 insert anything. Because the parameters are ByRef, trimming Matrix(2) at "/"
    ''' also changes the caller's array.
    ''' </summary>
    Public Sub Mutter_zeich(ByRef Matrix As Object, ByRef EFP As Object, ByRef W As Object, ByRef Nr As Short)
        'Zeichnung der Mutter
        ' Nr steht für die Stelle der jeweiligen Zeichnung
        ' Matrix der Mutter

        'Matrix
        Dim tmpName As String = ""
        Dim tmpDIN As String = ""
        Dim tmpPos As Short
        Dim Attribs As Object
        Dim Resultblock As GcadBlock
        Dim Blockdatei As String
        Dim True_Ds(6) As Double
        Dim NT As NTdef = Nothing

        Dim Ew As Double
        Dim Abstand As Double

        ' On any error, the rest of the routine is skipped and it jumps to the message box, so
        ' entities already added stay in the drawing.
        On Error GoTo ERRORHANDLER

        Dim MLBarM As GcadLayer = Layer("C", "E", Nr)
        Dim SLBarM As GcadLayer = Layer("C", "HI", Nr)
        Dim LBarMBez As GcadLayer = Layer("C", "C", Nr)
        Dim ArmLayer1 As GcadLayer = Layer("C", "HA", Nr)


        True_Ds(1) = Convert.ToDouble(D1.Text) 'True Value
        True_Ds(2) = Convert.ToDouble(D2.Text)
        True_Ds(3) = Convert.ToDouble(D3.Text)
        True_Ds(4) = Convert.ToDouble(D4.Text)
        True_Ds(5) = Convert.ToDouble(D5.Text)
        ' For the first nut, an empty D5 value (0) falls back to Matrix(41).
        If True_Ds(5) = 0 And Nr = 5 Then True_Ds(5) = Matrix(41) 'Schrauben_D ist immer bei der Matrix von Schraube 1

        True_Ds(6) = Convert.ToDouble(D6.Text)

        Dim s As String = Mid(Matrix(3), 2) 'Nur Z-Teil von D*Z

        Select Case Nr ' Tab und Text getrennt auslesen
            Case 5
                tmpName = tab_M1.Text
                tmpDIN = Text_M_1.Text
                NT.sName = tmpDIN   '9.5.16
                Abstand = True_Ds(3) + True_Ds(4)
                ' This cuts the text down to the part starting at "DIN", e.g. "Mutter DIN 934"
                ' gives "DIN 934".
                tmpPos = InStr(1, tmpDIN, "DIN")
                tmpDIN = Mid(tmpDIN, tmpPos)
            Case 6
                tmpName = tab_M2.Text
                ' The second nut's distance also includes D5, but it is kept only if tmpDIN
                ' matches none of the cases in the Select below.
                Abstand = True_Ds(3) + True_Ds(4) + Convert.ToDouble(D5.Text)
                tmpDIN = Text_M_2.Text
                NT.sName = tmpDIN   '9.5.16
                tmpPos = InStr(1, tmpDIN, "DIN")
                tmpDIN = Mid(tmpDIN, tmpPos)

        End Select

        If Matrix(19) = "St" Then 'Work Stahl in Stahl ändern
            NT.sMat = "Stahl " & Matrix(11)
        Else
            NT.sMat = Matrix(19)
        End If

        ' Everything from the first "/" onward is dropped, e.g. "A B/C" becomes "A B".
        If InStr(1, Matrix(2), "/") > 0 Then
            Matrix(2) = Mid(Matrix(2), 1, InStr(1, Matrix(2), "/") - 1)
        End If
        NT.sOberf = Matrix(20)

        Dim Blockname As String = "SC_NT_" & tmpDIN & "_" & Matrix(2) & "_" & NT.sMat & "_" & NT.sOberf & "_" & Nummer

        ' This keeps the text before the second space, e.g. "A B C" gives "A B".
        NT.sBN = Mid(Matrix(2), 1, InStr(InStr(1, Matrix(2), " ") + 1, Matrix(2), " ") - 1)
        NT.sD = Matrix(3)
        NT.sDIN = tmpDIN
        NT.SNR = Nr
        NT.sTab = tmpName
        NT.sTxt = Blockname
        NT.sS = Matrix(41)

        ' Ew is the X scale and Abstand the Y scale for the nut drawing. For example, DIN 439 B
        ' with Matrix(41) = 6 gives Ew = 10. DIN 6915 reuses the DIN 934 file, and DIN 935 picks a
        ' "big" or "small" file by Matrix(13).
        Select Case tmpDIN
            Case "DIN 934", "DIN 6915"
                Ew = Matrix(41)
                Abstand = Matrix(10)
                tmpDIN = "DIN 934"
            Case "DIN 555"
                Ew = Matrix(41)
                Abstand = Matrix(10)
            Case "DIN 439 B"
                Ew = Matrix(41) / 0.6
                Abstand = Matrix(10)
            Case "DIN 985"
                Ew = Matrix(41) / 0.53
                Abstand = Matrix(10)
            Case "DIN 982"
                Ew = Matrix(41)
                Abstand = Matrix(10)
            Case "DIN 986"
                Ew = Matrix(41)
                Abstand = Matrix(10)
            Case "DIN 1587"
                Ew = Matrix(41)
                Abstand = Matrix(10)
            Case "DIN 917"
                Ew = Matrix(41)
                Abstand = Matrix(10)
            Case "DIN 315"
                Ew = Matrix(41)
                Abstand = Matrix(13)
            Case "DIN 582"
                Ew = Matrix(18)
                Abstand = Matrix(17)
            Case "DIN 929"
                Ew = Matrix(41)
                Abstand = Matrix(10)
            Case "DIN 935"
                If Matrix(13) > 10 Then
                    tmpDIN &= " big"
                Else
                    tmpDIN &= " small"
                End If
                Ew = Matrix(41)
                Abstand = Matrix(10)
        End Select

        ' The Z coordinate of the insertion point is set to zero, so both block creation and
        ' insertion lie in the XY plane.
        EFP(2) = 0

        'Mutter_Block Einfügen
        Blockdatei = Blocksource & tmpDIN & ".dwg"

        ' The layer is set first so that the inserted references land on the nut layer.
        AcDoc.ActiveLayer = MLBarM 'ist im Block nicht definiert
        Select Case Nr

            Case 5      'bei Bärend
                ' For a new name, the block is defined at EFP, gets its attributes, and has the
                ' nut file inserted scaled Ew by Abstand. It is then placed in model space at unit
                ' scale with rotation W. For a known name, only the insertion is done, and
                ' attribute 9 is set to the position.
                If Not Muttertest(Blockname) Then
                    Resultblock = AcDoc.Blocks.Add(EFP, Blockname)
                    Attribute_Zuweisen_Sm(NT, Resultblock)

                    Mutter1Block = AcDoc.Blocks.Item(Resultblock.Name).InsertBlock(EFP, Blockdatei, Ew, Abstand, 1, 0)
                    Mutter1Block = AcDoc.ModelSpace.InsertBlock(EFP, Resultblock.Name, 1, 1, 1, W)
                Else
                    Mutter1Block = AcDoc.ModelSpace.InsertBlock(EFP, Blockname, 1, 1, 1, W)

                    Attribs = Mutter1Block.GetAttributes
                    Attribs(9).TextString = "5"
                End If
            Case 6      'Bei Bärend
                If Not Muttertest(Blockname) Then
                    Resultblock = AcDoc.Blocks.Add(EFP, Blockname)
                    Attribute_Zuweisen_Sm(NT, Resultblock)

                    Mutter2Block = AcDoc.Blocks.Item(Resultblock.Name).InsertBlock(EFP, Blockdatei, Ew, Abstand, 1, 0)
                    Mutter2Block = AcDoc.ModelSpace.InsertBlock(EFP, Resultblock.Name, 1, 1, 1, W)
                Else
                    Mutter2Block = AcDoc.ModelSpace.InsertBlock(EFP, Blockname, 1, 1, 1, W)

                    Attribs = Mutter2Block.GetAttributes
                    Attribs(9).TextString = "6"
                End If
        End Select

        Exit Sub
ERRORHANDLER:
        ' Shows the error number and description, naming the routine in the title.
        MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txScrewdesigner & " - Mutter_zeich")

        Err.Clear()

    End Sub

    Public Function Muttertest(ByRef Ntname As String) As Boolean

        On Error GoTo ERRORHANDLER

        ' Blocks.Item raises an error for an unknown name, so the handler clears it and the
        ' function returns its default False.
        If AcDoc.Blocks.Item(Ntname).Name <> "" Then
            Muttertest = True
        End If

        Exit Function
ERRORHANDLER:
        Err.Clear()

    End Function
#End Region

End Class
