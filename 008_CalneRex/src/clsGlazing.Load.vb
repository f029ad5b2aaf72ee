' Loads a glazing database from XML, restores the last-used panel settings from the current user's
' registry branch, and keeps five thickness spinners (outer pane, gap 1, inner pane 1, gap 2,
' inner pane 2) in step with a displayed total and the glass parameter object GPL. On load, the
' XML path comes from the registry or a default under the common application data folder, and is
' written back only if the file exists. The XML is read into a DataSet, and then categories are
' filled, settings applied, the total computed and group visibility set, in that order. Picking a
' category fills the glass list. Picking a glass copies the layer thicknesses of the matching row
' into the spinners and then into GPL.
Imports Microsoft.Win32
Imports System.IO
Imports System.Environment
Imports GrxCAD.DatabaseServices
Imports GrxCAD.Geometry
Imports GrxCAD.EditorInput

Partial Public Class clsGlazing
    Inherits System.Windows.Forms.UserControl

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' Created before the Try so DsGlazing is not Nothing even when reading the XML below
        ' fails.
        DsGlazing = New DataSet("dsGlazing")

        Try

            ' Created first because fill_GlasObject writes into GPL and calculateDepth only
            ' computes when GPL is set.
            GPL = New GlasParameter
            GPR = New GlasParameter

            dbGlazePath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\xmlpath")
            ' With no stored path, the default becomes CommonApplicationData plus
            ' \CALDATEC\Database\Gls_Standard.xml.
            If dbGlazePath = "" Then dbGlazePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\Gls_Standard.xml"

            ' The path is stored only for a file that exists. A missing file makes ReadXml below
            ' throw FileNotFoundException, which is an IOException, so the IOException handler
            ' shows the message and dbini, fillCategory and the later setup steps are skipped.
            If File.Exists(dbGlazePath) Then
                ' The key is opened only to test whether it exists and is closed at once. Both
                ' branches end by writing the same value, and the subkey is created first when it
                ' is absent.
                Dim glazeKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Glaze")
                If glazeKey IsNot Nothing Then
                    glazeKey.Close()
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\xmlpath", dbGlazePath)
                Else
                    create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze")
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\xmlpath", dbGlazePath)
                End If
            End If

            ' Later code reads the tables "Category", "GLS" and "GLS_Eigen" from this DataSet by
            ' name.
            DsGlazing.ReadXml(dbGlazePath)

            Call dbini()

            ' The Save button stays enabled only when m_bln_NewStart is True.
            If m_bln_NewStart = False Then btnSave.Enabled = False

            ' fillCategory must come before GetSettings: setting SelectedItem on a combo only
            ' takes effect for an item already in its list. Selecting the category then raises
            ' SelectedValueChanged, which fills the glass list before GetSettings selects the
            ' glass.
            fillCategory()
            GetSettings()
            calcTotal()
            GroupVisibility()

        Catch exp As GrxCAD.Runtime.Exception
            ' Only CAD runtime and IO exceptions are caught here. Err.Description carries the
            ' message of the exception just caught.
            MsgBox(Err.Description,
            MsgBoxStyle.SystemModal,
            txGlazeProg)
        Catch exp As IOException
            MsgBox(Err.Description,
            MsgBoxStyle.SystemModal,
            txGlazeProg)
        End Try

        Try
            ' Kept in its own Try so the CAD object is still created after a caught database
            ' error, and its failure gets a separate message.
            CAD = New MBACAD()
        Catch exp As GrxCAD.Runtime.Exception
            MsgBox(txAcadNotLoaded,
            MsgBoxStyle.Critical,
            txGlazeProg)
        End Try

    End Sub

    ''' <summary>
    ''' With unsaved changes, Yes calls Save and stops if Save returns False. No discards the
    ''' changes by resetting the New button, disabling Save, locking the glass combo to a drop-down
    ''' list and clearing the changed flag.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs)
        If m_bln_UserValuesChanged Then
            If MsgBox(txSaveOrNot, vbSystemModal Or vbYesNo, txGlazeProg) = vbYes Then
                If Not Save() Then Exit Sub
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
    ''' Reads each stored value, substitutes a default when it is empty, and applies it to its
    ''' control. With an empty registry this gives category Isolierglas, the point radio checked, A
    ''' = 14, B = 14 and C = 5.
    ''' </summary>
    Private Sub GetSettings()
        Dim a_str_Category As String
        Dim a_str_Value As String
        Dim str_Y As String
        Dim str_X As String
        Dim a_str_Punkt As String
        Dim a_str_Profile As String
        Dim a_str_View As String

        Dim glazeKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Glaze")
        ' Makes sure the Glaze key exists before the reads below.
        If glazeKey Is Nothing Then create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze") Else glazeKey.Close()

        a_str_Category = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Category")
        If a_str_Category = "" Then a_str_Category = "Isolierglas"
        cmbGlasCategory.SelectedItem = a_str_Category


        Glaze = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Glaze")
        If Glaze = "" Then Glaze = "Iso-Klar  4/16/4 Float"
        cmbGlasSelection.SelectedItem = Glaze

        a_str_Punkt = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Punkt")
        If a_str_Punkt = "" Then a_str_Punkt = "1"
        ' Only a stored "1" checks a radio button. If all three flags are "0", none of the radios
        ' is changed here.
        If a_str_Punkt = "1" Then rdbPunk.Checked = True

        a_str_Profile = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Profile")
        If a_str_Profile = "" Then a_str_Profile = "0"
        If a_str_Profile = "1" Then rdbProfile.Checked = True

        a_str_View = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\View")
        If a_str_View = "" Then a_str_View = "0"
        If a_str_View = "1" Then rdbAnsicht.Checked = True

        str_X = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtLinksA")
        If str_X = "" Then str_X = "14"
        txtLinksA.Text = str_X

        str_Y = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtRechtsB")
        If str_Y = "" Then str_Y = "14"
        txtRechtsB.Text = str_Y

        a_str_Value = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtHoeheC")
        If a_str_Value = "" Then a_str_Value = "5"
        txtHöheC.Text = a_str_Value

        ' Writing back at once means the defaults used above are stored in the registry after the
        ' first run.
        SaveSettings()
    End Sub
    ''' <summary>
    ''' Empty combo selections and text boxes are skipped, so a blank field never overwrites a
    ''' stored value.
    ''' </summary>
    Private Sub SaveSettings()

        If cmbGlasCategory.SelectedItem <> "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Category", cmbGlasCategory.SelectedItem)
        If cmbGlasSelection.SelectedItem <> "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Glaze", cmbGlasSelection.SelectedItem)
        If txtLinksA.Text <> "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtLinksA", txtLinksA.Text)
        If txtRechtsB.Text <> "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtRechtsB", txtRechtsB.Text)
        If txtHöheC.Text <> "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtHoeheC", txtHöheC.Text)

        ' All three flags are written in each branch, so when one radio is checked exactly one
        ' stored flag is "1".
        If rdbPunk.Checked Then
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Punkt", "1")
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Profile", "0")
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\View", "0")
        End If
        If rdbProfile.Checked Then
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Punkt", "0")
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Profile", "1")
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\View", "0")
        End If
        If rdbAnsicht.Checked Then
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Punkt", "0")
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Profile", "0")
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\View", "1")
        End If

        'Die aktuelle Position des Fensters abspeichern
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Y", Me.Top.ToString)
        ' Top is stored under Y and Left under X.
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\X", Me.Left.ToString)

    End Sub


    ''' <summary>
    ''' Recomputes the total, then enables gap 1 only while the outer pane is above 0. Otherwise gap
    ''' 1 is zeroed and disabled.
    ''' </summary>
    Private Sub nmrInnen_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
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
    ''' Adds the five spinner values and shows the sum rounded to two places, for example 0.4 + 1.6
    ''' + 0.4 = 2.4.
    ''' </summary>
    Private Function calcTotal()
        Dim Total As Double = 0
        Total = Val(nmrAussen.Value) + Val(nmrInnen1.Value) + Val(nmrInnen2.Value) + Val(nmrLZR1.Value) + Val(nmrLZR2.Value)
        txtTotal.Text = Math.Round(Total, 2).ToString
    End Function
    ''' <summary>
    ''' Inner pane 1 is usable only while gap 1 is above 0. Otherwise it is reset to 0 and disabled.
    ''' </summary>
    Private Sub nmrLZR1_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nmrLZR1.ValueChanged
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
    ''' Gap 2 is gated by inner pane 1 being above 0.
    ''' </summary>
    Private Sub nmrAussen1_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        calcTotal()
        Calculate_F(False)
        If nmrInnen1.Value > 0 Then
            nmrLZR2.Enabled = True
        Else
            ' If this changes nmrLZR2, its wired ValueChanged handler runs and in turn zeros and
            ' disables nmrInnen2.
            nmrLZR2.Value = 0
            nmrLZR2.Enabled = False
        End If
    End Sub
    Private Sub nmrLZR2_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nmrLZR2.ValueChanged
        calcTotal()
        Calculate_F(False)
        ' Inner pane 2 is usable only while gap 2 is above 0.
        If nmrLZR2.Value > 0 Then
            nmrInnen2.Enabled = True
        Else
            nmrInnen2.Value = 0
            nmrInnen2.Enabled = False
        End If
    End Sub

    Private Sub nmrAussen2_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        calcTotal()
        Calculate_F(False)
    End Sub
    ''' <summary>
    ''' Subtracts the layer sum plus the three profile fields from GPL.GesamtProfilHoehe. For
    ''' example, layers 2.4 plus A 1.4, B 1.4 and C 0.5 give 5.7, so a height of 10 yields 4.3. With
    ''' GPL Nothing, the function returns the Double default 0.
    ''' </summary>
    Private Function calculateDepth() As Double
        If Not GPL Is Nothing Then
            Dim Total As Double
            Total = CDbl(nmrAussen.Value + nmrLZR1.Value + nmrInnen1.Value + nmrLZR2.Value + nmrInnen2.Value) + ParseLocalDouble(txtprofLinksA.Text) + ParseLocalDouble(txtprofrechtsB.Text) + ParseLocalDouble(txtprofhoheC.Text)
            ' If reading GesamtProfilHoehe raises a CAD exception, Total keeps the unsubtracted
            ' sum.
            Try
                Total = Math.Round(GPL.GesamtProfilHoehe - Total, 2)
            Catch ex As GrxCAD.Runtime.Exception
            End Try
            Return Total
        End If
    End Function
    Private Sub rdbPunk_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdbPunk.CheckedChanged
        GroupVisibility()
    End Sub
    Private Sub rdbProfile_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdbProfile.CheckedChanged
        GroupVisibility()
    End Sub
    Private Sub rdbAnsicht_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdbAnsicht.CheckedChanged
        GroupVisibility()
    End Sub

    ''' <summary>
    ''' The profile radio chooses which group is shown and which layout is used. The view radio
    ''' swaps the label text and button image and disables the C and B inputs, which both other
    ''' modes enable.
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

        If rdbAnsicht.Checked Then
            Label7.Text = txBoundSelect
            btnPunkt.ImageKey = "BoundSelect"
            txtHöheC.Enabled = False
            txtRechtsB.Enabled = False
        Else
            Label7.Text = txPointSelect
            btnPunkt.ImageKey = "PointSelect"
            txtHöheC.Enabled = True
            txtRechtsB.Enabled = True
        End If

    End Function
    ''' <summary>
    ''' Resets the text box colours, then places the three buttons below the visible group. Point
    ''' layout puts them at y = 440 and disables OK. Profile layout puts the group at y = 224 with
    ''' height 376, so the buttons go to y = 605, just below its bottom edge at 600. Any other value
    ''' only resets colours.
    ''' </summary>
    Private Function ResizeFormPanels(ByVal a_byt_PanleProfile As Byte)

        SetBackColorTextBoxes(0)


        Select Case a_byt_PanleProfile
            Case 0
                btnZuruck.Location = New Point(23, 440)
                btnOK.Location = New Point(192, 440)
                btnAbbrechen.Location = New Point(361, 440)
                btnOK.Enabled = False
                grpPunkt.Location = New Point(23, 224)

            Case 1
                grpProfile.Location = New Point(23, 224)
                grpProfile.Height = 376
                btnZuruck.Location = New Point(23, 605)
                btnOK.Location = New Point(192, 605)
                btnAbbrechen.Location = New Point(361, 605)

        End Select
    End Function

    Private Sub btnAbbrechen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAbbrechen.Click

    End Sub
    ''' <summary>
    ''' Adds "Eigen" plus column 1 of every Category row, then sorts, so "Eigen" ends up in
    ''' alphabetical place. An empty table leaves the combo empty, without "Eigen".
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

    ''' <summary>
    ''' While the palette set is docked, KeepFocus is set for the time the list is open and cleared
    ''' again on DropDownClosed.
    ''' </summary>
    Private Sub cmbGlasCategory_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles cmbGlasCategory.DropDown
        If Not psGlaze.Dock.Equals(GrxCAD.Windows.DockSides.None) Then
            psGlaze.KeepFocus = True
        End If
    End Sub
    Private Sub cmbGlasCategory_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs) Handles cmbGlasCategory.DropDownClosed
        If Not psGlaze.Dock.Equals(GrxCAD.Windows.DockSides.None) Then
            psGlaze.KeepFocus = False
        End If
    End Sub
    ''' <summary>
    ''' Offers to save pending changes first. If Save fails, the handler stops before the glass list
    ''' is refilled.
    ''' </summary>
    Private Sub cmbGlasCategory_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbGlasCategory.SelectedValueChanged

        If m_bln_UserValuesChanged Then
            If MsgBox(txWouldSave, vbSystemModal Or vbYesNo, txGlazeProg) = vbYes Then
                If Not Save() Then Exit Sub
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
                ' "Eigen" lists the GLS_Eigen names and preselects the first one. If the New
                ' button shows its normal caption, the Save button turns into a Delete button.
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
                        If btnNew.Text = txNew Then
                            btnSave.Text = txDelete
                            btnSave.ImageKey = "Delete"
                            btnSave.Enabled = True
                        End If
                    Else
                        btnSave.Enabled = False
                    End If
                ' Any other category lists only the GLS rows whose GlasArt equals the category
                ' name, selects nothing, and resets the Save button to a disabled Save.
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

    Private Sub cmbGlasSelection_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles cmbGlasSelection.DropDown
        If Not psGlaze.Dock.Equals(GrxCAD.Windows.DockSides.None) Then
            psGlaze.KeepFocus = True
        End If
    End Sub
    Private Sub cmbGlasSelection_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs) Handles cmbGlasSelection.DropDownClosed
        If Not psGlaze.Dock.Equals(GrxCAD.Windows.DockSides.None) Then
            psGlaze.KeepFocus = False
        End If
    End Sub
    ''' <summary>
    ''' Looks up the selected glass by name in GLS_Eigen or GLS, loads its layer thicknesses into
    ''' the spinners and then into GPL. Save stays enabled only for user entries.
    ''' </summary>
    Private Sub cmbGlasSelection_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbGlasSelection.SelectedValueChanged

        Dim ObjRow() As DataRow

        If m_bln_UserValuesChanged Then

            If MsgBox(txSaveOwnChanges, vbSystemModal Or vbYesNo, txGlazeProg) = vbYes Then
                If Not Save() Then Exit Sub
            Else
                btnNew.Text = txNew
                btnNew.ImageKey = "btnPlus"
                btnSave.Enabled = False
                cmbGlasSelection.DropDownStyle = ComboBoxStyle.DropDownList
                m_bln_UserValuesChanged = False
            End If
        End If

        If cmbGlasCategory.SelectedItem = "Eigen" Then
            ' Single quotes are doubled for the DataTable filter syntax, so a name a'b becomes the
            ' filter Bez = 'a''b'.
            ObjRow = DsGlazing.Tables("GLS_Eigen").Select(" Bez= '" & Convert.ToString(cmbGlasSelection.SelectedItem).Replace("'", "''") & "'")
            btnSave.Enabled = True
        Else
            ObjRow = DsGlazing.Tables("GLS").Select(" Bez= '" & Convert.ToString(cmbGlasSelection.SelectedItem).Replace("'", "''") & "'")
            btnSave.Enabled = False
        End If

        If Not ObjRow Is Nothing Then
            If ObjRow.Length > 0 Then

                ' Stored thicknesses are divided by 10, so S2_Staerke 4 gives 0.4. A value outside
                ' a spinner's Minimum/Maximum makes the NumericUpDown throw. Each assignment can
                ' raise the wired gap handlers, which zero and disable the pane after a gap that
                ' is 0.
                nmrInnen1.Value = CDec(ObjRow(0).Item("S2_Staerke") / 10)
                nmrLZR1.Value = CDec(ObjRow(0).Item("Z1_Staerke") / 10)
                nmrInnen2.Value = CDec(ObjRow(0).Item("S3_Staerke") / 10)
                nmrLZR2.Value = CDec(ObjRow(0).Item("Z2_Staerke") / 10)
                nmrAussen.Value = CDec(ObjRow(0).Item("S1_Staerke") / 10)


            End If
        End If

        ' All five spinners are coloured pink after every selection, whether or not a row matched.
        nmrInnen1.BackColor = Color.Pink
        nmrLZR1.BackColor = Color.Pink
        nmrInnen2.BackColor = Color.Pink
        nmrLZR2.BackColor = Color.Pink
        nmrAussen.BackColor = Color.Pink

        fill_GlasObject()

    End Sub
    Private Sub fill_GlasObject()
        ' The layer order in GPL is the spinner order reversed: GlasDicke1 takes Innen2, GlasDicke2
        ' takes Innen1, GlasDicke3 takes Aussen, and the two gaps are swapped the same way.
        GPL.GlasDicke1 = CDbl(nmrInnen2.Value)    'Glas Innen
        GPL.LuftZwischenRaum1 = CDbl(nmrLZR2.Value)
        GPL.GlasDicke2 = CDbl(nmrInnen1.Value)    'Glas Innen
        GPL.LuftZwischenRaum2 = CDbl(nmrLZR1.Value)
        GPL.GlasDicke3 = CDbl(nmrAussen.Value)       'Glas Aussen
        ' FalzLH and FalzRH both take the same field as LappenDicke, and FalzLB and FalzRB share
        ' txtProfLFalz, so the left and right rebates are always equal.
        GPL.EinstandLinks = ParseLocalDouble(txtprofLinksA.Text)
        GPL.EinstandRechts = ParseLocalDouble(txtprofrechtsB.Text)
        GPL.LappenDicke = ParseLocalDouble(txtprofhoheC.Text)

        GPL.DichtungInnen = ParseLocalDouble(txtInnendichtung.Text)
        GPL.DichtungAusen = ParseLocalDouble(txtAussendichtung.Text)

        GPL.FalzLB = ParseLocalDouble(txtProfLFalz.Text)
        GPL.FalzLH = ParseLocalDouble(txtprofhoheC.Text)
        GPL.FalzRB = ParseLocalDouble(txtProfLFalz.Text)
        GPL.FalzRH = ParseLocalDouble(txtprofhoheC.Text)
    End Sub

    ''' <summary>
    ''' AcInit runs before the Try, so an exception from it is not caught here. View mode calls
    ''' GlasAnsichtEinf, and the other modes call GlasEinf with empty arguments.
    ''' </summary>
    Private Sub btnPunkt_Click(ByVal sender As Object, ByVal e As EventArgs)

        Call AcInit()

        Try

            If rdbAnsicht.Checked Then
                Call GlasAnsichtEinf()
            Else
                Call GlasEinf(Nothing, Nothing, "", 0, 0)
            End If

        Catch exp As GrxCAD.Runtime.Exception
            MsgBox(Err.Description,
            MsgBoxStyle.SystemModal,
            txGlazeProg)

        End Try

    End Sub
    ''' <summary>
    ''' Reads SP1 as consecutive x, y, z triples and keeps only x and y. The first two points are
    ''' required. A third is added when SP1 has more than 6 values. With a fourth, the first point
    ''' is appended again, so 12 values (four points) become p1, p2, p3, p4, p1 before being passed
    ''' to DrawLWPolyline.
    ''' </summary>
    Private Function DrawRectangPoint3D(ByVal SP1() As Double, ByVal Layer As String) As GrxCAD.DatabaseServices.Polyline
        Dim TmpP() As Double
        ReDim TmpP(3)
        TmpP(0) = SP1(0) : TmpP(1) = SP1(1)
        TmpP(2) = SP1(3) : TmpP(3) = SP1(4)

        If SP1.Length > 6 Then
            ReDim Preserve TmpP(5)
            TmpP(4) = SP1(6)
            TmpP(5) = SP1(7)
        End If

        If SP1.Length > 9 Then
            ReDim Preserve TmpP(9)
            TmpP(6) = SP1(9)
            TmpP(7) = SP1(10)
            TmpP(8) = SP1(0)
            TmpP(9) = SP1(1)
        End If
        DrawRectangPoint3D = DrawLWPolyline(TmpP, True, Layer)
    End Function
End Class
