' Builds glazing blocks in the drawing and drives the glazing dialog's profile, save and draw
' buttons. DrawGlazeView takes a polyline, picks an unused block name from the USERi1 counter and
' TDUUPDATE, and moves the outline to the origin. It then packs the outline, a layer-0 ByBlock
' copy, an attributed definition block and a centred hatch block into that new block, inserts it
' back at the outline's lower-left corner and adds four attribute definitions. The dialog runs in
' order: the left profile pick fills the gap and rebate fields and enables the right pick, the
' right pick enables OK, and OK builds and draws the glass. New and Save read their own button
' text as a mode flag and share GPL, BKSWinkel and m_bln_UserValuesChanged with the rest of the
' class.
#Region "Imports"

Imports System.Data.OleDb
Imports System.Math
Imports System.Windows.Forms.ListView
Imports TELVOVAN.DefaultPaths
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry


#End Region ' Imports

''' <summary>
''' Glazing Tool
''' </summary>
Partial Public Class clsGlazing
    Inherits System.Windows.Forms.UserControl

#Region "Fields"

#End Region ' Fields

#Region "Controls declarations"
#End Region ' Controls declarations

    ' mit dieser Sub koennen wir gleich die Draw Prozedur in dialog.vb uebertragen
    Public Sub DrawGlazeView(ByVal GlazeName As String, ByVal GlDim As String, ByVal Pline As Polyline, Optional ByVal Layer As String = "GL_HIDD")
        ' Define local Variables

        Dim BRLen As Double
        Dim BHLen As Double
        Dim BlkRefGRID As BlockReference
        Dim Bbox As Extents3d
        Dim GID As String
        Dim pr As Point3d
        Dim uMin As Point3d
        Dim uMax As Point3d
        Dim uBTR As BlockTableRecord
        Dim UPline As Polyline
        Dim nPL1 As Dictionary(Of String, String)
        Dim nPL2 As Dictionary(Of String, String)
        Dim UZeit As String = "0"
        Dim GLNR As String
        Dim nAT As Dictionary(Of String, String)
        Dim NDim As Double()
        Dim tmpPT As Point3d
        Dim xName As String
        Dim xWidth As String
        Dim zPoint As Double()
        Dim nGL As Double
        Dim mGL As Double
        Dim Mitte As String
        Dim ersatzPt As Point3d
        Dim ExistGID As Boolean
        Dim mcount As Integer
        Dim ssx As DBObjectCollection
        Dim GlWidth As String
        Dim GlHeight As String
        Dim basePt As Point3d

        GLNR = ""

        uMin = Nothing
        uMax = Nothing

        ' zPoint is the origin; it serves as the base point of the new block definition and as the
        ' target point when the outline is moved.
        zPoint = New Double(2) {0, 0, 0}
        ' Width and height come from the polyline's extents, rounded to two decimals: min (100,50)
        ' and max (1300.456,850) give BRLen 1200.46 and BHLen 800.
        Bbox = Pline.GeometricExtents
        uMin = Bbox.MinPoint
        uMax = Bbox.MaxPoint
        BRLen = Round(uMax.X - uMin.X, 2)
        BHLen = Round(uMax.Y - uMin.Y, 2)

        ' The current glazing number is read from USERi1 and stored back one higher, so the next
        ' call starts from a new number even if this one is used.
        GLNR = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("USERi1")
        SetVariable("USERi1", GLNR + 1)
        UZeit = Math.Round(
            ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("TDUUPDATE"),
            0
        ).ToString


        ' The block name joins the number and the whole-number TDUUPDATE value, for example GLNR 7
        ' and UZeit 12345 give "GL7_12345".
        GID = "GL" & GLNR & "_" & UZeit
        mcount = 0

        ' Raises the number until no block of that name exists, writing each raised value back to
        ' USERI1; the loop stops after at most 100001 checks.
        Do Until mcount > 100000

            ExistGID = IsBlockExist(GID)

            If ExistGID = True Then
                GLNR = GLNR + 1
                GID = "GL" & GLNR & "_" & UZeit
                SetVariable("USERI1", GLNR)
            Else
                Exit Do
            End If

            mcount += 1

        Loop

        Debug.Print("1: " & GID)

        pr = ConvertDoubleToPoint3D(zPoint)
        ' The block definition is created with its base at the origin, which is why the outline is
        ' moved to the origin before its entities are added.
        uBTR = CreateBlock(pr, GID, True)


        Debug.Print("2: " & GID)

        nGL = 1.0
        mGL = 0.7
        tmpPT = ConvertDoubleToPoint3D(zPoint)

        ' Moving the outline so its lower-left extents corner lands on the origin keeps the block
        ' geometry relative to that corner; the final insertion at uMin puts it back in place.
        basCADComDotNET.Move(Pline, uMin, tmpPT)

        ' ssx gathers the block's content in this order: the outline, its copy, the definition
        ' block and the hatch block.
        ssx = New DBObjectCollection
        ssx.Add(Pline)
        nPL1 = New Dictionary(Of String, String)
        nPL1.Add("Layer", "TELVOVAN_DEF")
        nPL1.Add("Linetype", "Continuous")

        UpdatePolyline(Pline, nPL1)
        ' basePt is the default point, so the copy is displaced by zero and lies exactly over the
        ' original.
        UPline = Copy(Pline, basePt, basePt, "$$")
        nPL2 = New Dictionary(Of String, String)
        ' Entities on layer 0 with ByBlock linetype take their layer and linetype from the block
        ' reference. The copy therefore shows in the Layer passed in, while the original stays on
        ' TELVOVAN_DEF with a continuous line.
        nPL2.Add("Layer", "0")
        nPL2.Add("Linetype", "ByBlock")
        UpdatePolyline(UPline, nPL2)
        ssx.Add(UPline)

        Try

            ' The definition block goes in at the origin at scale 1 on TELVOVAN_DEF, and its
            ' attributes record the layer, block name, width (THICK), height (RAD) and glaze name.
            ' On a ZwCAD error it is left out of ssx and only a message is shown.
            BlkRefGRID = InsertBlock("TELVOVAN_DEF2.dwg", pr, "TELVOVAN_DEF", nGL, 0)

            nAT = New Dictionary(Of String, String)
            nAT.Add("MAT", Layer)
            nAT.Add("NAME", GID)
            nAT.Add("THICK", BRLen.ToString)
            nAT.Add("RAD", BHLen.ToString)
            nAT.Add("MI", "0.0")
            nAT.Add("PRF", GlazeName)
            nAT.Add("ATT1", "0.0")
            nAT.Add("ATT2", "0.0")
            nAT.Add("AXIS", "0.0")
            nAT.Add("STK", "1")
            UpdateAttributes(BlkRefGRID, nAT)

            ssx.Add(BlkRefGRID)

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox(ex.Message, vbCritical, txGlazeProg)
        End Try

        ' The hatch block is placed at the outline's centre relative to the origin, for 1200.46 x
        ' 800 that is (600.23, 400), and inserted at scale 0.7 on GL_HATCH.
        NDim = New Double(2) {BRLen / 2, BHLen / 2, 0}

        ersatzPt = ConvertDoubleToPoint3D(NDim)

        Try
            BlkRefGRID = InsertBlock("GL1.dwg", ersatzPt, "GL_HATCH", mGL, 0)

            ssx.Add(BlkRefGRID)
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox(ex.Message, vbCritical, txGlazeProg)
        End Try

        ' All gathered entities become the content of block GID, which must happen before the
        ' reference is inserted at the original corner uMin on the passed layer.
        AddObjectsToBlock(GID, ssx)
        Debug.Print("3: " & GID)

        BlkRefGRID = InsertBlock(GID, uMin, Layer, nGL, 0)

        uMin = Nothing
        uMax = Nothing

        Debug.Print("4: " & GID)

        xName = GlazeName
        xWidth = ""
        GlWidth = ""
        GlHeight = ""
        Mitte = GID


        ' With xCAD set to "acad" the profile, width and height texts stay empty. Otherwise PRF
        ' reads e.g. "Float (1200.46x800)" and BREITE and HOEHE get the two sizes.
        If Common.xCAD = "acad" Then

        Else

            xWidth = xName & " (" & Math.Abs(BRLen).ToString & "x" & Math.Abs(BHLen).ToString & ")"
            GlWidth = Math.Abs(BRLen).ToString
            GlHeight = Math.Abs(BHLen).ToString
        End If

        Debug.Print("5: " & GID)

        Try
            ' Four attribute definitions of height 3.5 are added at the block's origin on
            ' TELVOVAN_DEF; DoAttUpdate for GID runs only after all four exist.
            AddAttribute(GID, 3.5, True, "Profilename", pr, "PRF", xWidth, "TELVOVAN_DEF")
            AddAttribute(GID, 3.5, True, "Breite", pr, "BREITE", GlWidth, "TELVOVAN_DEF")
            AddAttribute(GID, 3.5, True, "Hoehe", pr, "HOEHE", GlHeight, "TELVOVAN_DEF")
            AddAttribute(GID, 3.5, True, "Dim", pr, "DIM", GlDim, "TELVOVAN_DEF")

            DoAttUpdate(GID)

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox(ex.Message, vbCritical, txGlazeProg)
        End Try
    End Sub


    ''' <summary>
    ''' Gets the direction angle of the vector from wp to wp1 and writes offsets for distance wab
    ''' into pt1 and pt2, which are not local to this method. Any runtime error jumps to LPT, where
    ''' error 0 just leaves and any other shows a message and is cleared.
    ''' </summary>
    Function winkel1(ByVal wp() As Double, ByVal wp1() As Double, ByVal wab As Double)

        On Error GoTo LPT
        Dim gen As Double
        Dim gegen As Double
        Dim pt11 As Point2d
        Dim pt22 As Point2d
        Dim res As Double

        pt11 = ConvertDoubleToPoint2D(wp)
        pt22 = ConvertDoubleToPoint2D(wp1)

        Dim vect As Vector2d = pt11.GetVectorTo(pt22)
        res = vect.Angle

        ' The differences in the .Angle property are related to the AutoCAD
        ' variable ANGDIR. In the standard rotation settings, counterclockwise
        ' angles increase. ANGDIR is set to 0 in these normal installations.
        '
        ' If the user sets ANGDIR in just the right way, clockwise angles
        ' increase going around the circle. In those cases, to get a controller 
        ' callback with the correct property, we have to compute the correct 
        ' inverse of the angle. This should be done for all angles both in 
        ' and out of the API in circumstances where ANGDIR might be set.

        Dim strZRXVernum As String = basCADComDotNET.GetVariable("ZRXVERNUM")

        ' ZRXVERNUM is compared as text, and below "2015.00" the angle is turned by pi, so 90
        ' degrees (pi/2) becomes -pi/2.
        If strZRXVernum < "2015.00" Then res = res - PI

        ' pt1 = wab*tan(a)*cos(a) reduces to wab*sin(a), and pt2 = wab/cos(a) - wab*tan(a)*sin(a)
        ' reduces to wab*cos(a). With a = 0 and wab = 10 this gives pt1 0 and pt2 10.
        gen = wab * Tan(res)
        gegen = wab / Cos(res)
        pt1 = gen * Cos(res)
        pt2 = gegen - gen * Sin(res)

