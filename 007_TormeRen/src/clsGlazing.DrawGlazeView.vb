' Builds a glazing drawing as a uniquely named block from a picked polyline, and handles the
' glazing panel's controls: picking the left and right profiles, filling in seal and bead sizes,
' and creating, saving or deleting user glass types. In DrawGlazeView the polyline is moved to the
' origin, collected with a layer-0 copy, an attribute-bearing info insert and a hatch insert,
' packed into a new block definition, and inserted back at its original corner. The buttons work
' in sequence: a successful left pick enables the right pick, a right pick enables OK, and OK
' builds and draws the glass. They share GPL, GPR, BKSWinkel, bksw and RowLimParameters as state.
Option Explicit On

Imports System.Math
Imports System.Data
Imports Bricscad.Geometry
Imports Teigha.Geometry
Imports Bricscad.Runtime
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports System.Collections.Generic

Partial Public Class clsGlazing
    Inherits UserControl

    ''DOTNET
    Sub DrawGlazeView(ByVal GlazeName As String, ByVal GlDim As String, ByVal Pline As Polyline, Optional ByVal Layer As String = "GL_HIDD")
        Dim pte As Point3d
        Dim ptb As Point3d
        Dim blockname As String
        Dim GlazeRefId As ObjectId
        Dim objids As ObjectIdCollection
        Dim hatchid As ObjectId
        Dim atts As Dictionary(Of String, String)
        Dim copyatts As Dictionary(Of String, String)
        Dim glht As Double
        Dim glwt As Double
        Dim glname2 As String = ""
        Dim glname3 As String = "0"
        Dim hatchpt As Point3d
        Dim dim1 As Double
        Dim dim2 As Double
        Dim dbBlk As BlockTableRecord
        Dim pt As Point3d
        Dim points(2) As Double
        Dim i As Integer
        Dim mvec As Point3d

        points(0) = 0.0
        points(1) = 0.0
        points(2) = 0.0

        Dim ext As Extents3d
        ext = Pline.GeometricExtents

        ptb = ext.MinPoint
        pte = ext.MaxPoint
        ' glht is the X extent and glwt the Y extent, each rounded to 2 decimals; extents
        ' (10,20)-(110,70) give glht 100 and glwt 50.
        glht = Math.Round(pte.Coordinate(0) - ptb.Coordinate(0), 2)
        glwt = Math.Round(pte.Coordinate(1) - ptb.Coordinate(1), 2)


        ' USERi1 acts as a running counter stored in the drawing; the name uses the current value
        ' while the variable is advanced by one for the next call.
        glname2 = Bricscad.ApplicationServices.Application.GetSystemVariable("USERi1") 'hij kijkt naar het getal van USERi1 koppelt zich aan glname2 en telt er een bij op.
        SetVariable("USERi1", glname2 + 1)
        glname3 = Math.Round(Bricscad.ApplicationServices.Application.GetSystemVariable("TDUUPDATE"), 0).ToString 'set glname3 met het inhoud van TDUUPDATE
        ' With USERi1 at 7 and a rounded TDUUPDATE of 45 the name becomes "GL7_45".
        blockname = "GL" & glname2 & "_" & glname3 'stel de blockname samen

        ' ugly code, maar hij werkt
        'dit testen of de blockname bestaat, zo ja dan voeg hij een getal aan de blockname toe.
        For i = 0 To 100000
            ' The counter is bumped until no block of that name exists, and each try is written
            ' back to USERi1, so later calls start past names already taken; the loop gives up
            ' after 100001 tries and keeps the last name.
            If IsBlockExist(blockname) Then
                glname2 = glname2 + 1
                blockname = "GL" & glname2 & "_" & glname3
                Call SetVariable("USERI1", glname2)
            Else
                Exit For
            End If
        Next

        Debug.Print("1: " & blockname)

        ' points is all zeros, so pt is the origin and serves as the new block's base point and as
        ' the insert point for the objects placed inside it.
        pt = ConvertDoubleToPoint3D(points)
        dbBlk = CreateBlock(pt, blockname, True)
        Debug.Print("2: " & blockname)

        '''''' establish offset location and scale for glazing elements
        dim1 = 1.0
        dim2 = 0.7
        mvec = ConvertDoubleToPoint3D(points)
        ' Moving the polyline so its minimum extent corner lands on the origin makes the block
        ' geometry start at its base point; inserting the block at ptb later puts the drawing back
        ' where the user drew it.
        Call basCADComDotNET.Move(Pline, ptb, mvec)

        objids = New ObjectIdCollection()
        objids.Add(Pline.Id)

        atts = New Dictionary(Of String, String)
        atts.Add("Layer", "TELVOVAN_DEF")
        atts.Add("Linetype", "Continuous")

        ' The original polyline is given the fixed layer and a continuous linetype before it goes
        ' into the block.
        Call basCADComDotNET.UpdatePolyline(Pline, atts)

        ''''' insert single profile view from glass collection selection into block
        Dim oldGl2 As Polyline = basCADComDotNET.Copy(Pline, Nothing, Nothing, "$$")
        copyatts = New Dictionary(Of String, String)
        copyatts.Add("Layer", "0")
        copyatts.Add("Linetype", "ByBlock")
        Call basCADComDotNET.UpdatePolyline(oldGl2, copyatts)
        objids.Add(oldGl2.Id)
        Try
            ' The info block goes in at the origin, scale 1, on layer TELVOVAN_DEF; its attributes
            ' carry the material layer, block name, glht as THICK, glwt as RAD and the profile
            ' name. If the insert or the attribute update throws, the error is swallowed and the
            ' block is built without that reference.
            GlazeRefId = basCADComDotNET.InsertBlock("TELVOVAN_DEF2.dwg", pt, "TELVOVAN_DEF", dim1, 0)

            Dim atts2 As New Dictionary(Of String, String)
            atts2.Add("MAT", Layer)
            atts2.Add("NAME", blockname)
            atts2.Add("THICK", glht.ToString)
            atts2.Add("RAD", glwt.ToString)
            atts2.Add("MI", "0.0")
            atts2.Add("PRF", GlazeName)
            atts2.Add("ATT1", "0.0")
            atts2.Add("ATT2", "0.0")
            atts2.Add("AXIS", "0.0")
            atts2.Add("STK", "1")
            Call basCADComDotNET.UpdateAttributes(GlazeRefId, atts2)
            objids.Add(GlazeRefId)
        Catch ex As System.Exception
        End Try

        ''''' insert hatch into block
        Dim hatchpts(2) As Double
        ' The hatch block is centred on the moved polyline's extents at scale 0.7; for a 100 by 50
        ' glass it goes to (50,25). An insert failure is swallowed as well.
        hatchpts(0) = glht / 2
        hatchpts(1) = glwt / 2
        hatchpts(2) = 0.0

        hatchpt = ConvertDoubleToPoint3D(hatchpts)

        Try

            hatchid = basCADComDotNET.InsertBlock("GL1.dwg", hatchpt, "GL_HATCH", dim2, 0)
            objids.Add(hatchid)
        Catch ex As System.Exception
        End Try
        ''''' add objids into block
        Call basCADComDotNET.AddObjectsToBlock(blockname, objids)
        Debug.Print("3: " & blockname)

        ''''' insert block into document
        GlazeRefId = basCADComDotNET.InsertBlock(blockname, ptb, Layer, dim1, 0)

        ptb = Nothing
        pte = Nothing
        Debug.Print("4: " & blockname)
        ''''' add fieldtext for dimension update
        Dim name As String = GlazeName
        Dim breite As String = ""
        Dim hoehe As String = ""
        Dim [dim] As String = ""

        Dim blname As String = blockname

        ' For "acad" the block is made dynamic and the texts become field codes that read the
        ' distances of parameters 7 and 14, so they follow a later stretch; otherwise fixed
        ' numbers are written, e.g. name "A" with 100 by 50 gives "A (100x50)".
        If xCAD = "acad" Then
            Call basCADComDotNET.MakeDynBlkXY(glht, glwt, blname)
            [dim] = name & " (" & "%<\AcObjProp.16.2 Object(?BlockRefId).Parameter(7).UpdatedDistance \f ""%lu2%pr0"">%x%<\AcObjProp.16.2 Object(?BlockRefId).Parameter(14).UpdatedDistance \f ""%lu2%pr0"">%)"
            breite = "%<\AcObjProp.16.2 Object(?BlockRefId).Parameter(7).UpdatedDistance \f ""%lu2%pr0"">%"
            hoehe = "%<\AcObjProp.16.2 Object(?BlockRefId).Parameter(14).UpdatedDistance \f ""%lu2%pr0"">%"
        Else
            [dim] = name & " (" & Math.Abs(glht).ToString & "x" & Math.Abs(glwt).ToString & ")"
            breite = Math.Abs(glht).ToString
            hoehe = Math.Abs(glwt).ToString
        End If



        Debug.Print("5: " & blockname)
        Try
            ' Four attribute definitions of height 3.5 are added to the block definition at its
            ' base point after the reference already exists, which is why ATTSYNC is sent for this
            ' block name so existing references receive them. Any error stops the remaining steps
            ' without a message.
            Call basCADComDotNET.AddAttribute(blockname, 3.5, True, "Profilename", pt, "PRF", [dim], "TELVOVAN_DEF")
            Call basCADComDotNET.AddAttribute(blockname, 3.5, True, "Breite", pt, "BREITE", breite, "TELVOVAN_DEF")
            Call basCADComDotNET.AddAttribute(blockname, 3.5, True, "Hoehe", pt, "HOEHE", hoehe, "TELVOVAN_DEF")
            Call basCADComDotNET.AddAttribute(blockname, 3.5, True, "Dim", pt, "DIM", GlDim, "TELVOVAN_DEF")
            Call basCADComDotNET.SendCommand("_attsync _name " & blockname & vbCr)
        Catch ex As System.Exception
        End Try

    End Sub

    ''DOTNET
    Public Function winkel1(ByVal wp() As Double, ByVal wp1() As Double, ByVal wab As Double)
        ' Control falls through to the fehler label on success too; Err.Number 0 then does nothing
        ' and only a real error shows a message.
        On Error GoTo fehler
        Dim wc As Double, wab1 As Double
        Dim ab1 As Point2d
        Dim ab2 As Point2d
        Dim wv As Double
        winkel1 = Nothing

        ab1 = ConvertDoubleToPoint2D(wp)
        ab2 = ConvertDoubleToPoint2D(wp1)

        ' wv is the angle of the direction from wp to wp1.
        wv = ab1.GetVectorTo(ab2).Angle
        wc = wab * Tan(wv)
        wab1 = wab / Cos(wv)

        ' Results go into pt1 and pt2 rather than the return value, which stays Nothing.
        ' Algebraically pt1 = wab·sin(wv) and pt2 = wab·cos(wv); wab 10 at 45° gives about 7.071
        ' for both.
        pt1 = wc * Cos(wv)
        pt2 = wab1 - (wc * Sin(wv))
fehler:
        Select Case Err.Number
            Case Is = 0
            Case Else
                MsgBox(Err.Number & vbLf & Err.Description & vbLf & "Error in Winkel1", MsgBoxStyle.Critical, txGlazeProg)
                Err.Clear()
        End Select
    End Function

    Private Sub frmGlazing_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs)
        SaveSettings()
    End Sub

    Private Sub Calculate_F(Optional ByVal a_bln_CALLfromE As Boolean = False)

        Dim Calculate_F_BLN As Boolean = True

        ' calcTotal runs before the GPL check, so the total field is refreshed even when no left
        ' profile has been picked.
        calcTotal()
        If GPL Is Nothing Then Exit Sub
        If Not GPL.ProfilNummerLinks = "" Then

            calcTotal()
            If a_bln_CALLfromE = False Then
                ' The bead equals total profile height minus C, outer seal, total and inner seal;
                ' height 60, C 3, outer 3, total 24 and inner 5 give 25.
                txtGlasfalzleiste.Text = CDbl(GPL.GesamtProfilHoehe) - ParseLocalDouble(txtprofhoheC.Text) - ParseLocalDouble(txtAussendichtung.Text) - ParseLocalDouble(txtTotal.Text) - ParseLocalDouble(txtInnendichtung.Text)
            Else
                If a_bln_CALLfromE = Calculate_F_BLN Then
                    ' Calculate_F_BLN is always True, so when called with True the same balance is
                    ' solved for the inner seal, using the current bead value.
                    txtInnendichtung.Text = CDbl(GPL.GesamtProfilHoehe) - ParseLocalDouble(txtprofhoheC.Text) - ParseLocalDouble(txtAussendichtung.Text) - ParseLocalDouble(txtTotal.Text) - ParseLocalDouble(txtGlasfalzleiste.Text)
                End If
            End If

        End If

    End Sub

    Private Sub btnProfLinks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProfLinks.Click

        Call AcInit()
        Dim bksw1 As Double
        Dim viewTwist As Object
        viewTwist = Bricscad.ApplicationServices.Application.GetSystemVariable("VIEWTWIST")
        ' VIEWTWIST comes back in radians and is converted to degrees for the range test.
        bksw1 = Trigo.RadToDeg(viewTwist)

        BKSWinkel = bksw1
        ' bksw is cleared when the twist is not within 5 degrees of 0, 90, 180, 270 or 360; this
        ' handler only ever clears it, never sets it.
        If Not ((BKSWinkel >= 265 And BKSWinkel <= 275) Or (BKSWinkel >= 355 And BKSWinkel <= 360) Or (BKSWinkel >= 0 And BKSWinkel <= 5) Or (BKSWinkel >= 85 And BKSWinkel <= 95) Or (BKSWinkel >= 175 And BKSWinkel <= 185)) Then
            bksw = False
        End If
        ' The stored angle is the twist's complement to 360, rounded to 4 decimals and turned back
        ' into radians; a twist of 30 degrees gives 330 degrees, about 5.7596.
        BKSWinkel = 360 - bksw1
        BKSWinkel = Math.Round(BKSWinkel, 4)
        BKSWinkel = Trigo.DegToRad(BKSWinkel)

        Call AcFocus()
        Try
            GPL = CAD.AuswahlProfilLinks()
        Catch ex As System.Exception
            ' A failed pick only shows the message; GPL may still be Nothing, which the next check
            ' handles.
            MsgBox(txAcadSlow, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txGlazeProg)
        End Try

        If GPL Is Nothing Then
            Exit Sub


        Else
            ' Blank or zero seal fields fall back to 3 outside and 5 inside before any bead is
            ' computed.
            If ParseLocalDouble(txtAussendichtung.Text) = 0 Then
                txtAussendichtung.Text = "3"
            End If

            If ParseLocalDouble(txtInnendichtung.Text) = 0 Then
                txtInnendichtung.Text = "5"
            End If

            LimdbSearchParameters(GPL.ProfilNummerLinks)

            ' A matching row means table values drive the fields, and the pink back colour marks
            ' them as taken from the table.
            If RowLimParameters.Length > 0 Then

                '- Een nummer is gevonden in de Leistentabel

                Call SetBackColorTextBoxes(1)

                ' IIf evaluates both arms; a DBNull column is treated as 0, so only positive table
                ' values override the fields, and otherwise zero fields get the defaults 3, 14 and
                ' 20.
                If IIf(IsDBNull(RowLimParameters(0).Item("Param10")), 0, RowLimParameters(0).Item("Param10")) > 0 Then
                    txtprofhoheC.Text = RowLimParameters(0).Item("Param10")
                Else
                    If ParseLocalDouble(txtprofhoheC.Text) = 0 Then
                        txtprofhoheC.Text = "3"
                    End If
                End If

                If IIf(IsDBNull(RowLimParameters(0).Item("Param20")), 0, RowLimParameters(0).Item("Param20")) > 0 Then
                    txtprofLinksA.Text = RowLimParameters(0).Item("Param20")
                    ' Calling the Validated handlers directly lets setting the text in code
                    ' trigger the same follow-up updates as user input.
                    txtprofLinksA_Validated(Nothing, Nothing)
                Else
                    If ParseLocalDouble(txtprofLinksA.Text) = 0 Then
                        txtprofLinksA.Text = "14"
                        txtprofLinksA_Validated(Nothing, Nothing)
                    End If
                End If

                ' When Param5 is positive, it replaces the profile's overall height before the
                ' bead is derived; otherwise the bead uses the height the picked profile already
                ' has.
                If IIf(IsDBNull(RowLimParameters(0).Item("Param5")), 0, RowLimParameters(0).Item("Param5")) > 0 Then

                    '- De Totaalhoogte wordt berekend
                    Call calcTotal()
                    '- De Totaalhoogte is nu hier in dit VENSTER op een plaats waar-ie niet thuishoort. Deze wordt uitgelezen

                    GPL.GesamtProfilHoehe = RowLimParameters(0).Item("Param5")
                    '- De totaalhoogte wordt naar de voorgerund geschreven, zodat in de tekening
                    '- beide maten weergegeven kunnen worden VB2003

                    txtGlasfalzleiste.Text = CDbl(GPL.GesamtProfilHoehe) - ParseLocalDouble(txtprofhoheC.Text) - ParseLocalDouble(txtAussendichtung.Text) - ParseLocalDouble(txtTotal.Text) - ParseLocalDouble(txtInnendichtung.Text)

                Else
                    txtGlasfalzleiste.Text = CDbl(GPL.GesamtProfilHoehe) - ParseLocalDouble(txtprofhoheC.Text) - ParseLocalDouble(txtAussendichtung.Text) - ParseLocalDouble(txtTotal.Text) - ParseLocalDouble(txtInnendichtung.Text)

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

                ' TextBox3 shows the overall height used for the bead calculation.
                TextBox3.Text = CDbl(GPL.GesamtProfilHoehe).ToString
            Else
                '- geen nummer gevonden in de Leistentabel

                '- bug OLD-VB-backwards and User enters same Profilname and knows Profilwidth
                '  per occurence in Minimalprofile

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

                Call calcTotal()
                TextBox3.Text = CDbl(GPL.GesamtProfilHoehe).ToString
                txtGlasfalzleiste.Text = CDbl(GPL.GesamtProfilHoehe) - ParseLocalDouble(txtprofhoheC.Text) - ParseLocalDouble(txtAussendichtung.Text) - ParseLocalDouble(txtTotal.Text) - ParseLocalDouble(txtInnendichtung.Text)
            End If

            ' The right profile can be picked only after a left pick returns a profile.
            btnProfRecht.Enabled = True

            Exit Sub
        End If

    End Sub

    Private Sub btnProfRecht_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnProfRecht.Click
        'OLD-VB BUG
        'Als in USER2 een waarde stond en de user roept een glas aan een neemt
        'zonder de tekenstappen een zijstijl-profie-links, dan is de kans aanwezig dat hij twee waarden voor hetzelde profiel gebruikt.

        Call AcInit()
        Dim bksw1 As Double
        Dim viewTwist As Object
        viewTwist = Bricscad.ApplicationServices.Application.GetSystemVariable("VIEWTWIST")
        bksw1 = Trigo.RadToDeg(viewTwist)
        BKSWinkel = bksw1
        ' Same twist test and angle conversion as the left pick, so both picks use the current
        ' view rotation.
        If Not ((BKSWinkel >= 265 And BKSWinkel <= 275) Or (BKSWinkel >= 355 And BKSWinkel <= 360) Or (BKSWinkel >= 0 And BKSWinkel <= 5) Or (BKSWinkel >= 85 And BKSWinkel <= 95) Or (BKSWinkel >= 175 And BKSWinkel <= 185)) Then
            bksw = False
        End If
        BKSWinkel = 360 - bksw1
        BKSWinkel = Math.Round(BKSWinkel, 4)
        BKSWinkel = Trigo.DegToRad(BKSWinkel)
        Call AcFocus()

        Try
            GPR = CAD.AuswahlProfilRechts()
            ' OK is enabled only when the right pick returns without throwing; on failure the
            ' handler leaves it as it was.
            btnOK.Enabled = True
        Catch ex As System.Exception
            MsgBox(txAcadSlow, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txGlazeProg)
            Exit Sub
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The glass object is filled from the form before drawing, then the drawing is regenerated
        ' and the fields go back to white.
        Call fill_GlasObject()
        Call MBAGLASS_NEW()
        Call CAD.ZeichnungRegen()
        Call SetBackColorTextBoxes(0)
    End Sub

    Private Sub SetBackColorTextBoxes(ByVal a_byt_DatabaseColor As Byte)

        ' 0 resets all eleven inputs to white; 1 colours only the six profile text boxes pink and
        ' leaves the numeric controls alone; any other value changes nothing.
        Select Case a_byt_DatabaseColor
            Case 0 'Wie vorher aufgenommen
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
            Case 1 'Pink damit der User nicht mehr kippelt
                txtprofhoheC.BackColor = Color.Pink
                txtprofLinksA.BackColor = Color.Pink
                txtprofrechtsB.BackColor = Color.Pink
                txtGlasfalzleiste.BackColor = Color.Pink
                txtProfRFalz.BackColor = Color.Pink
                txtProfLFalz.BackColor = Color.Pink
        End Select

    End Sub

    Private Sub btnZuruck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZuruck.Click
        Call CAD.Redo()

        ' The flag records that the last drawing step was taken back.
        m_bln_Zuruck = True
        Call SetBackColorTextBoxes(0)
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click

        On Error GoTo ErrorHandler

        ' The button caption holds the mode: txNew starts entering a user-defined glass, txEscape
        ' leaves that mode.
        Select Case btnNew.Text

            Case Is = txNew

                btnNew.Text = txEscape
                btnNew.ImageKey = "Undo"

                btnSave.Text = txSave
                btnSave.ImageKey = "Save"

                btnSave.Enabled = True
                Call Refresh()

                ' New entries go into the "Eigen" category, and the selection box becomes free
                ' text so a new name can be typed.
                cmbGlasCategory.SelectedItem = "Eigen"
                cmbGlasSelection.DropDownStyle = ComboBoxStyle.Simple
                cmbGlasSelection.Text = ""
                cmbGlasSelection.Focus()

                m_bln_UserValuesChanged = True

            Case Is = txEscape

                ' The save prompt appears only when values changed and a name was entered; if Save
                ' returns False the form stays in edit mode.
                If m_bln_UserValuesChanged And Not cmbGlasSelection.Text = "" Then
                    If (MsgBox(txWouldSave, MsgBoxStyle.SystemModal Or MsgBoxStyle.YesNo, txGlazeProg)) = MsgBoxResult.Yes Then
                        If Save() = False Then
                            Exit Sub
                        End If
                    End If
                End If

                btnNew.Text = txNew
                btnNew.ImageKey = "btnPlus"

                ' Outside edit mode the save button becomes a delete button, but only for the user
                ' category; other categories cannot be changed here.
                If cmbGlasCategory.SelectedItem = "Eigen" Then
                    btnSave.Enabled = True
                    btnSave.Text = txDelete
                    btnSave.ImageKey = "Delete"
                Else
                    btnSave.Enabled = False
                End If

                cmbGlasSelection.DropDownStyle = ComboBoxStyle.DropDownList
                m_bln_UserValuesChanged = False

                Call Refresh()

        End Select

' Any error in this handler ends it silently, possibly halfway through switching modes.
ErrorHandler:
        Exit Sub

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim drs() As System.Data.DataRow

        On Error GoTo ErrorHandler

        ' The caption decides whether this button saves a new entry or deletes the selected one.
        Select Case btnSave.Text

            Case Is = txSave

                ' A name is required; without one nothing is saved and edit mode stays on.
                If Not cmbGlasSelection.Text = "" Then
                    If Save() = False Then
                        Exit Sub
                    End If
                Else
                    MsgBox(txDescription, MsgBoxStyle.Critical, txGlazeProg)
                    Exit Sub
                End If

                btnSave.Enabled = False


                btnNew.Text = txNew
                btnNew.ImageKey = "btnPlus"

                cmbGlasSelection.DropDownStyle = ComboBoxStyle.DropDownList
                m_bln_UserValuesChanged = False

                ' Reloading the category list shows the newly saved entry.
                cmbGlasCategory_SelectedValueChanged(Nothing, Nothing)

            Case Is = txDelete

                ' Single quotes in the name are doubled so the filter expression stays valid, e.g.
                ' 6'4 becomes 6''4; only the first match is deleted and the data set is written
                ' back with its schema.
                drs = DsGlazing.Tables("GLS_Eigen").Select(" Bez= '" & Replace(CStr(cmbGlasSelection.SelectedItem), "'", "''") & "'")

                If Not drs Is Nothing Then
                    If drs.Length > 0 Then
                        drs(0).Delete()
                        DsGlazing.WriteXml(dbGlazePath, XmlWriteMode.WriteSchema)
                    End If
                End If

                Call cmbGlasCategory_SelectedValueChanged(Nothing, Nothing)


        End Select
        ' After either action the selection is reset to the current Glaze value.
        cmbGlasSelection.SelectedItem = Glaze
        Exit Sub

ErrorHandler:
        MsgBox(Err.Description, MsgBoxStyle.SystemModal, txGlazeProg)
    End Sub

    Private Sub txtLinksA_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLinksA.Validated
        ' The right dimension follows the left one whenever the left field is validated.
        txtRechtsB.Text = txtLinksA.Text
    End Sub

    Private Sub lblTitle_MouseMove1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If MouseButtons = Windows.Forms.MouseButtons.Left Then
            ' Dragging the title with the left button moves the panel so the pointer stays 10 to
            ' the right of its left edge and 150 below its top edge.
            Top = MousePosition.Y - 150
            Left = MousePosition.X - 10
        End If
    End Sub

    Private Sub lblTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Whiped_Out = False Then
        Else
            Exit Sub
        End If
    End Sub

End Class
