' Draws a glazing cross-section into the CAD drawing from the form's inputs and the GPL parameter
' object, and stores user-defined glass build-ups in the glazing dataset. MBAGLASS_NEW reads pane
' and gap thicknesses and profile values from the controls, derives a view-twist compensation
' angle and bumps a USERi1 counter. It then lets GlasEinf create the pane entities and appends its
' own edge lines and two rebate rectangles from DrawFalz to the same collection, so everything
' ends up in one named group. The Validated handlers push every input change through Calculate_F,
' and Save appends a new GLS_Eigen row and rewrites the XML file. GlasParameter is a plain
' property bag whose points and dimensions drive all the offsets used while drawing.
#Region "Imports"

Imports System.Data.OleDb
Imports GrxCAD.DatabaseServices
Imports GrxCAD.Geometry
Imports GrxCAD.ApplicationServices
Imports System.ComponentModel
Imports basCADComDotNET
Imports CalneRex.clsGlazing

#End Region 'Imports 

Partial Public Class clsGlazing
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Parameterless signature; cev_DrawingChanged raises DwgChanged without arguments.
    ''' </summary>
    Public Delegate Sub DwgChangedEventHandler()

#Region "Fields"

#End Region

    ''' <summary>
    ''' Returns no explicit value; callers get the default. Errors jump to EndSub, so a failure
    ''' part-way skips grouping and highlighting.
    ''' </summary>
    Function MBAGLASS_NEW()

        On Error GoTo EndSub


        'Variable Deklaration


        Dim ActWinkel As Double

        Dim GlasObjLappen As Polyline
        Dim GlasObjLinks As Polyline
        Dim GlasObjRechts As Polyline
        Dim TrennObj As Polyline

        Dim S1 As Double
        Dim S2 As Double
        Dim S3 As Double
        Dim Z1 As Double
        Dim Z2 As Double

        Dim Profil_T As Double
        Dim Profil_L As Double
        Dim Profil_R As Double
        Dim BezString As String

        ' The order outer pane, gap 1, inner pane 1, gap 2, inner pane 2 matters because BezString
        ' joins the values in exactly this sequence.
        S1 = nmrAussen.Value
        Z1 = nmrLZR1.Value
        S2 = nmrInnen1.Value
        Z2 = nmrLZR2.Value
        S3 = nmrInnen2.Value



        ' Profil_T is profile height plus outer seal; it and Profil_R are handed to GlasEinf.
        Profil_L = ParseLocalDouble(txtprofLinksA.Text)
        Profil_R = ParseLocalDouble(txtRechtsB.Text)
        Profil_T = ParseLocalDouble(txtprofhoheC.Text) + ParseLocalDouble(txtAussendichtung.Text)

        ' Example: 6, 16, 4, 16, 6 gives "6;16;4;16;6". CStr follows the current culture, so 4.5
        ' may become "4,5".
        BezString = CStr(S1) & ";" & CStr(Z1) & ";" & CStr(S2) & ";" & CStr(Z2) & ";" & CStr(S3)

        '------------------------------------------------------------------------------------
        'Winkel von der BKS kompensieren

        Dim W As Object = Nothing
        ' VIEWTWIST is read in radians and converted to degrees before the range test below.
        W = GrxCAD.ApplicationServices.Application.GetSystemVariable("VIEWTWIST")
        ActWinkel = Trigo.RadToDeg(W)
        BKSwinkel = ActWinkel
        '-------------------------------------
        'Kompensierung von der BKS

        If (((BKSwinkel >= 265) And (BKSwinkel <= 275)) Or ((BKSwinkel >= 355) And (BKSwinkel <= 360)) Or ((BKSwinkel >= 0) And (BKSwinkel <= 5)) Or ((BKSwinkel >= 85) And (BKSwinkel <= 95)) Or
((BKSwinkel >= 175) And (BKSwinkel <= 185))) Then
            bksw = False
        End If
        ' Whatever the branch did, BKSwinkel is overwritten with the compensating angle. Example:
        ' a 30° twist gives 330°, rounded to 4 decimals, then about 5.7596 rad.
        BKSwinkel = 360 - ActWinkel
        BKSwinkel = Math.Round(BKSwinkel, 4)
        BKSwinkel = Trigo.DegToRad(BKSwinkel)
        '---------------------------------------------
        Dim a As Object = GrxCAD.ApplicationServices.Application.GetSystemVariable("USERi1")
        ' USERi1 acts as a running counter: the value before the increment (a) goes into the group
        ' name. For example, a = 7 stores "8" and names the group "GL7_...".
        SetVariable("USERi1", CStr((a + 1)))

        Dim Rnd As String = Format(Now, "yymmddHHmmss").ToString

        Dim GlasEinfuegepunkt(2) As Double
        Dim GlasPunkt1(2) As Double
        Dim GlasPunkt2(2) As Double
        Dim GlasObjStaerke As Double
        Dim Colect As DBObjectCollection

        Dim SolMod As String

        ' GlasEinf returns the collection that all later entities are added to, so the group
        ' created at the end holds the panes and the edge lines together.
        Colect = GlasEinf(GPL.Point1, GPL.Point2, BezString, Profil_R, Profil_T)

        ReDim GlasEinfuegepunkt(2)
        ReDim GlasPunkt1(2)
        ReDim GlasPunkt2(2)
        ' DefultPoint is the origin for every offset below; Punkt1 and Punkt2 keep the picked
        ' points in fields for other code.
        DefultPoint = GPL.Point1
        Punkt1 = GPL.Point1
        Punkt2 = GPL.Point2
        Dim dd As Double()
        ' dd is a flat x1, y1, x2, y2 list for a two-vertex polyline. It is reused for each later
        ' line by overwriting its four entries.
        dd = {GPL.Point1(0), GPL.Point1(1), GPL.Point2(0), GPL.Point2(1)}
        Dim p1 As New Point2d(dd(0), dd(1))
        Dim p2 As New Point2d(dd(2), dd(3))

        ' Takes the first two characters of GPL.Material plus "_EDGE"; for example "ALxy" becomes
        ' "AL_EDGE". The same name is used for all four edge polylines.
        SolMod = Mid(GPL.Material, 1, 2) & "_EDGE"
        GlasObjLappen = DrawLWPolyline(dd, False, SolMod)

        ' The section width is the straight distance between the points. All later lines run
        ' horizontally from DefultPoint by this width, so points (0,0) and (30,40) give horizontal
        ' lines of length 50.
        GlasObjStaerke = p1.GetDistanceTo(p2)

        Colect.Add(GlasObjLappen)

        ' Second line, lifted by LappenDicke. With origin (0,0), LappenDicke 3 and width 24 it
        ' runs from (0,3) to (24,3).
        GlasPunkt1(0) = DefultPoint(0)
        GlasPunkt1(1) = DefultPoint(1) + GPL.LappenDicke
        GlasPunkt1(2) = DefultPoint(2)

        GlasPunkt2(0) = DefultPoint(0) + GlasObjStaerke
        GlasPunkt2(1) = DefultPoint(1) + GPL.LappenDicke
        GlasPunkt2(2) = DefultPoint(2)

        dd(0) = GlasPunkt1(0)
        dd(1) = GlasPunkt1(1)
        dd(2) = GlasPunkt2(0)
        dd(3) = GlasPunkt2(1)

        GlasObjLinks = DrawLWPolyline(dd, False, SolMod)
        Colect.Add(GlasObjLinks)

        ' The left rebate starts FalzLB to the left of the origin. DrawFalz adds FalzLB back, so
        ' its right edge sits exactly at the origin x. Val returns 0 for non-numeric bead text,
        ' giving a flat rectangle.
        GlasEinfuegepunkt(0) = DefultPoint(0) - GPL.FalzLB
        GlasEinfuegepunkt(1) = DefultPoint(1) + GPL.GesamtProfilHoehe
        GlasEinfuegepunkt(2) = DefultPoint(2)
        Colect = DrawFalz(GlasEinfuegepunkt, Val(txtGlasfalzleiste.Text), Colect)

        ' The right rebate starts at the far end of the width, so the two rectangles frame the
        ' section on both sides at the same height.
        GlasEinfuegepunkt(0) = DefultPoint(0) + GlasObjStaerke
        GlasEinfuegepunkt(1) = DefultPoint(1) + GPL.GesamtProfilHoehe
        GlasEinfuegepunkt(2) = DefultPoint(2)
        Colect = DrawFalz(GlasEinfuegepunkt, Val(txtGlasfalzleiste.Text), Colect)

        GlasPunkt1(0) = DefultPoint(0)
        ' This separation line lies at profile height minus bead depth, level with the bottoms of
        ' both rebate rectangles. Example: height 60 and bead 20 gives y = 40.
        GlasPunkt1(1) = DefultPoint(1) + GPL.GesamtProfilHoehe - Val(txtGlasfalzleiste.Text)
        GlasPunkt1(2) = DefultPoint(2)

        GlasPunkt2(0) = DefultPoint(0) + GlasObjStaerke
        GlasPunkt2(1) = DefultPoint(1) + GPL.GesamtProfilHoehe - Val(txtGlasfalzleiste.Text)
        GlasPunkt2(2) = DefultPoint(2)

        dd(0) = GlasPunkt1(0)
        dd(1) = GlasPunkt1(1)
        dd(2) = GlasPunkt2(0)
        dd(3) = GlasPunkt2(1)

        TrennObj = DrawLWPolyline(dd, False, SolMod)
        Colect.Add(TrennObj)

        GlasPunkt1(0) = DefultPoint(0)
        ' The top line sits at GesamtProfilHoehe, level with the tops of the rebate rectangles.
        GlasPunkt1(1) = DefultPoint(1) + GPL.GesamtProfilHoehe
        GlasPunkt1(2) = DefultPoint(2)

        GlasPunkt2(0) = DefultPoint(0) + GlasObjStaerke
        GlasPunkt2(1) = DefultPoint(1) + GPL.GesamtProfilHoehe
        GlasPunkt2(2) = DefultPoint(2)

        dd(0) = GlasPunkt1(0)
        dd(1) = GlasPunkt1(1)
        dd(2) = GlasPunkt2(0)
        dd(3) = GlasPunkt2(1)
        GlasObjRechts = DrawLWPolyline(dd, False, SolMod)
        ' After this add the collection is complete. It is grouped as "GL", the counter value, "_"
        ' and a yyMMddHHmmss timestamp.
        Colect.Add(GlasObjRechts)

        '------------------------------------------------------------------------
        'Füge die Objekte zu einer Gruppe zusammen
        CreateGroup("GL" & a & "_" & Format(Now, "yyMMddHHmmss").ToString, Colect)

        '------------------------------------------------------------------------

        If GPL IsNot Nothing Then
            ' Highlights GPL and GPR only when they exist and carry a drawing object id other than
            ' ObjectId.Null.
            If GPL.ObjectId <> ObjectId.Null Then
                Highlight(GPL.ObjectId, True)
            End If
        End If
        If GPR IsNot Nothing Then
            If GPR.ObjectId <> ObjectId.Null Then
                Highlight(GPR.ObjectId, True)
            End If
        End If

        Exit Function

EndSub:

        ' This one error number exits silently. Any other shows its number and description and is
        ' cleared, and the function then returns normally.
        Select Case Err.Number
            Case -2147352567
                Exit Function
            Case Else
                MsgBox(Err.Number & vbCrLf & Err.Description & vbCrLf & "Unespected error", _
               MsgBoxStyle.Critical, txGlazeProg)
                Err.Clear()
        End Select
    End Function

    ''' <summary>
    ''' Builds a rectangle FalzLB wide and Tiefe deep hanging down from FirstPunkt, with corners in
    ''' the order top-left, top-right, bottom-right, bottom-left. Example: (-5,60), FalzLB 5 and
    ''' Tiefe 20 give (-5,60), (0,60), (0,40), (-5,40). The passed collection itself is extended and
    ''' returned.
    ''' </summary>
    Private Function DrawFalz(ByVal FirstPunkt As Double(), ByVal Tiefe As Double, ByVal objents As DBObjectCollection) As DBObjectCollection

        Dim GlasPunkt(11) As Double
        Dim FalzObj As Polyline
        '------------------------------------------------------------------------
        GlasPunkt(0) = FirstPunkt(0)
        GlasPunkt(1) = FirstPunkt(1)
        GlasPunkt(2) = FirstPunkt(2)
        GlasPunkt(3) = FirstPunkt(0) + GPL.FalzLB
        GlasPunkt(4) = FirstPunkt(1)
        GlasPunkt(5) = FirstPunkt(2)
        GlasPunkt(6) = FirstPunkt(0) + GPL.FalzLB
        GlasPunkt(7) = FirstPunkt(1) - Tiefe
        GlasPunkt(8) = FirstPunkt(2)
        GlasPunkt(9) = FirstPunkt(0)
        GlasPunkt(10) = FirstPunkt(1) - Tiefe
        GlasPunkt(11) = FirstPunkt(2)

        FalzObj = DrawRectangPoint3D(GlasPunkt, GPL.Material)

        objents.Add(FalzObj)

        Return objents

    End Function


#Region "cmbBox_IndexChanged"


    ''' <summary>
    ''' Each Validated handler recalculates once its control loses focus. Only the glazing bead
    ''' handler passes True to Calculate_F.
    ''' </summary>
    Private Sub txtInnendichtung_Validated(sender As System.Object, e As System.EventArgs)
        Calculate_F(False)
    End Sub

    Private Sub txtAussendichtung_Validated(sender As System.Object, e As System.EventArgs)
        Calculate_F(False)
    End Sub

    Private Sub txtprofhoheC_Validated(sender As System.Object, e As System.EventArgs)
        Calculate_F(False)
    End Sub

    Private Sub txtProfRFalz_Validated(sender As System.Object, e As System.EventArgs)
        Calculate_F(False)
    End Sub

    Private Sub txtprofrechtsB_Validated(sender As System.Object, e As System.EventArgs)
        Calculate_F(False)

    End Sub

    Private Sub txtprofLinksA_Validated(sender As System.Object, e As System.EventArgs)
        ' Copies the left profile width into the right field before recalculating, so editing the
        ' left side overwrites any separate right value.
        txtprofrechtsB.Text = txtprofLinksA.Text
        Calculate_F(False)

    End Sub

    Private Sub txtProfLFalz_Validated(sender As System.Object, e As System.EventArgs)
        ' Mirrors the left rebate value to the right rebate in the same way.
        txtProfRFalz.Text = txtProfLFalz.Text
        Calculate_F(False)
    End Sub

    Private Sub txtGlasfalzleiste_Validated(sender As System.Object, e As System.EventArgs)
        Calculate_F(True)
    End Sub

    Private Sub nmrInnen2_Validated(sender As Object, e As System.EventArgs)
        Calculate_F(False)

    End Sub

    Private Sub nmrLZR2_Validated(sender As Object, e As System.EventArgs) Handles nmrLZR2.Validated
        Calculate_F(False)
    End Sub

    Private Sub nmrInnen1_Validated(sender As Object, e As System.EventArgs)
        Calculate_F(False)
    End Sub

    Private Sub nmrLZR1_Validated(sender As Object, e As System.EventArgs) Handles nmrLZR1.Validated
        Calculate_F(False)
    End Sub

    Private Sub nmrAussen_Validated(sender As Object, e As System.EventArgs)
        Calculate_F(False)
    End Sub


#End Region 'cmbBox_IndexChanged

    Private Sub btnAussendchtung_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    Private Sub btnInnendichtung_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    Private Sub btnGlasfalzleiste_Click(sender As System.Object, e As System.EventArgs)

    End Sub

#Region "SaveButton"

    ''' <summary>
    ''' Returns True only after the row is written. A duplicate name or a zero outer pane shows a
    ''' message and returns the default False.
    ''' </summary>
    Private Function Save() As Boolean

        On Error GoTo EndSub


        Dim Bez As String


        'einlesen der ListeBox
        Bez = cmbGlasSelection.Text

        'TableSheet für Select
        Dim TableSheet As DataRow()
        ' Single quotes are doubled so names containing an apostrophe still form a valid filter
        ' expression.
        TableSheet = DsGlazing.Tables("GLS_Eigen").Select("Bez like '" & Bez.Replace("'", "''") & "'")

        If TableSheet.Count > 0 Then
            MsgBox(txAlreadyExist, MsgBoxStyle.SystemModal, txGlazeProg)
            Exit Function

        End If

        If Val(nmrAussen.Value) = 0 Then
            MsgBox(txNullValue, MsgBoxStyle.SystemModal, txGlazeProg)
            Exit Function
        End If

        Dim NewRow As DataRow
        NewRow = DsGlazing.Tables("GLS_Eigen").NewRow

        NewRow("Bez") = Bez
        ' Each stored thickness is the control value times 10; for example 6 is stored as 60.
        NewRow("S1_Staerke") = Val(nmrAussen.Value) * 10
        NewRow("S2_Staerke") = Val(nmrInnen1.Value) * 10
        NewRow("S3_Staerke") = Val(nmrInnen2.Value) * 10
        NewRow("Z1_Staerke") = Val(nmrLZR1.Value) * 10
        NewRow("Z2_Staerke") = Val(nmrLZR2.Value) * 10

        DsGlazing.Tables("GLS_Eigen").Rows.Add(NewRow)
        ' Rewrites the whole dataset together with its schema, so the file can be reloaded with
        ' its column types.
        DsGlazing.WriteXml(dbGlazePath, XmlWriteMode.WriteSchema)
        Save = True

        Glaze = Bez
        m_bln_UserValuesChanged = False
        ' Switching to another category and back makes cmbGlasCategory_SelectedIndexChanged run
        ' for "Eigen" even when it was already selected.
        cmbGlasCategory.SelectedItem = "Isolierglas"
        cmbGlasCategory.SelectedItem = "Eigen"


        Exit Function

EndSub:

        ' Re-raises the original error, so callers see an exception instead of a False return.
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Function


#End Region 'SaveButton

#Region "General"

    Private Sub cmbGlasSelection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbGlasSelection.SelectedIndexChanged
        ' Restores the normal background after the yellow marker set for an empty list.
        cmbGlasSelection.BackColor = System.Drawing.Color.FromKnownColor(KnownColor.Window)
    End Sub

    Private Sub cmbGlasCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbGlasCategory.SelectedIndexChanged

        ' Selects the first entry when the list has items; otherwise it marks the box yellow to
        ' show there is nothing to pick.
        If cmbGlasSelection.Items.Count > 0 Then
            cmbGlasSelection.SelectedIndex = 0
        Else
            cmbGlasSelection.BackColor = System.Drawing.Color.Yellow
        End If

    End Sub

    Private Sub dlgOpen_FileOk(ByVal sender As Object, ByVal e As CancelEventArgs)

    End Sub

#End Region

    Private Sub grpProfile_Enter(sender As Object, e As EventArgs) Handles grpProfile.Enter

    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles GroupBox1.Enter

    End Sub

    Private Sub AcInit()

    End Sub

    Private Sub cev_DrawingChanged(sender As Object, e As DocumentCollectionEventArgs) Handles cev.DrawingChanged
        ' Forwards the document-collection event as DwgChanged so listeners can react to a drawing
        ' switch.
        RaiseEvent DwgChanged()
    End Sub

End Class

''' <summary>
''' Holds the glass and profile dimensions read by the drawing code; setters store values without
''' any checks. Point1 and Point2 are untyped and are indexed (0), (1) and (2), so they must hold
''' three-element coordinate arrays.
''' </summary>
Public Class GlasParameter

