' Draws a glazing cross-section into the active BricsCAD drawing from the values entered in this
' control, and saves user-defined glass build-ups to the glazing dataset. MBAGLASS_NEW reads the
' pane and gap thicknesses and the profile texts, and calls GlasEinf for the glass itself. It then
' adds edge lines and two rebate rectangles (through DrawFalz) around the span between GPL.Point1
' and GPL.Point2, and joins all of these entities into one named group. GPL must therefore already
' hold both points, Material, FalzLB, LappenDicke and GesamtProfilHoehe. The Validated handlers
' recompute through Calculate_F, and Save appends the current pane values as a new row and
' rewrites the XML file.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.ComponentModel
Partial Public Class clsGlazing
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Parameterless signature: cev_DrawingChanged raises DwgChanged with no arguments, so
    ''' listeners learn only that the drawing changed, not which one.
    ''' </summary>
    Public Delegate Sub DwgChangedEventHandler()

    '==========================================================
    'Variable: GPL/GPR
    'Zweck:    GlasParameter Instance mit Werte als Property
    '==========================================================


    Function MBAGLASS_NEW() As Object
        ' Any failure jumps to L0. Entities already drawn stay in the drawing, but the group at
        ' the end is not created.
        On Error GoTo L0
        Dim LiftHeigh As Double
        Dim LicsWinkel As Double
        Dim ZahlNumb As String
        Dim ObjFalz As Teigha.DatabaseServices.Polyline
        Dim ObjDichtung As Teigha.DatabaseServices.Polyline
        Dim ObjTop As Teigha.DatabaseServices.Polyline
        Dim TopItsId As ObjectId
        Dim FalzItsId As ObjectId
        Dim ObjTopFlach As Teigha.DatabaseServices.Polyline
        Dim DichtungItsId As ObjectId
        Dim FarzLengthX As Double
        Dim PersSonTyp As Object
        Dim Einstandlinks, Einstandrechts As Double
        Dim FalzGlasleiste, FalzDichtung As Double
        Dim DBObCollect As Teigha.DatabaseServices.DBObjectCollection
        Dim PointF1(), PointF2() As Double
        Dim arrayPoint1 As Point2d
        Dim arrayPoint2 As Point2d
        Dim MatterialName As String


        ' Order is outer pane, gap 1, inner pane 1, gap 2, inner pane 2, and ZahlNumb below keeps
        ' this same order.
        Dim GlasD1 As Double = CType(nmrAussen.Value, Double)
        Dim LufZwR1 As Double = CType(nmrLZR1.Value, Double)
        Dim GlasD2 As Double = CType(nmrInnen1.Value, Double)
        Dim LufZwR2 As Double = CType(nmrLZR2.Value, Double)
        Dim GlasD3 As Double = CType(nmrInnen2.Value, Double)
        ' Empty or non-numeric text gives 0.
        Einstandlinks = ParseLocalDouble(txtprofLinksA.Text)
        Einstandrechts = ParseLocalDouble(txtRechtsB.Text)

        ' Height handed to GlasEinf is profile height C plus the outer seal, e.g. 20 + 3 = 23.
        LiftHeigh = ParseLocalDouble(txtprofhoheC.Text) + ParseLocalDouble(txtAussendichtung.Text)
        ' CType to String follows the current culture, so a fractional value such as 4.5 may
        ' appear with a comma in this semicolon-separated list.
        ZahlNumb = CType(GlasD1, String) + ";" + CType(LufZwR1, String) + ";" + CType(GlasD2, String) + ";" + CType(LufZwR2, String) + ";" + CType(GlasD3, String)

        ReDim PointF1(2)
        PersSonTyp = Nothing
        ' VIEWTWIST is returned in radians and is converted to degrees for the band test below.
        PersSonTyp = Bricscad.ApplicationServices.Application.GetSystemVariable("VIEWTWIST")
        LicsWinkel = Trigo.RadToDeg(PersSonTyp)
        BKSWinkel = LicsWinkel
        ' Accepted bands lie within 5 degrees of 0, 90, 180, 270 or 360. A twist of 2 degrees
        ' leaves bksw unchanged, and 30 degrees clears it. This code only ever clears the flag.
        If Not ((BKSWinkel >= 265 And BKSWinkel <= 275) Or _
       (BKSWinkel >= 355 And BKSWinkel <= 360) Or _
       (BKSWinkel >= 0 And BKSWinkel <= 5) Or _
       (BKSWinkel >= 85 And BKSWinkel <= 95) Or _
       (BKSWinkel >= 175 And BKSWinkel <= 185)) Then
            bksw = False
        End If
        'BKS 360 abkappen
        BKSWinkel = 360 - LicsWinkel
        ' Complements the twist to 360 before converting back to radians, e.g. a twist of 90
        ' degrees gives 270. Rounding to four decimals trims noise from the radian conversion.
        BKSWinkel = Math.Round(BKSWinkel, 4)
        BKSWinkel = Trigo.DegToRad(BKSWinkel)
        '-------------------------------------------------
        'Anzahl der Profil im Glas rum = 1
        '-------------------------------------------------
        Dim ProfilAnzahl As Object
        ' USERi1 acts as a drawing-wide counter. The old value names the group, and the stored
        ' value is raised for the next call, e.g. 3 gives group "GL3_..." and leaves USERi1 at 4.
        ProfilAnzahl = Bricscad.ApplicationServices.Application.GetSystemVariable("USERi1")
        SetVariable("USERi1", ProfilAnzahl + 1)
        Dim InsertTime As String = Format(Now, "yymmddHHmmss").ToString
        ' GlasEinf supplies the collection that every later entity is appended to, so the final
        ' group holds the glass plus all profile lines.
        DBObCollect = GlasEinf(CType(GPL.Point1, Double()), CType(GPL.Point2, Double()), ZahlNumb, Einstandlinks, LiftHeigh)
        Dim ProfilInsertPunkt1(2) As Double
        Dim PointF(3) As Double
        ReDim PointF1(2), PointF2(2)
        ' DefultPoint is the anchor for every offset below. Point1 must be a Double array with at
        ' least three elements, because index 2 is read.
        DefultPoint = GPL.Point1
        Punkt1 = GPL.Point1
        Punkt2 = GPL.Point2
        ReDim PointF(3)
        ' DrawLWPolyline takes flat x,y pairs, so the z values are dropped here.
        PointF(0) = GPL.Point1(0)
        PointF(1) = GPL.Point1(1)
        PointF(2) = GPL.Point2(0)
        PointF(3) = GPL.Point2(1)
        arrayPoint1 = New Point2d(PointF(0), PointF(1))
        arrayPoint2 = New Point2d(PointF(2), PointF(3))


        ' Edge lines use the first two characters of the material plus "_EDGE", e.g. "GLxyz" gives
        ' "GL_EDGE". The rectangles in DrawFalz use the full material name.
        MatterialName = Mid(GPL.Material, 1, 2) + "_EDGE"
        'MperKante fur Profil usn Falz namen ergebnisse
        FalzItsId = DrawLWPolyline(PointF, False, MatterialName)


        ObjFalz = GetEntityFromId(FalzItsId)
        ' Only the first edge line runs to Point2 itself. The later lines and the right rectangle
        ' are laid out along x from DefultPoint, using this distance as their length.
        FarzLengthX = arrayPoint1.GetDistanceTo(arrayPoint2)
        DBObCollect.Add(ObjFalz)

        'Untere Profile
        'von Slide style ins elementeTabelle Bauteile GL_EDGE
        PointF1(0) = DefultPoint(0)
        ' Example: Point1 (100,50,0) and a length of 300 with LappenDicke 5 give a line from
        ' (100,55) to (400,55).
        PointF1(1) = DefultPoint(1) + GPL.LappenDicke
        PointF1(2) = DefultPoint(2)
        PointF2(0) = DefultPoint(0) + FarzLengthX
        PointF2(1) = DefultPoint(1) + GPL.LappenDicke
        PointF2(2) = DefultPoint(2)
        'Drawline wandte x.y und z
        PointF(0) = PointF1(0)
        PointF(1) = PointF1(1)
        PointF(2) = PointF2(0)
        PointF(3) = PointF2(1)
        DichtungItsId = DrawLWPolyline(PointF, False, MatterialName)


        ObjDichtung = GetEntityFromId(DichtungItsId)
        DBObCollect.Add(ObjDichtung)
        'Obere Profile
        'Falzleiste
        ProfilInsertPunkt1(0) = DefultPoint(0) - GPL.FalzLB
        ProfilInsertPunkt1(1) = DefultPoint(1) + GPL.GesamtProfilHoehe
        ProfilInsertPunkt1(2) = DefultPoint(2)
        ' The glazing bead text sets the rectangle depth, and the right rectangle reads the same
        ' field.
        FalzGlasleiste = ParseLocalDouble(txtGlasfalzleiste.Text)
        DBObCollect = DrawFalz(ProfilInsertPunkt1, FalzGlasleiste, DBObCollect)
        'FalzdichtungsEinsat
        ProfilInsertPunkt1(0) = DefultPoint(0) + FarzLengthX
        ProfilInsertPunkt1(1) = DefultPoint(1) + GPL.GesamtProfilHoehe
        ProfilInsertPunkt1(2) = DefultPoint(2)
        FalzDichtung = ParseLocalDouble(txtGlasfalzleiste.Text)
        DBObCollect = DrawFalz(ProfilInsertPunkt1, FalzDichtung, DBObCollect)
        'Top Einsatz
        PointF1(0) = DefultPoint(0)
        ' Insert line sits at profile height minus the bead depth, e.g. 50 + 40 - 15 = 75, which
        ' coincides with the bottom edges of both rectangles.
        PointF1(1) = DefultPoint(1) + (GPL.GesamtProfilHoehe - ParseLocalDouble(txtGlasfalzleiste.Text))
        PointF1(2) = DefultPoint(2)
        PointF2(0) = DefultPoint(0) + FarzLengthX
        PointF2(1) = DefultPoint(1) + (GPL.GesamtProfilHoehe - ParseLocalDouble(txtGlasfalzleiste.Text))
        PointF2(2) = DefultPoint(2)
        PointF(0) = PointF1(0)
        PointF(1) = PointF1(1)
        PointF(2) = PointF2(0)
        PointF(3) = PointF2(1)
        TopItsId = DrawLWPolyline(PointF, False, MatterialName)


        ObjTop = GetEntityFromId(TopItsId)
        DBObCollect.Add(ObjTop)
        'Top
        PointF1(0) = DefultPoint(0)
        ' Top line at full profile height, level with the top edges of both rectangles (y = 90 in
        ' the example).
        PointF1(1) = DefultPoint(1) + GPL.GesamtProfilHoehe
        PointF1(2) = DefultPoint(2)
        PointF2(0) = DefultPoint(0) + FarzLengthX
        PointF2(1) = DefultPoint(1) + GPL.GesamtProfilHoehe
        PointF2(2) = DefultPoint(2)
        PointF(0) = PointF1(0)
        PointF(1) = PointF1(1)
        PointF(2) = PointF2(0)
        PointF(3) = PointF2(1)
        TopItsId = DrawLWPolyline(PointF, False, MatterialName)

        ObjTopFlach = GetEntityFromId(TopItsId)
        DBObCollect.Add(ObjTopFlach)


        ' Group name combines the pre-increment counter and a year-month-day-hour-minute-second
        ' stamp.
        CreateGroup("GL" & ProfilAnzahl & "_" & Format(Now, "yyMMddHHmmss").ToString, DBObCollect)

        ' Both parameter sets are highlighted only when their ObjectId has been set; an unset
        ' ObjectId equals Nothing.
        If GPL IsNot Nothing Then
            If Not GPL.ObjectId = Nothing Then
                Highlight(GPL.ObjectId, True)
            End If
        End If

        If GPR IsNot Nothing Then
            If Not GPR.ObjectId = Nothing Then
                Highlight(GPR.ObjectId, True)
            End If
        End If

        Exit Function
