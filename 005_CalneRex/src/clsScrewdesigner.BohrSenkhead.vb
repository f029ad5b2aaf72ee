' Builds a screw drawing in the active ZwCAD document as a uniquely named block definition and
' inserts one reference of it into model space. BohrSenkhead first resolves its layers through
' Layer, then fills an Scdef record from the form's text boxes and the Matrix row. It derives axis
' and side points from Pt1, the angle W and Matrix dimensions, and adds outline lines, a mirrored
' copy of two lines, a tip block and a centre line to the definition. Attribute_Zuweisen then
' receives the record, and the resulting reference is stored in SchraubeBlock.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Math
Imports Zwsoft.ZwCAD
Imports Zwsoft.ZwCAD.Windows
Imports Zwsoft.ZwCAD.ApplicationServices
Imports Zwsoft.ZwCAD.DatabaseServices
Imports Zwsoft.ZwCAD.EditorInput
Imports Zwsoft.ZwCAD.Geometry
Imports Zwsoft.ZwCAD.Runtime
Imports CalneRex.Forms
Imports CalneRex.Lib

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Pt1 is the axis start and Pt2 the axis end; Matrix is indexed by position, with 3, 13 and 14
    ''' feeding both the drawing and the record. Verd switches which points the two inner lines
    ''' start from and which layer several lines use. The function sets no return value, so callers
    ''' get Nothing.
    ''' </summary>
    Function BohrSenkhead(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix As Object)
        Dim Block As ZWCAD.ZcadBlock
        Dim Pt0(2) As Double
        Dim BN As String
        Dim BlechBlock As ZWCAD.ZcadBlockReference
        Dim SpitzeBlock As ZWCAD.ZcadBlockReference
        Dim D As String
        Dim Gruppe As String
        Dim Anz As Short
        Dim Seite1(2) As Double
        Dim BP0 As Object, BP1 As Object, BP2 As Object, BP3 As Object, BP4 As Object, BP5 As Object, BP6 As Object, BP6a As Object, BP7 As Object
        Dim BP8 As Object, BP9 As Object, BP10 As Object, BP11 As Object, BP12 As Object, BP13 As Object, BP14 As Object, BP15 As Object, BP16 As Object, BP17 As Object, BP18 As Object, BP19 As Object, BP20 As Object, BP21 As Object
        Dim ObjKopflinie As ZWCAD.ZcadLine, ObjGewindelinie As ZWCAD.ZcadLine
        Dim ObjGewindelinieM As ZWCAD.ZcadLine, ObjKopflinieM As ZWCAD.ZcadLine, ObjFaskeLiunie As ZWCAD.ZcadLine
        Dim ObjLine1 As ZWCAD.ZcadLine, ObjLine2 As ZWCAD.ZcadLine, OBJLine3 As ZWCAD.ZcadLine
        Dim Einsenkung As Object, Abstand1 As Object, Abstand2 As Object, Abstand3 As Object
        Dim Errechnung As Double
        Dim AscDIN As Short
        Dim Spitze As Short
        Dim Text As String
        Dim Tabelle As Object
        Dim ObjL As ZWCAD.ZcadLayer, ObjLK As ZWCAD.ZcadLayer, ObjLGIK As ZWCAD.ZcadLayer, ObjLA As ZWCAD.ZcadLayer
        Dim ObjLG As Object
        Dim Ds As Scdef
        With Me
            ' Any runtime error, including failed conversions or Matrix casts below, jumps to
            ' Fehler, which shows a message; the rest of the drawing is then skipped.
            On Error GoTo Fehler:
            Gruppe = "S"
            D = "E"
            Anz = 0
            ' Each call asks Layer for group "S" with a different code; the five results are used
            ' below to sort lines by role.
            ObjL = .Layer(Gruppe, D, Anz)
            Gruppe = "S"
            D = "HI"
            Anz = 0
            ObjLA = .Layer(Gruppe, D, Anz)
            Gruppe = "S"
            D = "C"
            Anz = 0
            ObjLK = .Layer(Gruppe, D, Anz)
            Gruppe = "S"
            D = "HA"
            Anz = 0
            ObjLGIK = .Layer(Gruppe, D, Anz)
            Gruppe = "S"
            D = "Ce"
            Anz = 0
            ObjLG = .Layer(Gruppe, D, Anz)
            Text = Text_Kopf.Text
            Ds.sTxt = Text
            Tabelle = Tab_SC.Text
            Ds.sBN = Matrix(2)
            Ds.sTab = Tabelle
            Ds.sü = Ueberstand
            Ds.sD = Matrix(3)
            Ds.sL = Matrix(14)
            Ds.sOberf = Matrix(20)
            Ds.SNR = 0
            ' The header text is cut to start at "DIN". If "DIN" is missing, InStr gives 0 and Mid
            ' with start 0 raises an error, which goes to the handler.
            AscDIN = InStr(1, Text, "DIN")
            Text = Mid(Text, AscDIN)
            Ds.sDIN = Text
            ' The material code "St" is written out as "Stahl"; any other code is taken unchanged.
            ' The value also becomes part of the block name.
            If Matrix(19) = "St" Then
                Ds.sMat = "Stahl"
            Else
                Ds.sMat = Matrix(19)
            End If
            ' Fix(DateAndTime.Timer) adds whole seconds since midnight and Nummer a counter, so
            ' repeated calls with the same data get distinct block names.
            BN = "SC_SC_" & Text & "_" & Matrix(3) & "_" & Matrix(14) & "_" & Ds.sMat & "_" & Ds.sOberf & "_" & Fix(DateAndTime.Timer) & "_" & Nummer
            Ds.sName = BN
            'Einsenkung
            Seite1(1) = Convert.ToDouble(D1.Text)
            Seite1(2) = Convert.ToDouble(D2.Text)
            ' Example with Matrix(13)=4.2, Matrix(14)=19, Matrix(18)=3, Matrix(235)=2: Errechnung
            ' = 2.1*0.267949192 ≈ 0.563, so Einsenkung ≈ 19-0.563-3-2 = 13.437.
            Errechnung = Matrix(13) / 2 * 0.267949192
            Einsenkung = Matrix(14) - Errechnung - Matrix(18) - Matrix(235)
            ' The three distances step further along the axis from Einsenkung, each scaled by the
            ' same 0.267949192 factor applied to diameter differences.
            Abstand1 = Einsenkung + 0.267949192 * (Matrix(13) / 2 - Matrix(4) / 2)
            Abstand2 = Abstand1 + 0.267949192 * Matrix(4)
            Abstand3 = Abstand2 + 0.267949192 * (Matrix(13) / 4 - Matrix(4) / 4)
            ' Pt0 becomes a separate Double array holding Pt1's coordinates; it serves as both the
            ' block origin and the model-space insertion point.
            For i As Short = 0 To 2
                Pt0(i) = Pt1(i)
            Next i
            '##################################################################################################################
            BP1 = Common.AcDoc.Utility.PolarPoint(Pt1, W, Matrix(18))
            BP2 = Common.AcDoc.Utility.PolarPoint(BP1, W, Einsenkung)
            BP3 = Common.AcDoc.Utility.PolarPoint(BP1, W, Abstand1)
            BP4 = Common.AcDoc.Utility.PolarPoint(BP1, W, Abstand2)
            BP5 = Common.AcDoc.Utility.PolarPoint(BP1, W, Abstand3)
            '------------------------------------------------------------------------------------------------------------------
            BP6 = Common.AcDoc.Utility.PolarPoint(BP1, W, (Matrix(13) - Matrix(4)) / 2)
            BP6a = Common.AcDoc.Utility.PolarPoint(BP1, W, Matrix(14) - Matrix(235) - Matrix(18))
            BP7 = Pt2
            ' Points offset by W+π/2 lie on one side of the axis and those offset by W-π/2 on the
            ' other; Matrix(13)/2 gives the outer edge and Matrix(4)/2 the inner one.
            BP8 = Common.AcDoc.Utility.PolarPoint(BP1, W + Math.PI / 2, Matrix(4) / 2)
            BP9 = Common.AcDoc.Utility.PolarPoint(BP3, W + Math.PI / 2, Matrix(4) / 2)
            BP10 = Common.AcDoc.Utility.PolarPoint(BP1, W + Math.PI / 2, Matrix(13) / 4 + Matrix(4) / 4)
            BP11 = Common.AcDoc.Utility.PolarPoint(BP6, W + Math.PI / 2, Matrix(13) / 2)
            BP12 = Common.AcDoc.Utility.PolarPoint(BP7, W + Math.PI / 2, Matrix(13) / 2)
            BP13 = Common.AcDoc.Utility.PolarPoint(BP2, W + Math.PI / 2, Matrix(13) / 2)
            BP14 = Common.AcDoc.Utility.PolarPoint(BP1, W - Math.PI / 2, Matrix(4) / 2)
            BP15 = Common.AcDoc.Utility.PolarPoint(BP4, W - Math.PI / 2, Matrix(4) / 2)
            BP16 = Common.AcDoc.Utility.PolarPoint(BP6, W - Math.PI / 2, Matrix(4) / 2)
            BP17 = Common.AcDoc.Utility.PolarPoint(BP7, W - Math.PI / 2, Matrix(13) / 2)
            BP18 = Common.AcDoc.Utility.PolarPoint(BP4, W - Math.PI / 2, Matrix(13) / 2)
            BP19 = Common.AcDoc.Utility.PolarPoint(BP5, W - Math.PI / 2, Matrix(4) / 4 + Matrix(13) / 4)
            BP20 = Common.AcDoc.Utility.PolarPoint(BP7, W + Math.PI / 2, Matrix(4) / 2)
            BP21 = Common.AcDoc.Utility.PolarPoint(BP7, W - Math.PI / 2, Matrix(4) / 2)
            ' BP0 = BP1 moved back by Matrix(18)+3, which is 3 units behind Pt1 on the axis.
            BP0 = Common.AcDoc.Utility.PolarPoint(BP1, W + Math.PI, Matrix(18) + 3)
            '#####################################################################################################################################
            Block = Common.AcDoc.Blocks.Add(Pt0, BN)
            ObjKopflinie = Common.AcDoc.Blocks.Item(Block.Name).AddLine(BP13, BP19)
            ObjGewindelinie = Common.AcDoc.Blocks.Item(Block.Name).AddLine(BP18, BP19)
            ObjFaskeLiunie = Common.AcDoc.Blocks.Item(Block.Name).AddLine(BP12, BP13)
            ObjKopflinieM = Common.AcDoc.Blocks.Item(Block.Name).AddLine(BP11, BP12)
            ObjGewindelinieM = Common.AcDoc.Blocks.Item(Block.Name).AddLine(BP10, BP11)
            ' Without Verd, the inner lines run from BP1's side points; with Verd they start at
            ' the Pt2 end instead (BP20, BP21).
            If Verd = False Then
                OBJLine3 = Common.AcDoc.Blocks.Item(Block.Name).AddLine(BP8, BP9)
                ObjLine2 = Common.AcDoc.Blocks.Item(Block.Name).AddLine(BP14, BP15)
            Else
                OBJLine3 = Common.AcDoc.Blocks.Item(Block.Name).AddLine(BP20, BP9)
                ObjLine2 = Common.AcDoc.Blocks.Item(Block.Name).AddLine(BP21, BP15)
            End If
            ObjLine1 = Common.AcDoc.Blocks.Item(Block.Name).AddLine(BP17, BP18)
            ' Mirroring across the Pt1–Pt2 axis copies the two one-sided lines onto the opposite
            ' side, so both sides use the same geometry.
            Dim ObjLine0 As ZWCAD.ZcadLine = CType(ObjKopflinieM.Mirror(Pt1, Pt2), ZWCAD.ZcadLine)
            Dim ObjLine00 As ZWCAD.ZcadLine = CType(ObjGewindelinieM.Mirror(Pt1, Pt2), ZWCAD.ZcadLine)
            ObjKopflinie.Layer = ObjL.Name
            ObjGewindelinie.Layer = ObjL.Name
            ObjFaskeLiunie.Layer = ObjL.Name
            OBJLine3.Layer = ObjLGIK.Name
            ObjLine2.Layer = ObjLGIK.Name
            ObjLine1.Layer = ObjL.Name
            ' With Verd set, the two lines and their mirrors go on the "HI" layer; otherwise they
            ' share the "E" layer with the main outline.
            If Not (Verd = False) Then
                ObjKopflinieM.Layer = ObjLA.Name
                ObjGewindelinieM.Layer = ObjLA.Name
                ObjLine0.Layer = ObjLA.Name
                ObjLine00.Layer = ObjLA.Name
            Else
                ObjKopflinieM.Layer = ObjL.Name
                ObjGewindelinieM.Layer = ObjL.Name
                ObjLine0.Layer = ObjL.Name
                ObjLine00.Layer = ObjL.Name
            End If
            '----------------------------------------------Spitze-------------------------------------------------
            Select Case Text
                ' Only this standard text adds the sheet block; it is scaled by Matrix(18) and
                ' Matrix(17) and placed at BP1 with rotation W.
                Case "DIN 7504 P"
                    If Verd = False Then
                        Common.AcDoc.ActiveLayer = ObjL
                    Else
                        Common.AcDoc.ActiveLayer = ObjLA
                    End If
                    Dim Blockname As String = Blocksource & "Blech DIN 7982.dwg"
                    BlechBlock = Common.AcDoc.Blocks.Item(Block.Name).InsertBlock(Common.AcDoc.Utility.PolarPoint(BP1, W, 0), Blockname, Matrix(18), Matrix(17), 1, W)
            End Select
            ' Exact matches of Matrix(13) choose the tip file number. For example, 4.2 selects
            ' "Bohrspitze 42.dwg"; any other value leaves Spitze at 0.
            Select Case Matrix(13)
                Case 2.9
                    Spitze = 29
                Case 3.5
                    Spitze = 35
                Case 3.9
                    Spitze = 39
                Case 4.2
                    Spitze = 42
                Case 4.8
                    Spitze = 48
                Case 5.5
                    Spitze = 55
                Case 6.3
                    Spitze = 63
            End Select
            Dim block1 As String = Blocksource & "Bohrspitze " & Spitze & ".dwg"
            Common.AcDoc.ActiveLayer = ObjL
            ' The tip is inserted at Matrix(14)-Matrix(235) from Pt1 along W, at unit scale, on
            ' the "E" layer.
            SpitzeBlock = Common.AcDoc.Blocks.Item(Block.Name).InsertBlock(Common.AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) - Matrix(235)), block1, 1, 1, 1, W)
            ' The centre line runs from 3 units before Pt1 to 3 units past Matrix(14) along the
            ' axis, on the "Ce" layer.
            Common.AcDoc.Blocks.Item(Block.Name).AddLine(BP0, Common.AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) + 3)).Layer = ObjLG.name
            Attribute_Zuweisen(Ds, Block)
            ' The block is filled before this insert, so the model-space reference shows the
            ' finished geometry.
            SchraubeBlock = Common.AcDoc.ModelSpace.InsertBlock(Pt0, Block.Name, 1, 1, 1, 0)
        End With
        ' On success, execution jumps past the handler so no message appears.
        GoTo 1
Fehler:
        ' The caption names this method so the source of the error can be told apart; Err.Clear
        ' resets the error state before returning.
        MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal, txScrewdesigner & " - BohrSenkhead")
        Err.Clear()
1:
    End Function
End Class