#Region "Fields"

    Private m_GlasDicke1 As Double
    Private m_GlasDicke2 As Double
    Private m_GlasDicke3 As Double
    Private m_LuftZwischenRaum1 As Double
    Private m_LuftZwischenRaum2 As Double
    Private m_LappenDicke As Double
    Private m_EinstandLinks As Double
    Private m_EinstandRechts As Double
    Private m_GlasAufbau As Integer
    Private m_GesamtProfilHoehe As Double
    Private m_ProfilNummerLinks As String
    Private m_ProfilNummerRechts As String
    Private m_GlasBezeichnung As String
    Private m_GlasLieferant As String
    Private m_DichtungAusen As Double
    Private m_DichtungInnen As Double
    Private m_Point1
    Private m_Point2
    Private m_FalzLH As Double
    Private m_FalzLB As Double
    Private m_FalzRH As Double
    Private m_FalzRB As Double
    Private m_Material As String

    Private m_ObjectId As ObjectId

#End Region

#Region "Construction"

    Public Sub New()
        ' GlasAufbau starts at 2 and two text fields get placeholder strings. The numeric fields
        ' start at 0 and the other strings at Nothing.
        m_GlasAufbau = 2
        m_ProfilNummerRechts = "??????"
        m_GlasLieferant = "???????????????"
    End Sub

