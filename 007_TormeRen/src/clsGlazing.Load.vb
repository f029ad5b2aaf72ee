' Loads a glazing database from XML into a DataSet and uses it to drive a user control that picks
' a glass category and glazing, shows the build-up of up to three panes and two gaps, and draws
' the glazing in the CAD drawing. The load handler finds the XML path in the current user's
' registry and loads the data. It then fills the category list, restores the last settings and
' sets the layout. Choosing a category fills the glazing list; choosing a glazing copies its
' thicknesses into the numeric fields and then into the shared GlasParameter object GPL, which the
' draw button's routines and calculateDepth read. Each selection change first asks the user to
' save unsaved own entries, guarded by m_bln_UserValuesChanged.
Imports Bricscad.Colors
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.Geometry
Imports BrxMgd = Bricscad.Runtime
Imports BcDb = Teigha.DatabaseServices


Imports Microsoft.Win32
Imports System.Drawing
Imports System.IO

Partial Public Class clsGlazing
    Inherits System.Windows.Forms.UserControl


    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' The DataSet is created before the Try, so it exists even when reading the XML fails and
        ' later handlers can still query it.
        DsGlazing = New DataSet("dsGlazing")

        Try
            GPL = New GlasParameter()
            GPR = New GlasParameter()

            ' An empty result means no stored path, and the shared default under the common
            ' application data folder is used instead.
            dbGlazePath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\xmlpath")

            If dbGlazePath = "" Then
                dbGlazePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\Gls_Standard.xml"
            End If

            ' The path is written back to the registry only when the file exists; the key is
            ' created first if it is missing, because set_Key_Value writes into it.
            If System.IO.File.Exists(dbGlazePath) Then
                If GlazeKeyExists() Then     'register database path
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\xmlpath", dbGlazePath)
                Else
                    create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze")
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\xmlpath", dbGlazePath)
                End If
            Else
            End If

            ' ReadXml runs even when the file check failed, so a missing file raises here and ends
            ' up in the message box of the Catch below.
            DsGlazing.ReadXml(dbGlazePath)

            dbini()

            ' When not in a new start, saving stays off until a selection turns it on.
            If Not m_bln_NewStart Then btnSave.Enabled = False

            ' The categories must be in the combo box before GetSettings sets SelectedItem,
            ' because setting SelectedItem to a value that is not in the list selects nothing.
            fillCategory()
            GetSettings()
            calcTotal()

            GroupVisibility()                        'set profile parameters

        Catch ex As Exception
            ' Err.Description holds the message of the exception just caught, so any failure in
            ' loading, filling or restoring shows as one dialog and the rest of the block is
            ' skipped.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txGlazeProg)
        End Try

        ' The CAD link is created in its own Try, so a CAD failure reports its own message and
        ' does not undo the data already loaded.
        Try
            CAD = New MBACAD()
        Catch ex As Exception
            MsgBox(txAcadNotLoaded, MsgBoxStyle.Critical, txGlazeProg)
        End Try


    End Sub

    ''' <summary>
    ''' Handles the unsaved-changes case: Yes saves and stops if Save returns False; No throws away
    ''' the edit state by restoring the New button, turning saving off and locking the glazing combo
    ''' back to a drop-down list.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If m_bln_UserValuesChanged = True Then
            If MsgBox(txSaveOrNot, vbSystemModal Or vbYesNo, txGlazeProg) = MsgBoxResult.Yes Then
                If Save() = False Then
                    Exit Sub
                End If
            Else
                btnNew.Text = txNew
                btnNew.ImageKey = "btnPlus"
                btnSave.Enabled = False
                cmbGlasSelection.DropDownStyle = ComboBoxStyle.DropDownList
                m_bln_UserValuesChanged = False
            End If
        End If


    End Sub

    ''' <summary>
    ''' Restores the last session from the registry, using a built-in default for each value that is
    ''' empty. It then calls SaveSettings so every value, defaults included, is written back at
    ''' once.
    ''' </summary>
    Private Sub GetSettings()
        Dim a_str_Category As String
        Dim a_str_Punkt As String
        Dim a_str_Profil As String
        Dim a_str_Ansicht As String
        Dim a_str_txtLinksA As String
        Dim a_str_txtRechtsB As String
        Dim a_str_txtHoeheC As String

        ' Makes sure the Glaze key exists before any value is read from it or written to it.
        If Not GlazeKeyExists() Then _
        create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze")

        'get category
        a_str_Category = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Category")
        If a_str_Category = "" Then a_str_Category = "Isolierglas"
        cmbGlasCategory.SelectedItem = a_str_Category

        'get glazing selection
        Glaze = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Glaze")
        If Glaze = "" Then Glaze = "Iso-Klar  4/16/4 Float"
        cmbGlasSelection.SelectedItem = Glaze

        'get location
        a_str_Punkt = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Punkt")
        If a_str_Punkt = "" Then a_str_Punkt = "1"
        ' Only the stored "1" ticks a radio button; a "0" leaves that button as it was, so which
        ' mode shows depends on which stored flag is "1".
        If a_str_Punkt = "1" Then rdbPunk.Checked = True

        'get profile
        a_str_Profil = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Profile")
        If a_str_Profil = "" Then a_str_Profil = "0"
        If a_str_Profil = "1" Then rdbProfile.Checked = True

        'get view
        a_str_Ansicht = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\View")
        If a_str_Ansicht = "" Then a_str_Ansicht = "0"
        If a_str_Ansicht = "1" Then rdbAnsicht.Checked = True

         'get txtLinksA
        a_str_txtLinksA = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtLinksA")
        If a_str_txtLinksA = "" Then a_str_txtLinksA = "14"
        txtLinksA.Text = a_str_txtLinksA

         'get txtRechtsB
        a_str_txtRechtsB = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtRechtsB")
        If a_str_txtRechtsB = "" Then a_str_txtRechtsB = "14"
        txtRechtsB.Text = a_str_txtRechtsB

         'get txtHoeheC
        a_str_txtHoeheC = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtHoeheC")
        If a_str_txtHoeheC = "" Then a_str_txtHoeheC = "5"
        txtHöheC.Text = a_str_txtHoeheC

        ' Writing back right away means a first start leaves a full set of values in the registry.
        SaveSettings()

    End Sub

    ''' <summary>
    ''' Stores the combo and text values only when they are not empty, so a blank field keeps the
    ''' value saved before it.
    ''' </summary>
    Private Sub SaveSettings()

        Dim a_int As Integer

        If cmbGlasCategory.SelectedItem <> "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Category", cmbGlasCategory.SelectedItem)
        If cmbGlasSelection.SelectedItem <> "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Glaze", cmbGlasSelection.SelectedItem)
        If txtLinksA.Text <> "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtLinksA", txtLinksA.Text)
        If txtRechtsB.Text <> "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtRechtsB", txtRechtsB.Text)
        If txtHöheC.Text <> "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtHoeheC", txtHöheC.Text)

        ' The three mode flags are always written as a set with just one "1", which is the pattern
        ' GetSettings reads back.
        If rdbPunk.Checked = True Then
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Punkt", "1")
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Profile", "0")
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\View", "0")
        End If

        If rdbProfile.Checked = True Then
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Punkt", "0")
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Profile", "1")
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\View", "0")
        End If

        If rdbAnsicht.Checked = True Then
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Punkt", "0")
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Profile", "0")
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\View", "1")
        End If


        ' The control's position is saved as Y (Top) and X (Left).
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Y", Me.Top.ToString())
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\X", Me.Left.ToString())

    End Sub

    ''' <summary>
    ''' Wired to nmrAussen despite its name. The fields form a chain where each value above zero
    ''' enables the next field: nmrAussen, nmrLZR1, nmrInnen1, nmrLZR2, nmrInnen2. Setting a field
    ''' to zero resets the next one, which fires that field's own handler and clears the chain
    ''' further down.
    ''' </summary>
    Private Sub nmrInnen_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nmrAussen.ValueChanged

        calcTotal()
        Calculate_F(False)

        If nmrAussen.Value > 0 Then
            nmrLZR1.Enabled = True
        Else
            nmrLZR1.Value = 0
            nmrLZR1.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Adds all five layer values and shows the total rounded to two decimals. For example, 0.4 +
    ''' 1.6 + 0.4 + 0 + 0 gives "2.4".
    ''' </summary>
    Private Function calcTotal()
        Dim total As Double = 0
        total = Val(nmrAussen.Value) + Val(nmrInnen1.Value) + Val(nmrInnen2.Value) + Val(nmrLZR1.Value) + Val(nmrLZR2.Value)   'calculates total of genaral size

        txtTotal.Text = Math.Round(total, 2).ToString()
    End Function

    Private Sub nmrLZR1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nmrLZR1.ValueChanged

        calcTotal()
        Calculate_F(False)

        If nmrLZR1.Value > 0 Then
            nmrInnen1.Enabled = True
        Else
            nmrInnen1.Value = 0
            nmrInnen1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Wired to nmrInnen1, the third link in the chain, which opens or clears nmrLZR2.
    ''' </summary>
    Private Sub nmrAussen1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nmrInnen1.ValueChanged

        calcTotal()
        Calculate_F(False)

        If nmrInnen1.Value > 0 Then
            nmrLZR2.Enabled = True
        Else
            nmrLZR2.Value = 0
            nmrLZR2.Enabled = False
        End If
    End Sub
    Private Sub nmrLZR2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nmrLZR2.ValueChanged

        calcTotal()
        Calculate_F(False)

        If nmrLZR2.Value > 0 Then
            nmrInnen2.Enabled = True
        Else
            nmrInnen2.Value = 0
            nmrInnen2.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Wired to nmrInnen2, the last field in the chain, so it has nothing further to enable.
    ''' </summary>
    Private Sub nmrAussen2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nmrInnen2.ValueChanged

        calcTotal()
        Calculate_F(False)

    End Sub
    ''' <summary>
    ''' Returns what is left of GPL.GesamtProfilHoehe after taking away the five layers and the
    ''' three profile text values. For example, a height of 10 with layers of 2.4 and profile values
    ''' of 1.4, 1.4 and 0.5 gives 4.3.
    ''' </summary>
    Private Function calculateDepth() As Double
        If Not GPL Is Nothing Then
            Dim total As Double = CDbl(nmrAussen.Value + nmrLZR1.Value + nmrInnen1.Value + nmrLZR2.Value + nmrInnen2.Value) _
                                    + ParseLocalDouble(txtprofLinksA.Text) + ParseLocalDouble(txtprofrechtsB.Text) + ParseLocalDouble(txtprofhoheC.Text)
            Try
                ' If this subtraction throws, the unrounded sum is returned in place of the
                ' difference.
                total = System.Math.Round((GPL.GesamtProfilHoehe - total), 2)
            Catch ex As System.Exception

            End Try
            Return total
        Else
        End If
    End Function

    Private Sub rdbPunk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbPunk.CheckedChanged
        GroupVisibility()
    End Sub

    Private Sub rdbProfile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbProfile.CheckedChanged
        GroupVisibility()
    End Sub
    Private Sub rdbAnsicht_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbAnsicht.CheckedChanged
        GroupVisibility()
    End Sub
    ''' <summary>
    ''' Two separate switches. The profile radio picks which group and layout are shown. The view
    ''' radio changes the pick prompt and button image, and it disables the B and C text boxes,
    ''' because the view is picked by a boundary and not by a point.
    ''' </summary>
    Private Function GroupVisibility()
        Select Case rdbProfile.Checked
            Case False
                grpProfile.Visible = False
                grpPunkt.Visible = True

                ResizeFormPanels(0)

            Case True
                grpPunkt.Visible = False
                grpProfile.Visible = True

                ResizeFormPanels(1)

        End Select

        Select Case rdbAnsicht.Checked
            Case True
                Label7.Text = txBoundSelect
                btnPunkt.ImageKey = "BoundSelect"
                txtHöheC.Enabled = False
                txtRechtsB.Enabled = False

            Case False
                Label7.Text = txPointSelect
                btnPunkt.ImageKey = "PointSelect"
                txtHöheC.Enabled = True
                txtRechtsB.Enabled = True
        End Select

    End Function

    ''' <summary>
    ''' Moves the buttons below whichever group is showing. In layout 1 the profile group starts at
    ''' y 224 and is 376 high, so it ends at 600 and the buttons go to 605. Layout 0 puts them at
    ''' 440 and also turns OK off. Any other value only resets the text box colours.
    ''' </summary>
    Private Function ResizeFormPanels(ByVal a_byt_PanleProfile As Byte)
        SetBackColorTextBoxes(0)
        Select Case a_byt_PanleProfile

            Case 0      'Panel 1
                btnZuruck.Location = New Point(23, 440)
                btnOK.Location = New Point(192, 440)
                btnAbbrechen.Location = New Point(361, 440)
                btnOK.Enabled = False
                grpPunkt.Location = New Point(23, 224)


            Case 1      'Panel Profile
                grpProfile.Location = New Point(23, 224)
                grpProfile.Height = 376
                btnZuruck.Location = New Point(23, 605)
                btnOK.Location = New Point(192, 605)
                btnAbbrechen.Location = New Point(361, 605)


        End Select
    End Function


    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click

    End Sub