L0:
        ' This one error code ends the function silently. Every other error shows its number and
        ' description, then is cleared.
        If Err.Number = -2147352567 Then
            Exit Function
        End If
        MsgBox(Err.Number & vbLf & Err.Description & vbLf & "Unespected error", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, txGlazeProg)
        Err.Clear()
        Exit Function
    End Function


    ''' <summary>
    ''' Draws a rectangle FalzLB wide and Tiefe deep whose top-left corner is FirstPunkt, going
    ''' top-left, top-right, bottom-right, bottom-left. It appends the rectangle to objents and
    ''' returns that same collection. FirstPunkt (80,90,0) with FalzLB 20 and Tiefe 15 gives
    ''' (80,90), (100,90), (100,75), (80,75).
    ''' </summary>
    Private Function DrawFalz(FirstPunkt As Object, Tiefe As Double, objents As Teigha.DatabaseServices.DBObjectCollection) As Teigha.DatabaseServices.DBObjectCollection
        Dim ObjectId As ObjectId
        Dim Polyline As Teigha.DatabaseServices.Polyline
        Dim Rechteck(11) As Double


        Rechteck(0) = FirstPunkt(0)
        Rechteck(1) = FirstPunkt(1)
        Rechteck(2) = FirstPunkt(2)
        Rechteck(3) = FirstPunkt(0) + GPL.FalzLB
        Rechteck(4) = FirstPunkt(1)
        Rechteck(5) = FirstPunkt(2)
        Rechteck(6) = FirstPunkt(0) + GPL.FalzLB
        Rechteck(7) = FirstPunkt(1) - Tiefe
        Rechteck(8) = FirstPunkt(2)
        Rechteck(9) = FirstPunkt(0)
        Rechteck(10) = FirstPunkt(1) - Tiefe
        Rechteck(11) = FirstPunkt(2)
        ObjectId = DrawRectangPoint3D(Rechteck, GPL.Material)
        Polyline = GetEntityFromId(ObjectId)
        objents.Add(Polyline)
        Return objents
    End Function

    ''' <summary>
    ''' Leaving a dimension field recomputes through Calculate_F with False. Only the glazing bead
    ''' field passes True.
    ''' </summary>
    Private Sub txtInnendichtung_Validated(sender As Object, e As EventArgs) Handles txtInnendichtung.Validated
        Calculate_F(False)
    End Sub


    Private Sub txtAussendichtung_Validated(sender As Object, e As EventArgs) Handles txtAussendichtung.Validated
        Calculate_F(False)
    End Sub

    Private Sub txtprofhoheC_Validated(sender As Object, e As EventArgs) Handles txtprofhoheC.Validated
        Calculate_F(False)
    End Sub



    Private Sub txtProfRFalz_Validated(sender As Object, e As EventArgs) Handles txtProfRFalz.Validated
        Calculate_F(False)
    End Sub

    Private Sub txtprofrechtsB_Validated(sender As Object, e As EventArgs) Handles txtprofrechtsB.Validated
        Calculate_F(False)
    End Sub

    Private Sub txtprofLinksA_Validated(sender As Object, e As EventArgs) Handles txtprofLinksA.Validated
        ' Left value is copied to the right field before recalculating, so validating the left
        ' field always overwrites any separate right entry.
        txtprofrechtsB.Text = txtprofLinksA.Text
        Calculate_F(False)
    End Sub

    Private Sub txtProfLFalz_Validated(sender As Object, e As EventArgs) Handles txtProfLFalz.Validated
        ' Same mirroring for the rebate: the left rebate value replaces the right one.
        txtProfRFalz.Text = txtProfLFalz.Text
        Calculate_F(False)
    End Sub

    Private Sub txtGlasfalzleiste_Validated(sender As Object, e As EventArgs) Handles txtGlasfalzleiste.Validated
        Calculate_F(True)
    End Sub



    Private Sub nmrInnen2_Validated(sender As Object, e As EventArgs) Handles nmrInnen2.Validated
        Calculate_F(False)
    End Sub

    Private Sub nmrLZR2_Validated(sender As Object, e As EventArgs) Handles nmrLZR2.Validated
        Calculate_F(False)
    End Sub

    Private Sub nmrInnen1_Validated(sender As Object, e As EventArgs) Handles nmrInnen1.Validated
        Calculate_F(False)
    End Sub

    Private Sub nmrLZR1_Validated(sender As Object, e As EventArgs) Handles nmrLZR1.Validated
        Calculate_F(False)
    End Sub

    Private Sub nmrAussen_Validated(sender As Object, e As EventArgs) Handles nmrAussen.Validated
        Calculate_F(False)
    End Sub

    Private Sub btnAussendchtung_Click(sender As Object, e As EventArgs) Handles btnAussendchtung.Click
    End Sub

    Private Sub btnInnendichtung_Click(sender As Object, e As EventArgs) Handles btnInnendichtung.Click
    End Sub

    Private Sub btnGlasfalzleiste_Click(sender As Object, e As EventArgs) Handles btnGlasfalzleiste.Click

    End Sub

    ''' <summary>
    ''' Returns False with nothing changed when the name already exists or the outer pane is zero.
    ''' Returns True after the row is written. Other errors are passed on to the caller.
    ''' </summary>
    Private Function Save() As Boolean
        On Error GoTo L0
        Dim GlazeSelection As String = cmbGlasSelection.Text
        Dim rowNew As Data.DataRow
        Dim rows() As Data.DataRow
        ' Single quotes are doubled so that a name containing ' keeps the filter valid. Because
        ' the filter compares with '=', characters such as '*' or '%' are matched literally.
        rows = DsGlazing.Tables("GLS_Eigen").Select("Bez = '" & GlazeSelection.Replace("'", "''") & "'")
        ' Any existing row with the same Bez blocks the save, so names stay unique in GLS_Eigen.
        If rows.Count > 0 Then
            MsgBox(txAlreadyExist, MsgBoxStyle.SystemModal, txGlazeProg)
            Return False
        End If

        ' Only the outer pane must be non-zero, so the inner panes and gaps may be stored as 0.
        If Val(nmrAussen.Value) = 0 Then
            MsgBox(txNullValue, MsgBoxStyle.SystemModal, txGlazeProg)
            Return False
        End If
        'Neue Glass konstruktion Geben
        rowNew = DsGlazing.Tables("GLS_Eigen").NewRow
        rowNew("Bez") = GlazeSelection
        ' Values are stored multiplied by 10, e.g. 4 becomes 40 and 16 becomes 16 × 10 = 160.
        rowNew("S1_Staerke") = Val(nmrAussen.Value) * 10
        rowNew("S2_Staerke") = Val(nmrInnen1.Value) * 10
        rowNew("S3_Staerke") = Val(nmrInnen2.Value) * 10
        rowNew("Z1_Staerke") = Val(nmrLZR1.Value) * 10
        rowNew("Z2_Staerke") = Val(nmrLZR2.Value) * 10
        DsGlazing.Tables("GLS_Eigen").Rows.Add(rowNew)
        ' The whole dataset is rewritten with its schema, so the file also reflects any other
        ' pending changes in DsGlazing.
        DsGlazing.WriteXml(dbGlazePath, System.Data.XmlWriteMode.WriteSchema)
        'neue Glaskonstruktion als aktuelle nehmen
        Glaze = GlazeSelection
        m_bln_UserValuesChanged = False
        'ComboBox bestuecken
        cmbGlasCategory.SelectedItem = "Isolierglas"
        cmbGlasCategory.SelectedItem = "Eigen"
        Return True
        Exit Function
