' Builds a glazing block in the CAD drawing from a selected polyline and drives the glazing form
' that gathers the profile data for it. DrawGlazeView measures the polyline, picks an unused block
' name from a counter kept in the USERi1 system variable, and moves the outline to the origin. It
' then adds the outline, a copy of it and two helper inserts to the new definition, inserts that
' block back at the polyline's place, and attaches label attributes. The left and right profile
' buttons read the view twist and let the user pick profiles. Their database values or fixed
' defaults fill the text boxes, and the glazing bead field takes whatever height remains. The OK,
' New and Save buttons use their own caption text as state to switch between drawing, editing and
' deleting user glass entries.
Imports CalneRex.Trigo
Imports CalneRex.basInit
Imports CalneRex.ModConstants.AcLayer
Imports GrxCAD.DatabaseServices
Imports GrxCAD.ApplicationServices
Imports GrxCAD.EditorInput
Imports GrxCAD.Geometry
Imports GrxCAD.Runtime

Partial Public Class clsGlazing
    Inherits System.Windows.Forms.UserControl

    '/// True, when database servers properties have been changed but not fixed with 
    '/// btnOK


    Public Sub DrawGlazeView(ByVal GlazeName As String, ByVal GlDim As String, ByVal Pline As Polyline, Optional ByVal Layer As String = "GL_HIDD")
        Dim xPrfBr As Double
        Dim xPrfHo As Double


        Dim xPrf As String = "0"
        Dim xProString As String = ""
        Dim xBlockId As BlockReference
        Dim objs As DBObjectCollection
        Dim ext1 As Extents3d
        Dim txNewBlock As String
        Dim Name As String
        Dim txProf As String
        Dim txBreite As String
        Dim txFormBreite As String
        Dim txHoehe As String
        Dim xPt As Point3d

        Dim xxP(2) As Double
        Dim xPP As Point3d

        Dim pt1 As Point3d
        Dim pt2 As Point3d
        Dim ptEmpty As Point3d
        Dim Btr As BlockTableRecord

        xxP(0) = 0
        xxP(1) = 0
        xxP(2) = 0
        ext1 = Pline.GeometricExtents
        pt1 = ext1.MinPoint
        pt2 = ext1.MaxPoint
        ' The X extent goes into xPrfHo and the Y extent into xPrfBr, each rounded to 2 places.
        ' For example, extents from (10,20) to (35.456,32) give xPrfHo = 25.46 and xPrfBr = 12.
        xPrfHo = Math.Round(pt2.Coordinate(0) - pt1.Coordinate(0), 2)
        xPrfBr = Math.Round(pt2.Coordinate(1) - pt1.Coordinate(1), 2)

        ' The USERi1 drawing variable acts as a running counter for block names: the current value
        ' is used for this name and the value plus one is written back at once.
        xProString = CStr(Application.GetSystemVariable("USERi1"))
        SetVariable("USERi1", CStr(CDbl(xProString) + 1))

        ' TDUUPDATE is rounded to a whole number and becomes the second part of the name, so names
        ' read "GL<counter>_<number>".
        xPrf = Math.Round(Application.GetSystemVariable("TDUUPDATE"), 0).ToString

        Name = "GL" & xProString & "_" & xPrf

        '+++ Check, ob neuer Block weiterhin existiert, ansonsten Schleife
        For i1 As Integer = 0 To 100000
            ' Each time the name is already taken, the counter goes up by one and is written back,
            ' until a free name is found or the loop count runs out.
            If IsBlockExist(Name) Then
                xProString = CDbl(xProString) + 1
                Name = "GL" & xProString & "_" & xPrf
                SetVariable("USERI1", xProString)
            Else
                Exit For
            End If
        Next
        '--- Ende

        Debug.Print("1: " & Name)
        xPt = ConvertDoubleToPoint3D(xxP)
        ' The empty definition must exist before AddObjectsToBlock fills it and before InsertBlock
        ' places it further down.
        Btr = CreateBlock(xPt, Name, True)
        Debug.Print("2: " & Name)

        Dim objHatch As Polyline
        Dim dx As Double = 1.0
        Dim border As Double = 0.7

        '+++ PolyLine auf Position
        xPP = ConvertDoubleToPoint3D(xxP)

        ' The polyline is shifted so its lower-left extent corner sits at the block origin. The
        ' later insert at pt1 then puts the finished block back where the outline was drawn.
        basCADComDotNET.Move(Pline, pt1, xPP)
        '--- Ende

        objs = New DBObjectCollection
        '+++ Pline zweimal kopieren HIDDEN  + HATCH
        objs.Add(Pline)

        Dim hs1 As New Dictionary(Of String, String)()
        hs1.Add("Layer", "TELVOVAN_DEF")
        hs1.Add("Linetype", "Continuous")
        ' The original outline stays on TELVOVAN_DEF with a Continuous linetype inside the block.
        UpdatePolyline(Pline, hs1)

        ' The copy goes on layer 0 with ByBlock linetype, so it follows the layer and linetype of
        ' each insert. The original keeps TELVOVAN_DEF and Continuous.
        objHatch = CType(Copy(Pline, ptEmpty, ptEmpty, "$$"), Polyline)
        Dim hs2 As New Dictionary(Of String, String)()
        hs2.Add("Layer", "0")
        hs2.Add("Linetype", "ByBlock")
        UpdatePolyline(objHatch, hs2)

        objs.Add(objHatch)
        '--- Ende

        '+++ Block definitions
        Try
            ' A TELVOVAN_DEF insert at the origin carries the glass data as attributes. If it
            ' fails, a message is shown and only this insert is left out of the block.
            xBlockId = InsertBlock("TELVOVAN_DEF2.dwg", xPt, "TELVOVAN_DEF", dx, 0.0)

            ' werte ueber attribut dem eigentlichen objekt zuweisen
            Dim hs As New Dictionary(Of String, String)()
            hs.Add("MAT", Layer)
            hs.Add("NAME", Name)
            ' THICK receives the X extent and RAD the Y extent, as text, in that crossed order.
            hs.Add("THICK", xPrfHo.ToString)
            hs.Add("RAD", xPrfBr.ToString)
            hs.Add("MI", "0.0")
            hs.Add("PRF", GlazeName)

            hs.Add("ATT1", "0.0")
            hs.Add("ATT2", "0.0")
            hs.Add("AXIS", "0.0")
            hs.Add("STK", "1")
            UpdateAttributes(xBlockId, hs)
            objs.Add(xBlockId)
        Catch ex As GrxCAD.Runtime.Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, txGlazeProg)
        End Try


        ' The hatch helper is centred on the outline. With the extents above it is placed at
        ' (12.73, 6) and scaled by border = 0.7.
        xxP(0) = xPrfHo / 2
        xxP(1) = xPrfBr / 2
        xxP(2) = 0
        xPP = ConvertDoubleToPoint3D(xxP)

        '++ Insert Block Definition
        Try
            ' A failure here is swallowed, so the block is built without the hatch helper.
            xBlockId = InsertBlock("GL1.dwg", xPP, "GL_HATCH", border, 0.0)
            objs.Add(xBlockId)
        Catch ex As GrxCAD.Runtime.Exception

        End Try

        ' At most four objects go into the definition, in this order: the original outline, its
        ' copy, the TELVOVAN_DEF insert and the GL_HATCH insert.
        AddObjectsToBlock(Name, objs)


        Debug.Print("3: " & Name)
        '     Insert Block
        xBlockId = InsertBlock(Name, pt1, Layer, dx, 0.0)
        '--- Ende

        pt1 = Nothing
        pt2 = Nothing
        Debug.Print("4: " & Name)
        txProf = GlazeName
        txBreite = ""
        txFormBreite = ""
        txHoehe = ""

        txNewBlock = Name


        ' When xCAD is "acad", the block is made dynamic in X and Y. The attribute texts then
        ' become field expressions that read parameters 7 and 14 of each reference, so the labels
        ' follow stretching. Otherwise the measured extents are written as fixed numbers.
        If xCAD = "acad" Then
            MakeDynBlkXY(xPrfHo, xPrfBr, txNewBlock)

            txBreite = txProf & " (" & "%<\AcObjProp.16.2 Object(?BlockRefId).Parameter(7).UpdatedDistance \f ""%lu2%pr0"">%" & "x" & "%<\AcObjProp.16.2 Object(?BlockRefId).Parameter(14).UpdatedDistance \f ""%lu2%pr0"">%" & ")"
            txFormBreite = "%<\AcObjProp.16.2 Object(?BlockRefId).Parameter(7).UpdatedDistance \f ""%lu2%pr0"">%"
            txHoehe = "%<\AcObjProp.16.2 Object(?BlockRefId).Parameter(14).UpdatedDistance \f ""%lu2%pr0"">%"

        Else

            ' With the example extents and the profile "P1", this gives "P1 (25.46x12)", BREITE
            ' "25.46" and HOEHE "12".
            txBreite = txProf & " (" & Math.Abs(xPrfHo).ToString & "x" & Math.Abs(xPrfBr).ToString & ")"
            txFormBreite = Math.Abs(xPrfHo).ToString
            txHoehe = Math.Abs(xPrfBr).ToString
        End If
        Debug.Print("5: " & Name)
        Try
            ' All four attributes are placed at the block origin with height 3.5 on TELVOVAN_DEF.
            ' The same handler covers any of the four calls failing.
            AddAttribute(Name, 3.5, True, "Profilename", xPt, "PRF", txBreite, "TELVOVAN_DEF")
            AddAttribute(Name, 3.5, True, "Breite", xPt, "BREITE", txFormBreite, "TELVOVAN_DEF")
            AddAttribute(Name, 3.5, True, "Hoehe", xPt, "HOEHE", txHoehe, "TELVOVAN_DEF")
            AddAttribute(Name, 3.5, True, "Dim", xPt, "DIM", GlDim, "TELVOVAN_DEF")

            ' The attributes are added to the definition after the reference is already inserted,
            ' so ATTSYNC is sent to push them onto existing references of this block.
            SendCommand("_attsync _name " & Name & vbCr)
        Catch ex As GrxCAD.Runtime.Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, txGlazeProg)
        End Try


    End Sub

    Public Function winkel1(ByVal wp() As Double, ByVal wp1() As Double, ByVal wab As Double)


        On Error GoTo fehler


        Dim wx As Double
        Dim wy As Double
        Dim ps As Point2d
        Dim pe As Point2d

        Dim rad As Double

        ps = ConvertDoubleToPoint2D(wp)
        pe = ConvertDoubleToPoint2D(wp1)
        ' The angle is that of the direction from wp to wp1, in radians, as given by the Point2d
        ' vector.
        rad = (ps.GetVectorTo(pe)).Angle
        ' For example, with a 45° direction and wab = 10: wx = 10, wy ≈ 14.142, the first result ≈
        ' 7.071 and the second ≈ 14.142 − 7.071 = 7.071.
        wx = wab * Math.Tan(rad)
        ' A vertical direction makes Math.Cos zero. Double division then yields an infinite or
        ' huge value instead of raising, so the fehler handler is not reached for that case.
        wy = wab / Math.Cos(rad)
        pt1 = wx * Math.Cos(rad)
        pt2 = wy - (wx * Math.Sin(rad))
        Exit Function
