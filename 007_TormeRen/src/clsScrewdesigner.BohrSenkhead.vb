' Builds a named block definition holding a 2D outline of a screw laid along the axis from Pt1 to
' Pt2, inserts it into model space and assigns the reference to SchraubeBlock. Text from Text_Kopf
' and Tab_SC and entries of Matrix fill a Scdef record, which Attribute_Zuweisen attaches to the
' block, and they also make up the block name. The outline points come from polar offsets along
' the angle W and at right angles to it. Outline lines, two mirrored lines, a head drawing, a tip
' drawing and a centre line are then added to the block before it is inserted. Any runtime error
' jumps to one handler that shows a message box.
Imports System.Math
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.BoundaryRepresentation
Imports Teigha.Geometry
Imports Teigha.Geometry.Curve3d


Imports BricscadApp
Imports BricscadDb
Imports BricscadGe
Imports Teigha.Colors

Imports System.ComponentModel

Imports TELVOVAN_Lib.clsTelvovanModul
Imports TELVOVAN_Lib.Module1
Imports TELVOVAN_Lib.clsGewinde
Imports TELVOVAN_Lib.clsNorm
Imports TELVOVAN_Lib.clsToleranz

Imports TormeRen.clsScrewdesigner

Imports DORNERIO


Imports ANT

