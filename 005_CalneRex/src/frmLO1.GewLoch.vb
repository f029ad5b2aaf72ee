' Places a row of screw-hole symbols in a ZWCAD drawing from the values typed into the form.
' GewLoch first picks layer names from the USERS3 variable or the active layer. It then inserts a
' labelled reference block and an end point, and builds the hole block definition if the drawing
' lacks it. It inserts that block at a start offset and then Teiler more times, using offsets PTw2
' and PTw1 read after each winkel1 call. Every inserted entity is collected in objEnts, which is
' either grouped or left to Bemassung. The remaining handlers list block names and route option
' and combo events to other routines.
Imports ZWCAD
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime
Imports System.Runtime.InteropServices


Partial Public Class frmLO1
    Inherits System.Windows.Forms.Form

    ' Variable declarations

    Structure LayerTyp
        ''' <summary>
        ''' The contour name is written into the MAT attribute of the reference block.
        ''' </summary>
        Dim currLayer As String
        Dim contLayer As String
        Dim centLayer As String
        Dim hiddLayer As String
        Dim hatchLayer As String
        Dim textLayer As String
    End Structure

    ''' <summary>
    ''' MassA and MassB receive the sine and cosine parts computed in BemWinkel.
    ''' </summary>
    Structure RetTyp
        Dim MassA As Double
        Dim MassB As Double
    End Structure

    Function GewLoch()

        On Error GoTo Err_Sub
        Dim SatzMap As Object
        ' "OFF" or an empty value means the layer names come from the active layer; any other text
        ' is used as the layer prefix.
        SatzMap = myDoc.GetVariable("USERS3")
        Dim Layer As LayerTyp
        Dim counter As Object
        ' The run number is kept in USERi1 and raised before use, so counter 7 gives a group
        ' "LR7_" plus a timestamp and leaves 8 stored.
        counter = myDoc.GetVariable("USERi1")
        myDoc.SetVariable("USERi1", counter + 1)
        Dim objLay As ZWCAD.ZcadLayer
        Dim Versuch As Boolean, Aufgebaut As Boolean
        Select Case SatzMap
            Case "OFF", ""
                objLay = myDoc.ActiveLayer
                Layer.currLayer = objLay.Name
                ' A layer starting with "DI" is used for all three roles; otherwise its first two
                ' characters form the prefix, so "AB_WALL" gives "AB_EDGE", "AB_CENT" and
                ' "AB_HIDD".
                If Mid(objLay.Name, 1, 2) = "DI" Then
                    Layer.contLayer = objLay.Name
                    Layer.centLayer = objLay.Name
                    Layer.hiddLayer = objLay.Name
                Else
                    Layer.contLayer = Mid(objLay.Name, 1, 2) & "_EDGE"
                    Layer.centLayer = Mid(objLay.Name, 1, 2) & "_CENT"
                    Layer.hiddLayer = Mid(objLay.Name, 1, 2) & "_HIDD"
                End If
            Case Else 'like text
                objLay = myDoc.ActiveLayer
                Layer.contLayer = SatzMap & "_EDGE"
                Layer.centLayer = SatzMap & "_CENT"
                Layer.hiddLayer = SatzMap & "_HIDD"
        End Select
