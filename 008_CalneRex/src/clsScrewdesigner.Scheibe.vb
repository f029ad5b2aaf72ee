' Draws one washer for position Nr (1–4) into the CAD document as a named block, holding a
' rectangular outline and hole, attributes and, for some DIN types, an inserted spring-washer
' drawing, then places that block in model space. Positions 1 and 2 sit at Pt1 and positions 3 and
' 4 at Pt2, turned the other way. Positions 2 and 4 are shifted by the distance typed into D1 or
' D3. When Muttertest returns True, or the name matches a name an earlier position wrote into the
' Blockname text boxes, building is skipped and the existing block is placed with its attribute 9
' set to Nr. Any runtime error ends in a message box.
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

#Region "******************************************* ZS ******************************************************************************************"

    Public Sub Scheibe(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Nr As Short, ByRef Matrix As Object)
        Dim s As String = ""

        Dim oScheibe As Object
        Dim SB_Scheibe As Object
        Dim ON_LayerC As GcadVbaLib.GcadLayer
        Dim ON_LayerCL As GcadVbaLib.GcadLayer
        Dim ON_LayerHI As GcadVbaLib.GcadLayer
        Dim ON_LayerHA As GcadVbaLib.GcadLayer
        Dim matname As String
        Dim Abstand_M_S As Double
        Dim X_S(11) As Double
        Dim X_H(11) As Double
        Dim PLS As GcadVbaLib.GcadPolyline
        Dim Ha As GcadVbaLib.GcadPolyline
        Dim neuBlock As GcadVbaLib.GcadBlock = Nothing
        Dim BlockName As String = ""
        Dim SH As SHdef = New SHdef()
        Dim iDin As Object

        ' Every runtime error below, including failed text-to-number conversions, jumps to L13,
        ' which reports it and leaves the sub.
        On Error GoTo L13

        ON_LayerC = Layer("C", "E", Nr)
        ON_LayerHI = Layer("C", "HI", Nr)
        ON_LayerCL = Layer("C", "C", Nr)
        ON_LayerHA = Layer("C", "HA", Nr)
        matname = Mid(Matrix(3), 2)

        ' An Nr outside 1–4 leaves s empty, the offset 0 and neuBlock Nothing, so neuBlock.Name
        ' further down raises an error that L13 reports.
        Select Case Nr
            Case 1
                s = tab_So1.Text
                Abstand_M_S = 0
            Case 2
                s = tab_So2.Text
                Abstand_M_S = Convert.ToDouble(D1.Text)
            Case 3
                s = tab_Su1.Text
                Abstand_M_S = 0
            Case 4
                s = tab_Su2.Text
                Abstand_M_S = Convert.ToDouble(D3.Text)
        End Select

        ' Short material codes become the full names used in block names and attributes; any other
        ' code passes through unchanged.
        Select Case Matrix(19)
            Case "St"
                SH.sMat = "Stahl"
            Case "PA"
                SH.sMat = "Polyamid"
            Case "Al"
                SH.sMat = "Aluminium"
            Case "Ms"
                SH.sMat = "Messing"
            Case "FSt"
                SH.sMat = "Federstahl"
            Case Else
                SH.sMat = Matrix(19)
        End Select
        'Attributwerte
        'Blockname
        Select Case Nr
            ' The block name joins tab text, Matrix(3), material, Matrix(20) and Nummer, e.g.
            ' "SC_SH_" & "A" & "_" & "M8" & "_" & "Stahl" & "_" & "verzinkt" & "_" & 5 gives
            ' "SC_SH_A_M8_Stahl_verzinkt_5".
            Case 1
                BlockName = "SC_SH_" & Text_S_o1.Text & "_" & Matrix(3) & "_" & SH.sMat & "_" & Matrix(20) & "_" & Nummer
                Blockname1.Text = BlockName
                If Muttertest(BlockName) Then GoTo L12
                neuBlock = AcDoc.Blocks.Add(Pt1, BlockName)
                SH.sTxt = Text_S_o1.Text
            Case 2
                BlockName = "SC_SH_" & Text_S_o2.Text & "_" & Matrix(3) & "_" & SH.sMat & "_" & Matrix(20) & "_" & Nummer
                Blockname2.Text = BlockName
                SH.sTxt = Text_S_o2.Text
                If Muttertest(BlockName) Then GoTo L12
                ' The check against Blockname1 only finds a match if position 1 has already
                ' written its name in this run, so positions should be drawn in order 1 to 4.
                If BlockName = Blockname1.Text Then GoTo L12
                neuBlock = AcDoc.Blocks.Add(Pt1, BlockName)
            Case 3
                BlockName = "SC_SH_" & Text_S_u1.Text & "_" & Matrix(3) & "_" & SH.sMat & "_" & Matrix(20) & "_" & Nummer
                SH.sTxt = Text_S_u1.Text
                Blockname3.Text = BlockName
                If Muttertest(BlockName) Then GoTo L12
                If BlockName = Blockname1.Text Or BlockName = Blockname2.Text Then GoTo L12
                ' Lower positions take Pt2 as the block base point, so their geometry is moved to
                ' Pt2 after it is drawn.
                neuBlock = AcDoc.Blocks.Add(Pt2, BlockName)
            Case 4
                BlockName = "SC_SH_" & Text_S_u2.Text & "_" & Matrix(3) & "_" & SH.sMat & "_" & Matrix(20) & "_" & Nummer
                SH.sTxt = Text_S_u2.Text
                Blockname4.Text = BlockName
                If Muttertest(BlockName) Then GoTo L12
                If BlockName = Blockname1.Text Or BlockName = Blockname2.Text Or BlockName = Blockname3.Text Then GoTo L12
                neuBlock = AcDoc.Blocks.Add(Pt2, BlockName)
        End Select


        ' Falls back to Matrix(20) for the surface, and to "ohne Behandlung" when that is empty
        ' too.
        If SH.sOberf = "" Then
            SH.sOberf = Matrix(20)
            If Matrix(20).ToString = "" Then
                SH.sOberf = "ohne Behandlung"
            End If
        End If
        SH.sBN = Matrix(2)
        SH.sD = Matrix(3)
        ' Keeps the tab text from its first "DIN" onward.
        SH.sDIN = Mid(SH.sTxt, InStr(1, SH.sTxt, "DIN"))
        SH.sName = BlockName
        SH.SNR = Nr
        SH.sS = Matrix(23)
        SH.sTab = s

        '*************************** Zeichnen der Scheibe  ******************************
        X_S(0) = Pt1(0) + Matrix(22) / 2
        ' X_S holds four x,y,z corners of a rectangle Matrix(22) wide, centred on Pt1's x, from
        ' Pt1's y up by Matrix(23); e.g. Pt1=(0,0), 16 and 1.6 give (8,0), (8,1.6), (-8,1.6),
        ' (-8,0).
        X_S(1) = Pt1(1)
        X_S(2) = 0
        X_S(3) = X_S(0)
        X_S(4) = Pt1(1) + Matrix(23)
        X_S(5) = 0
        X_S(6) = Pt1(0) - Matrix(22) / 2
        X_S(7) = Pt1(1) + Matrix(23)
        X_S(8) = 0
        X_S(9) = Pt1(0) - Matrix(22) / 2
        X_S(10) = Pt1(1)
        X_S(11) = 0

        ' The hole uses the same height but the narrower or wider width Matrix(21).
        X_H(0) = Pt1(0) + Matrix(21) / 2
        X_H(1) = Pt1(1)
        X_H(2) = 0
        X_H(3) = X_H(0)
        X_H(4) = Pt1(1) + Matrix(23)
        X_H(5) = 0
        X_H(6) = Pt1(0) - Matrix(21) / 2
        X_H(7) = Pt1(1) + Matrix(23)
        X_H(8) = 0
        X_H(9) = Pt1(0) - Matrix(21) / 2
        X_H(10) = Pt1(1)
        X_H(11) = 0
        ' Both polylines go into the new block's definition, not into model space.
        PLS = AcDoc.Blocks.Item(neuBlock.Name).AddPolyline(X_S)
        Ha = AcDoc.Blocks.Item(neuBlock.Name).AddPolyline(X_H)



        If Nr < 3 Then
            PLS.Layer = ON_LayerC.Name
            PLS.Closed = True


            Ha.Layer = ON_LayerHI.Name
            Ha.Closed = True
        End If

        ' Lower washers are built at Pt1 like upper ones and then shifted by Pt2 minus Pt1, so
        ' they line up with the Pt2 base point of their block.
        If Nr > 2 Then
            PLS.Closed = True
            Ha.Closed = True
            PLS.Layer = ON_LayerC.Name
            PLS.Closed = True
            PLS.Move(Pt1, Pt2)
            Ha.Layer = ON_LayerHI.Name
            Ha.Closed = True
            Ha.Move(Pt1, Pt2)
        End If

        ' Attributes must be added before the block is inserted below, so the reference picks them
        ' up.
        Attribute_Zuweisen_Sh(SH, neuBlock)


        Dim sblock As String
        ' The spring-washer drawing is loaded from the Blocksource folder.
        sblock = Blocksource & "Federring.dwg"
        Select Case Nr
            Case 1
                ' Upper washers are rotated W + π/2, lower ones W − π/2, so the two sides face
                ' each other.
                Scheibe1Block = AcDoc.ModelSpace.InsertBlock(Pt1, neuBlock.Name, 1, 1, 1, W + Math.PI / 2)

                s = Text_S_o1.Text
                iDin = InStr(1, s, "DIN")
                s = Mid(s, iDin)
                AcDoc.ActiveLayer = ON_LayerC
                ' Only the listed DIN types get the spring-washer drawing, scaled by Matrix(23) in
                ' x and y and added inside the washer's own block definition.
                Select Case s
                    Case "DIN 127 A", "DIN 127 B", "DIN 128 A", "DIN 128 B"
                        oScheibe = AcDoc.Blocks.Item(Scheibe1Block.Name).InsertBlock(Pt1, (sblock), Matrix(23), Matrix(23), 1, Math.PI / 2)
                End Select


            Case 2
                ' Position 2 lies Abstand_M_S from Pt1 in direction W + π; with W = 0 and D1 = 20
                ' it sits 20 units toward negative x.
                Scheibe2Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt1, W + Math.PI, Abstand_M_S), neuBlock.Name, 1, 1, 1, W + Math.PI / 2)
                s = Text_S_o2.Text
                iDin = InStr(1, s, "DIN")
                s = Mid(s, iDin)
                AcDoc.ActiveLayer = ON_LayerC
                Select Case s
                    Case "DIN 127 A", "DIN 127 B", "DIN 128 A", "DIN 128 B"
                        oScheibe = AcDoc.Blocks.Item(Scheibe2Block.Name).InsertBlock(Pt1, (sblock), Matrix(23), Matrix(23), 1, Math.PI / 2)
                End Select

            Case 3
                Scheibe3Block = AcDoc.ModelSpace.InsertBlock(Pt2, neuBlock.Name, 1, 1, 1, -Math.PI / 2 + W)


                s = Text_S_u1.Text
                iDin = InStr(1, s, "DIN")
                s = Mid(s, iDin)
                AcDoc.ActiveLayer = ON_LayerC
                Select Case s
                    Case "DIN 127 A", "DIN 127 B", "DIN 128 A", "DIN 128 B"
                        oScheibe = AcDoc.Blocks.Item(Scheibe3Block.Name).InsertBlock(Pt2, (sblock), Matrix(23), Matrix(23), 1, Math.PI / 2)
                End Select

            Case 4
                ' Position 4 is offset from Pt2 in direction W, opposite to position 2's offset
                ' from Pt1.
                Scheibe4Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt2, W, Abstand_M_S), neuBlock.Name, 1, 1, 1, -Math.PI / 2 + W)


                s = Text_S_u2.Text
                iDin = InStr(1, s, "DIN")
                s = Mid(s, iDin)
                AcDoc.ActiveLayer = ON_LayerC
                Select Case s
                    Case "DIN 127 A", "DIN 127 B", "DIN 128 A", "DIN 128 B"
                        oScheibe = AcDoc.Blocks.Item(Scheibe4Block.Name).InsertBlock(Pt2, (sblock), Matrix(23), Matrix(23), 1, Math.PI / 2)
                End Select
        End Select
        ' Without this exit, the reuse code at L12 would insert a second copy.
        Exit Sub