LPT:
        Select Case Err.Number
            Case 0
                Exit Function
            Case Else
                MsgBox(CStr(Err.Number) & vbLf & Err.Description & vbLf & "Error in Winkel1", vbCritical, txGlazeProg)
                Err.Clear()
        End Select
    End Function

#Region "Controls"
    ''' <summary>
    ''' Save Form Position and Size
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub frmGlazing_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        ' Closing the dialog stores its position and size through SaveSettings.
        SaveSettings()

    End Sub
    ''' <summary>
    ''' Solves the profile height balance, total height minus top height C, outer gasket, glass
    ''' total and inner gasket, for the glass bead. For example 80 - 3 - 3 - 24 - 5 gives 45. When
    ''' called with True, the inner gasket is solved from the bead instead; nothing changes while
    ''' GPL is Nothing or has no left profile number.
    ''' </summary>
    Private Sub Calculate_F(Optional ByVal a_bln_CALLfromE As Boolean = False)
        Dim _bln_CLEANING As Boolean = True
        calcTotal()
        If Not GPL Is Nothing Then
            If GPL.ProfilNummerLinks <> "" Then
                calcTotal()
                If a_bln_CALLfromE = False Then
                    txtGlasfalzleiste.Text = CStr(GPL.GesamtProfilHoehe - ParseLocalDouble(txtprofhoheC.Text) - ParseLocalDouble(txtAussendichtung.Text) - ParseLocalDouble(txtTotal.Text) - ParseLocalDouble(txtInnendichtung.Text))
                ElseIf a_bln_CALLfromE = _bln_CLEANING Then
                    txtInnendichtung.Text = CStr(GPL.GesamtProfilHoehe - ParseLocalDouble(txtprofhoheC.Text) - ParseLocalDouble(txtAussendichtung.Text) - ParseLocalDouble(txtTotal.Text) - ParseLocalDouble(txtGlasfalzleiste.Text))
                End If
            End If
        End If
    End Sub

    Private Sub btnProfLinks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProfLinks.Click

        '*************************************************************************************************************************************************************
        ' FUEHRUNGSPROFIL TEIL
        '*************************************************************************************************************************************************************

        ' UMWANDLUNG DER KONVERTEN OBJECT VARIABLEN IN EINEN GENAUEN WERT
        AcInit()
        Dim v As Object = Nothing
        Dim varVal As Double
        ' VIEWTWIST in radians is turned into degrees. bksw is cleared when the twist is more than
        ' 5 degrees from 0, 90, 180, 270 or 360, and is never set True here.
        v = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("VIEWTWIST")
        varVal = Trigo.RadToDeg(v)
        BKSWinkel = varVal


        If Not ((BKSWinkel >= 265 And BKSWinkel <= 275) Or _
          (BKSWinkel >= 355 And BKSWinkel <= 360) Or _
          (BKSWinkel >= 0 And BKSWinkel <= 5) Or _
          (BKSWinkel >= 85 And BKSWinkel <= 95) Or _
          (BKSWinkel >= 175 And BKSWinkel <= 185)) Then
            bksw = False
        End If
        ' BKSWinkel ends as 360 minus the twist, rounded to four decimals and turned back into
        ' radians: a 30 degree twist gives 330 degrees, about 5.7596.
        BKSWinkel = 360 - varVal
        BKSWinkel = Round(BKSWinkel, 4)
        BKSWinkel = Trigo.DegToRad(BKSWinkel)

        AcFocus()

        ' Abfrage Profilelemente links
        '*************************************************************************************************************************************************************

        Try
            ' A ZwCAD error during the left profile pick shows txAcadSlow. When GPL stays Nothing
            ' the handler leaves before any field is filled and the right pick stays as it was.
            GPL = CAD.AuswahlProfilLinks()
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox(txAcadSlow, 16 + 4096, txGlazeProg)
        End Try


        If GPL Is Nothing Then
            Exit Sub
        End If

        ' Gasket fields that read as zero get the defaults 3 outside and 5 inside, which the bead
        ' formula below needs.
        If ParseLocalDouble(Me.txtAussendichtung.Text) = 0 Then
            Me.txtAussendichtung.Text = "3"
        End If
        If ParseLocalDouble(Me.txtInnendichtung.Text) = 0 Then
            Me.txtInnendichtung.Text = "5"
        End If