' The retry in the error handler resumes here, so the layer names it replaced are not chosen
' again.
Start:

        BL_NAME = My.Application.Info.DirectoryPath & "\zp.dwg"

        Teiler = Text4.Text
        ' The selected size is halved into a radius; for "8" DurchM is 4, and text that is not a
        ' number gives 0.
        DurchM = Val(cmbBorhole.Text) / 2
        Abstand = Text1.Text
        Abstand1 = Text2.Text

        ' The two distances give the offset that moves ErsterPunkt to the first hole position
        ' Punkt1.
        winkel1(PT, PT2, Abstand1, Abstand)

        Punkt1(0) = ErsterPunkt(0) + PTw2
        Punkt1(1) = ErsterPunkt(1) + PTw1

        Punkt1(2) = ErsterPunkt(2)

        ' objEnts is reset to one slot and grows by ReDim Preserve for each entity, so it holds
        ' everything this run drew, both for grouping and for deletion on error.
        ReDim objEnts(0)

        objGrp = myDoc.Groups.Add("LR" & counter & "_" & Format(Now, "yyMMddHHmmss"))
        ' Set once the group exists, so the error handler knows it has entities to remove.
        Aufgebaut = True

        Dim TPBlock As ZcadBlockReference
        Dim i As Integer
        Dim vAttr() As Object
        Dim BlkRef As Object

        TPBlock = myDoc.ModelSpace.InsertBlock(ErsterPunkt, "telvovan_def2.dwg", 1, 1, 1, 0)

        vAttr = TPBlock.GetAttributes
        For i = LBound(vAttr) To UBound(vAttr)

            BlkRef = vAttr(i).TagString
            If BlkRef = "PRF" Then
                vAttr(i).TextString = txScrewHole & " M" & cmbBorhole.Text
            ElseIf BlkRef = "MAT" Then
                vAttr(i).TextString = Layer.contLayer
            ElseIf BlkRef = "NAME" Then
                vAttr(i).TextString = objGrp.Name

            End If
        Next

        objEnts(UBound(objEnts)) = TPBlock

        Dim objLayer As ZcadLayer
        ' The reference block and end point share this layer with colour 43.
        objLayer = myDoc.Layers.Add("TELVOVAN_DEF")
        objLayer.color = 43
        TPBlock.Layer = "TELVOVAN_DEF"

        Dim objPoint As ZcadPoint
        objPoint = myDoc.ModelSpace.AddPoint(endPunkt)
        objPoint.Layer = "TELVOVAN_DEF"
        ReDim Preserve objEnts(UBound(objEnts) + 1)
        objEnts(UBound(objEnts)) = objPoint

        Dim BlockName As String
        BlockName = txScrewHole & " M" & cmbBorhole.Text
        Dim tst As Int16
        tst = 0
        ' If a definition with this name already exists, tst becomes 1 and its geometry is reused
        ' instead of being built again.
        For Each BlockNamer In myDoc.Blocks
            If BlockNamer.name = BlockName Then
                tst = 1
            End If
        Next

        ' ------------------------ Einfügen des Bezugsblocks ----------------------------------
        Dim Punkte(2) As Double
        Dim punkt1X(2) As Double
        Dim punkt1Y(2) As Double
        Dim objSchrA As ZcadLine
        Dim objSchrB As ZcadLine

        Dim stPunkt1(2) As Double
        Dim stPunkt2(2) As Double
        Dim ZBlock As Object
        If tst = 0 Then
            Punkte(0) = 0
            Punkte(1) = 0
            Punkte(2) = 0

            ZBlock = myDoc.Blocks.Add(Punkte, BlockName)
            Dim C As ZcadCircle
            ' Radius is 0.85 of DurchM, formatted to one decimal place, so DurchM 4 gives 3.4.
            C = ZBlock.AddCircle(Punkte, Format(DurchM * 0.85, "0.#"))
            C.Layer = "0"

            ' Both centre lines reach 1.4 radii to each side, from -5.6 to 5.6 when DurchM is 4.
            stPunkt1(0) = -1.4 * DurchM
            stPunkt1(1) = 0
            stPunkt1(2) = 0

            stPunkt2(0) = 1.4 * DurchM
            stPunkt2(1) = 0
            stPunkt2(2) = 0

            punkt1X(0) = 0
            punkt1X(1) = -1.4 * DurchM
            punkt1X(2) = 0

            punkt1Y(0) = 0
            punkt1Y(1) = 1.4 * DurchM
            punkt1Y(2) = 0

            Dim A As ZcadArc
            ' Running counterclockwise from pi to pi/2, the hidden arc spans three quarters of the
            ' circle at full radius.
            A = ZBlock.AddArc(Punkte, DurchM, System.Math.PI, System.Math.PI / 2)
            A.Layer = "0"
            A.Linetype = "HIDDEN"

            objSchrA = ZBlock.AddLine(stPunkt1, stPunkt2)
            objSchrA.Layer = "0"
            objSchrA.Linetype = "STRICHPUNKT2"
            objSchrA.LinetypeScale = 0.5

            objSchrB = ZBlock.AddLine(punkt1X, punkt1Y)
            objSchrB.Layer = "0"
            objSchrB.Linetype = "STRICHPUNKT2"
            objSchrB.LinetypeScale = 0.5


        End If

        Dim TPBlockw As Object
        ' First hole, rotated by radWin like all the others.
        TPBlockw = myDoc.ModelSpace.InsertBlock(Punkt1, BlockName, 1, 1, 1, radWin)
        ReDim Preserve objEnts(UBound(objEnts) + 1)
        objEnts(UBound(objEnts)) = TPBlockw

        ' Each position is measured from Punkt1 by a growing distance, not from the previous hole.
        ' With Teiler 3 and T_Mass 50, holes sit at 0, 50, 100 and 150, so Teiler+1 holes in all.
        winkel1(PT, PT2, T_Mass, 0)

        Punkt(0) = Punkt1(0) + PTw2
        Punkt(1) = Punkt1(1) + PTw1


        Punkt(2) = Punkt1(2)
        Dim i2 As Object
        Dim T_Massw As Object
        T_Massw = T_Mass
        For i2 = 1 To Teiler
            TPBlockw = myDoc.ModelSpace.InsertBlock(Punkt, BlockName, 1, 1, 1, radWin)
            ReDim Preserve objEnts(UBound(objEnts) + 1)
            objEnts(UBound(objEnts)) = TPBlockw
            T_Massw = T_Massw + T_Mass

            winkel1(PT, PT2, T_Massw, 0)

            Punkt(0) = Punkt1(0) + PTw2
            Punkt(1) = Punkt1(1) + PTw1

            Punkt(2) = Punkt1(2)

        Next
        ' When checked, Bemassung runs and the entities are not added to the group here.
        If Check1.CheckState = CheckState.Checked Then
            'Ausgabe des Maßbilds

            Bemassung()
        Else
            objGrp.AppendItems(objEnts)
        End If
