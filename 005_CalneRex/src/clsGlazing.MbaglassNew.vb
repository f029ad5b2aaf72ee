' Draws a glazing cross-section into the active ZWCAD drawing and keeps the glazing form's
' measurement fields in step. MBAGLASS_NEW reads pane and gap values and profile text boxes from
' the form, and takes its base points, material and dimensions from GPL. GlasEinf starts an entity
' collection, and MBAGLASS_NEW then appends seal lines, two rebate rectangles built by DrawFalz
' and two rebate lines, groups the whole set and highlights GPL and GPR. Validated handlers rerun
' Calculate_F when a field is left, and Save stores a user-defined glass build-up in the GLS_Eigen
' table and its XML file. GlasParameter is a property bag whose members carry the names
' MBAGLASS_NEW reads from GPL.
Imports System.ComponentModel
Imports System.Math

Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.ApplicationServices.Application
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry

Partial Public Class clsGlazing
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Has no parameters, so code raising DwgChanged passes no sender or drawing details to
    ''' handlers.
    ''' </summary>
    Public Delegate Sub DwgChangedEventHandler()

#Region "private members"

#End Region

#Region "Functions"
    ''' <summary>
    ''' Builds the glazing section from the form values and GPL. Nothing is assigned to the function
    ''' name, so callers always receive Nothing.
    ''' </summary>
    Public Function MBAGLASS_NEW()

        ' Any error jumps to FEHLER. Polylines drawn before the failure stay in the drawing, but
        ' they are not grouped, because CreateGroup only runs at the very end.
        On Error GoTo FEHLER

        Dim objId As ObjectId
        Dim blown As Double    'gesamt lichte Breite im Fluegel-Profil
        Dim bmid As String
        Dim vtwist As Double
        Dim varTwist As Object = Nothing
        Dim undobegin As Object
        Dim undoend As Object
        Dim LZR1 As Double
        Dim LZR2 As Double
        Dim GlasInnen1 As Double
        Dim GlasInnen2 As Double
        Dim GlasAussen As Double
        Dim tempv As Double()     'Temp. Coordinate
        Dim sTime As String
        Dim blohneieiste As Double    'gesamte Lichte Breite ohne Profiel
        Dim GlasFaRe As Double    'Glas-Falzrahmen rechts
        Dim GlasFaRal As Double    'Glas-Falzrahmen rechts als double
        Dim Glasfaloben As Double    'Glas-Falz oben
        Dim AussenDicht As Double    'Aussen Dichtung
        Dim InnenDicht As Double    'Innen Dichtung
        Dim KAboveW As Double    'Kunststoffabdeckleiste oben breite
        Dim KAboveH As Double    'Kunststoffabdeckleiste oben hoehe
        Dim GlasAuf As String    'Glas Aufbau
        Dim ProfilLB2 As Double    'Profil ans breite links als double
        Dim ProfilRB As Double    'Profil ans breite links
        Dim ProfilLB As Double    'Profil ans breite links
        Dim ProfilLH As String    'Profil links hoehe
        Dim ProfilLHal As Double    'Profil links hoehe als Double
        Dim ProfilHo2 As Double
        Dim ProfilHo As String    'Profil hoehe
        Dim Glasbez As String    'Glas Bezeichnung
        Dim listpt As Double()    'Loop Point
        Dim Glaslappen As Double    'Glaslappen
        Dim Glaslappenco2 As Double()    'glaslappen coordinate 2
        Dim AussPoint As Double()   'Aussen Element
        Dim StartPt As Double()    'Start-Punkt der Dichtung-Ausen Element
        Dim Ptb3 As Double()
        Dim EndPt As Double()    'End-Punkt der Dichtung-Ausen Element
        Dim GlasfalzPoint As Double()    'Glasfalz Point
        Dim InnenPoint As Double()    'Innen Element
        Dim GlasLaenge As Double
        Dim G1, G2, G3 As Point2d
        Dim DlagLayer As String
        Dim Aussdichtung As Polyline
        Dim Innendichtung As Polyline
        Dim FalzOben As Polyline
        Dim konode As Polyline
        Dim ArrayColl As DBObjectCollection
        Dim Acscale As Double
        Dim Ptcoordinate(3) As Double


        ' The five numeric fields hold the outer pane, the first gap, the first inner pane, the
        ' second gap and the second inner pane, in the order they are joined into bmid.
        GlasAussen = CDbl(nmrAussen.Value)
        LZR1 = CDbl(nmrLZR1.Value)
        GlasInnen1 = CDbl(nmrInnen1.Value)
        LZR2 = CDbl(nmrLZR2.Value)
        GlasInnen2 = CDbl(nmrInnen2.Value)

        'Double Wert
        ProfilLB = ParseLocalDouble(txtprofLinksA.Text)
        ProfilLB2 = ParseLocalDouble(txtRechtsB.Text)
        ' blown is the profile height plus the outer seal, both parsed from text. Only this sum
        ' and ProfilLB reach GlasEinf.
        blown = ParseLocalDouble(txtprofhoheC.Text) + ParseLocalDouble(txtAussendichtung.Text)
        ' Concatenating a Double with & formats it with the current culture. For example, the
        ' values 4, 16, 4, 0 and 0 give "4;16;4;0;0".
        bmid = GlasAussen & ";" & LZR1 & ";" & GlasInnen1 & ";" & LZR2 & ";" & GlasInnen2


        tempv = New Double(2) {}

        ' VIEWTWIST is converted with Trigo.RadToDeg before the range test below, and the result
        ' is kept in vtwist for the later subtraction.
        varTwist = GetSystemVariable("VIEWTWIST")
        vtwist = Trigo.RadToDeg(varTwist)

        BKSWinkel = vtwist

        ' And binds tighter than Or, so this tests five bands around 0, 90, 180, 270 and 360. bksw
        ' is only ever set to False here; outside the bands it keeps its previous value.
        If BKSWinkel >= 265 And BKSWinkel <= 275 Or
            BKSWinkel >= 355 And BKSWinkel <= 360 Or
            BKSWinkel >= 0 And BKSWinkel <= 5 Or
            BKSWinkel >= 85 And BKSWinkel <= 95 Or
            BKSWinkel >= 175 And BKSWinkel <= 185 Then

            bksw = False
        End If
        ' Example: vtwist 90 falls in the 85–95 band, so bksw is cleared, and BKSWinkel becomes
        ' 360 − 90 = 270. That value is rounded to four places and then passed through
        ' Trigo.DegToRad.
        BKSWinkel = 360 - vtwist

        BKSWinkel = Round(BKSWinkel, 4)

        BKSWinkel = Trigo.DegToRad(BKSWinkel)


        ' The value read here, not the incremented one, ends up in the group name. For example, if
        ' USERi1 is 7, it is stored back as 8 and the group name starts with "GL7_".
        undobegin = GetSystemVariable("USERi1")
        basCADComDotNET.SetVariable("USERi1", undobegin + 1)

        sTime = Format(Now(), "yymmddHHmmss").ToString

        ' The collection returned by GlasEinf receives every polyline and rectangle drawn below,
        ' and the whole collection becomes a single group at the end.
        ArrayColl = GlasEinf(GPL.Point1, GPL.Point2, bmid, ProfilLB, blown)

        ' Both buffers hold x, y and z. They are reused for each horizontal line below.
        ReDim listpt(2)
        ReDim Glaslappenco2(2)


        'append this entity id to the array
        DefultPoint = GPL.Point1
        Punkt1 = GPL.Point1
        Punkt2 = GPL.Point2

        ' DrawLWPolyline takes a flat x1, y1, x2, y2 list. This first line joins GPL.Point1 and
        ' GPL.Point2 directly.
        Ptcoordinate = {GPL.Point1(0), GPL.Point1(1), GPL.Point2(0), GPL.Point2(1)}

        G1 = New Point2d(Ptcoordinate(0), Ptcoordinate(1))
        G3 = New Point2d(Ptcoordinate(2), Ptcoordinate(3))

        ' Mid returns as much of the first two characters as exists. For example, a material
        ' "XY123" gives the layer "XY_EDGE".
        DlagLayer = Mid(GPL.Material, 1, 2) + "_EDGE"

        'Draw the LWPolylines

        Aussdichtung = basCADComDotNET.DrawLWPolyline(Ptcoordinate, False, DlagLayer)


        ' The straight-line distance between the two points, for example 1000 for (0,0) and
        ' (600,800). Every later line starts at Point1 and runs this far in +x, whatever the
        ' direction of Point2.
        GlasLaenge = G1.GetDistanceTo(G3)

        ArrayColl.Add(Aussdichtung)

        'Aufzug links wird hier gezeichnet
        listpt(0) = DefultPoint(0)
        ' Offsets the second seal line upward by LappenDicke. With Point1 (0,0), length 1000 and
        ' LappenDicke 5, it runs from (0,5) to (1000,5).
        listpt(1) = DefultPoint(1) + GPL.LappenDicke
        listpt(2) = DefultPoint(2)

        Glaslappenco2(0) = DefultPoint(0) + GlasLaenge
        Glaslappenco2(1) = DefultPoint(1) + GPL.LappenDicke
        Glaslappenco2(2) = DefultPoint(2)

        Ptcoordinate(0) = listpt(0)
        Ptcoordinate(1) = listpt(1)
        Ptcoordinate(2) = Glaslappenco2(0)
        Ptcoordinate(3) = Glaslappenco2(1)


        Innendichtung = basCADComDotNET.DrawLWPolyline(Ptcoordinate, False, DlagLayer)


        ArrayColl.Add(Innendichtung)


        GlasfalzPoint = New Double(2) {}
        ' Places the left rebate's top-left corner FalzLB to the left of Point1, at the total
        ' profile height. Since DrawFalz extends the rectangle FalzLB to the right, it ends
        ' exactly at Point1's x.
        GlasfalzPoint(0) = DefultPoint(0) - GPL.FalzLB
        GlasfalzPoint(1) = DefultPoint(1) + GPL.GesamtProfilHoehe
        GlasfalzPoint(2) = DefultPoint(2)

        ArrayColl = DrawFalz(GlasfalzPoint, ParseLocalDouble(txtGlasfalzleiste.Text), ArrayColl)

        ' The right rebate starts where the horizontal lines end. With GesamtProfilHoehe 60,
        ' Glasfalzleiste 20, FalzLB 15 and length 1000, the two rectangles span x −15..0 and
        ' 1000..1015, both over y 40..60.
        GlasfalzPoint(0) = DefultPoint(0) + GlasLaenge
        GlasfalzPoint(1) = DefultPoint(1) + GPL.GesamtProfilHoehe
        GlasfalzPoint(2) = DefultPoint(2)

        ArrayColl = DrawFalz(GlasfalzPoint, ParseLocalDouble(txtGlasfalzleiste.Text), ArrayColl)


        'der erste FalzOben wird hier gezeichnet
        listpt(0) = DefultPoint(0)
        ' Lies at the bottom edge of the rebate rectangles, height minus Glasfalzleiste: y 40 in
        ' the example above.
        listpt(1) = DefultPoint(1) + (GPL.GesamtProfilHoehe - ParseLocalDouble(txtGlasfalzleiste.Text))
        listpt(2) = DefultPoint(2)

        Glaslappenco2(0) = DefultPoint(0) + GlasLaenge
        Glaslappenco2(1) = DefultPoint(1) + (GPL.GesamtProfilHoehe - ParseLocalDouble(txtGlasfalzleiste.Text))
        Glaslappenco2(2) = DefultPoint(2)

        Ptcoordinate(0) = listpt(0)
        Ptcoordinate(1) = listpt(1)
        Ptcoordinate(2) = Glaslappenco2(0)
        Ptcoordinate(3) = Glaslappenco2(1)

        FalzOben = basCADComDotNET.DrawLWPolyline(Ptcoordinate, False, DlagLayer)

        ArrayColl.Add(FalzOben)


        'der zweite FalzOben wird hier gezeichnet
        listpt(0) = DefultPoint(0)
        ' Lies at the top edge of the rebate rectangles, at the full profile height: y 60 in the
        ' example.
        listpt(1) = DefultPoint(1) + GPL.GesamtProfilHoehe
        listpt(2) = DefultPoint(2)

        Glaslappenco2(0) = DefultPoint(0) + GlasLaenge
        Glaslappenco2(1) = DefultPoint(1) + GPL.GesamtProfilHoehe
        Glaslappenco2(2) = DefultPoint(2)

        Ptcoordinate(0) = listpt(0)
        Ptcoordinate(1) = listpt(1)
        Ptcoordinate(2) = Glaslappenco2(0)
        Ptcoordinate(3) = Glaslappenco2(1)

        konode = basCADComDotNET.DrawLWPolyline(Ptcoordinate, False, DlagLayer)

        ArrayColl.Add(konode)



        ' The group name combines the pre-increment USERi1 value with a timestamp, so repeated
        ' runs get distinct names while the counter keeps rising.
        basCADComDotNET.CreateGroup("GL" & undobegin & "_" & Format(Now(), "yyMMddHHmmss").ToString, ArrayColl)
        'last step, highlight the endity

        If Not GPL Is Nothing Then
            ' objId is never assigned, so it holds the default ObjectId. An entity is highlighted
            ' only when its stored id differs from that default.
            If Not GPL.ObjectId = objId Then
                basCADComDotNET.Highlight(GPL.ObjectId, True)
            End If
        End If

        If Not GPR Is Nothing Then
            If Not GPR.ObjectId = objId Then
                basCADComDotNET.Highlight(GPR.ObjectId, True)
            End If
        End If

        Exit Function