#Region "Abfragen aus Access nach 2 Zahlen initialisieren Lueftungsspalt Innen"
        '#######################################################################
        'Abfragen aus Access nach 2 Zahlen initialisieren Lüftungsspalt Innen
        '####################################################################

        LimdbSearchParameters(GPL.ProfilNummerLinks)

        ' A database row for the left profile number colours the dependent fields pink, and only
        ' its first row is read.
        If RowLimParameters.Length > 0 Then

            SetBackColorTextBoxes(1)

            ' Profilhoeheoberteil
            If IIf(IsDBNull(RowLimParameters(0).Item("Param10")), 0, RowLimParameters(0).Item("Param10")) > 0 Then
                Me.txtprofhoheC.Text = RowLimParameters(0).Item("Param10")
            Else
                If ParseLocalDouble(Me.txtprofhoheC.Text) = 0 Then
                    Me.txtprofhoheC.Text = "3"
                End If
            End If

            ' Lueftungsspalt Innen
            If IIf(IsDBNull(RowLimParameters(0).Item("Param20")), 0, RowLimParameters(0).Item("Param20")) > 0 Then
                Me.txtprofLinksA.Text = RowLimParameters(0).Item("Param20")
                ' The Validated handlers are called directly so that dependent fields update as if
                ' the user had left the field.
                Call txtprofLinksA_Validated(Nothing, Nothing)
            Else
                If ParseLocalDouble(Me.txtprofLinksA.Text) = 0 Then
                    Me.txtprofLinksA.Text = "14"
                    Call txtprofLinksA_Validated(Nothing, Nothing)
                End If
            End If

            ' Gesamthoehe Profil
            If IIf(IsDBNull(RowLimParameters(0).Item("Param5")), 0, RowLimParameters(0).Item("Param5")) > 0 Then
                ' calcTotal runs before GesamtProfilHoehe is replaced by Param5, and the bead is
                ' then recomputed from that database height.
                Me.calcTotal()
                GPL.GesamtProfilHoehe = RowLimParameters(0).Item("Param5")
                Me.txtGlasfalzleiste.Text = CStr(GPL.GesamtProfilHoehe - ParseLocalDouble(txtprofhoheC.Text) - ParseLocalDouble(txtAussendichtung.Text) - ParseLocalDouble(txtTotal.Text) - ParseLocalDouble(txtInnendichtung.Text))
            Else
                Me.txtGlasfalzleiste.Text = GPL.GesamtProfilHoehe - ParseLocalDouble(txtprofhoheC.Text) - ParseLocalDouble(txtAussendichtung.Text) - ParseLocalDouble(txtTotal.Text) - ParseLocalDouble(txtInnendichtung.Text)
            End If

            ' Glasfalzbreite Profil
            If IIf(IsDBNull(RowLimParameters(0).Item("Param18")), 0, RowLimParameters(0).Item("param18")) > 0 Then
                ' A positive Param18 sets the left rebate width; otherwise 20 is set only if the
                ' field is still zero.
                Me.txtProfLFalz.Text = RowLimParameters(0).Item("Param18")
                Call txtProfLFalz_Validated(Nothing, Nothing)
            Else
                If ParseLocalDouble(Me.txtProfLFalz.Text) = 0 Then
                    Me.txtProfLFalz.Text = 20
                    Call txtProfLFalz_Validated(Nothing, Nothing)
                End If
            End If

            ' TextBox3 shows the total profile height used in the bead formula.
            Me.TextBox3.Text = GPL.GesamtProfilHoehe.ToString

        Else ' NO RowLimParameters>0

            ' Without a database row the same defaults apply (rebate 20, top height 3, ventilation
            ' gap 14) and the bead is computed from the picked profile's own height.
            If ParseLocalDouble(Me.txtProfLFalz.Text) = 0 Then
                Me.txtProfLFalz.Text = 20
                Call txtProfLFalz_Validated(Nothing, Nothing)
            End If
            If ParseLocalDouble(Me.txtprofhoheC.Text) = 0 Then
                Me.txtprofhoheC.Text = "3"
            End If
            If ParseLocalDouble(Me.txtprofLinksA.Text) = 0 Then
                Me.txtprofLinksA.Text = "14"
                Call txtprofLinksA_Validated(Nothing, Nothing)
            End If
            Me.calcTotal()

            Me.TextBox3.Text = GPL.GesamtProfilHoehe.ToString
            Me.txtGlasfalzleiste.Text = CStr(GPL.GesamtProfilHoehe - ParseLocalDouble(txtprofhoheC.Text) - ParseLocalDouble(txtAussendichtung.Text) - ParseLocalDouble(txtTotal.Text) - ParseLocalDouble(txtInnendichtung.Text))

        End If
