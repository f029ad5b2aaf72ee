' Builds the drawing of a countersunk sheet-metal screw as a new CAD block definition and then
' places one reference of it in model space. Label fields come from the Text_Kopf text and the
' Matrix table. Outline points are derived from Pt1 along angle W. Each half-outline line is drawn
' once and mirrored across the Pt1–Pt2 axis. Layers follow the Verd flag, a head drawing file is
' chosen from the DIN designation, and any runtime error goes to one handler that shows a message
' box.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.PowerPacks
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl
    ' Dimension Blocks

    Function Blechschraub_Senkhead(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix As Object) As Object
        '---------------------------SenkKopf-----------------------------------------------------------------------------------------------------

        Dim Linie As GcadVbaLib.GcadLine
        Dim Blk As GcadVbaLib.GcadBlock
        Dim Pt0(0 To 2) As Double
        Dim InsPt(0 To 2) As Double
        Dim strSource As String
        Dim SourcePt As Object
        Dim BlkName As String
        Dim i As Short
        Dim xx As Short
        Dim link1 As GcadVbaLib.GcadLine
        Dim link2 As GcadVbaLib.GcadLine
        Dim link3 As GcadVbaLib.GcadLine
        Dim link4 As GcadVbaLib.GcadLine
        Dim link5 As GcadVbaLib.GcadLine
        Dim link6 As GcadVbaLib.GcadLine
        Dim link7 As GcadVbaLib.GcadLine
        Dim link8 As GcadVbaLib.GcadLine
        Dim link9 As GcadVbaLib.GcadLine
        Dim link10 As GcadVbaLib.GcadLine
        Dim link11 As GcadVbaLib.GcadLine
        Dim link12 As GcadVbaLib.GcadLine
        Dim DoppelTF As Boolean
        Dim LCe As Object
        Dim LC As GcadVbaLib.GcadLayer
        Dim LA As GcadVbaLib.GcadLayer
        Dim LHA As GcadVbaLib.GcadLayer
        Dim LHI As GcadVbaLib.GcadLayer
        Dim P1 As Object
        Dim P2 As Object
        Dim P3 As Object
        Dim P4 As Object
        Dim P5 As Object
        Dim P6 As Object
        Dim P7 As Object
        Dim p8 As Object
        Dim P9 As Object
        Dim P10 As Object
        Dim Dim2 As Object
        Dim BlkRef As GcadVbaLib.GcadBlockReference
        Dim DefStrecke As Scdef
        Dim Vis As Object
        Dim Errnummer As Object = Nothing

        On Error GoTo errhandler
        ' Prüfen ob Layer schon vorhanden sind
        LA = Layer("S", "E", 0)
        LHI = Layer("S", "HI", 0)
        LC = Layer("S", "C", 0)
        LHA = Layer("S", "HA", 0)
        LCe = Layer("S", "Ce", 0)
        Vis = Tab_SC.Text
        Dim sTxt As String
        sTxt = Text_Kopf.Text
        DefStrecke.sTxt = sTxt
        'string DefStrecke.sDIN wird mit übergebenem Text_Kopf.Text gleichgesetzt
        'Dabei wird neben dem Grundbezeichner alles bis zum evtl.vorhandenen "_" oder " mitübergeben
        'also z.B. "DIN909" oder "DIN 933 SW"
        i = InStr(1, sTxt, "DIN")  'Zeichen Nr. eins bis n zählen den Block-Pfad reserviert
        sTxt = Mid(sTxt, i)  'den Inhalt dieser Menge ohne Blockpfad in sblock übertragen !!! gleicher Inhalt
        DefStrecke.sDIN = sTxt
        ' "St" becomes "Stahl", with Matrix(11) appended only when it is present and non-empty.
        ' Any other Matrix(19) value is used as the material text unchanged.
        If Matrix(19) = "St" Then
            If Not IsNothing(Matrix(11)) Then
                If Matrix(11).ToString <> "" Then
                    DefStrecke.sMat = "Stahl " & Matrix(11)
                Else
                    DefStrecke.sMat = "Stahl"
                End If
            Else
                DefStrecke.sMat = "Stahl"
            End If
        Else
            DefStrecke.sMat = Matrix(19)
        End If
        DefStrecke.sBN = Matrix(2)
        DefStrecke.sD = Matrix(3)
        DefStrecke.sL = Matrix(14)
        DefStrecke.sOberf = Matrix(20)
        DefStrecke.sTab = Vis
        DefStrecke.sü = Ueberstand
        ' The name joins designation, sizes, material, surface, whole seconds since midnight from
        ' Timer, and Nummer, so repeated calls with the same dimensions still get separate block
        ' names.
        BlkName = "SC_SC_" & sTxt & "_" & Matrix(3) & "_" & Matrix(14) & "_" & DefStrecke.sMat & "_" & DefStrecke.sOberf & "_" & Fix(Timer) & "_" & Nummer
        DefStrecke.sName = BlkName

        DoppelTF = False

        ' All points are measured from Pt1 along W (axial) or W+π/2 (radial). Matrix(18) sets the
        ' head end P1 and Matrix(14) sets the tip P2.
        P1 = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(18)) ' Punkt Kopfkappe
        P2 = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14))
        P3 = Pt2
        P4 = AcDoc.Utility.PolarPoint(P1, W + Math.PI / 2, Matrix(4) / 2)
        P5 = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) - Matrix(49))
        If Not DoppelTF Then
            ' Matrix(49) is rescaled by Matrix(4)/Matrix(3). For example, with Matrix(14)=20,
            ' Matrix(49)=4, Matrix(3)=4 and Matrix(4)=3, P6 lies 20−3=17 along the axis.
            P6 = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) - Matrix(49) / Matrix(3) * Matrix(4)) ' 1x D
        Else
            P6 = P2
        End If
        P7 = AcDoc.Utility.PolarPoint(P3, W + Math.PI / 2, Matrix(4) / 2)
        Dim2 = AcDoc.Utility.PolarPoint(P6, W + Math.PI / 2, Matrix(4) / 2)
        ' p8 is first stepped along the axis by half the difference of Matrix(3) and Matrix(4),
        ' then moved out by the radius Matrix(3)/2.
        p8 = AcDoc.Utility.PolarPoint(AcDoc.Utility.PolarPoint(P1, W, (Matrix(3) - Matrix(4)) / 2), W + Math.PI / 2, Matrix(3) / 2)
        P9 = AcDoc.Utility.PolarPoint(P3, W + Math.PI / 2, Matrix(3) / 2)
        P10 = AcDoc.Utility.PolarPoint(P5, W + Math.PI / 2, Matrix(3) / 2)

        ' Pt1 is copied into a fixed Double array because InsPt serves both as the block base
        ' point and as the model-space insertion point. With scale 1 and rotation 0, geometry
        ' drawn in world coordinates therefore appears exactly where it was computed.
        For xx = 0 To 2
            InsPt(xx) = Pt1(xx)
        Next xx
        ' SourcePt lies Matrix(18)+3 behind P1, which is 3 units behind Pt1. For example, with
        ' Matrix(18)=5, P1 is at +5 and SourcePt at −3, so the centerline overhangs by 3 at each
        ' end.
        SourcePt = AcDoc.Utility.PolarPoint(P1, W + Math.PI, Matrix(18) + 3) ' SourcePoint Retten
        Blk = AcDoc.Blocks.Add(InsPt, BlkName) 'Block definieren
        ' Only one side of the outline is computed. Each Mirror across the Pt1–Pt2 axis adds the
        ' opposite line to the same block definition.
        link1 = AcDoc.Blocks.Item(Blk.Name).AddLine(P2, Dim2)
        link3 = link1.Mirror(Pt1, Pt2)
        link2 = AcDoc.Blocks.Item(Blk.Name).AddLine(Dim2, P10)
        link4 = link2.Mirror(Pt1, Pt2)
        link6 = AcDoc.Blocks.Item(Blk.Name).AddLine(P9, P10)
        link5 = link6.Mirror(Pt1, Pt2)
        ' When Verd is set, this line starts at P7 beside Pt2 instead of P4 beside the head.
        ' Either way, it and its mirror go on layer LHA.
        If Not Verd Then
            link7 = AcDoc.Blocks.Item(Blk.Name).AddLine(P4, Dim2)
            link11 = link7.Mirror(Pt1, Pt2)
        Else
            link7 = AcDoc.Blocks.Item(Blk.Name).AddLine(P7, Dim2)
            link11 = link7.Mirror(Pt1, Pt2)
        End If
        link7.Layer = LHA.Name
        link11.Layer = LHA.Name
        link8 = AcDoc.Blocks.Item(Blk.Name).AddLine(p8, P9)
        link12 = link8.Mirror(Pt1, Pt2)
        link9 = AcDoc.Blocks.Item(Blk.Name).AddLine(AcDoc.Utility.PolarPoint(P1, W + Math.PI / 2, Matrix(17) / 4), p8)
        link9.Layer = LHI.Name
        link10 = link9.Mirror(Pt1, Pt2)
        link10.Layer = LHI.Name
        ' These layer assignments replace the ones set just above, so the final layer of
        ' link8–link12 depends only on Verd.
        If Verd Then
            link8.Layer = LHI.Name
            link9.Layer = LHI.Name
            link12.Layer = LHI.Name
            link10.Layer = LHI.Name
        Else
            link8.Layer = LA.Name
            link9.Layer = LA.Name
            link12.Layer = LA.Name
            link10.Layer = LA.Name
        End If

        ' When Verd is set, the shaft and tip lines go on the hidden layer LHI; otherwise they go
        ' on LA.
        If Verd Then
            If Verd Then
                link1.Layer = LHI.Name
                link3.Layer = LHI.Name
                link2.Layer = LHI.Name
                link4.Layer = LHI.Name
                link6.Layer = LHI.Name
                link5.Layer = LHI.Name
            Else
                link1.Layer = LA.Name
                link3.Layer = LA.Name
                link2.Layer = LA.Name
                link4.Layer = LA.Name
                link6.Layer = LA.Name
                link5.Layer = LA.Name
            End If
        Else
            link1.Layer = LA.Name
            link3.Layer = LA.Name
            link2.Layer = LA.Name
            link4.Layer = LA.Name
            link6.Layer = LA.Name
            link5.Layer = LA.Name
        End If

        ' Only these four designations insert a head drawing. Any other sTxt leaves the block with
        ' only the lines drawn above.
        Select Case sTxt
            Case "DIN 7972 C"
                AcDoc.ActiveLayer = LA
                strSource = Blocksource & "Blech DIN 7972.dwg" 'Blockpfad festlegen und definieren!

                ' The head file is inserted at P1, scaled by Matrix(18) in X and Matrix(17) in Y,
                ' and rotated by W. The active layer is set beforehand, so the reference takes
                ' that layer.
                BlkRef = AcDoc.Blocks.Item(Blk.Name).InsertBlock(P1, strSource, Matrix(18), Matrix(17), 1, W, Reflection.Missing.Value)
            Case "DIN 7973 C"
                If Verd Then
                    AcDoc.ActiveLayer = LHI
                Else
                    AcDoc.ActiveLayer = LA
                End If
                ' For 7973 and 7983, a second "Linse" file is inserted at the same point, and the
                ' active layer is reset to LA before that insertion.
                strSource = Blocksource & "Blech DIN 7973.dwg" 'Blockpfad festlegen und definieren!
                BlkRef = AcDoc.Blocks.Item(Blk.Name).InsertBlock(P1, strSource, Matrix(18), Matrix(17), 1, W, Reflection.Missing.Value)
                AcDoc.ActiveLayer = LA
                strSource = Blocksource & "Blech DIN 7973 Linse.dwg" 'Blockpfad festlegen und definieren!
                BlkRef = AcDoc.Blocks.Item(Blk.Name).InsertBlock(P1, strSource, Matrix(18), Matrix(17), 1, W, Reflection.Missing.Value)
            Case "DIN 7982 C"
                If Verd Then
                    AcDoc.ActiveLayer = LHI
                Else
                    AcDoc.ActiveLayer = LA
                End If
                strSource = Blocksource & "Blech DIN 7982.dwg" 'Blockpfad festlegen und definieren!
                BlkRef = AcDoc.Blocks.Item(Blk.Name).InsertBlock(P1, strSource, Matrix(18), Matrix(17), 1, W, Reflection.Missing.Value)
            Case "DIN 7983 C"
                AcDoc.ActiveLayer = LHI
                strSource = Blocksource & "Blech DIN 7983.dwg" 'Blockpfad festlegen und definieren!
                BlkRef = AcDoc.Blocks.Item(Blk.Name).InsertBlock(P1, strSource, Matrix(18), Matrix(17), 1, W, Reflection.Missing.Value)
                AcDoc.ActiveLayer = LA
                strSource = Blocksource & "Blech DIN 7983 Linse.dwg" 'Blockpfad festlegen und definieren!
                BlkRef = AcDoc.Blocks.Item(Blk.Name).InsertBlock(P1, strSource, Matrix(18), Matrix(17), 1, W, Reflection.Missing.Value)
        End Select
        Linie = AcDoc.Blocks.Item(Blk.Name).AddLine(SourcePt, AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) + 3)) 'Kopfhöhe
        Linie.Layer = LCe.name
        ' Attributes are attached while the definition is still being built, before the reference
        ' below is created from it.
        Attribute_Zuweisen(DefStrecke, Blk)
        '-------------------------------------------------------------------------------------------
        SchraubeBlock = AcDoc.ModelSpace.InsertBlock(InsPt, Blk.Name, 1, 1, 1, 0, Reflection.Missing.Value)
' Normal completion also falls through to this label. There Err.Number is 0 and the function
' simply exits.
errhandler: 'Fehlerkorrektur
        If Err.Number = 0 Then
            Exit Function
        Else
            ' On failure, a system-modal message box reports the error number and description,
            ' then Err is cleared. The function returns without inserting anything further.
            MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal + MsgBoxStyle.Critical, txScrewdesigner & " - Blechschraub_Senkhead")
            Err.Clear()
        End If
    End Function

End Class
