' Draws a countersunk sheet-metal screw as a new block definition in the active BricsCAD document
' and inserts it into model space. Blechschraub_Senkhead fills a Scdef record from the head text
' and the Matrix row. It builds outline points by polar offsets from Pt1 along angle W, draws one
' half of the outline and mirrors each line across Pt1–Pt2, and picks layers from Verd. It then
' inserts head geometry from a DWG chosen by the DIN designation, writes the record to the block
' with Attribute_Zuweisen and stores the model-space reference in SchraubeBlock.
Imports System.Globalization.CultureInfo

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

#Region "#################  Senkkopf  #################"

    ''' <summary>
    ''' Always returns Nothing; the useful result is SchraubeBlock. Any failure jumps to Err_, which
    ''' shows a message box and returns, leaving a block definition created up to that point in the
    ''' drawing without a reference.
    ''' </summary>
    Function Blechschraub_Senkhead(ByRef Pt1 As Object, ByRef Pt2 As Object,
                                   ByRef W As Double, ByRef Verd As Boolean,
                                   ByRef Ueberstand As Double, ByRef Matrix As Object) As Object

        Dim a As Short
        Dim histfine, LayCe, scr_tab,
            Pt2n, Pt1a, Pt1b, Pt1i, Pt1c, Pt1d, Pt1e, Pt1h, Pt1f, Pt1g, Pt1j As Object
        Dim mirL1, mirL2, mirL3, mirL4, mirL5, mirL8,
            hor1, hor2, hor3, ver1, ver2, ver3, verH As BricscadDb.AcadLine
        Dim LayS, LayH, LayC, LayHa As BricscadDb.AcadLayer

        Dim Pfad As String
        Dim HalfVerd As Boolean
        Dim Scs As Scdef
        Dim Bl2 As BricscadDb.AcadBlock
        Dim BlRef As BricscadDb.AcadBlockReference
        Dim Blockname As String
        Dim findex As Object = Nothing  '21032016
        Dim BasePt(2) As Double
        Dim Pt0(2) As Double

        Scs = Nothing

        On Error GoTo Err_

        LayS = Layer("S", "E")
        LayH = Layer("S", "HI")
        LayC = Layer("S", "C")
        LayHa = Layer("S", "HA")
        LayCe = Layer("S", "Ce")
        scr_tab = Tab_SC.Text
        Dim sScr As String = Text_Kopf.Text
        Scs.sTxt = sScr
        ' If the head text has no "DIN", InStr gives 0 and Mid with start 0 raises an error,
        ' ending in Err_. Otherwise sScr keeps the text from "DIN" onward, e.g. "Senkkopf DIN 7982
        ' C" becomes "DIN 7982 C", which the Select Case below must match exactly.
        Dim position As Short = InStr(1, sScr, "DIN")
        sScr = Mid(sScr, position)
        Scs.sDIN = sScr

        ' Steel is written as "Stahl" plus Matrix(11) when that value is present and non-empty;
        ' any other Matrix(19) value is used as the material text unchanged.
        If Matrix(19) = "St" Then  '03072015
            If Not IsNothing(Matrix(11)) Then  '05072015
                If Not Matrix(11).ToString = "" Then
                    Scs.sMat = "Stahl " & Matrix(11)
                Else
                    Scs.sMat = "Stahl"
                End If
            Else
                Scs.sMat = "Stahl"
            End If
        Else
            Scs.sMat = Matrix(19)
        End If
        Scs.sBN = Matrix(2)
        Scs.sD = Matrix(3)
        Scs.sL = Matrix(14)
        Scs.sOberf = Matrix(20)
        Scs.sTab = scr_tab
        Scs.sü = Ueberstand

        ' Fix(Timer) adds whole seconds since midnight and Nummer a counter, so repeated designs
        ' with the same size and material get different block names.
        Blockname = "SC_SC_" & sScr & "_" & Matrix(3) & "_" _
                    & Matrix(14) & "_" & Scs.sMat & "_" & Scs.sOberf _
                    & "_" & Fix(Timer) & "_" & Nummer
        Scs.sName = Blockname

        HalfVerd = False

        ' Pt2n lies Matrix(18) along W from Pt1; head geometry and the inserted DWG blocks are
        ' anchored there.
        Pt2n = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(18)) '30102014

        Pt1a = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14)) '19062013
        Pt1b = Pt2
        Pt1c = AcDoc.Utility.PolarPoint(Pt2n, W + PI / 2, Matrix(4) / 2)
        Pt1d = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) - Matrix(49)) '30102014

        If HalfVerd = False Then
            ' Worked case: Matrix(14)=20, Matrix(49)=2, Matrix(3)=4, Matrix(4)=3 puts Pt1i at 20 -
            ' 2/4*3 = 18.5 from Pt1. The Else branch is not reached here because HalfVerd is set
            ' False just above.
            Pt1i = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) - Matrix(49) / Matrix(3) * Matrix(4))
        Else
            Pt1i = Pt1a
        End If

        Pt1e = AcDoc.Utility.PolarPoint(Pt1b, W + PI / 2, Matrix(4) / 2)

        Pt1h = AcDoc.Utility.PolarPoint(Pt1i, W + PI / 2, Matrix(4) / 2)

        ' With Matrix(3)=4 and Matrix(4)=3, Pt1f is 0.5 along W past Pt2n and 2 to the side,
        ' joining the head edge to the thread outline.
        Pt1f = AcDoc.Utility.PolarPoint(AcDoc.Utility.PolarPoint(Pt2n, W, (Matrix(3) - Matrix(4)) / 2), W + PI / 2, Matrix(3) / 2) '30102014

        Pt1g = AcDoc.Utility.PolarPoint(Pt1b, W + PI / 2, Matrix(3) / 2) '30102014

        Pt1j = AcDoc.Utility.PolarPoint(Pt1d, W + PI / 2, Matrix(3) / 2)

        ' The block base point equals Pt1 and all geometry uses absolute coordinates, so inserting
        ' at BasePt with scale 1 and rotation 0 puts the screw exactly where it was drawn.
        For a = 0 To 2
            BasePt(a) = Pt1(a)
        Next

        histfine = AcDoc.Utility.PolarPoint(Pt2n, W + PI, Matrix(18) + 3)

        Bl2 = AcDoc.Blocks.Add(BasePt, Blockname)

        ver1 = AcDoc.Blocks.Item(Bl2.Name).AddLine(Pt1a, Pt1h)
        ' Each line is drawn on one side only, and Mirror across Pt1–Pt2 makes its partner on the
        ' other side, so every layer change below must cover both lines.
        mirL1 = ver1.Mirror(Pt1, Pt2)

        hor2 = AcDoc.Blocks.Item(Bl2.Name).AddLine(Pt1h, Pt1j)
        mirL2 = hor2.Mirror(Pt1, Pt2)

        hor3 = AcDoc.Blocks.Item(Bl2.Name).AddLine(Pt1g, Pt1j)
        mirL3 = hor3.Mirror(Pt1, Pt2)

        ' With Verd, the line starts at Pt1e at Pt2; otherwise it starts at Pt1c, level with Pt2n.
        If Verd = False Then
            ver2 = AcDoc.Blocks.Item(Bl2.Name).AddLine(Pt1c, Pt1h)
            mirL4 = ver2.Mirror(Pt1, Pt2)
        Else
            ver2 = AcDoc.Blocks.Item(Bl2.Name).AddLine(Pt1e, Pt1h)
            mirL4 = ver2.Mirror(Pt1, Pt2)
        End If

        ' This line pair goes on LayHa whatever Verd is.
        ver2.Layer = LayHa.Name
        mirL4.Layer = LayHa.Name

        verH = AcDoc.Blocks.Item(Bl2.Name).AddLine(Pt1f, Pt1g)
        mirL8 = verH.Mirror(Pt1, Pt2)

        ver3 = AcDoc.Blocks.Item(Bl2.Name).AddLine(AcDoc.Utility.PolarPoint(Pt2n, W + PI / 2, Matrix(17) / 4), Pt1f)
        ' This assignment is overwritten by the Verd branch just below.
        ver3.Layer = LayH.Name
        mirL5 = ver3.Mirror(Pt1, Pt2)
        mirL5.Layer = LayH.Name

        If Verd Then
            verH.Layer = LayH.Name
            ver3.Layer = LayH.Name
            mirL8.Layer = LayH.Name
            mirL5.Layer = LayH.Name
        Else
            verH.Layer = LayS.Name
            ver3.Layer = LayS.Name
            mirL8.Layer = LayS.Name
            mirL5.Layer = LayS.Name
        End If

        If Verd Then
            If Verd Then
                ver1.Layer = LayH.Name
                mirL1.Layer = LayH.Name
                hor2.Layer = LayH.Name
                mirL2.Layer = LayH.Name
                hor3.Layer = LayH.Name
                mirL3.Layer = LayH.Name
            Else
                ver1.Layer = LayS.Name
                mirL1.Layer = LayS.Name
                hor2.Layer = LayS.Name
                mirL2.Layer = LayS.Name
                hor3.Layer = LayS.Name
                mirL3.Layer = LayS.Name
            End If
        Else
            ver1.Layer = LayS.Name
            mirL1.Layer = LayS.Name
            hor2.Layer = LayS.Name
            mirL2.Layer = LayS.Name
            hor3.Layer = LayS.Name
            mirL3.Layer = LayS.Name
        End If

        ' Only these four exact designations insert head geometry; any other value leaves the
        ' block with the drawn lines and centre line only. InsertBlock takes the active layer, so
        ' ActiveLayer is set before each insert.
        Select Case sScr
            Case "DIN 7972 C"

                AcDoc.ActiveLayer = LayS
                Pfad = Blocksource & "Blech DIN 7972.dwg"

                BlRef = AcDoc.Blocks.Item(Bl2.Name).InsertBlock(
                                Pt2n, Pfad, Matrix(18), Matrix(17), 1,
                                W)
            Case "DIN 7973 C"

                If Verd Then
                    AcDoc.ActiveLayer = LayH
                Else
                    AcDoc.ActiveLayer = LayS
                End If

                Pfad = Blocksource & "Blech DIN 7973.dwg"

                BlRef = AcDoc.Blocks.Item(Bl2.Name).InsertBlock(
                                Pt2n, Pfad, Matrix(18), Matrix(17), 1,
                                W)

                ' The second "Linse" part always goes on LayS, even when Verd put the first part
                ' on LayH.
                AcDoc.ActiveLayer = LayS

                Pfad = Blocksource & "Blech DIN 7973 Linse.dwg"

                BlRef = AcDoc.Blocks.Item(Bl2.Name).InsertBlock(
                                Pt2n, Pfad, Matrix(18), Matrix(17), 1,
                                W)
            Case "DIN 7982 C"

                If Verd Then
                    AcDoc.ActiveLayer = LayH
                Else
                    AcDoc.ActiveLayer = LayS
                End If

                Pfad = Blocksource & "Blech DIN 7982.dwg"

                BlRef = AcDoc.Blocks.Item(Bl2.Name).InsertBlock(
                                Pt2n, Pfad, Matrix(18), Matrix(17), 1,
                                W)

            Case "DIN 7983 C"

                If Verd Then
                    AcDoc.ActiveLayer = LayH
                Else
                    AcDoc.ActiveLayer = LayS
                End If
                Pfad = Blocksource & "Blech DIN 7983.dwg"

                BlRef = AcDoc.Blocks.Item(Bl2.Name).InsertBlock(
                                Pt2n, Pfad, Matrix(18), Matrix(17), 1,
                                W)

                AcDoc.ActiveLayer = LayS
                Pfad = Blocksource & "Blech DIN 7983 Linse.dwg"

                BlRef = AcDoc.Blocks.Item(Bl2.Name).InsertBlock(Pt2n, Pfad, Matrix(18), Matrix(17),
                                1, W)

        End Select

        ' The centre line runs from 3 units before Pt1 to 3 units past the point Matrix(14) along
        ' W.
        hor1 = AcDoc.Blocks.Item(Bl2.Name).AddLine(histfine, AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) + 3))
        hor1.Layer = LayCe.Name

        ' Attributes must be attached to the definition before the model-space reference below is
        ' created from it.
        Attribute_Zuweisen(Scs, Bl2)

        Me.SchraubeBlock = AcDoc.ModelSpace.InsertBlock(BasePt, Bl2.Name, 1, 1, 1, 0)
        Return Nothing

Err_:
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, _
                txScrewdesigner & " - Blechschraub_Senkhead")
        Err.Clear()
        Return Nothing

    End Function

#End Region

End Class