L0:
        ' Rethrows with the original number, source and description, so Save never reports failure
        ' through its return value.
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Exit Function
    End Function

    Private Sub cmbGlasSelection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbGlasSelection.SelectedIndexChanged
        ' Restores the normal background that the category handler sets to yellow when no glass
        ' entries exist.
        cmbGlasSelection.BackColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.Window)
    End Sub

    Private Sub cmbGlasCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbGlasCategory.SelectedIndexChanged
        ' Picking the first entry also fires the selection handler above, which clears any yellow
        ' marking.
        If cmbGlasSelection.Items.Count > 0 Then
            cmbGlasSelection.SelectedIndex = 0
        Else
            cmbGlasSelection.BackColor = Drawing.Color.Yellow
        End If
    End Sub

    Private Sub dlgOpen_FileOk(sender As Object, e As CancelEventArgs) Handles dlgOpen.FileOk

    End Sub

    Private Sub grpProfile_Enter(sender As Object, e As EventArgs) Handles grpProfile.Enter

    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles GroupBox1.Enter

    End Sub

    Private Sub AcFocus()
    End Sub

    Private Sub AcInit()
    End Sub


    Private Sub cev_DrawingChanged(ByVal sender As Object, ByVal e As Bricscad.ApplicationServices.DocumentCollectionEventArgs) Handles cev.DrawingChanged
        ' Forwards the document collection's change as the parameterless DwgChanged event.
        RaiseEvent DwgChanged()
    End Sub

