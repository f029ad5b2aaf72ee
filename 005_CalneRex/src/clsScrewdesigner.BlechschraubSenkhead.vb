' Draws a sheet-metal screw as a new block definition in the active ZWCAD document, then inserts
' that block once into model space. Blechschraub_Senkhead places points along the axis from Pt1 at
' angle W, using sizes from Matrix. It draws one half of the shank outline and mirrors each line
' across the Pt1–Pt2 axis. It then adds a head from an external DWG chosen by the DIN text, plus a
' centre line. Verd switches the outline lines between Layer_HI and Layer_Sc, and SC_Para is
' handed to Attribute_Zuweisen before the block is placed.
Imports System.Math

Partial Public Class clsScrewdesigner
    Inherits UserControl


    Function Blechschraub_Senkhead(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix As Object)
        Dim i As Short
        Dim Schraube As ZWCAD.ZcadLine
        Dim Pt15
        Dim Pt30
        Dim Pt16
        Dim Pt5
        Dim Pt_Achse
        Dim Gewinde_ende
        Dim GewindeAfterScrew
        Dim Linse_1
        Dim PtSC_Asp1
        Dim PtSC_Asp2
        Dim PtO_SC
        Dim Block As ZWCAD.ZcadBlock
        Dim Block1 As ZWCAD.ZcadBlockReference
        Dim Layer_Sc As ZWCAD.ZcadLayer
        Dim Layer_HI As ZWCAD.ZcadLayer
        Dim Layer_HA As ZWCAD.ZcadLayer
        Dim A_Section As ZWCAD.ZcadLine
        Dim Optz1 As ZWCAD.ZcadLine
        Dim Gewde As ZWCAD.ZcadLine
        Dim Layer_Ce
        Dim Optz13 As ZWCAD.ZcadLine
        Dim Section As ZWCAD.ZcadLine
        Dim Optz12 As ZWCAD.ZcadLine
        Dim Hi_Linien As ZWCAD.ZcadLine
        Dim Optz3 As ZWCAD.ZcadLine
        Dim Gwspitz As ZWCAD.ZcadLine
        Dim Optz11 As ZWCAD.ZcadLine
        Dim Optz As ZWCAD.ZcadLine
        Dim Optz2 As ZWCAD.ZcadLine
        Dim Cz_layer As ZWCAD.ZcadLayer
        Dim Kopf As String
        Dim Hilfe As Short
        Dim SchraubenRow(2) As Double
        Dim Block_Name As String
        Dim Blockdatei As String
        Dim SC_Para As Scdef
        Dim Tab_Wert
        Dim Aspekt
        ' Any failure below jumps to the handler at the end, such as head text without "DIN" or a
        ' zero Matrix(3). The function sets no return value on either path.
        On Error GoTo ERR_Renamed
        Layer_Sc = Layer("S", "E", 0)
        Layer_HI = Layer("S", "HI", 0)
        Cz_layer = Layer("S", "C", 0)             '27.07.2012transparenz
        Layer_HA = Layer("S", "HA", 0)
        Layer_Ce = Layer("S", "Ce", 0)
        Tab_Wert = Tab_SC.Text
        Kopf = Text_Kopf.Text
        SC_Para.sTxt = Kopf
        ' InStr gives 0 when the head text has no "DIN", and Mid then fails with a start of 0.
        ' Otherwise Kopf keeps only the text from "DIN" on, so "xyz DIN 7983 C" becomes "DIN 7983
        ' C".
        Hilfe = InStr(1, Kopf, "DIN")
        Kopf = Mid(Kopf, Hilfe)
        SC_Para.sDIN = Kopf

        ' Material code "St" is written out as Stahl, with Matrix(11) appended only when it is
        ' present and not empty. Any other code is copied unchanged.
        If Matrix(19) = "St" Then
            If Not IsNothing(Matrix(11)) Then
                If Not Matrix(11).ToString = "" Then
                    SC_Para.sMat = "Stahl " & Matrix(11)
                Else
                    SC_Para.sMat = "Stahl"
                End If

            Else
                SC_Para.sMat = "Stahl"
            End If
        Else
            SC_Para.sMat = Matrix(19)
        End If
        SC_Para.sBN = Matrix(2)
        SC_Para.sD = Matrix(3)
        SC_Para.sL = Matrix(14)
        SC_Para.sOberf = Matrix(20)
        SC_Para.sTab = Tab_Wert
        SC_Para.sü = Ueberstand
        ' Fix(Timer) adds whole seconds since midnight, and Nummer follows, so repeated calls for
        ' the same size and material get different block names.
        Block_Name = "SC_SC_" & Kopf & "_" & Matrix(3) & "_" & Matrix(14) & "_" & SC_Para.sMat & "_" & SC_Para.sOberf & "_" & Fix(DateAndTime.Timer) & "_" & Nummer
        SC_Para.sName = Block_Name '26.04.2017
        Dim Pt4
        Dim Vollgewinde As Boolean
        Vollgewinde = False
        ' Every point lies on the axis from Pt1 at angle W (radians) or is offset from it by 90
        ' degrees. Pt30 sits Matrix(18) along the axis and Pt15, the tip, sits Matrix(14) along.
        Pt30 = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(18)) ' ÜberstandAS Point
        Pt15 = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14)) 'H-Uberstand-N-Face

        PtO_SC = Pt2
        PtSC_Asp1 = AcDoc.Utility.PolarPoint(Pt30, W + 90 / 180 * PI, Matrix(4) / 2)
        Pt16 = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) - Matrix(49))

        If Not Vollgewinde Then
            ' Matrix(49) is scaled by Matrix(4)/Matrix(3) to find where the tip line reaches half
            ' of Matrix(4). For example, Matrix(14)=20, Matrix(49)=3, Matrix(3)=4.2 and
            ' Matrix(4)=3.1 give 20 − 3/4.2·3.1 ≈ 17.79.
            Pt4 = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) - Matrix(49) / Matrix(3) * Matrix(4))

        Else
            Pt4 = Pt15
        End If


        PtSC_Asp2 = AcDoc.Utility.PolarPoint(PtO_SC, W + 90 / 180 * PI, Matrix(4) / 2)
        Gewinde_ende = AcDoc.Utility.PolarPoint(Pt4, W + 90 / 180 * PI, Matrix(4) / 2)
        ' GewindeAfterScrew lies (Matrix(3)−Matrix(4))/2 past Pt30 at radius Matrix(3)/2, so the
        ' outer line to Pt5 starts a little beyond the head point.
        GewindeAfterScrew = AcDoc.Utility.PolarPoint(AcDoc.Utility.PolarPoint(Pt30, W, (Matrix(3) - Matrix(4)) / 2), W + 90 / 180 * PI, Matrix(3) / 2)
        Pt5 = AcDoc.Utility.PolarPoint(PtO_SC, W + 90 / 180 * PI, Matrix(3) / 2)
        Linse_1 = AcDoc.Utility.PolarPoint(Pt16, W + 90 / 180 * PI, Matrix(3) / 2)

        ' The base point is copied into a Double array used both for the block definition and for
        ' the model-space insert. Using Pt1 for both keeps the drawn positions unchanged after
        ' insertion at scale 1 and rotation 0.
        For i = 0 To 2
            SchraubenRow(i) = Pt1(i)
        Next i

        ' Pt_Achse steps back Matrix(18)+3 from Pt30, which lands 3 units before Pt1. With the far
        ' end at Matrix(14)+3, the centre line overhangs both ends by 3.
        Pt_Achse = AcDoc.Utility.PolarPoint(Pt30, W + 180 / 180 * PI, Matrix(18) + 3)

        Block = AcDoc.Blocks.Add(SchraubenRow, Block_Name)
        ' Each contour line is drawn on one side of the axis, and Mirror copies it across the
        ' Pt1–Pt2 line. The copy is a separate entity that needs its own layer.
        Optz = AcDoc.Blocks.Item(Block.Name).AddLine(Pt15, Gewinde_ende)
        Optz2 = Optz.Mirror(Pt1, Pt2)
        Gwspitz = AcDoc.Blocks.Item(Block.Name).AddLine(Gewinde_ende, Linse_1)
        Optz11 = Gwspitz.Mirror(Pt1, Pt2)
        Gewde = AcDoc.Blocks.Item(Block.Name).AddLine(Pt5, Linse_1)
        Optz13 = Gewde.Mirror(Pt1, Pt2)

        ' Without Verd, the line at radius Matrix(4)/2 starts at Pt30; with Verd it starts at Pt2.
        ' Both halves go to Layer_HA.
        If Not Verd Then
            A_Section = AcDoc.Blocks.Item(Block.Name).AddLine(PtSC_Asp1, Gewinde_ende)
            Optz1 = A_Section.Mirror(Pt1, Pt2)

        Else
            A_Section = AcDoc.Blocks.Item(Block.Name).AddLine(PtSC_Asp2, Gewinde_ende)
            Optz1 = A_Section.Mirror(Pt1, Pt2)
        End If
        A_Section.Layer = Layer_HA.Name
        Optz1.Layer = Layer_HA.Name
        Section = AcDoc.Blocks.Item(Block.Name).AddLine(GewindeAfterScrew, Pt5)
        Optz12 = Section.Mirror(Pt1, Pt2)
        ' The layers set here and on Optz3 are replaced by the Verd branch just below, which
        ' decides the final layer.
        Hi_Linien = AcDoc.Blocks.Item(Block.Name).AddLine(AcDoc.Utility.PolarPoint(Pt30, W + 90 / 180 * PI, Matrix(17) / 4), GewindeAfterScrew)
        Hi_Linien.Layer = Layer_HI.Name
        Optz3 = Hi_Linien.Mirror(Pt1, Pt2)
        Optz3.Layer = Layer_HI.Name

        If Verd Then
            Section.Layer = Layer_HI.Name
            Hi_Linien.Layer = Layer_HI.Name
            Optz12.Layer = Layer_HI.Name
            Optz3.Layer = Layer_HI.Name
        Else
            Section.Layer = Layer_Sc.Name
            Hi_Linien.Layer = Layer_Sc.Name 'Layer Aspekt 1'
            Optz12.Layer = Layer_Sc.Name
            Optz3.Layer = Layer_Sc.Name
        End If

        'Aspekte Linien
        If Verd Then
            ' With Verd set, all six outline lines go to Layer_HI.
            If Verd Then
                Optz.Layer = Layer_HI.Name
                Optz2.Layer = Layer_HI.Name
                Gwspitz.Layer = Layer_HI.Name
                Optz11.Layer = Layer_HI.Name
                Gewde.Layer = Layer_HI.Name
                Optz13.Layer = Layer_HI.Name
            Else
                Optz.Layer = Layer_Sc.Name
                Optz2.Layer = Layer_Sc.Name
                Gwspitz.Layer = Layer_Sc.Name
                Optz11.Layer = Layer_Sc.Name
                Gewde.Layer = Layer_Sc.Name
                Optz13.Layer = Layer_Sc.Name
            End If
        Else
            Optz.Layer = Layer_Sc.Name
            Optz2.Layer = Layer_Sc.Name
            Gwspitz.Layer = Layer_Sc.Name
            Optz11.Layer = Layer_Sc.Name
            Gewde.Layer = Layer_Sc.Name
            Optz13.Layer = Layer_Sc.Name
        End If

        ' Only these four exact strings add a head, so any other DIN text leaves a block with
        ' shank and centre line only. Each head DWG is inserted at Pt30, scaled by Matrix(18)
        ' along X and Matrix(17) along Y, and rotated by W.
        Select Case Kopf
            Case "DIN 7972 C"

                AcDoc.ActiveLayer = Layer_Sc
                Blockdatei = Blocksource & "Blech DIN 7972.dwg"
                Block1 = AcDoc.Blocks.Item(Block.Name).InsertBlock(Pt30, Blockdatei, Matrix(18), Matrix(17), 1, W)

            Case "DIN 7973 C"

                ' The active layer is set before each insert so the new reference lands on that
                ' layer.
                If Verd Then
                    AcDoc.ActiveLayer = Layer_HI
                Else
                    AcDoc.ActiveLayer = Layer_Sc
                End If

                Blockdatei = Blocksource & "Blech DIN 7973.dwg"
                Block1 = AcDoc.Blocks.Item(Block.Name).InsertBlock(Pt30, Blockdatei, Matrix(18), Matrix(17), 1, W)

                ' The Linse drawing always goes on Layer_Sc, whatever Verd says.
                AcDoc.ActiveLayer = Layer_Sc
                Blockdatei = Blocksource & "Blech DIN 7973 Linse.dwg"
                Block1 = AcDoc.Blocks.Item(Block.Name).InsertBlock(Pt30, Blockdatei, Matrix(18), Matrix(17), 1, W)


            Case "DIN 7982 C"

                If Verd Then
                    AcDoc.ActiveLayer = Layer_HI
                Else
                    AcDoc.ActiveLayer = Layer_Sc
                End If

                Blockdatei = Blocksource & "Blech DIN 7982.dwg"
                Block1 = AcDoc.Blocks.Item(Block.Name).InsertBlock(Pt30, Blockdatei, Matrix(18), Matrix(17), 1, W)

            Case "DIN 7983 C"

                If Verd Then
                    AcDoc.ActiveLayer = Layer_HI
                Else
                    AcDoc.ActiveLayer = Layer_Sc
                End If

                Blockdatei = Blocksource & "Blech DIN 7983.dwg"
                Block1 = AcDoc.Blocks.Item(Block.Name).InsertBlock(Pt30, Blockdatei, Matrix(18), Matrix(17), 1, W)

                AcDoc.ActiveLayer = Layer_Sc
                Blockdatei = Blocksource & "Blech DIN 7983 Linse.dwg"
                Block1 = AcDoc.Blocks.Item(Block.Name).InsertBlock(Pt30, Blockdatei, Matrix(18), Matrix(17), 1, W)

        End Select

        ' The centre line runs from Pt_Achse to 3 units past the tip and is placed on the Ce
        ' layer.
        Schraube = AcDoc.Blocks.Item(Block.Name).AddLine(Pt_Achse, AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) + 3))

        Schraube.Layer = CStr(Layer_Ce.name)

        ' SC_Para holds the head text, DIN part, material, sizes, surface, tab text, Ueberstand
        ' and block name gathered above. It is passed together with the new block definition.
        Call Attribute_Zuweisen(SC_Para, Block)
        ' The finished definition is inserted once at Pt1 with unit scale and no rotation, and the
        ' reference is kept in SchraubeBlock.
        SchraubeBlock = AcDoc.ModelSpace.InsertBlock(SchraubenRow, Block.Name, 1, 1, 1, 0)

        Exit Function
ERR_Renamed:
        ' The handler only reports the error number and text, then clears it. Entities added
        ' before the failure are left in place.
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Blechschraub_Senkhead")
        Err.Clear()
    End Function
End Class