' Reuse path: the existing block is placed with the same point and rotation rules, and only
' attribute 9 is changed, to the position number; the block needs at least ten attributes.
L12:
        Select Case Nr
            Case 1
                Scheibe1Block = AcDoc.ModelSpace.InsertBlock(Pt1, BlockName, 1, 1, 1, W + Math.PI / 2)

                SB_Scheibe = Scheibe1Block.GetAttributes()
                SB_Scheibe(9).TextString = "1"

            Case 2
                Scheibe2Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt1, W + Math.PI, Abstand_M_S), BlockName, 1, 1, 1, W + Math.PI / 2)
                SB_Scheibe = Scheibe2Block.GetAttributes()
                SB_Scheibe(9).TextString = "2"

            Case 3
                Scheibe3Block = AcDoc.ModelSpace.InsertBlock(Pt2, BlockName, 1, 1, 1, -Math.PI / 2 + W)

                SB_Scheibe = Scheibe3Block.GetAttributes()
                SB_Scheibe(9).TextString = "3"

            Case 4
                Scheibe4Block = AcDoc.ModelSpace.InsertBlock(AcDoc.Utility.PolarPoint(Pt2, W, Abstand_M_S), BlockName, 1, 1, 1, -Math.PI / 2 + W)
                SB_Scheibe = Scheibe4Block.GetAttributes()
                SB_Scheibe(9).TextString = "4"

        End Select
        Exit Sub

L13:
        ' Error 3021 is reported as bad input data, and any other error as its number and
        ' description in a modal message box titled with txScrewdesigner.
        Select Case Err.Number
            Case 3021
                MsgBox("Fehler in den Eingabedaten, Zeichnen nicht möglich!")
                Err.Clear()
            Case 0
                Exit Sub
            Case Else
                MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Scheibe")
                Err.Clear()
        End Select

    End Sub

#End Region

End Class