End Class

'============================================================================================
'Class:  GlasParamter
'Zweck:  Glass Werte Speichern und Weitergeben
'============================================================================================
Public Class GlasParameter
    ''' <summary>
    ''' Plain value holder with no validation. MBAGLASS_NEW reads Point1, Point2, Material, FalzLB,
    ''' LappenDicke, GesamtProfilHoehe and ObjectId from it.
    ''' </summary>
    Private m_GlasDicke1 As Double
    Private m_GlasDicke2 As Double
    Private m_GlasDicke3 As Double
    Private m_LuftZwischenRaum1 As Double
    Private m_LuftZwischenRaum2 As Double
    Private m_LappenDicke As Double
    Private m_EinstandLinks As Double
    Private m_EinstandRechts As Double
    ''' <summary>
    ''' Defaults: the build-up count starts at 2, and the right profile number and supplier start as
    ''' question-mark placeholders.
    ''' </summary>
    Private m_GlasAufbau As Integer = 2
    Private m_GesamtProfilHoehe As Double
    Private m_ProfilNummerLinks As String
    Private m_ProfilNummerRechts As String = "??????"
    Private m_GlasBezeichnung As String
    Private m_GlasLieferant As String = "???????????????"
    Private m_DichtungAusen As Double
    Private m_DichtungInnen As Double
    ''' <summary>
    ''' Held as Object, but MBAGLASS_NEW casts both points to Double arrays and reads indices 0 to
    ''' 2.
    ''' </summary>
    Private m_Point1 As Object
    Private m_Point2 As Object
    Private m_FalzLH, m_FalzLB As Double
    Private m_FalzRH, m_FalzRB As Double
    Private m_Material As String
    '-------------------------------------------
    'Property:  ObjectId
    'Zweck:     ObjectId
    '-------------------------------------------
    Private m_ObjectId As ObjectId
    ''' <summary>
    ''' Left at its default, this compares equal to Nothing, and MBAGLASS_NEW then skips the
    ''' highlight.
    ''' </summary>
    Public Property ObjectId As ObjectId
        Get
            Return m_ObjectId
        End Get
        Set(value As ObjectId)
            m_ObjectId = value
        End Set
    End Property

    ''' <summary>
    ''' Full name is used for the rebate rectangles, and its first two characters form the edge
    ''' layer name.
    ''' </summary>
    Public Property Material As String
        Get
            Return m_Material
        End Get
        Set(value As String)
            m_Material = value
        End Set
    End Property

    Public Property FalzLH As Double
        Get
            Return m_FalzLH
        End Get
        Set(value As Double)
            m_FalzLH = value
        End Set
    End Property

    ''' <summary>
    ''' Width of each rebate rectangle, and also how far the left rectangle starts before Point1.
    ''' </summary>
    Public Property FalzLB As Double
        Get
            Return m_FalzLB
        End Get
        Set(value As Double)
            m_FalzLB = value
        End Set
    End Property

    Public Property FalzRH As Double
        Get
            Return m_FalzRH
        End Get
        Set(value As Double)
            m_FalzRH = value
        End Set
    End Property

    Public Property FalzRB As Double
        Get
            Return m_FalzRB
        End Get
        Set(value As Double)
            m_FalzRB = value
        End Set
    End Property

    Public Property Point1 As Object
        Get
            Return m_Point1
        End Get
        Set(value As Object)
            m_Point1 = value
        End Set
    End Property

    Public Property Point2 As Object
        Get
            Return m_Point2
        End Get
        Set(value As Object)
            m_Point2 = value
        End Set
    End Property

    Public Property Glaslieferant As String
        Get
            Return m_GlasLieferant
        End Get
        Set(value As String)
            m_GlasLieferant = value
        End Set

    End Property

    Public Property GlasBezeichnung As String
        Get
            Return m_GlasBezeichnung
        End Get
        Set(value As String)
            m_GlasBezeichnung = value
        End Set
    End Property

    Public Property ProfilNummerRechts As String
        Get
            Return m_ProfilNummerRechts
        End Get
        Set(value As String)
            m_ProfilNummerRechts = value
        End Set
    End Property

    Public Property ProfilNummerLinks As String
        Get
            Return m_ProfilNummerLinks
        End Get
        Set(value As String)
            m_ProfilNummerLinks = value
        End Set
    End Property

    ''' <summary>
    ''' Height of the top line and rectangle tops above Point1. The bead depth is subtracted from it
    ''' for the insert line.
    ''' </summary>
    Public Property GesamtProfilHoehe As Double
        Get
            Return m_GesamtProfilHoehe
        End Get
        Set(value As Double)
            m_GesamtProfilHoehe = value
        End Set
    End Property

    Public Property GlasDicke1 As Double
        Get
            Return m_GlasDicke1
        End Get
        Set(value As Double)
            m_GlasDicke1 = value
        End Set
    End Property

    Public Property GlasDicke2 As Double
        Get
            Return m_GlasDicke2
        End Get
        Set(value As Double)
            m_GlasDicke2 = value
        End Set
    End Property

    Public Property GlasDicke3 As Double
        Get
            Return m_GlasDicke3
        End Get
        Set(value As Double)
            m_GlasDicke3 = value
        End Set
    End Property

    ''' <summary>
    ''' Vertical offset of the second edge line above the first.
    ''' </summary>
    Public Property LappenDicke As Double
        Get
            Return m_LappenDicke
        End Get
        Set(value As Double)
            m_LappenDicke = value
        End Set
    End Property

    Public Property EinstandLinks As Double
        Get
            Return m_EinstandLinks
        End Get
        Set(value As Double)
            m_EinstandLinks = value
        End Set
    End Property

    Public Property EinstandRechts As Double
        Get
            Return m_EinstandRechts
        End Get
        Set(value As Double)
            m_EinstandRechts = value
        End Set
    End Property

    Public Property GlasAufbau As Integer
        Get
            Return m_GlasAufbau
        End Get
        Set(value As Integer)
            m_GlasAufbau = value
        End Set
    End Property

    Public Property LuftZwischenRaum2 As Double
        Get
            Return m_LuftZwischenRaum2
        End Get
        Set(value As Double)
            m_LuftZwischenRaum2 = value
        End Set
    End Property

    Public Property LuftZwischenRaum1 As Double
        Get
            Return m_LuftZwischenRaum1
        End Get
        Set(value As Double)
            m_LuftZwischenRaum1 = value
        End Set
    End Property

    Public Property DichtungInnen As Double
        Get
            Return m_DichtungInnen
        End Get
        Set(value As Double)
            m_DichtungInnen = value
        End Set
    End Property

    Public Property DichtungAusen As Double
        Get
            Return m_DichtungAusen
        End Get
        Set(value As Double)
            m_DichtungAusen = value
        End Set
    End Property
End Class