#End Region

#Region "Properties"


    ''' <summary>
    ''' MBAGLASS_NEW highlights this object only when the id differs from ObjectId.Null.
    ''' </summary>
    Public Property ObjectId As ObjectId
        Get
            Return m_ObjectId
        End Get
        Set(ByVal value As ObjectId)
            m_ObjectId = value
        End Set
    End Property

    ''' <summary>
    ''' Only the first two characters go into the edge polyline name. The full value is passed when
    ''' the rebate rectangles are drawn.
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
        Set(ByVal Value As Double)
            m_FalzLH = Value
        End Set
    End Property

    ''' <summary>
    ''' Both the width of each rebate rectangle and the left shift of the left rectangle from the
    ''' origin.
    ''' </summary>
    Public Property FalzLB As Double
        Get
            Return m_FalzLB
        End Get
        Set(ByVal Value As Double)
            m_FalzLB = Value
        End Set
    End Property

    Public Property FalzRH As Double
        Get
            Return m_FalzRH
        End Get
        Set(ByVal Value As Double)
            m_FalzRH = Value
        End Set
    End Property

    Public Property FalzRB As Double
        Get
            Return m_FalzRB
        End Get
        Set(ByVal Value As Double)
            m_FalzRB = Value
        End Set
    End Property

    ''' <summary>
    ''' DefultPoint is taken from this point, so its three entries set the origin of the whole
    ''' section.
    ''' </summary>
    Public Property Point1
        Get
            Return m_Point1
        End Get
        Set(ByVal Value)
            m_Point1 = Value
        End Set
    End Property

    Public Property Point2
        Get
            Return m_Point2
        End Get
        Set(ByVal Value)
            m_Point2 = Value
        End Set
    End Property

    Public Property Glaslieferant As String
        Get
            Return m_GlasLieferant
        End Get
        Set(ByVal Value As String)
            m_GlasLieferant = Value
        End Set
    End Property

    Public Property GlasBezeichnung As String
        Get
            Return m_GlasBezeichnung
        End Get
        Set(ByVal Value As String)
            m_GlasBezeichnung = Value
        End Set
    End Property

    Public Property ProfilNummerRechts As String
        Get
            Return m_ProfilNummerRechts
        End Get
        Set(ByVal Value As String)
            m_ProfilNummerRechts = Value
        End Set
    End Property

    Public Property ProfilNummerLinks As String
        Get
            Return m_ProfilNummerLinks
        End Get
        Set(ByVal Value As String)
            m_ProfilNummerLinks = Value
        End Set
    End Property

    ''' <summary>
    ''' Vertical offset of the rebate tops and the top line above the origin.
    ''' </summary>
    Public Property GesamtProfilHoehe As Double
        Get
            Return m_GesamtProfilHoehe
        End Get
        Set(ByVal Value As Double)
            m_GesamtProfilHoehe = Value
        End Set
    End Property

    Public Property GlasDicke1 As Double
        Get
            Return m_GlasDicke1
        End Get
        Set(ByVal Value As Double)
            m_GlasDicke1 = Value
        End Set
    End Property

    Public Property GlasDicke2 As Double
        Get
            Return m_GlasDicke2
        End Get
        Set(ByVal Value As Double)
            m_GlasDicke2 = Value
        End Set
    End Property

    Public Property GlasDicke3 As Double
        Get
            Return m_GlasDicke3
        End Get
        Set(ByVal Value As Double)
            m_GlasDicke3 = Value
        End Set
    End Property

    ''' <summary>
    ''' Vertical offset of the second edge line above the first.
    ''' </summary>
    Public Property LappenDicke As Double
        Get
            Return m_LappenDicke
        End Get
        Set(ByVal Value As Double)
            m_LappenDicke = Value
        End Set
    End Property

    Public Property EinstandLinks As Double
        Get
            Return m_EinstandLinks
        End Get
        Set(ByVal Value As Double)
            m_EinstandLinks = Value
        End Set
    End Property

    Public Property EinstandRechts As Double
        Get
            Return m_EinstandRechts
        End Get
        Set(ByVal Value As Double)
            m_EinstandRechts = Value
        End Set
    End Property

    Public Property GlasAufbau As Integer
        Get
            Return m_GlasAufbau
        End Get
        Set(ByVal Value As Integer)
            m_GlasAufbau = Value
        End Set
    End Property

    Public Property LuftZwischenRaum2 As Double
        Get
            Return m_LuftZwischenRaum2
        End Get
        Set(ByVal Value As Double)
            m_LuftZwischenRaum2 = Value
        End Set
    End Property

    Public Property LuftZwischenRaum1 As Double
        Get
            Return m_LuftZwischenRaum1
        End Get
        Set(ByVal Value As Double)
            m_LuftZwischenRaum1 = Value
        End Set
    End Property

    Public Property DichtungInnen As Double
        Get
            Return m_DichtungInnen
        End Get
        Set(ByVal Value As Double)
            m_DichtungInnen = Value
        End Set
    End Property

    Public Property DichtungAusen As Double
        Get
            Return m_DichtungAusen
        End Get
        Set(ByVal Value As Double)
            m_DichtungAusen = Value
        End Set
    End Property

#End Region

End Class