fehler:
        ' Any runtime error shows its number and text, then is cleared, and the function ends
        ' without results being set.
        MsgBox(Err.Number & vbLf & Err.Description & vbLf & "Error in Winkel1", MsgBoxStyle.Critical, txGlazeProg)
        Err.Clear()

    End Function


    Private Sub frmGlazing_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Settings are persisted when the form is closing.
        SaveSettings()

    End Sub

    ''' <summary>
    ''' The flag chooses which field takes up the remaining height. By default it is the glazing
    ''' bead field; when the call comes from the inner seal side, it is the inner seal field. The
    ''' other four values are subtracted from the total profile height.
    ''' </summary>
    Private Sub Calculate_F(Optional ByVal a_bln_CALLfromE As Boolean = False)

        calcTotal()

        ' Nothing is recalculated beyond calcTotal unless a left profile has been selected and it
        ' has a profile number.
        If Not GPL Is Nothing Then
            If GPL.ProfilNummerLinks <> "" Then

                calcTotal()

                If Not a_bln_CALLfromE Then

                    txtGlasfalzleiste.Text = GPL.GesamtProfilHoehe - ParseLocalDouble(txtprofhoheC.Text) - ParseLocalDouble(txtAussendichtung.Text) - ParseLocalDouble(txtTotal.Text) - ParseLocalDouble(txtInnendichtung.Text)

                Else

                    If a_bln_CALLfromE = True Then

                        txtInnendichtung.Text = GPL.GesamtProfilHoehe - ParseLocalDouble(txtprofhoheC.Text) - ParseLocalDouble(txtAussendichtung.Text) - ParseLocalDouble(txtTotal.Text) - ParseLocalDouble(txtGlasfalzleiste.Text)

                    End If

                End If
            End If
        End If


    End Sub


    Private Sub btnProfLinks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim rad As Double
        Dim wink As Object = Nothing

        AcInit()

        ' VIEWTWIST is read in radians and converted to degrees for the range test.
        wink = Application.GetSystemVariable("VIEWTWIST")

        rad = RadToDeg(wink)
        BKSWinkel = CDbl(rad)


        ' A twist within 5° of 0, 90, 180, 270 or 360 degrees clears bksw. No branch here sets it
        ' back to true.
        If ((BKSWinkel >= 265 And BKSWinkel <= 275) Or (BKSWinkel >= 355 And BKSWinkel <= 360) Or (BKSWinkel >= 0 And BKSWinkel <= 5) Or (BKSWinkel >= 85 And BKSWinkel <= 95) Or (BKSWinkel >= 175 And BKSWinkel <= 185)) Then
            bksw = False
        End If


        ' The stored angle is the reverse rotation: for a 90° twist, BKSWinkel becomes 270°
        ' rounded to 4 places, then converted back to radians.
        BKSWinkel = CDbl(360 - rad)
        BKSWinkel = Math.Round(CDbl(BKSWinkel), 4)
        BKSWinkel = CDbl(DegToRad(BKSWinkel))

        AcadActivate()
        Try
            ' If selection throws, the slow-CAD message appears and GPL keeps whatever it held
            ' before, which may be Nothing.
            GPL = CAD.AuswahlProfilLinks()
        Catch ex As GrxCAD.Runtime.Exception
            MsgBox(txAcadSlow, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txGlazeProg)
        End Try

        If GPL Is Nothing Then
            Return
        End If

        ' The seal fields get defaults of 3 and 5 only when they are empty or zero, so
        ' user-entered values are kept.
        If ParseLocalDouble(txtAussendichtung.Text) = 0 Then
            txtAussendichtung.Text = "3"
        End If

        If ParseLocalDouble(txtInnendichtung.Text) = 0 Then
            txtInnendichtung.Text = "5"
        End If
        LimdbSearchParameters(GPL.ProfilNummerLinks)
        ' When a parameter row exists for the profile number, its fields are tinted pink to mark
        ' values that may have come from the database.
        If RowLimParameters.Length > 0 Then

            SetBackColorTextBoxes(1)
            ' Each database parameter is used only when it is present and greater than zero.
            ' Otherwise a fixed default (3 for C, 14 for A, 20 for the rebate) is set, and only if
            ' the box is still empty or zero.
            If IIf(IsDBNull(RowLimParameters(0).Item("Param10")), 0, RowLimParameters(0).Item("Param10")) > 0 Then
                txtprofhoheC.Text = RowLimParameters(0).Item("Param10")

            Else
                If ParseLocalDouble(txtprofhoheC.Text) = 0 Then
                    txtprofhoheC.Text = "3"

                End If
            End If


            If IIf(IsDBNull(RowLimParameters(0).Item("Param20")), 0, RowLimParameters(0).Item("Param20")) > 0 Then
                txtprofLinksA.Text = RowLimParameters(0).Item("Param20")
                ' The Validated handler is called by hand so the dependent values update just as
                ' if the user had left the field.
                txtprofLinksA_Validated(Nothing, Nothing)
            Else
                If ParseLocalDouble(txtprofLinksA.Text) = 0 Then
                    txtprofLinksA.Text = "14"
                    txtprofLinksA_Validated(Nothing, Nothing)
                End If
            End If


            If IIf(IsDBNull(RowLimParameters(0).Item("Param5")), 0, RowLimParameters(0).Item("Param5")) > 0 Then

                calcTotal()

                ' Param5 overrides the profile's total height before the bead is derived. For
                ' example: 60 − 3 (C) − 3 (outer seal) − 24 (total) − 5 (inner seal) = 25 in the
                ' bead field.
                GPL.GesamtProfilHoehe = RowLimParameters(0).Item("Param5")
                txtGlasfalzleiste.Text = GPL.GesamtProfilHoehe - ParseLocalDouble(txtprofhoheC.Text) - ParseLocalDouble(txtAussendichtung.Text) - ParseLocalDouble(txtTotal.Text) - ParseLocalDouble(txtInnendichtung.Text)

            Else

                txtGlasfalzleiste.Text = GPL.GesamtProfilHoehe - ParseLocalDouble(txtprofhoheC.Text) - ParseLocalDouble(txtAussendichtung.Text) - ParseLocalDouble(txtTotal.Text) - ParseLocalDouble(txtInnendichtung.Text)

            End If

            If IIf(IsDBNull(RowLimParameters(0).Item("Param18")), 0, RowLimParameters(0).Item("param18")) > 0 Then

                txtProfLFalz.Text = RowLimParameters(0).Item("Param18")

                txtProfLFalz_Validated(Nothing, Nothing)
            Else

                If ParseLocalDouble(txtProfLFalz.Text) = 0 Then
                    txtProfLFalz.Text = 20
                    txtProfLFalz_Validated(Nothing, Nothing)

                End If

            End If


            TextBox3.Text = GPL.GesamtProfilHoehe.ToString

        Else

            ' Without a parameter row, the same defaults apply and the bead is derived from the
            ' profile's own total height.
            If ParseLocalDouble(txtProfLFalz.Text) = 0 Then

                txtProfLFalz.Text = 20
                txtProfLFalz_Validated(Nothing, Nothing)
            End If

            If ParseLocalDouble(txtprofhoheC.Text) = 0 Then
                txtprofhoheC.Text = "3"
            End If

            If ParseLocalDouble(txtprofLinksA.Text) = 0 Then
                txtprofLinksA.Text = "14"
                txtprofLinksA_Validated(Nothing, Nothing)
            End If

            calcTotal()
            TextBox3.Text = GPL.GesamtProfilHoehe.ToString
            txtGlasfalzleiste.Text = GPL.GesamtProfilHoehe - ParseLocalDouble(txtprofhoheC.Text) - ParseLocalDouble(txtAussendichtung.Text) - ParseLocalDouble(txtTotal.Text) - ParseLocalDouble(txtInnendichtung.Text)

        End If

        ' The right profile can only be picked once the left one has been handled this far.
        btnProfRecht.Enabled = True

    End Sub

    Private Sub btnProfRecht_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim rad As Double
        Dim wink As Object = Nothing
        AcInit()
        wink = Application.GetSystemVariable("VIEWTWIST")
        rad = RadToDeg(wink)
        BKSWinkel = CDbl(rad)


        ' The same twist handling as for the left profile is applied before picking the right
        ' profile.
        If ((BKSWinkel >= 265 And BKSWinkel <= 275) Or _
            (BKSWinkel >= 355 And BKSWinkel <= 360) Or _
            (BKSWinkel >= 0 And BKSWinkel <= 5) Or _
            (BKSWinkel >= 85 And BKSWinkel <= 95) Or _
            (BKSWinkel >= 175 And BKSWinkel <= 185)) Then
            bksw = False

        End If

        BKSWinkel = CDbl(360 - rad)
        BKSWinkel = Math.Round(CDbl(BKSWinkel), 4)
        BKSWinkel = CDbl(DegToRad(BKSWinkel))

        AcadActivate()
        Try
            GPR = CAD.AuswahlProfilRechts()
            ' OK is enabled only if the right-profile selection returned without throwing.
            btnOK.Enabled = True
        Catch ex As GrxCAD.Runtime.Exception
            MsgBox(txAcadSlow, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txGlazeProg)
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' The form values are moved into the glass object first, because the drawing routine works
        ' from that object; then the drawing is regenerated.
        fill_GlasObject()

        MBAGLASS_NEW()
        CAD.ZeichnungRegen()

        SetBackColorTextBoxes(0)

    End Sub

    ''' <summary>
    ''' 0 resets every input, including the numeric ones, to white. 1 tints only the six profile
    ''' fields pink. Any other value changes nothing.
    ''' </summary>
    Private Sub SetBackColorTextBoxes(ByVal a_byt_DatabaseColor As Byte)
        Select Case a_byt_DatabaseColor
            Case 0
                txtprofhoheC.BackColor = Color.White
                txtprofLinksA.BackColor = Color.White
                txtprofrechtsB.BackColor = Color.White

                txtGlasfalzleiste.BackColor = Color.White

                txtProfRFalz.BackColor = Color.White
                txtProfLFalz.BackColor = Color.White

                nmrInnen1.BackColor = Color.White
                nmrLZR1.BackColor = Color.White
                nmrInnen2.BackColor = Color.White
                nmrLZR2.BackColor = Color.White

                nmrAussen.BackColor = Color.White


            Case 1
                txtprofhoheC.BackColor = Color.Pink
                txtprofLinksA.BackColor = Color.Pink
                txtprofrechtsB.BackColor = Color.Pink

                txtGlasfalzleiste.BackColor = Color.Pink

                txtProfRFalz.BackColor = Color.Pink
                txtProfLFalz.BackColor = Color.Pink

        End Select
    End Sub
    Private Sub btnZuruck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZuruck.Click
        ' Calls CAD.Redo, marks the step with m_bln_Zuruck and clears the database tint.
        CAD.Redo()
        m_bln_Zuruck = True
        SetBackColorTextBoxes(0)
    End Sub

    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error GoTo fehler
        ' The button caption doubles as the mode: txNew starts an empty "Eigen" entry, and
        ' txEscape leaves that mode.
        Select Case btnNew.Text
            Case txNew
                'Enable the "Escape" and "Save" buttons, disable the "New button" and start the empty 
                'form
                btnNew.Text = txEscape
                btnNew.ImageKey = "Undo"

                btnSave.Text = txSave
                btnSave.ImageKey = "Save"

                btnSave.Enabled = True

                Refresh()

                cmbGlasCategory.SelectedItem = "Eigen"

                cmbGlasSelection.DropDownStyle = ComboBoxStyle.Simple
                cmbGlasSelection.Text = ""
                cmbGlasSelection.Focus()
                m_bln_UserValuesChanged = True
            Case txEscape
                'The user is not happy at all !

                'Ask the user whether he wants to save his inputs or not, if so switch to the confirm routine that
                'turn all the buttons, leave out all the SimpleCombo's and save everything)
                If m_bln_UserValuesChanged And cmbGlasSelection.Text <> "" Then
                    ' If the user chooses to save and Save fails, the handler returns and the form
                    ' stays in edit mode.
                    If MsgBox(txWouldSave, MsgBoxStyle.SystemModal Or MsgBoxStyle.YesNo, txGlazeProg) = MsgBoxResult.Yes Then
                        If Not Save() Then Return
                    End If
                End If

                'Unconditionally call the confirm routine that turn all the buttons and the SimpleCombos
                btnNew.Text = txNew
                btnNew.ImageKey = "btnPlus"

                ' Outside edit mode, the Save button becomes Delete, but only for the user-owned
                ' "Eigen" category.
                If cmbGlasCategory.SelectedItem = "Eigen" Then
                    btnSave.Enabled = True
                    btnSave.Text = txDelete
                    btnSave.ImageKey = "Delete"
                Else
                    btnSave.Enabled = False
                End If

                cmbGlasSelection.DropDownStyle = ComboBoxStyle.DropDownList
                m_bln_UserValuesChanged = False
                Refresh()

        End Select

        Exit Sub
' The handler is empty, so any runtime error silently abandons the rest of the switch.
fehler:
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error GoTo fehler

        Dim rows() As DataRow

        ' As with btnNew, the caption decides whether this click saves the typed entry or deletes
        ' the selected one.
        Select Case btnSave.Text
            Case txSave
                'Save Data with the usual routines
                If cmbGlasSelection.Text <> "" Then
                    If Not Save() Then Return
                Else : MsgBox(txDescription, MsgBoxStyle.Critical, txGlazeProg)
                    Return
                End If

                btnSave.Enabled = False
                btnNew.Text = txNew
                btnNew.ImageKey = "btnPlus"

                cmbGlasSelection.DropDownStyle = ComboBoxStyle.DropDownList


                m_bln_UserValuesChanged = False

                ' The category handler is re-run to reload the selection list after saving.
                cmbGlasCategory_SelectedValueChanged(Nothing, Nothing)



            Case txDelete
                'Delete the current entry
                rows = DsGlazing.Tables("GLS_Eigen").Select(" Bez= '" & Replace(CStr(cmbGlasSelection.SelectedItem), "'", "''") & "'")

                If Not rows Is Nothing Then
                    If rows.Length > 0 Then
                        rows(0).Delete()
                        ' Only the first matching row is deleted, and the whole dataset, including
                        ' its schema, is rewritten to the glazing XML file.
                        DsGlazing.WriteXml(dbGlazePath, XmlWriteMode.WriteSchema)
                    End If
                End If
                cmbGlasCategory_SelectedValueChanged(Nothing, Nothing)

        End Select
        ' After either branch, the selection is set back to Glaze.
        cmbGlasSelection.SelectedItem = Glaze

        Exit Sub
fehler:
        ' Unlike btnNew, errors here are reported with their description.
        MsgBox(Err.Description, MsgBoxStyle.SystemModal, txGlazeProg)
    End Sub

    Private Sub txtLinksA_Validated(ByVal sender As Object, ByVal e As EventArgs)
        ' The right value mirrors the left value each time the left box is validated.
        txtRechtsB.Text = txtLinksA.Text
    End Sub


    Private Sub lblTitle_MouseMove1(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If MouseButtons = Windows.Forms.MouseButtons.Left Then
            ' While the left button is held, the control is placed 150 pixels above and 10 pixels
            ' left of the screen cursor position, so the title acts as a drag handle.
            Me.Top = MousePosition.Y - 150
            Me.Left = MousePosition.X - 10
        End If
    End Sub

    Private Sub lblTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Whiped_Out = False Then
            Return
        End If

    End Sub

End Class