' Execution reaches this label only through an error, because the normal path leaves at Exit
' Function. The listed error number ends the function with no message; any other error is shown
' and then cleared.
FEHLER:
        Select Case Err.Number
            Case -2147352567
            Case Else
                MsgBox(Err.Number & vbLf & Err.Description & vbLf & "Unespected error", 0 + 16, txGlazeProg)
                Err.Clear()
                Exit Function
        End Select
    End Function
    ''' <summary>
    ''' Appends one rectangle, GPL.FalzLB wide and Tiefe deep, hanging down from FirstPunkt.
    ''' FirstPunkt must be indexable at 0 to 2. The collection is passed by reference, so the Add
    ''' changes the caller's collection, and returning it simply hands back that same object.
    ''' </summary>
    Private Function DrawFalz(ByVal FirstPunkt As Object, ByVal Tiefe As Double, ByVal objents As DBObjectCollection) As DBObjectCollection

        'Draw a rectangle to define Falz 
        'A1----A2
        '|     |
        '|     |
        'A4----A3

        Dim ptf(11) As Double

        Dim Rechteck As Polyline

        ' ptf holds four 3D vertices, A1, A2, A3 and A4, walked clockwise from the top-left
        ' corner. Every vertex keeps FirstPunkt's z.
        ptf(0) = FirstPunkt(0)
        ptf(1) = FirstPunkt(1)
        ptf(2) = FirstPunkt(2)
        ptf(3) = FirstPunkt(0) + GPL.FalzLB
        ptf(4) = FirstPunkt(1)
        ptf(5) = FirstPunkt(2)
        ptf(6) = FirstPunkt(0) + GPL.FalzLB
        ptf(7) = FirstPunkt(1) - Tiefe
        ptf(8) = FirstPunkt(2)
        ptf(9) = FirstPunkt(0)
        ptf(10) = FirstPunkt(1) - Tiefe
        ptf(11) = FirstPunkt(2)

        ' The rectangle gets GPL.Material, while the seal and rebate lines use the derived "_EDGE"
        ' layer.
        Rechteck = DrawRectangPoint3D(ptf, GPL.Material)

        objents.Add(Rechteck)

        Return objents
    End Function
    ''' <summary>
    ''' Leaving any measurement field reruns Calculate_F. Only txtGlasfalzleiste passes True.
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
        ' The right profile width mirrors the left before recalculating. Setting Text does not
        ' raise the other box's Validated event, so Calculate_F runs once.
        txtprofrechtsB.Text = txtprofLinksA.Text
        Calculate_F(False)
    End Sub

    Private Sub txtProfLFalz_Validated(sender As Object, e As EventArgs) Handles txtProfLFalz.Validated
        ' Mirrors the left rebate value into the right field before recalculating, the same way as
        ' the profile width.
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

#End Region

#Region "ComboBoxes"
    ''' <summary>
    ''' Stores the current glass build-up under the name in cmbGlasSelection. It returns False when
    ''' that name already exists or the outer pane is zero.
    ''' </summary>
    Private Function Save() As Boolean
        On Error GoTo Errlabel

        Dim rows() As DataRow
        Dim rowNew As DataRow

        Dim BEZ As String = cmbGlasSelection.Text

        ' Single quotes are doubled so a name with an apostrophe keeps the filter expression
        ' valid. '=' matches * and % in the name literally.
        rows = DsGlazing.Tables("GLS_Eigen").Select("Bez = '" & BEZ.Replace("'", "''") & "'")
        If rows.Count > 0 Then
            MsgBox(txAlreadyExist, MsgBoxStyle.SystemModal, txGlazeProg)
            Return False
        End If
        If Val(nmrAussen.Value) = 0 Then
            MsgBox(txNullValue, MsgBoxStyle.SystemModal, txGlazeProg)
            Return False
        End If
        rowNew = DsGlazing.Tables("GLS_Eigen").NewRow()
        rowNew.Item("Bez") = BEZ
        ' Each thickness is stored as ten times the control value, for example 0.6 becomes 6.
        rowNew.Item("S1_Staerke") = Val(nmrAussen.Value) * 10
        rowNew.Item("S2_Staerke") = Val(nmrInnen1.Value) * 10
        rowNew.Item("S3_Staerke") = Val(nmrInnen2.Value) * 10
        rowNew.Item("Z1_Staerke") = Val(nmrLZR1.Value) * 10
        rowNew.Item("Z2_Staerke") = Val(nmrLZR2.Value) * 10

        DsGlazing.Tables("GLS_Eigen").Rows.Add(rowNew)
        ' Writes the entire dataset together with its schema to dbGlazePath, so the file always
        ' mirrors the in-memory tables after a save.
        DsGlazing.WriteXml(dbGlazePath, XmlWriteMode.WriteSchema)

        ' Marks the new entry as the current glass and clears the user-changed flag, so the values
        ' just saved count as unchanged.
        Glaze = BEZ
        m_bln_UserValuesChanged = False
        'Following is a hack to refresh the db after a new entry
        cmbGlasCategory.SelectedItem = "Isolierglas"
        cmbGlasCategory.SelectedItem = "Eigen"
        Return True

Errlabel:
        ' Re-raises the error with its original number, source and description, so the caller
        ' decides how to report it.
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function

    Private Sub cmbGlasSelection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbGlasSelection.SelectedIndexChanged

        ' Clears the yellow warning colour set by the category handler once a glass entry is
        ' chosen.
        cmbGlasSelection.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Window)
    End Sub

    Private Sub cmbGlasCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbGlasCategory.SelectedIndexChanged

        ' Selecting index 0 raises cmbGlasSelection_SelectedIndexChanged, which restores the
        ' normal colour. With no entries, the box turns yellow instead.
        If cmbGlasSelection.Items.Count > 0 Then
            cmbGlasSelection.SelectedIndex = 0
        Else
            cmbGlasSelection.BackColor = System.Drawing.Color.Yellow
        End If
    End Sub


#End Region

#Region "file stuff"
    Private Sub dlgOpen_FileOk(sender As Object, e As CancelEventArgs) Handles dlgOpen.FileOk
    End Sub
#End Region

#Region "group boxes"
    Private Sub grpProfile_Enter(sender As Object, e As EventArgs) Handles grpProfile.Enter
    End Sub
    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles GroupBox1.Enter
    End Sub
#End Region


    Private Sub AcFocus()
    End Sub


    Private Sub AcInit()

        ' GetObject with an empty path attaches to an already running instance by ProgID and
        ' raises an error if none is running. The cast fixes the type stored in Common.Acad.
        Common.Acad =
            DirectCast(
                GetObject(, "ZWCAD+.Application"),
                ZWCAD.ZcadApplication)

        ZwSoft.ZwCAD.Internal.Utils.SetFocusToDwgView()

    End Sub


    Private Sub cev_DrawingChanged(sender As Object, e As DocumentCollectionEventArgs) Handles cev.DrawingChanged
        ' Forwards a change of the active drawing as the parameterless DwgChanged event.
        RaiseEvent DwgChanged()
    End Sub


End Class

''' <summary>
''' Holds the geometry and description of one glazing: pane and gap thicknesses, seals, profile and
''' rebate sizes, two points, material and an entity id. GlasAufbau defaults to 2, and the right
''' profile number and the supplier default to question-mark placeholders.
''' </summary>
Public Class GlasParameter
    Private m_GlasDicke1 As Double
    Private m_GlasDicke2 As Double
    Private m_GlasDicke3 As Double
    Private m_LuftZwischenRaum1 As Double
    Private m_LuftZwischenRaum2 As Double
    Private m_LappenDicke As Double
    Private m_EinstandLinks As Double
    Private m_EinstandRechts As Double
    Private m_GlasAufbau As Integer = 2
    Private m_GesamtProfilHoehe As Double
    Private m_ProfilNummerLinks As String
    Private m_ProfilNummerRechts As String = "??????"
    Private m_GlasBezeichnung As String
    Private m_GlasLieferant As String = "???????????????"
    Private m_DichtungAusen As Double
    Private m_DichtungInnen As Double
    Private m_Point1 As Object
    Private m_Point2 As Object
    Private m_FalzLH As Double
    Private m_FalzLB As Double
    Private m_FalzRH As Double
    Private m_FalzRB As Double
    Private m_Material As String
    Private m_ObjectId As ObjectId

    Public Property ObjectId() As ObjectId
        Get
            Return m_ObjectId
        End Get
        Set(value As ObjectId)
            m_ObjectId = value
        End Set
    End Property

    Public Property Material() As String
        Get
            Return m_Material
        End Get
        Set(value As String)
            m_Material = value
        End Set
    End Property

    Public Property FalzLH() As Double
        Get
            Return m_FalzLH
        End Get
        Set(value As Double)
            m_FalzLH = value
        End Set
    End Property

    Public Property FalzLB() As Double
        Get
            Return m_FalzLB
        End Get
        Set(value As Double)
            m_FalzLB = value
        End Set
    End Property

    Public Property FalzRH() As Double
        Get
            Return m_FalzRH
        End Get
        Set(value As Double)
            m_FalzRH = value
        End Set
    End Property

    Public Property FalzRB() As Double
        Get
            Return m_FalzRB
        End Get
        Set(value As Double)
            m_FalzRB = value
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object. MBAGLASS_NEW reads indices 0 to 2 from it, so the stored value must be an
    ''' indexable x, y, z coordinate.
    ''' </summary>
    Public Property Point1() As Object
        Get
            Return m_Point1
        End Get
        Set(value As Object)
            m_Point1 = value
        End Set
    End Property
    Public Property Point2() As Object
        Get
            Return m_Point2
        End Get
        Set(value As Object)
            m_Point2 = value
        End Set
    End Property

    Public Property Glaslieferant() As String
        Get
            Return m_GlasLieferant
        End Get
        Set(value As String)
            m_GlasLieferant = value
        End Set
    End Property

    Public Property GlasBezeichnung() As String
        Get
            Return m_GlasBezeichnung
        End Get
        Set(value As String)
            m_GlasBezeichnung = value
        End Set
    End Property

    Public Property ProfilNummerRechts() As String
        Get
            Return m_ProfilNummerRechts
        End Get
        Set(value As String)
            m_ProfilNummerRechts = value
        End Set
    End Property

    Public Property ProfilNummerLinks() As String
        Get
            Return m_ProfilNummerLinks
        End Get
        Set(value As String)
            m_ProfilNummerLinks = value
        End Set
    End Property

    Public Property GesamtProfilHoehe() As Double
        Get
            Return m_GesamtProfilHoehe
        End Get
        Set(value As Double)
            m_GesamtProfilHoehe = value
        End Set
    End Property

    Public Property GlasDicke1() As Double
        Get
            Return m_GlasDicke1
        End Get
        Set(value As Double)
            m_GlasDicke1 = value
        End Set
    End Property
    Public Property GlasDicke2() As Double
        Get
            Return m_GlasDicke2
        End Get
        Set(value As Double)
            m_GlasDicke2 = value
        End Set
    End Property
    Public Property GlasDicke3() As Double
        Get
            Return m_GlasDicke3
        End Get
        Set(value As Double)
            m_GlasDicke3 = value
        End Set
    End Property
    Public Property LappenDicke() As Double
        Get
            Return m_LappenDicke
        End Get
        Set(value As Double)
            m_LappenDicke = value
        End Set
    End Property

    Public Property EinstandLinks() As Double
        Get
            Return m_EinstandLinks
        End Get
        Set(value As Double)
            m_EinstandLinks = value
        End Set
    End Property

    Public Property EinstandRechts() As Double
        Get
            Return m_EinstandRechts
        End Get
        Set(value As Double)
            m_EinstandRechts = value
        End Set
    End Property

    Public Property GlasAufbau() As Integer
        Get
            Return m_GlasAufbau
        End Get
        Set(value As Integer)
            m_GlasAufbau = value
        End Set
    End Property

    Public Property LuftZwischenRaum2() As Double
        Get
            Return m_LuftZwischenRaum2
        End Get
        Set(value As Double)
            m_LuftZwischenRaum2 = value
        End Set
    End Property
    Public Property LuftZwischenRaum1() As Double
        Get
            Return m_LuftZwischenRaum1
        End Get
        Set(value As Double)
            m_LuftZwischenRaum1 = value
        End Set
    End Property

    Public Property DichtungInnen() As Double
        Get
            Return m_DichtungInnen
        End Get
        Set(value As Double)
            m_DichtungInnen = value
        End Set
    End Property
    Public Property DichtungAusen() As Double
        Get
            Return m_DichtungAusen
        End Get
        Set(value As Double)
            m_DichtungAusen = value
        End Set
    End Property
End Class