#Region "cmbGlasCategory"
    ''' <summary>
    ''' Adds the "Eigen" entry and then column 1 of each Category row. Because the list is then
    ''' sorted, "Eigen" ends up in alphabetical order, not necessarily first. With no category rows
    ''' the list stays empty, with no "Eigen" either.
    ''' </summary>
    Private Sub fillCategory()
        cmbGlasCategory.Items.Clear()
        If DsGlazing.Tables("Category").Rows.Count > 0 Then


            If DsGlazing.Tables("Category").Rows.Count > 0 Then
                cmbGlasCategory.Items.Add("Eigen")
                For i As Long = 0 To DsGlazing.Tables("Category").Rows.Count - 1
                    cmbGlasCategory.Items.Add(DsGlazing.Tables("Category").Rows(i).Item(1))
                Next
                cmbGlasCategory.Sorted = True
            End If

        End If
    End Sub

    Private Sub cmbGlasCategory_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasCategory.DropDown
        ' While a list is open on a docked panel, psGlaze is held focused, and it is released when
        ' the list closes.
        If Not psGlaze.Dock.Equals(0) Then psGlaze.KeepFocus = True
    End Sub
    Private Sub cmbGlasCategory_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasCategory.DropDownClosed
        If Not psGlaze.Dock.Equals(0) Then psGlaze.KeepFocus = False
    End Sub
    Private Sub cmbGlasCategory_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasCategory.SelectedValueChanged
        ' Runs the same unsaved-changes prompt as closing. If Save fails the handler stops, and
        ' the glazing list keeps the old category's items.
        If m_bln_UserValuesChanged Then
            If MsgBox(txWouldSave, vbSystemModal Or vbYesNo, txGlazeProg) = MsgBoxResult.Yes Then
                If Save() = False Then
                    Exit Sub
                End If

            Else
                btnNew.Text = txNew
                btnNew.ImageKey = "btnPlus"
                btnSave.Enabled = False
                cmbGlasSelection.DropDownStyle = ComboBoxStyle.DropDownList
                m_bln_UserValuesChanged = False

            End If
        End If

        If cmbGlasCategory.SelectedItem <> "" Then
            Select Case cmbGlasCategory.SelectedItem
                ' Own entries come from GLS_Eigen. Selecting the first item fires the glazing
                ' handler, which loads its thicknesses.
                Case "Eigen"
                    cmbGlasSelection.Items.Clear()
                    If DsGlazing.Tables("GLS_Eigen").Rows.Count > 0 Then
                        If DsGlazing.Tables("GLS_Eigen").Rows.Count > 0 Then

                            For i As Long = 0 To DsGlazing.Tables("GLS_Eigen").Rows.Count - 1
                                cmbGlasSelection.Items.Add(DsGlazing.Tables("GLS_Eigen").Rows(i).Item("Bez"))
                            Next

                        End If
                    End If
                    If cmbGlasSelection.Items.Count > 0 Then
                        cmbGlasSelection.SelectedItem = cmbGlasSelection.Items(0)
                        ' Outside new mode, the Save button acts as Delete for the selected own
                        ' entry.
                        If btnNew.Text = txNew Then
                            btnSave.Text = txDelete
                            btnSave.ImageKey = "Delete"
                            btnSave.Enabled = True
                        End If
                    Else
                        btnSave.Enabled = False
                    End If


                ' Standard categories are read-only, so saving is turned off. The glazing list
                ' gets only the GLS rows whose GlasArt equals the chosen category.
                Case Else
                    btnSave.Text = txSave
                    btnSave.ImageKey = "Save"
                    btnSave.Enabled = False
                    cmbGlasSelection.Items.Clear()
                    If DsGlazing.Tables("GLS").Rows.Count > 0 Then
                        If DsGlazing.Tables("GLS").Rows.Count > 0 Then

                            For i As Long = 0 To DsGlazing.Tables("GLS").Rows.Count - 1
                                If DsGlazing.Tables("GLS").Rows(i).Item("GlasArt") = cmbGlasCategory.SelectedItem Then
                                    cmbGlasSelection.Items.Add(DsGlazing.Tables("GLS").Rows(i).Item("Bez"))
                                End If
                            Next
                        End If
                    End If

            End Select

        End If
    End Sub
#End Region

#Region "cmbGlasSelection"
    Private Sub cmbGlasSelection_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasSelection.DropDown
        If Not psGlaze.Dock.Equals(0) Then psGlaze.KeepFocus = True
    End Sub
    Private Sub cmbGlasSelection_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasSelection.DropDownClosed
        If Not psGlaze.Dock.Equals(0) Then psGlaze.KeepFocus = False
    End Sub
    ''' <summary>
    ''' Finds the chosen glazing by its Bez. Appending "" turns a Nothing selection into an empty
    ''' name, and doubling single quotes keeps names such as O'Brien from breaking the filter
    ''' expression.
    ''' </summary>
    Private Sub cmbGlasSelection_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasSelection.SelectedValueChanged

        Dim rows() As DataRow
        If m_bln_UserValuesChanged Then
            If MsgBox(txSaveOwnChanges, vbSystemModal Or vbYesNo, txGlazeProg) = MsgBoxResult.Yes Then
                If Save() = False Then
                    Exit Sub
                End If
            Else
                btnNew.Text = txNew
                btnNew.ImageKey = "btnPlus"
                btnSave.Enabled = False
                cmbGlasSelection.DropDownStyle = ComboBoxStyle.DropDownList
                m_bln_UserValuesChanged = False
            End If
        End If

        If cmbGlasCategory.SelectedItem = "Eigen" Then
            rows = DsGlazing.Tables("GLS_Eigen").Select(" Bez= '" & Replace(cmbGlasSelection.SelectedItem & "", "'", "''") & "'")
            btnSave.Enabled = True
        Else
            rows = DsGlazing.Tables("GLS").Select(" Bez= '" & Replace(cmbGlasSelection.SelectedItem & "", "'", "''") & "'")
            btnSave.Enabled = False
        End If

        ' Only the first matching row is used. The stored values are divided by 10 for the numeric
        ' fields, so a stored 40 becomes 4.
        If Not rows Is Nothing Then
            If rows.Length > 0 Then

                nmrInnen1.Value = rows(0).Item("S2_Staerke") / 10
                nmrLZR1.Value = rows(0).Item("Z1_Staerke") / 10
                nmrInnen2.Value = rows(0).Item("S3_Staerke") / 10
                nmrLZR2.Value = rows(0).Item("Z2_Staerke") / 10
                nmrAussen.Value = rows(0).Item("S1_Staerke") / 10

            End If
        End If
        ' All five fields are tinted pink after every selection, even when no row matched.
        nmrInnen1.BackColor = Color.Pink
        nmrLZR1.BackColor = Color.Pink
        nmrInnen2.BackColor = Color.Pink
        nmrLZR2.BackColor = Color.Pink
        nmrAussen.BackColor = Color.Pink

        ' Copies the new values into GPL so that drawing and calculateDepth use the current
        ' glazing.
        fill_GlasObject()
    End Sub