' Normal completion also falls through to this label, with Err.Number 0, which closes the form.
Err_Sub:
        Select Case Err.Number
            Case 0
                Close()

            ' For this error code what this run drew is removed, the three layer names fall back
            ' to the active layer's name and the whole drawing step is run again once from Start;
            ' a second failure is shown.
            Case -2145386476
                If Aufgebaut Then
                    For Each ent As Object In objEnts
                        If Not ent Is Nothing Then ent.Delete()
                    Next
                    objGrp.Delete()
                    Aufgebaut = False
                End If
                ' ZBlock is set only when the definition was created in this run, so an existing
                ' definition is kept.
                If Not ZBlock Is Nothing Then
                    ZBlock.Delete()
                    ZBlock = Nothing
                End If
                ' Versuch is local and keeps its value across Resume, so the retry happens at most
                ' once.
                If Not Versuch Then
                    Versuch = True
                    Layer.contLayer = objLay.Name
                    Layer.centLayer = objLay.Name
                    Layer.hiddLayer = objLay.Name
                    Err.Clear()
                    Resume Start
                End If
                MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, MsgTitel)
                Err.Clear()

            Case Else
                MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, MsgTitel)
                Err.Clear()
        End Select
        ' Every path returns Nothing.
        Return Nothing
    End Function
    ''' <summary>
    ''' Splits length C by the angle of ErsterPunkt to endPunkt; C 10 at 30 degrees gives MassA 5
    ''' and MassB about 8.66.
    ''' </summary>
    Private Sub BemWinkel(ByRef C As Double)

        ' -------- Definition Winkelfunktionen ----------------------------------------
        Dim ab As Object

        ab = myDoc.Utility.AngleFromXAxis(ErsterPunkt, endPunkt)

        ABMass.MassA = C * System.Math.Sin(ab)
        ABMass.MassB = C * System.Math.Cos(ab)


    End Sub

    ''' <summary>
    ''' Fills Combo1 with block names, skipping those starting with "*", and selects the first name
    ''' if there is one.
    ''' </summary>
    Private Sub BlkInDwg()

        ' Blöcke in *.dwg auflisten

        Dim BlkRef As Object
        Combo1.Items.Clear()
        For Each BlkRef In myDoc.Blocks
            If Not Mid(BlkRef.Name, 1, 1) = "*" Then
                Combo1.Items.Add(BlkRef.Name)
            End If
        Next
        If Combo1.Items.Count > 0 Then
            Combo1.Text = Combo1.Items.Item(0).ToString
        End If
    End Sub

    ''' <summary>
    ''' Typing in Text6 selects option 0, while picking a bore size selects option 1.
    ''' </summary>
    Private Sub Text6_TextChanged(sender As System.Object, e As System.EventArgs) Handles Text6.TextChanged

        _Option1_0.Checked = True
    End Sub

    Private Sub cmbBorhole_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbBorhole.SelectedIndexChanged

        _Option1_1.Checked = True


    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both checking and unchecking, so the shared routine runs twice when
    ''' the choice moves between these two buttons.
    ''' </summary>
    Private Sub Option2_0_Changed(sender As System.Object, e As System.EventArgs) Handles _Option2_0.CheckedChanged
        Option2_0_CheckedChanged()
    End Sub

    Private Sub Option2_1_Changed(sender As System.Object, e As System.EventArgs) Handles _Option2_1.CheckedChanged
        Option2_0_CheckedChanged()
    End Sub

    Private Sub Option1_1_Changed(sender As System.Object, e As System.EventArgs) Handles _Option1_1.CheckedChanged
        Option1_CheckedChanged()
    End Sub

    Private Sub Option1_0_Changed(sender As System.Object, e As System.EventArgs) Handles _Option1_0.CheckedChanged
        Option0_CheckedChanged()
    End Sub

    Private Sub Option1_3_Changed(sender As System.Object, e As System.EventArgs) Handles _Option1_3.CheckedChanged
        Option3_CheckedChanged()
    End Sub

    Private Sub Option1_2_Changed(sender As System.Object, e As System.EventArgs) Handles _Option1_2.CheckedChanged
        Option2_CheckedChanged()
    End Sub
End Class