#End Region ' Abfragen aus Access nach 2 Zahlen initialisieren Lueftungsspalt Innen

        '*******************************************************************************************************

        ' Enabled rechtes Profil wählen
        '*************************************************************************************************************************************************************
        Me.btnProfRecht.Enabled = True

    End Sub

    ''' <summary>
    ''' Uses the same view twist handling as the left pick. OK is enabled whenever
    ''' AuswahlProfilRechts returns without a ZwCAD error, even if GPR is Nothing.
    ''' </summary>
    Private Sub btnProfRecht_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProfRecht.Click

        ' UMWANDLUNG DER KONVERTEN OBJECT VARIABLEN IN EINEN GENAUEN WERT
        '*************************************************************************************************************************************************************
        AcInit()
        Dim v As Object = Nothing
        Dim varVal As Double
        v = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("VIEWTWIST")
        varVal = Trigo.RadToDeg(v)
        BKSWinkel = varVal


        If Not ((BKSWinkel >= 265 And BKSWinkel <= 275) Or _
          (BKSWinkel >= 355 And BKSWinkel <= 360) Or _
          (BKSWinkel >= 0 And BKSWinkel <= 5) Or _
          (BKSWinkel >= 85 And BKSWinkel <= 95) Or _
          (BKSWinkel >= 175 And BKSWinkel <= 185)) Then
            bksw = False
        End If
        BKSWinkel = 360 - varVal
        BKSWinkel = Round(BKSWinkel, 4)
        BKSWinkel = Trigo.DegToRad(BKSWinkel)

        AcFocus()

        ' Abfrage Profilelemente rechts
        '*************************************************************************************************************************************************************
        Try
            GPR = CAD.AuswahlProfilRechts()
            Me.btnOK.Enabled = True
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox(txAcadSlow, 16 + 4096, txGlazeProg)
        End Try


    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Fills the glass object from the fields before drawing, then regenerates the drawing and
        ' clears the pink database marks.
        fill_GlasObject()
        MBAGLASS_NEW()
        CAD.ZeichnungRegen()
        SetBackColorTextBoxes(0)
    End Sub

    ''' <summary>
    ''' Code 0 resets eleven inputs to white, including the numeric spinners. Code 1 marks only the
    ''' six database-filled text boxes pink, and any other code changes nothing.
    ''' </summary>
    Private Sub SetBackColorTextBoxes(ByVal a_byt_DatabaseColor As Byte)

        Select Case a_byt_DatabaseColor

            Case 0
                Me.txtprofhoheC.BackColor = Color.White
                Me.txtprofLinksA.BackColor = Color.White
                Me.txtprofrechtsB.BackColor = Color.White
                Me.txtGlasfalzleiste.BackColor = Color.White
                Me.txtProfRFalz.BackColor = Color.White
                Me.txtProfLFalz.BackColor = Color.White
                Me.nmrInnen1.BackColor = Color.White
                Me.nmrLZR1.BackColor = Color.White
                Me.nmrInnen2.BackColor = Color.White
                Me.nmrLZR2.BackColor = Color.White
                Me.nmrAussen.BackColor = Color.White

            Case 1
                Me.txtprofhoheC.BackColor = Color.Pink
                Me.txtprofLinksA.BackColor = Color.Pink
                Me.txtprofrechtsB.BackColor = Color.Pink
                Me.txtGlasfalzleiste.BackColor = Color.Pink
                Me.txtProfRFalz.BackColor = Color.Pink
                Me.txtProfLFalz.BackColor = Color.Pink

        End Select

    End Sub

    Private Sub btnZuruck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZuruck.Click

        ' Calls CAD.Redo and sets m_bln_Zuruck, then clears the database marks.
        CAD.Redo()
        m_bln_Zuruck = True
        SetBackColorTextBoxes(0)

    End Sub

    ''' <summary>
    ''' The button's text works as a mode flag. txNew switches to free entry of an own ("Eigen")
    ''' glass, and txEscape leaves it. On leaving, the user is offered a save when values changed
    ''' and a name was entered, and a failed Save keeps the entry mode. Errors jump to Notfound and
    ''' end the handler silently.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        On Error GoTo Notfound
        Select Case Me.btnNew.Text
            Case txNew
                Me.btnNew.Text = txEscape
                Me.btnNew.ImageKey = "Undo"
                Me.btnSave.Text = txSave
                Me.btnSave.ImageKey = "Save"
                Me.btnSave.Enabled = True
                Me.Refresh()
                Me.cmbGlasCategory.SelectedItem = "Eigen"
                Me.cmbGlasSelection.DropDownStyle = ComboBoxStyle.Simple
                Me.cmbGlasSelection.Text = ""
                Me.cmbGlasSelection.Focus()
                m_bln_UserValuesChanged = True

            Case txEscape
                If Me.m_bln_UserValuesChanged And (Not (Me.cmbGlasSelection.Text = "")) Then
                    If MsgBox(txWouldSave, 4096 + vbYesNo, txGlazeProg) = vbYes Then
                        If Not Save() Then Exit Sub
                    End If
                End If
                Me.btnNew.Text = txNew
                Me.btnNew.ImageKey = "btnPlus"
                ' After leaving entry mode, Save turns into Delete for own glasses and is disabled
                ' for other categories.
                If Me.cmbGlasCategory.SelectedItem = "Eigen" Then
                    Me.btnSave.Enabled = True
                    Me.btnSave.Text = txDelete
                    Me.btnSave.ImageKey = "Delete"
                Else
                    Me.btnSave.Enabled = False
                End If
                Me.cmbGlasSelection.DropDownStyle = ComboBoxStyle.DropDownList
                Me.m_bln_UserValuesChanged = False
                Me.Refresh()
        End Select
        Exit Sub
Notfound:

    End Sub
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        On Error GoTo error_handler
        Dim iRows() As DataRow
        Select Case Me.btnSave.Text
            Case txSave
                ' Saving needs a name; an empty one shows txDescription and keeps entry mode open.
                If Not Me.cmbGlasSelection.Text = "" Then
                    If Not Save() Then Exit Sub
                Else
                    MsgBox(txDescription, vbCritical, txGlazeProg)
                    Exit Sub
                End If
                Me.btnSave.Enabled = False
                Me.btnNew.Text = txNew
                Me.btnNew.ImageKey = "btnPlus"
                Me.cmbGlasSelection.DropDownStyle = ComboBoxStyle.DropDownList
                Me.m_bln_UserValuesChanged = False
                cmbGlasCategory_SelectedValueChanged(Nothing, Nothing)
            Case txDelete
                ' Single quotes in the name are doubled so the DataTable filter expression stays
                ' valid. Only the first matching GLS_Eigen row is deleted, and then the whole
                ' dataset is written with its schema to dbGlazePath.
                iRows = DsGlazing.Tables("GLS_Eigen").Select(" Bez= '" & Replace(CStr(Me.cmbGlasSelection.SelectedItem), "'", "''") & "'")
                If Not iRows Is Nothing Then
                    If iRows.Length > 0 Then
                        iRows(0).Delete()
                        DsGlazing.WriteXml(dbGlazePath, XmlWriteMode.WriteSchema)
                    End If
                End If
                ' The category handler reloads the glass list before Glaze is selected again.
                cmbGlasCategory_SelectedValueChanged(Nothing, Nothing)
        End Select
        Me.cmbGlasSelection.SelectedItem = Glaze
        Exit Sub
error_handler:
        MsgBox(Err.Description, MsgBoxStyle.SystemModal, txGlazeProg)
    End Sub
#End Region ' Controls

    Private Sub txtLinksA_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLinksA.Validated
        ' After the left value A is validated it is copied to the right value B, so both sides
        ' start equal.
        Me.txtRechtsB.Text = Me.txtLinksA.Text
    End Sub

    Private Sub lblTitle_MouseMove1(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' While the left button is held, the control follows the screen cursor: the cursor sits 10
        ' px right of its left edge and 150 px below its top.
        If Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
            Me.Top = Control.MousePosition.Y - 150
            Me.Left = Control.MousePosition.X - 10
        End If
    End Sub

    Private Sub lblTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Whiped_Out Then
        End If
    End Sub

End Class
