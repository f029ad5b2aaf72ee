' Draws a flathead self-drilling screw as a new block in the active Gcad document and places one
' reference of it in model space. Outline points are computed by PolarPoint: stations along
' direction W measured from a start point behind Pt1, and offsets at right angles to W. The lines
' are added to the block and two are mirrored about the Pt1–Pt2 axis. A head block chosen by the
' DIN text and a drill-tip block chosen by the diameter Matrix(13) are inserted into the block.
' Any runtime error jumps to fehler, which shows a message box.
Partial Public Class clsScrewdesigner
    Inherits UserControl

    ''' <summary>
    ''' Returns Nothing both on success and after an error. Text is ByRef, so the caller's string is
    ''' also cut back to start at "DIN". Matrix is read at indices 2, 3, 4, 10, 13, 14, 17, 18, 19,
    ''' 20 and 235.
    ''' </summary>
    Function BohrFlathead(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef text As String, ByRef Matrix As Object)

        Dim ST As Short, SLj As GcadVbaLib.GcadLine, Radius As Double, Spitze(2) As Double
        Dim Punkt_02, Punkt_H1, Punkt_H2, Punkt_11, Punkt_12, Punkt_13, Punkt_14, Punkt_21, Punkt_22, Punkt_23, Punkt_24, Punkt_25
        Dim i As Short
        Dim sBlock As GcadVbaLib.GcadBlockReference, BohrBlock As GcadVbaLib.GcadBlockReference
        Dim Abstand_1, Abstand_2, Abstand_3, Abstand_4
        Dim sNr
        Dim SchraBlock As GcadVbaLib.GcadBlock
        Dim SLE_1 As GcadVbaLib.GcadLine, SLE_2 As GcadVbaLib.GcadLine, SLEW_1 As GcadVbaLib.GcadLine, SLEW_2 As GcadVbaLib.GcadLine, SLEW_3 As GcadVbaLib.GcadLine, SLEW_4 As GcadVbaLib.GcadLine, SLEW_5 As GcadVbaLib.GcadLine, SLEW_6 As GcadVbaLib.GcadLine, SLS_1 As GcadVbaLib.GcadLine, SLS_2 As GcadVbaLib.GcadLine
        Dim Layer_S As Object, Layer_SC As GcadVbaLib.GcadLayer, Layer_HI As GcadVbaLib.GcadLayer, Layer_L As GcadVbaLib.GcadLayer, Layer_HA As GcadVbaLib.GcadLayer
        Dim Punkt_11a, Punkt_12a, Punkt_13a, Punkt_21a, Punkt_11b, Punkt_12b, Punkt_21b, Punkt_22b, Punkt_23b
        Dim Durchmesser(0 To 2) As Double
        Dim Name As String
        Dim Blockname As String, bD As Scdef
        Dim TabL As String
        On Error GoTo fehler
        Layer_SC = Layer("S", "E", 0)
        Layer_HI = Layer("S", "HI", 0)
        Layer_L = Layer("S", "C", 0)
        Layer_HA = Layer("S", "HA", 0)
        Layer_S = Layer("S", "Ce", 0)
        bD.sTxt = text
        TabL = Tab_SC.Text
        bD.sBN = Matrix(2)
        bD.sTab = TabL
        bD.sü = Ueberstand
        bD.sD = Matrix(3)
        bD.sL = Matrix(14)
        bD.sOberf = Matrix(20)
        bD.SNR = 0
        ' If text has no "DIN", ST is 0 and Mid raises an error, which goes to fehler before any
        ' geometry is drawn. For example, "Screw DIN 7504 N" becomes "DIN 7504 N", and that value
        ' later drives the head Select Case.
        ST = InStr(1, text, "DIN")
        text = Mid(text, ST)
        bD.sDIN = text
        'Stahl
        If Matrix(19) = "St" Then
            bD.sMat = "Stahl"
        Else
            bD.sMat = Matrix(19)
        End If
        '---------------------------Name
        Name = "SC_SC_" & text & "_" & Matrix(3) & "_" & Matrix(14) & "_" & bD.sMat & "_" & bD.sOberf & "_" & Fix(Timer) & "_" & Nummer
        '----------------------------------
        bD.sName = Name

        Durchmesser(1) = System.Convert.ToDouble(D1.Text)
        Durchmesser(2) = System.Convert.ToDouble(D2.Text)
        ' Worked example with Matrix(13)=4.8, Matrix(14)=19, Matrix(235)=1 and Matrix(4)=3.6.
        ' Radius ≈ 0.643, Abstand_1 ≈ 17.357, Abstand_2 ≈ 17.518, Abstand_3 ≈ 18.483 and Abstand_4
        ' ≈ 18.563. Each station is therefore farther along W than the one before it.
        Radius = Matrix(13) / 2 * 0.267949192
        Abstand_1 = Matrix(14) - Radius - Matrix(235)
        Abstand_2 = Abstand_1 + 0.267949192 * (Matrix(13) / 2 - Matrix(4) / 2)
        Abstand_3 = Abstand_2 + 0.267949192 * Matrix(4)
        Abstand_4 = Abstand_3 + 0.267949192 * (Matrix(13) / 4 - Matrix(4) / 4)
        '------------------------
        For i = 0 To 2
            Spitze(i) = Pt1(i)
        Next i
        ' Every axial station below is measured from Punkt_H1, which lies D1+D2 behind Pt1,
        ' opposite to W.
        Punkt_H1 = AcDoc.Utility.PolarPoint(Pt1, W - Math.PI, Durchmesser(1) + Durchmesser(2))

        Punkt_11a = AcDoc.Utility.PolarPoint(Punkt_H1, W, Abstand_1)
        Punkt_12a = AcDoc.Utility.PolarPoint(Punkt_H1, W, Abstand_2)
        Punkt_13a = AcDoc.Utility.PolarPoint(Punkt_H1, W, Abstand_3)
        Punkt_21a = AcDoc.Utility.PolarPoint(Punkt_H1, W, Abstand_4)
        '*************************
        Punkt_11b = AcDoc.Utility.PolarPoint(Punkt_H1, W, Matrix(14) - Matrix(235))
        Punkt_H2 = Pt2
        ' Adding π/2 to W gives the left side and subtracting it gives the right. Matrix(4)/2 is
        ' the inner half-width and Matrix(13)/2 the outer one.
        Punkt_12b = AcDoc.Utility.PolarPoint(Punkt_H1, W + Math.PI / 2, Matrix(4) / 2)
        Punkt_21b = AcDoc.Utility.PolarPoint(Punkt_H1, W - Math.PI / 2, Matrix(4) / 2)
        Punkt_22b = AcDoc.Utility.PolarPoint(Punkt_H2, W + Math.PI / 2, Matrix(4) / 2)
        Punkt_23b = AcDoc.Utility.PolarPoint(Punkt_12a, W + Math.PI / 2, Matrix(4) / 2)
        Punkt_11 = AcDoc.Utility.PolarPoint(Punkt_H1, W + Math.PI / 2, Matrix(13) / 2)
        Punkt_12 = AcDoc.Utility.PolarPoint(Pt1, W + Math.PI / 2, Matrix(13) / 2)
        Punkt_13 = AcDoc.Utility.PolarPoint(Punkt_H2, W + Math.PI / 2, Matrix(13) / 2)
        Punkt_14 = AcDoc.Utility.PolarPoint(Punkt_11a, W + Math.PI / 2, Matrix(13) / 2)
        '---------------------------Rechte Seite
        Punkt_21 = AcDoc.Utility.PolarPoint(Punkt_H2, W - Math.PI / 2, Matrix(4) / 2)
        Punkt_22 = AcDoc.Utility.PolarPoint(Punkt_13a, W - Math.PI / 2, Matrix(4) / 2)
        Punkt_23 = AcDoc.Utility.PolarPoint(Punkt_H2, W - Math.PI / 2, Matrix(13) / 2)
        Punkt_24 = AcDoc.Utility.PolarPoint(Punkt_13a, W - Math.PI / 2, Matrix(13) / 2)
        ' Punkt_25 is offset by the mean of the two half-widths, (Matrix(4)+Matrix(13))/4.
        Punkt_25 = AcDoc.Utility.PolarPoint(Punkt_21a, W - Math.PI / 2, Matrix(4) / 4 + Matrix(13) / 4)

        ' Punkt_02 lies Matrix(18)+3 behind Punkt_H1. It is the start of the line SLj drawn at the
        ' end, which runs to 3 beyond Matrix(14).
        Punkt_02 = AcDoc.Utility.PolarPoint(Punkt_H1, W + Math.PI, Matrix(18) + 3)

        SchraBlock = AcDoc.Blocks.Add(Spitze, Name)

        SLE_1 = AcDoc.Blocks.Item(SchraBlock.Name).AddLine(Punkt_14, Punkt_25)
        SLE_2 = AcDoc.Blocks.Item(SchraBlock.Name).AddLine(Punkt_24, Punkt_25)
        SLEW_5 = AcDoc.Blocks.Item(SchraBlock.Name).AddLine(Punkt_13, Punkt_14)
        SLEW_3 = AcDoc.Blocks.Item(SchraBlock.Name).AddLine(Punkt_12, Punkt_13)
        SLEW_4 = AcDoc.Blocks.Item(SchraBlock.Name).AddLine(Punkt_11, Punkt_12)

        ' Verd changes where the two inner lines start: at Punkt_H1 (Punkt_12b, Punkt_21b) when
        ' false, or at Pt2 (Punkt_22b, Punkt_21) when true.
        If Verd = False Then
            SLEW_1 = AcDoc.Blocks.Item(SchraBlock.Name).AddLine(Punkt_12b, Punkt_23b)
            SLEW_2 = AcDoc.Blocks.Item(SchraBlock.Name).AddLine(Punkt_21b, Punkt_22)
        Else
            SLEW_1 = AcDoc.Blocks.Item(SchraBlock.Name).AddLine(Punkt_22b, Punkt_23b)
            SLEW_2 = AcDoc.Blocks.Item(SchraBlock.Name).AddLine(Punkt_21, Punkt_22)
        End If

        SLEW_6 = AcDoc.Blocks.Item(SchraBlock.Name).AddLine(Punkt_23, Punkt_24)
        '--------------------------------Spiegeln---------------------------------------
        SLS_1 = SLEW_3.Mirror(Pt1, Pt2)
        SLS_2 = SLEW_4.Mirror(Pt1, Pt2)
        '-----------------------------------------------------------
        SLE_1.Layer = Layer_SC.Name
        SLE_2.Layer = Layer_SC.Name
        SLEW_5.Layer = Layer_SC.Name
        SLEW_4.Layer = Layer_HI.Name
        SLEW_1.Layer = Layer_HA.Name
        SLEW_2.Layer = Layer_HA.Name
        SLEW_6.Layer = Layer_SC.Name
        SLS_2.Layer = Layer_HI.Name
        ' With Verd true, SLEW_3 and its mirror go on the HI layer instead of the E layer.
        If Verd Then
            SLEW_3.Layer = Layer_HI.Name
            SLS_1.Layer = Layer_HI.Name
        Else
            SLEW_3.Layer = Layer_SC.Name
            SLS_1.Layer = Layer_SC.Name
        End If
        '-------------------------------------------------------------------

        Select Case text
            Case "DIN 7504 N"
                AcDoc.ActiveLayer = Layer_SC
                Blockname = Blocksource & "Blech DIN 7981.dwg"
                sBlock = AcDoc.Blocks.Item(SchraBlock.Name).InsertBlock(AcDoc.Utility.PolarPoint(Punkt_H1, W, 0), Blockname, Matrix(18), Matrix(17), 1, W)
            Case "DIN 7504 K"
                AcDoc.ActiveLayer = Layer_SC
                Blockname = Blocksource & "Blech DIN 6928.dwg"
                sBlock = AcDoc.Blocks.Item(SchraBlock.Name).InsertBlock(AcDoc.Utility.PolarPoint(Punkt_H1, W, 0), Blockname, Matrix(18), Matrix(10), 1, W)
            Case "DIN FaBo"
                AcDoc.ActiveLayer = Layer_SC
                Blockname = Blocksource & "Fassade Bohr.dwg"
                sBlock = AcDoc.Blocks.Item(SchraBlock.Name).InsertBlock(AcDoc.Utility.PolarPoint(Punkt_H1, W, 0), Blockname, Matrix(18), Matrix(10), 1, W)
            Case "DIN FaBoDi"
                AcDoc.ActiveLayer = Layer_SC
                ' Only a diameter of exactly 6.3 uses the big sealing-head drawing; every other
                ' diameter uses the small one.
                If Matrix(13) = 6.3 Then
                    Blockname = Blocksource & "Fassade Bohr Dicht big.dwg"
                Else
                    Blockname = Blocksource & "Fassade Bohr Dicht small.dwg"
                End If
                sBlock = AcDoc.Blocks.Item(SchraBlock.Name).InsertBlock(AcDoc.Utility.PolarPoint(Punkt_H1, W, 0), Blockname, 1, 1, 1, W)
        End Select


        ' 5.5 and 5.6 share drawing 55, so 4.8 gives "Bohrspitze 48.dwg". An unlisted diameter
        ' leaves sNr Empty, which produces "Bohrspitze .dwg".
        Select Case Matrix(13)
            Case 2.9
                sNr = 29
            Case 3.5
                sNr = 35
            Case 3.9
                sNr = 39
            Case 4.2
                sNr = 42
            Case 4.8
                sNr = 48
            Case 5.5
                sNr = 55
            Case 5.6
                sNr = 55
            Case 6.3
                sNr = 63
        End Select
        Blockname = Blocksource & "Bohrspitze " & sNr & ".dwg"

        AcDoc.ActiveLayer = Layer_SC

        ' The tip is placed at station Matrix(14)-Matrix(235), the same point as Punkt_11b.
        BohrBlock = AcDoc.Blocks.Item(SchraBlock.Name).InsertBlock(AcDoc.Utility.PolarPoint(Punkt_H1, W, Matrix(14) - Matrix(235)), Blockname, 1, 1, 1, W)

        SLj = AcDoc.Blocks.Item(SchraBlock.Name).AddLine(Punkt_02, AcDoc.Utility.PolarPoint(Punkt_H1, W, Matrix(14) + 3))

        '------------------------------
        SLj.Layer = Layer_S.name

        ' Attributes are assigned on the block definition using the filled bD. This happens before
        ' the model-space reference is inserted.
        Attribute_Zuweisen(bD, SchraBlock)
        SchraubeBlock = AcDoc.ModelSpace.InsertBlock(Spitze, SchraBlock.Name, 1, 1, 1, 0)
' The success path also falls through to this label. A zero Err.Number returns at once; otherwise
' the error is shown, cleared, and the function returns Nothing by default.
fehler:
        If Err.Number = 0 Then Return Nothing
        MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal, txScrewdesigner & " - BohrFlathead")
        Err.Clear()
    End Function
End Class