#End Region

    Private Sub fill_GlasObject()
        ' GPL counts layers from the opposite end to the form: its pane 1 is nmrInnen2 and its
        ' pane 3 is nmrAussen, and the gaps are swapped the same way.
        GPL.GlasDicke1 = CDbl(nmrInnen2.Value)     '= GlasDicke3   right side
        GPL.LuftZwischenRaum1 = CDbl(nmrLZR2.Value)
        GPL.GlasDicke2 = CDbl(nmrInnen1.Value)
        GPL.LuftZwischenRaum2 = CDbl(nmrLZR1.Value)
        GPL.GlasDicke3 = CDbl(nmrAussen.Value)     '= GlasDicke1   left side

        ' The same profile text values that calculateDepth takes away are stored here on GPL.
        GPL.EinstandLinks = ParseLocalDouble(txtprofLinksA.Text)
        GPL.EinstandRechts = ParseLocalDouble(txtprofrechtsB.Text)
        GPL.LappenDicke = ParseLocalDouble(txtprofhoheC.Text)

        GPL.DichtungInnen = ParseLocalDouble(txtInnendichtung.Text)     'Breite Falz Links
        GPL.DichtungAusen = ParseLocalDouble(txtAussendichtung.Text)

        ' Left and right rebates get the same width from txtProfLFalz. Both heights come from
        ' txtprofhoheC, which also sets LappenDicke.
        GPL.FalzLB = ParseLocalDouble(txtProfLFalz.Text)               'white border(black) width
        GPL.FalzLH = ParseLocalDouble(txtprofhoheC.Text)               'white border(black) height
        GPL.FalzRB = ParseLocalDouble(txtProfLFalz.Text)
        GPL.FalzRH = ParseLocalDouble(txtprofhoheC.Text)

    End Sub

    ''' <summary>
    ''' Initialises the CAD side before either insert routine runs. The view radio chooses the view
    ''' insert; otherwise the profile is inserted with empty arguments.
    ''' </summary>
    Private Sub btnPunkt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPunkt.Click

        AcInit()

        Try
            'Define Glaze

            If rdbAnsicht.Checked Then                          'draw view (left mouse button)
                GlasAnsichtEinf()

            Else                                                'draw profile (press button point)
                GlasEinf(Nothing, Nothing, "", 0, 0)
            End If

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txGlazeProg)
        End Try

    End Sub
    ''' <summary>
    ''' Draws the outline and returns the Polyline entity for the new object id, for callers that
    ''' need the entity and not only its id.
    ''' </summary>
    Private Function DrawRectangPoint3DPlObj(ByVal SP1() As Double, ByVal Layer As String) As Teigha.DatabaseServices.Polyline
        Dim objID As Teigha.DatabaseServices.ObjectId
        Dim objPL As Teigha.DatabaseServices.Polyline

        objID = DrawRectangPoint3D(SP1, Layer)
        objPL = basCADComDotNET.GetEntityFromId(objID)
        Return objPL
    End Function
    ''' <summary>
    ''' Reads SP1 as 3D points stored three doubles each and keeps only X and Y. Six values give two
    ''' 2D points; more than six add a third point; more than nine add a fourth point and then
    ''' repeat the first one at the end.
    ''' </summary>
    Private Function DrawRectangPoint3D(ByVal SP1() As Double, ByVal Layer As String) As Teigha.DatabaseServices.ObjectId
        Dim objID As Teigha.DatabaseServices.ObjectId
        Dim SplWD(3) As Double

        SplWD(0) = SP1(0)
        SplWD(1) = SP1(1)
        SplWD(2) = SP1(3)
        SplWD(3) = SP1(4)
        If SP1.Length > 6 Then
            ReDim Preserve SplWD(5)
            SplWD(4) = CDbl(SP1(6))
            SplWD(5) = CDbl(SP1(7))
        End If
        If SP1.Length > 9 Then
            ReDim Preserve SplWD(9)
            SplWD(6) = CDbl(SP1(9))
            SplWD(7) = CDbl(SP1(10))
            SplWD(8) = SP1(0)
            SplWD(9) = SP1(1)
        End If

        objID = basCADComDotNET.DrawLWPolyline(SplWD, True, Layer)

        DrawRectangPoint3D = objID
    End Function

    ''' <summary>
    ''' OpenSubKey returns Nothing when the key is absent. The Using block disposes the opened key.
    ''' </summary>
    Private Function GlazeKeyExists() As Boolean
        Using glazeKey As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Glaze")
            Return Not glazeKey Is Nothing
        End Using
    End Function


End Class