Partial Public Class clsScrewdesigner
	Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Pt1 is the axis start and base point, W the axis angle in radians, and Verd selects the head
    ''' outline variant and the layer set. Matrix is read by index for dimensions and text. Nothing
    ''' is assigned to the function result.
    ''' </summary>
    Public Function BohrSenkhead(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix As Object) As Object
' Control jumps to the shared handler at the end on any error, so later steps are skipped and the
' block may stay partly built.
On Error GoTo Err_Renamed

        Dim BlockSource As String
        Dim Punkt As Object
        Dim DrahtPunkte(2) As Double
        Dim TempModell As BricscadDb.AcadLine
        Dim oNr As Short
        Dim BN As Short
        Dim Blocks1 As BricscadDb.AcadBlock
        Dim RL2 As Object, RL3 As Object, RL4 As Object, RL5 As Object
        Dim p1A As Object, p2A As Object, p3A As Object, p4A As Object, p5A As Object, p6A As Object, p7A As Object, Center As Object, Temp As Object
        Dim PP1 As Object, PP2 As Object, PP3 As Object, PP4 As Object, PP5 As Object, PP6 As Object, PP7 As Object
        Dim P1 As Object, P2 As Object, P3 As Object, P4 As Object, P5 As Object, P6 As Object, P7 As Object
        Dim SL1 As BricscadDb.AcadLine, SL2 As BricscadDb.AcadLine, SL3 As BricscadDb.AcadLine, SL4 As BricscadDb.AcadLine, SL5 As BricscadDb.AcadLine
        Dim SL8 As BricscadDb.AcadLine, SL9 As BricscadDb.AcadLine, SL10 As BricscadDb.AcadLine, SL11 As BricscadDb.AcadLine, SL12 As BricscadDb.AcadLine
        Dim ActSchraube As BricscadDb.AcadBlockReference
        Dim ActSpitze As BricscadDb.AcadBlockReference
        Dim Layer0 As BricscadDb.AcadLayer, LayerZyl As BricscadDb.AcadLayer, LayerAxis As BricscadDb.AcadLayer, Layer2 As BricscadDb.AcadLayer
        Dim LayerHoch As Object
        ReDim DrahtPunkte(2)
        Dim GewErl As Double
        Dim Z9 As Short
        Dim Z7 As String
        Dim DIN, MAT As String
        Dim sci As Scdef

        ' Layer is called once per name code, and the returned layer objects are used below only
        ' for their names, except for the ActiveLayer switches.
        Layer0 = Layer("S", "E", 0)
        Layer2 = Layer("S", "HI", 0)
        LayerZyl = Layer("S", "C", 0)
        LayerAxis = Layer("S", "HA", 0)
        LayerHoch = Layer("S", "Ce", 0)

        '-----------------------------------------------------------  SchraubenCalculation  ------------------------------------------------------------'
        Z7 = Text_Kopf.Text
        sci.sTxt = Z7
        Temp = Tab_SC.Text
        sci.sBN = Matrix(2)
        sci.sTab = Temp
        sci.sü = Ueberstand
        sci.sD = Matrix(3)
        sci.sL = Matrix(14)
        sci.sOberf = CStr(Matrix(20))
        sci.SNR = 0

        ' DIN Abtrennung 
        Z9 = InStr(1, Z7, "DIN")
        ' Cuts the head text so it starts at "DIN". The shortened Z7 is used both in the block
        ' name and in the Select Case below, so "DIN 7504 P" must match that substring exactly.
        Z7 = Mid(Z7, Z9)
        sci.sDIN = Z7

        ' Werkstoffabtrennung 
        If Matrix(19) = "St" Then
            sci.sMat = "Stahl"
        Else
            sci.sMat = CStr(Matrix(19))
        End If

        ' Nominaler Durchmesser 
        DIN = "SC_SC_" + Z7 + "_"
        Dim N12 As Object = DIN & Matrix(3) & "_"

        ' Fix(DateAndTime.Timer) adds whole seconds since midnight, and Nummer is appended after
        ' it, so repeated calls give different block names.
        MAT = CStr(N12 & Matrix(14) & "_" & sci.sMat & "_" & sci.sOberf & "_" & Fix(DateAndTime.Timer) & "_" & Nummer)

        '----------------------------------------------------------  Schraubencut  -----------------------------------------------------------------'
        sci.sName = MAT

        Dim DN() As Double = {0, 0, 0}
        DN(1) = Convert.ToDouble(D1.Text)
        DN(2) = Convert.ToDouble(D2.Text)
        ' For Matrix(13) = 4.8, GewErl = 2.4 * 0.267949192 ≈ 0.643.
        GewErl = Matrix(13) / 2 * 0.267949192
        ' Stations are measured from Punkt, which lies Matrix(18) beyond Pt1. For Matrix(14)=20,
        ' Matrix(18)=3, Matrix(235)=2 and GewErl 0.643, RL2 = 14.357. The point p1A therefore lies
        ' 17.357 from Pt1.
        RL2 = Matrix(14) - GewErl - Matrix(18) - Matrix(235)
        RL3 = RL2 + 0.267949192 * (Matrix(13) / 2 - Matrix(4) / 2)
        RL4 = RL3 + 0.267949192 * Matrix(4)
        RL5 = RL4 + 0.267949192 * (Matrix(13) / 4 - Matrix(4) / 4)

        ' Copies Pt1 into a Double array. This array is the base point of the new block and also
        ' its insertion point in model space, so lines drawn in world coordinates appear where
        ' they were computed.
        For oNr = 0 To 2
            DrahtPunkte(oNr) = Pt1(oNr)
        Next

        Punkt = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(18))

        p1A = AcDoc.Utility.PolarPoint(Punkt, W, RL2)
        p2A = AcDoc.Utility.PolarPoint(Punkt, W, RL3)
        p3A = AcDoc.Utility.PolarPoint(Punkt, W, RL4)
        p4A = AcDoc.Utility.PolarPoint(Punkt, W, RL5)
        p5A = AcDoc.Utility.PolarPoint(Punkt, W, (Matrix(13) - Matrix(4)) / 2)
        p6A = AcDoc.Utility.PolarPoint(Punkt, W, Matrix(14) - Matrix(235) - Matrix(18))
        p7A = Pt2

        ' Points named P lie on the W+90° side of the axis and points named PP on the W−90° side.
        ' Offsets of Matrix(4)/2 and Matrix(13)/2 are half widths.
        P1 = AcDoc.Utility.PolarPoint(Punkt, W + PI / 2, Matrix(4) / 2)
        P2 = AcDoc.Utility.PolarPoint(p2A, W + PI / 2, Matrix(4) / 2)
        P3 = AcDoc.Utility.PolarPoint(Punkt, W + PI / 2, Matrix(13) / 4 + Matrix(4) / 4)
        P4 = AcDoc.Utility.PolarPoint(p5A, W + PI / 2, Matrix(13) / 2)
        P5 = AcDoc.Utility.PolarPoint(p7A, W + PI / 2, Matrix(13) / 2)
        P6 = AcDoc.Utility.PolarPoint(p1A, W + PI / 2, Matrix(13) / 2)

        PP1 = AcDoc.Utility.PolarPoint(Punkt, W - PI / 2, Matrix(4) / 2)
        PP2 = AcDoc.Utility.PolarPoint(p3A, W - PI / 2, Matrix(4) / 2)
        PP3 = AcDoc.Utility.PolarPoint(p5A, W - PI / 2, Matrix(4) / 2)
        PP4 = AcDoc.Utility.PolarPoint(p7A, W - PI / 2, Matrix(13) / 2)
        PP5 = AcDoc.Utility.PolarPoint(p3A, W - PI / 2, Matrix(13) / 2)
        PP6 = AcDoc.Utility.PolarPoint(p4A, W - PI / 2, Matrix(4) / 4 + Matrix(13) / 4)
        P7 = AcDoc.Utility.PolarPoint(p7A, W + PI / 2, Matrix(4) / 2)
        PP7 = AcDoc.Utility.PolarPoint(p7A, W - PI / 2, Matrix(4) / 2)
        ' Center lies 3 units behind Pt1, because Matrix(18)+3 is stepped back from Punkt.
        Center = AcDoc.Utility.PolarPoint(Punkt, W + PI, Matrix(18) + 3)

        '-----------------------------------------------------  Block Zusammenbau  ------------------------------------------------------------------------------------'

        Blocks1 = AcDoc.Blocks.Add(DrahtPunkte, MAT)

        '-----------------------------------------------------  Line Schaft  -----------------------------------------------------------------'

        SL1 = AcDoc.Blocks.Item(Blocks1.Name).AddLine(P6, PP6)
        ' Only one side of the head flanks (SL4, SL5) is drawn explicitly; the other side is
        ' produced by the mirror below.
        SL2 = AcDoc.Blocks.Item(Blocks1.Name).AddLine(PP5, PP6)
        SL3 = AcDoc.Blocks.Item(Blocks1.Name).AddLine(P5, P6)
        SL4 = AcDoc.Blocks.Item(Blocks1.Name).AddLine(P4, P5)
        SL5 = AcDoc.Blocks.Item(Blocks1.Name).AddLine(P3, P4)

        '-----------------------------------------------------  Line Kopf  -----------------------------------------------------------------'

        If Verd = False Then
            SL10 = AcDoc.Blocks.Item(Blocks1.Name).AddLine(P1, P2)
            SL11 = AcDoc.Blocks.Item(Blocks1.Name).AddLine(PP1, PP2)
        Else
            '-----------------------------------------------------  Line Kopf Senkkopf -----------------------------------------------------------------'
            SL10 = AcDoc.Blocks.Item(Blocks1.Name).AddLine(P7, P2)
            ' With Verd set, the head lines run from the Pt2 side (P7, PP7) instead of from Punkt.
            SL11 = AcDoc.Blocks.Item(Blocks1.Name).AddLine(PP7, PP2)
        End If

        '-----------------------------------------------------  Line Gewinde  -----------------------------------------------------------------'

        SL8 = AcDoc.Blocks.Item(Blocks1.Name).AddLine(PP4, PP5)


        'Spiegelungen
        SL12 = SL4.Mirror(Pt1, Pt2)
        ' Mirror copies across the line Pt1–Pt2 into the same block, giving the opposite-side
        ' counterparts of SL4 and SL5.
        SL9 = SL5.Mirror(Pt1, Pt2)



        'Layer Zuweisung
        SL1.Layer = Layer0.Name
        SL2.Layer = Layer0.Name
        SL3.Layer = Layer0.Name
        SL10.Layer = LayerAxis.Name
        SL11.Layer = LayerAxis.Name
        SL8.Layer = Layer0.Name
        ' Verd moves the four head-flank lines to layer "HI", while all other outline lines stay
        ' on "E" or "HA".
        If Verd = True Then
            SL4.Layer = Layer2.Name
            SL5.Layer = Layer2.Name
            SL12.Layer = Layer2.Name
            SL9.Layer = Layer2.Name
        Else
            SL4.Layer = Layer0.Name
            SL5.Layer = Layer0.Name
            SL12.Layer = Layer0.Name
            SL9.Layer = Layer0.Name
        End If

        'Block einfügen und konfigurieren
        Select Case Z7

            ' The head drawing is inserted at Punkt, scaled by Matrix(18) in X and Matrix(17) in Y
            ' and rotated by W. The active layer is set first according to Verd.
            Case "DIN 7504 P"
                '-----------------------------------------------------  Spitzen  ------------------------------------------------------------'
                If Verd = False Then
                    AcDoc.ActiveLayer = Layer0
                Else
                    AcDoc.ActiveLayer = Layer2
                End If

                BlockSource = Me.Blocksource & "Blech DIN 7982.dwg"
                ActSchraube = AcDoc.Blocks.Item(Blocks1.Name).InsertBlock(AcDoc.Utility.PolarPoint(Punkt, W, 0), BlockSource, Matrix(18), Matrix(17), 1, W)
        End Select

        ' Exact Double comparison picks the tip file. For example, 4.8 gives "Bohrspitze 48.dwg".
        ' Any value not listed leaves BN at 0.
        Select Case Matrix(13)
            Case 2.9
                BN = 29
            Case 3.5
                BN = 35
            Case 3.9
                BN = 39
            Case 4.2
                BN = 42
            Case 4.8
                BN = 48
            Case 5.5
                BN = 55 'Jeder Durchmesser hat eine andere BN
            Case 6.3
                BN = 63
        End Select

        BlockSource = Me.Blocksource & "Bohrspitze " & BN & ".dwg"
        ' The tip is always inserted on layer "E", and ActiveLayer stays on that layer after this
        ' function.
        AcDoc.ActiveLayer = Layer0
        ' The tip sits at Pt1 + Matrix(14) − Matrix(235) along W, which is the same station as
        ' p6A. It is inserted at unit scale.
        ActSpitze = AcDoc.Blocks.Item(Blocks1.Name).InsertBlock(AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) - Matrix(235)), BlockSource, 1, 1, 1, W)
        ' The centre line runs from 3 units before Pt1 to 3 units past length Matrix(14). With
        ' Matrix(14)=20 it is 26 units long.
        TempModell = AcDoc.Blocks.Item(Blocks1.Name).AddLine(Center, AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) + 3))
        TempModell.Layer = CStr(LayerHoch.name)
        ' Attributes are attached to the block definition before it is inserted.
        Attribute_Zuweisen(sci, Blocks1)

        SchraubeBlock = AcDoc.ModelSpace.InsertBlock(DrahtPunkte, Blocks1.Name, 1, 1, 1, 0)

Err_Renamed:
        ' The label is also reached on normal completion, so the message is shown only when an
        ' error number is set.
        If Err.Number <> 0 Then
            MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - BohrSenkhead")
            Err.Clear()
        End If
    End Function
End Class
