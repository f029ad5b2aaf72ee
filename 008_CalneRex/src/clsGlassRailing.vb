' Plans and draws a row of glass railing panes in the open drawing, using glass build-ups read
' from an XML dataset whose path is kept in the user's registry. The constructor loads that
' dataset, and the Load handler fills the category and layout combo boxes. Picking two points sets
' the start point, direction angle and span. CalculateFields then splits the span into pane widths
' and offers one or two layouts in ComboBox2. Selecting a layout fills GlbList and GlbNew, which
' ButtonDraw_Click turns into one closed polyline plus glazing view per pane, so points must be
' picked and a layout selected before drawing.
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.ComponentModel
Imports ANT_Transformation
Imports CalneRex.basEigeneFunktionen
Imports CalneRex.glGeneral
Imports CalneRex.basRegistry
Imports CalneRex.Classes
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime

Imports Microsoft.Win32

Public Class clsGlassRailing
    Public Event DwgChanged()
    Public RestoreMe As Boolean = False
    Public WithEvents cev As CADEvents

    Dim DsGlazing As DataSet
    Dim dbGlazePath As String = ""
    Dim GPL As GlasParameter

    ''' <summary>
    ''' Direction of the picked line in radians, measured in the XY plane from the first point to
    ''' the second.
    ''' </summary>
    Dim radWin As Double = 0
    ''' <summary>
    ''' Planar distance between the picked points; zero until points are picked, which keeps
    ''' CalculateFields from doing anything.
    ''' </summary>
    Dim Dist As Double = 0
    Dim PT As Point3d
    Dim PT2 As Point3d

    ''' <summary>
    ''' GlbNew holds the remainder or shared pane width of the selected layout, and GlbList holds
    ''' every pane width in drawing order.
    ''' </summary>
    Dim GlbNew As Double = 0
    Dim GlbList() As Double
    Dim H As Double = 0
    Dim Ni As Integer = 1
    Dim L As Double = 0
    Dim R As Double = 0
    Dim Z As Double = 0
    Dim X As Double = 0

    ''' <summary>
    ''' Glass and gap thicknesses of the selected plate, each being the database value divided by
    ''' 10.
    ''' </summary>
    Dim nmrInnen1 As Decimal = 0
    Dim nmrLZR1 As Decimal = 0
    Dim nmrInnen2 As Decimal = 0
    Dim nmrLZR2 As Decimal = 0
    Dim nmrAussen As Decimal = 0

    Dim tt1 As New ToolTip

    Public txModulName As String = "CALDATEC - Glasgeländer"
    Dim txAllocate As String = "Verteilen"
    Dim txRestLeft As String = "Restmass links"
    Dim txRestRight As String = "Restmass rechts"
    Dim txLeftRight As String = "Restmass links und rechts"
    Dim txFirstPoint As String = "Erster Punkt:"
    Dim txSecondPoint As String = "Zweiter Punkt:"
    Dim txRefresh As String = "Neu laden"

    Public Sub New()

        ' Dieser Aufruf ist für den Designer benötigt.
        InitializeComponent()

        tt1.SetToolTip(Me.ButtonRefresh, txRefresh)

        Me.DsGlazing = New DataSet("dsGlazing")
        Me.GPL = New GlasParameter

        'Auslesen der Pfade aus der Registry
        Me.dbGlazePath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\xmlpath")

        'Wenn keine Werte gefunden werden, Default-Werte verwenden
        If Me.dbGlazePath = "" Then
            ' Fallback used when the registry value is empty; it is written back to the registry
            ' only if the file exists.
            Me.dbGlazePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\CALDATEC\Database\Gls_Standard.xml"
        End If

        'Pfade überprüfen und in Registry schreiben
        If System.IO.File.Exists(Me.dbGlazePath) Then
            'Wenn die registry widerrufen wird hier auch nicht ein teil des Pfades eingetragen.
            'Key muss wieder erzeug werden
            Dim glazeKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Glaze")
            ' The xmlpath value is only written when the XML file exists, so a missing file leaves
            ' the registry unchanged while ReadXml below is still attempted.
            If (glazeKey IsNot Nothing) Then
                glazeKey.Close()
                set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\xmlpath", Me.dbGlazePath)
            Else
                create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze")
                set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\xmlpath", Me.dbGlazePath)
            End If
        End If

        Me.DsGlazing.ReadXml(Me.dbGlazePath)
        dbini()

    End Sub

    Private Sub clsGlassRailing_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ResetForm()

    End Sub

    ''' <summary>
    ''' Default entries: margins left and right 0, gap 10, standard pane width 1200, offset X 100
    ''' and height 1000.
    ''' </summary>
    Private Sub ResetForm()
        Me.TextBox1.Text = "0"
        Me.TextBox2.Text = "0"
        Me.TextBox3.Text = "10"
        Me.TextBox4.Text = "1200"
        Me.TextBox5.Text = "100"
        Me.TextBox7.Text = "1000"
        FillCombo()
        fillCategory()
    End Sub


    ''' <summary>
    ''' Füllt ComboBox mit Elementen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillCombo()
        ' The item order must match the SelectedIndex checks in CalculateFields: 0 distribute, 1
        ' remainder left, 2 remainder right, 3 remainder on both sides.
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add(Me.txAllocate)
        ComboBox1.Items.Add(Me.txRestLeft)
        ComboBox1.Items.Add(Me.txRestRight)
        ComboBox1.Items.Add(Me.txLeftRight)
        ComboBox1.SelectedIndex = 0
    End Sub


    ''' <summary>
    ''' Lists the second column of every Category row plus the extra entry "Eigen", which lists
    ''' plates from the GLS_Eigen table instead.
    ''' </summary>
    Private Sub fillCategory()
        Dim i As Long

        Me.cmbGlasCategory.Items.Clear()

        If Me.DsGlazing.Tables("Category").Rows.Count > 0 Then

            If Me.DsGlazing.Tables("Category").Rows.Count > 0 Then

                cmbGlasCategory.Items.Add("Eigen")
                For i = 0 To (Me.DsGlazing.Tables("Category").Rows.Count - 1)

                    Me.cmbGlasCategory.Items.Add(Me.DsGlazing.Tables("Category").Rows(i).Item(1))
                Next

                ' Sorting happens after "Eigen" is added, so index 0 is the alphabetically first
                ' entry and not necessarily "Eigen".
                Me.cmbGlasCategory.Sorted = True

                Me.cmbGlasCategory.SelectedIndex = 0

            End If
        Else

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the plate list for the chosen category: "Eigen" lists every GLS_Eigen row, while
    ''' any other category lists only those GLS rows whose GlasArt equals the category text.
    ''' </summary>
    Private Sub cmbGlasCategory_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasCategory.SelectedValueChanged
        Dim g As Long
        Dim txGruppe As String

        If Me.cmbGlasCategory.SelectedItem.ToString <> "" Then
            txGruppe = Me.cmbGlasCategory.SelectedItem.ToString

            Select Case txGruppe
                Case "Eigen"
                    Me.cmbGlasSelection.Items.Clear()

                    If Me.DsGlazing.Tables("GLS_Eigen").Rows.Count > 0 Then

                        If Me.DsGlazing.Tables("GLS_Eigen").Rows.Count > 0 Then

                            For g = 0 To (Me.DsGlazing.Tables("GLS_Eigen").Rows.Count - 1)
                                Me.cmbGlasSelection.Items.Add(Me.DsGlazing.Tables("GLS_Eigen").Rows(g)("Bez"))
                            Next
                        Else
                            'nichts tun
                        End If
                    Else

                    End If

                    If Me.cmbGlasSelection.Items.Count > 0 Then
                        Me.cmbGlasSelection.SelectedItem = Me.cmbGlasSelection.Items(0)
                    Else

                    End If




                Case Else
                    ' Bestimmen aller zugehörigen Platten
                    Me.cmbGlasSelection.Items.Clear()

                    If Me.DsGlazing.Tables("GLS").Rows.Count > 0 Then
                        If Me.DsGlazing.Tables("GLS").Rows.Count > 0 Then
                            For g = 0 To (Me.DsGlazing.Tables("GLS").Rows.Count - 1)
                                If Me.DsGlazing.Tables("GLS").Rows(g)("GlasArt").ToString = Me.cmbGlasCategory.SelectedItem Then
                                    Me.cmbGlasSelection.Items.Add(Me.DsGlazing.Tables("GLS").Rows(g)("Bez"))
                                End If
                            Next
                        Else
                        End If
                    Else
                        'Wenn nixht gefunden wird...
                    End If

            End Select
        End If

    End Sub

    ''' <summary>
    ''' An empty plate list is flagged by a yellow background, which is cleared again once a plate
    ''' index changes.
    ''' </summary>
    Private Sub cmbGlasCategory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasCategory.SelectedIndexChanged
        If Me.cmbGlasSelection.Items.Count > 0 Then
            Me.cmbGlasSelection.SelectedIndex = 0
        Else
            Me.cmbGlasSelection.BackColor = Color.Yellow
        End If

    End Sub
    Private Sub cmbGlasSelection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasSelection.SelectedIndexChanged
        Me.cmbGlasSelection.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Window)
    End Sub

    ''' <summary>
    ''' Loads the layer thicknesses of the plate whose Bez matches the selection into the nmr fields
    ''' used by ButtonDraw_Click; only the first matching row is read.
    ''' </summary>
    Private Sub cmbGlasSelection_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasSelection.SelectedValueChanged
        Dim selected_Plate As System.Data.DataRow()
        Dim glasdicke_Aussen As Decimal
        Dim glasdicke_Innen1 As Decimal
        Dim glasdicke_Innen2 As Decimal
        Dim glasdicke_LZR1 As Decimal
        Dim glasdicke_LZR2 As Decimal

        If Me.cmbGlasCategory.SelectedItem.ToString = "Eigen" Then
            ' Single quotes are doubled so a name containing an apostrophe stays a valid
            ' DataTable.Select filter.
            selected_Plate = Me.DsGlazing.Tables("GLS_Eigen").Select(" Bez= '" & Me.cmbGlasSelection.SelectedItem.ToString.Replace("'", "''") & "'")
        Else
            selected_Plate = Me.DsGlazing.Tables("GLS").Select(" Bez= '" & Me.cmbGlasSelection.SelectedItem.ToString.Replace("'", "''") & "'")
        End If


        If selected_Plate IsNot Nothing Then
            If selected_Plate.Length > 0 Then
                glasdicke_Innen1 = CDec(selected_Plate(0)("S2_Staerke"))
                Me.nmrInnen1 = glasdicke_Innen1 / 10
                glasdicke_LZR1 = CDec(selected_Plate(0)("Z1_Staerke"))
                Me.nmrLZR1 = glasdicke_LZR1 / 10

                glasdicke_Innen2 = CDec(selected_Plate(0)("S3_Staerke"))
                Me.nmrInnen2 = glasdicke_Innen2 / 10
                glasdicke_LZR2 = CDec(selected_Plate(0)("Z2_Staerke"))
                Me.nmrLZR2 = glasdicke_LZR2 / 10

                glasdicke_Aussen = CDec(selected_Plate(0)("S1_Staerke"))
                Me.nmrAussen = glasdicke_Aussen / 10

            End If
        End If

    End Sub

    ''' <summary>
    ''' Calculates the new Dimensions and Combobox items
    ''' </summary>
    Private Sub CalculateFields()
        Dim b As Double
        Dim brutto As Double
        Dim br As Double

        Dim dStr As String
        Dim nFull As Integer
        Dim nix As Integer

        Dim mci As MyComboitem
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim n As Double
        Dim n1 As Integer
        Dim n2 As Integer
        Dim n3 As Integer

        Dim GlbHelp As Double
        Dim GlbListC() As Double

        Dim StringScheibe As String

        b = 0

        'Reset combobox2
        ComboBox2.Items.Clear()
        ComboBox2.Enabled = False

        ' Skipped when no points are picked yet or when the picked direction has a cosine of zero,
        ' which would make the divisions below impossible.
        If Dist > 0 AndAlso Math.Round(Math.Cos(radWin), 7) <> 0 Then

            If IsNumeric(Me.TextBox1.Text) Then
                L = System.Convert.ToDouble(Me.TextBox1.Text)
                ' L, R, Z and b are divided by Abs(Cos(radWin)), while X and H are not. At radWin = 0
                ' they stay the same; at 60° they double.
                L = L / Math.Abs(Math.Cos(radWin))
            End If

            If IsNumeric(Me.TextBox2.Text) Then
                R = System.Convert.ToDouble(Me.TextBox2.Text)
                R = R / Math.Abs(Math.Cos(radWin))
            End If

            If IsNumeric(Me.TextBox3.Text) Then
                Z = System.Convert.ToDouble(Me.TextBox3.Text)
                Z = Z / Math.Abs(Math.Cos(radWin))
            End If

            If IsNumeric(Me.TextBox4.Text) Then
                b = System.Convert.ToDouble(Me.TextBox4.Text)
                b = b / Math.Abs(Math.Cos(radWin))
            End If

            If IsNumeric(Me.TextBox5.Text) Then
                X = System.Convert.ToDouble(Me.TextBox5.Text)
            End If

            If IsNumeric(Me.TextBox7.Text) Then
                H = System.Convert.ToDouble(Me.TextBox7.Text)
            End If

            'Brutto Breite
            'Der Zwischenraum zählt zur vorherigen Scheibe dazu und geht so verloren
            'Deshalb wird ein Ersatzzwischenraum benötigt
            brutto = Me.Dist - L - R + Z

            'Der Zwischenraum kann entfernt werden
            br = Me.Dist - L - R

            If ComboBox1.SelectedIndex = 3 Then
                ' With remainders on both sides there is one more gap, so it is removed before
                ' counting full panes.
                br = Me.Dist - L - R - Z
            End If

            n = br / (b + Z)
            nFull = Math.Floor(n)

            Ni = nFull + 1

            ' One slot per pane: nFull standard panes plus one remainder pane.
            ReDim GlbList(Ni - 1)

            StringScheibe = ""


            ' A single pane is always handled by distributing, whatever mode is chosen.
            If ComboBox1.SelectedIndex = 0 Or Ni = 1 Then
                '######################verteilen oder nur eine Scheibe#########################################################################################
                GlbNew = brutto / Ni - Z

                For nix = 0 To (Ni - 1)
                    GlbList(nix) = GlbNew
                Next

                StringScheibe = Ni.ToString & " x " & Math.Round(GlbNew, 2).ToString
            Else
                '###############################links oder rechts restmaß##############################################################################################
                If ComboBox1.SelectedIndex = 1 Then
                    'Restmaß Links
                    GlbNew = brutto - nFull * (b + Z) - Z

                    GlbList(0) = GlbNew
                    For nix = 1 To (Ni - 1)
                        GlbList(nix) = b
                    Next

                    StringScheibe = Math.Round(GlbNew, 2).ToString & " + " & nFull.ToString & " x " & Math.Round(b, 2).ToString
                Else
                    ' Remainder on the right puts the standard panes first and the short pane
                    ' last.
                    If ComboBox1.SelectedIndex = 2 Then
                        GlbNew = brutto - nFull * (b + Z) - Z
                        For nix = 0 To (Ni - 2)
                            GlbList(nix) = b
                        Next
                        GlbList(Ni - 1) = GlbNew
                        StringScheibe = nFull.ToString & " x " & Math.Round(b, 2).ToString & " + " & Math.Round(GlbNew, 2).ToString
                    Else
                        '#####################links und rechts bestimmen Restmass###############################################################################
                        '(Breite - n Scheiben * (Abstand + Glasbreite) - 2 * Abstand ) / 2Scheiben 
                        If ComboBox1.SelectedIndex = 3 Then
                            ' Example with Dist 5000, Z 10, b 1200: br 4990, nFull 4, brutto 5010,
                            ' so GlbNew = (5010 - 4840 - 20) / 2 = 75, giving 75 + 4 x 1200 + 75
                            ' across five gaps.
                            GlbNew = (brutto - nFull * (b + Z) - Z - Z) / 2


                            ' This mode needs one slot more than the others, because both ends get
                            ' a remainder pane.
                            ReDim GlbList(Ni)

                            GlbList(0) = GlbNew
                            For nix = 1 To (Ni - 1)
                                GlbList(nix) = b
                            Next
                            GlbList(Ni) = GlbNew

                            StringScheibe = Math.Round(GlbNew, 2).ToString & " + " & nFull.ToString & " x " & Math.Round(b, 2).ToString & " + " & Math.Round(GlbNew, 2).ToString

                            ' When both end panes together with a gap are narrower than one
                            ' standard pane, one standard pane is dropped and the remainder is
                            ' spread over the ends. In the example 160 < 1200, so nFull 3 and
                            ' GlbHelp = (5010 - 3630 - 20) / 2 = 680, giving 680 + 3 x 1200 + 680.
                            If GlbNew * 2 + Z < b Then
                                Ni = Ni - 1
                                nFull = nFull - 1
                                GlbHelp = (brutto - nFull * (b + Z) - Z - Z) / 2

                                ReDim GlbListC(Ni)

                                GlbListC(0) = GlbHelp
                                For nix = 1 To (Ni - 1)
                                    GlbListC(nix) = b
                                Next
                                GlbListC(Ni) = GlbHelp

                                dStr = Math.Round(GlbHelp, 2).ToString & " + " & nFull.ToString & " x " & Math.Round(b, 2).ToString & " + " & Math.Round(GlbHelp, 2).ToString

                                ' The alternative goes into ComboBox2 before the main layout, so
                                ' SelectedIndex 0 below selects it.
                                mci = New MyComboitem(0, dStr, GlbListC, GlbHelp)
                                ComboBox2.Items.Add(mci)
                                ComboBox2.Enabled = True
                                Me.ButtonState.Image = ImageList1.Images(2)

                            End If
                        End If
                    End If
                End If

            End If

            mci = New MyComboitem(0, StringScheibe, GlbList, GlbNew)

            'Combobox before drawing!
            ComboBox2.Items.Add(mci)

            ' Selecting an item runs ComboBox2_SelectedIndexChanged, which copies the widths into
            ' GlbList and GlbNew for drawing.
            ComboBox2.SelectedIndex = 0

        End If

    End Sub

    ''' <summary>
    ''' Distance in the XY plane only; Z coordinates of the points are ignored.
    ''' </summary>
    Private Function CalDistance(ByRef P1A As Point3d, ByRef P2A As Point3d) As Double

        Dim DX1, DY1 As Object
        Dim DX2, DY2 As Object


        DX1 = P1A.Coordinate(0)
        DY1 = P1A.Coordinate(1)

        DX2 = P2A.Coordinate(0)
        DY2 = P2A.Coordinate(1)

        CalDistance = Math.Sqrt((DX2 - DX1) ^ 2 + (DY2 - DY1) ^ 2)

    End Function

    ''' <summary>
    ''' Insert defined grid
    ''' </summary>
    Private Sub ToolStripButtonNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonNew.Click
        Dim PTA As Point2d
        Dim PTE As Point2d
        Dim ex As System.Exception

        ' The old layouts are cleared before picking, so if picking fails the list stays empty.
        ComboBox2.Items.Clear()

        ButtonState.Image = ImageList1.Images(0)

        ' Any exception is swallowed silently, and PT may already hold a new point while Dist and
        ' radWin keep their old values.
        Try
            'Get Startpoint
            PT = GetPointUser(txFirstPoint, Nothing)

            'Startpoint displaying
            PT2 = GetPointUser(txSecondPoint, PT)

            PTA = ConvertPoint3DToPoint2D(PT)
            PTE = ConvertPoint3DToPoint2D(PT2)

            radWin = PTA.GetVectorTo(PTE).Angle

            Dist = CalDistance(PT, PT2)

            CalculateFields()

        Catch ex
            'Nothing
        End Try

    End Sub

    Private Sub ComboBox1_DropDown(sender As Object, e As EventArgs) Handles ComboBox1.DropDown
        If Not (psGlassRailing.Dock).Equals(ZwSoft.ZwCAD.Windows.DockSides.None) Then
            psGlassRailing.KeepFocus = True
        End If

    End Sub

    Private Sub ComboBox1_DropDownClosed(sender As Object, e As EventArgs) Handles ComboBox1.DropDownClosed
        If Not (psGlassRailing.Dock).Equals(ZwSoft.ZwCAD.Windows.DockSides.None) Then
            psGlassRailing.KeepFocus = False
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        CalculateFields()
    End Sub


    ''' <summary>
    ''' Handles Leave, not TextChanged, for all six inputs: a non-numeric entry is reset to "0" and
    ''' the layouts are computed again.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox7.Leave, TextBox5.Leave, TextBox4.Leave, TextBox3.Leave, TextBox2.Leave, TextBox1.Leave

        Dim tm As TextBox
        Dim s As String

        tm = CType(sender, TextBox)
        s = tm.Text

        If IsNumeric(s) = True Then
        Else
            tm.Text = "0"
        End If
        ' Focus is moved off ComboBox2 because CalculateFields is about to clear and refill its
        ' items.
        If ComboBox2.Focused Then ButtonDraw.Focus()

        CalculateFields()
    End Sub

    ''' <summary>
    ''' Draws one pane for each GlbList entry, so the both-sides mode draws its extra remainder pane
    ''' too. Each pane starts where the previous pane ended plus the gap Z, along radWin.
    ''' </summary>
    Private Sub ButtonDraw_Click(sender As Object, e As EventArgs) Handles ButtonDraw.Click
        Dim k As Integer
        Dim ka As String
        Dim kl As String
        Dim PA As Point2d = ConvertPoint3DToPoint2D(PT)
        Dim PL, PL1, PL2, PR, PR1, PR2 As Point2d
        Dim plGlass As Polyline = Nothing
        Dim DLW As Double()
        Dim counter As Integer = 0


        Dim dataString As String
        Dim nmrAussen_string As String = nmrAussen.ToString
        Dim nmrLZR1_string As String = nmrLZR1.ToString
        Dim nmrInnen1_string As String = nmrInnen1.ToString
        Dim nmrLZR2_string As String = nmrLZR2.ToString
        Dim nmrInnen2_string As String = nmrInnen2.ToString


        Dim al, ab As Double 'Winkel
        Dim i As Integer

        ' Thickness order in the string is outer, gap 1, inner 1, gap 2, inner 2, which differs
        ' from the order in which they were read.
        dataString = nmrAussen_string & ";" & nmrLZR1_string & ";" & nmrInnen1_string & ";" & nmrLZR2_string & ";" & nmrInnen2_string

        'Startpunkt
        ab = Trigo.DegToRad(90)
        al = Trigo.DegToRad(270)

        'Möglicher Einstand
        PL = Polarpoint(PA, radWin, L)
        PL = Polarpoint(PL, al, X)

        For i = 0 To (GlbList.Length - 1)
            'User String mit Namen des Glases
            SetVariable("USERS1", dataString.ToString)

            'Userzähler erhöhen
            counter = CInt(ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("USERi1"))
            ' USERi1 goes up by one per drawn pane, and USERS1 gets the thickness string before
            ' each pane.
            SetVariable("USERi1", CStr(counter + 1))

            'Aus Punkte-Glas erstellen
            PR = PL
            PR1 = Polarpoint(PR, radWin, GlbList(i))
            ' The side edges use the fixed angle 90 degrees, not one derived from radWin, so they
            ' stay upright in the drawing; their height is H + X, which makes up for the earlier X
            ' offset.
            PR2 = Polarpoint(PR1, ab, H + X)
            PL1 = Polarpoint(PR, ab, H + X)

            'Punkte auf den nächsten Rundungswert
            DLW = New Double(9) {}
            DLW(0) = Math.Round(PR2.Coordinate(0), 7)
            DLW(1) = Math.Round(PR2.Coordinate(1), 7)
            DLW(2) = Math.Round(PR1.Coordinate(0), 7)
            DLW(3) = Math.Round(PR1.Coordinate(1), 7)
            DLW(4) = Math.Round(PR.Coordinate(0), 7)
            DLW(5) = Math.Round(PR.Coordinate(1), 7)
            DLW(6) = Math.Round(PL1.Coordinate(0), 7)
            DLW(7) = Math.Round(PL1.Coordinate(1), 7)
            DLW(8) = DLW(0)
            DLW(9) = DLW(1)

            plGlass = DrawLWPolyline(DLW, True, "0")

            Using GLV As New clsGlazing
                GLV.DrawGlazeView(cmbGlasSelection.Text, dataString, plGlass, "GL_EDGE")
            End Using

            PL = Polarpoint(PR1, radWin, Z)

        Next
        Redraw()

    End Sub

    Private Sub ComboBox2_DropDown(sender As Object, e As EventArgs) Handles ComboBox2.DropDown
        If Not (psGlassRailing.Dock).Equals(ZwSoft.ZwCAD.Windows.DockSides.None) Then
            psGlassRailing.KeepFocus = True
        End If

    End Sub

    Private Sub ComboBox2_DropDownClosed(sender As Object, e As EventArgs) Handles ComboBox2.DropDownClosed
        If Not (psGlassRailing.Dock).Equals(ZwSoft.ZwCAD.Windows.DockSides.None) Then
            psGlassRailing.KeepFocus = False
        End If
    End Sub

    ''' <summary>
    ''' Copies the chosen layout into GlbList and GlbNew and enables drawing only when GlbNew times
    ''' 10 reaches H + X. With H 1000 and X 100, a remainder of 75 gives 750 &lt; 1100 and drawing
    ''' stays disabled, while 680 gives 6800 and is accepted.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        'Set coordinates when selected
        Dim mci As MyComboitem
        Dim hx As Double

        mci = ComboBox2.SelectedItem

        GlbList = mci.ObjDouble
        GlbNew = mci.Double1

        hx = H + X

        If GlbNew * 10 >= hx Then
            ButtonDraw.Enabled = True
            If ComboBox2.Items.Count > 1 Then
                Me.ButtonState.Image = ImageList1.Images(2)
            Else
                'Nix tun
            End If
        Else
            ButtonDraw.Enabled = False
            'ErrorProvider setzen

            Me.ButtonState.Image = ImageList1.Images(3)
        End If

    End Sub

    Private Sub ButtonRefresh_Click(sender As Object, e As EventArgs) Handles ButtonRefresh.Click
        'Datei neu einlesen um Änderungen zu übernehmen
        Me.DsGlazing = New DataSet("dsGlazing")
        Me.DsGlazing.ReadXml(Me.dbGlazePath)

        FillCombo()
        fillCategory()

    End Sub

    ''' <summary>
    ''' Wird ausgelöst wenn eine Zeichnung geöffnet wird.
    ''' </summary>
    Private Sub cev_DrawingChanged(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs) Handles cev.DrawingChanged

        ' Passes the drawing-change notification from cev on to DwgChanged subscribers without
        ' handling it here.
        RaiseEvent DwgChanged()

    End Sub

End Class
