' Loads a glazing data set from an XML file and fills the category and glass combo boxes from its
' Category, GLS and GLS_Eigen tables. It restores the last user choices from the current user's
' registry, and writes them back. Five thickness spinners form a chain, Aussen → LZR1 → Innen1 →
' LZR2 → Innen2, in which each value above zero enables the next spinner. Every change recomputes
' the total and calls Calculate_F. Choosing a glass copies its layer thicknesses into the spinners
' and then into GPL. Unsaved user values cause a save prompt before a category or glass selection
' changes, and the drawing buttons call into ZwCAD through helper routines.
Partial Public Class clsGlazing
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' DsGlazing is created before the Try so that later handlers find a DataSet even if reading
    ''' the XML fails. The order of the steps matters. fillCategory must come before GetSettings,
    ''' which selects items in the combo boxes. calcTotal and GroupVisibility run after the radio
    ''' buttons have been restored.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DsGlazing = New DataSet("dsGlazing")
        Try
            GPL = New GlasParameter
            GPR = New GlasParameter

            ' An empty registry value falls back to Gls_Standard.xml under the common application
            ' data folder.
            dbGlazePath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\xmlpath")
            If dbGlazePath = "" Then dbGlazePath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & _
            "\CALDATEC\Database\Gls_Standard.xml"
            ' The path is written back only when the file exists. Later loads then read it
            ' straight from the registry, and the key is created first if it is missing.
            If System.IO.File.Exists(dbGlazePath) Then
                Dim glazeKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Glaze")
                ' The key handle is opened only to test whether the key exists, so it is closed at
                ' once.
                If glazeKey IsNot Nothing Then
                    glazeKey.Close()
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\xmlpath", dbGlazePath)
                Else
                    create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze")
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\xmlpath", dbGlazePath)
                End If
            End If

            DsGlazing.ReadXml(dbGlazePath)
            basInit.dbini()
            ' The save button starts disabled unless m_bln_NewStart is True.
            If m_bln_NewStart = False Then
                Me.btnSave.Enabled = False
            End If
            fillCategory()
            GetSettings()
            calcTotal()
            GroupVisibility()
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txGlazeProg)
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.SystemModal, txGlazeProg)
        End Try

        ' CAD is created in its own Try, so a failed data load still attempts the CAD connection,
        ' and a CAD failure gets its own critical message.
        Try
            CAD = New MBACAD
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox(txAcadNotLoaded, MsgBoxStyle.Critical, txGlazeProg)
        End Try

    End Sub
    ''' <summary>
    ''' If user values have changed, the user is asked whether to save. Yes calls Save, and a False
    ''' result stops here. No resets the New button, disables saving, locks the glass combo to list
    ''' mode and clears the change flag.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If m_bln_UserValuesChanged Then
            If MsgBox(txSaveOrNot, MsgBoxStyle.SystemModal Or MsgBoxStyle.YesNo, txGlazeProg) = MsgBoxResult.Yes Then
                If Save() = False Then
                    Exit Sub
                End If
            Else
                Me.btnNew.Text = txNew
                Me.btnNew.ImageKey = "btnPlus"
                Me.btnSave.Enabled = False
                cmbGlasSelection.DropDownStyle = ComboBoxStyle.DropDownList
                m_bln_UserValuesChanged = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each setting falls back to a fixed default when its registry value is empty. On a first run
    ''' this gives Isolierglas, point mode, and 14, 14 and 5 for the three text boxes.
    ''' </summary>
    Private Sub GetSettings()
        Dim Category As String
        Dim Profile As String
        Dim Punkt As String
        Dim Ansicht As String
        Dim strLeft As String
        Dim strRight As String
        Dim strHeight As String
        ' The Glaze key is created if absent, so the read_value calls below and the writes in
        ' SaveSettings target an existing key.
        Dim glazeKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Glaze")
        If glazeKey Is Nothing Then
            create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze")
        Else
            glazeKey.Close()
        End If

        Category = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Category")
        If Category = "" Then Category = "Isolierglas"
        cmbGlasCategory.SelectedItem = Category

        Glaze = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Glaze")
        If Glaze = "" Then Glaze = "Iso-Klar  4/16/4 Float"
        ' This selection depends on the category assignment above having filled cmbGlasSelection
        ' through cmbGlasCategory_SelectedValueChanged.
        cmbGlasSelection.SelectedItem = Glaze

        Punkt = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Punkt")
        If Punkt = "" Then Punkt = "1"
        ' Only the value "1" checks a radio button. Other values leave the buttons as they were.
        If Punkt = "1" Then Me.rdbPunk.Checked = True

        Profile = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Profile")
        If Profile = "" Then Profile = "0"
        If Profile = "1" Then Me.rdbProfile.Checked = True

        Ansicht = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\View")
        If Ansicht = "" Then Ansicht = "0"
        If Ansicht = "1" Then Me.rdbAnsicht.Checked = True

        strLeft = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtLinksA")
        If strLeft = "" Then strLeft = "14"
        txtLinksA.Text = strLeft

        strRight = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtRechtsB")
        If strRight = "" Then strRight = "14"
        txtRechtsB.Text = strRight

        strHeight = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtHoeheC")
        If strHeight = "" Then strHeight = "5"
        txtHöheC.Text = strHeight

        ' Writing back straight away stores the defaults for values that were empty.
        SaveSettings()
    End Sub
    ''' <summary>
    ''' Empty combo and text values are skipped, so a blank field never overwrites a stored value.
    ''' The three mode flags are written as a set in which the checked radio button gets "1" and the
    ''' other two get "0". The control's Top and Left are stored as Y and X.
    ''' </summary>
    Private Sub SaveSettings()
        If cmbGlasCategory.SelectedItem <> "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Category", CStr(cmbGlasCategory.SelectedItem))
        If cmbGlasSelection.SelectedItem <> "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Glaze", CStr(cmbGlasSelection.SelectedItem))
        If Not txtLinksA.Text = "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtLinksA", txtLinksA.Text)
        If Not txtRechtsB.Text = "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtRechtsB", txtRechtsB.Text)
        If Not txtHöheC.Text = "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\txtHoeheC", txtHöheC.Text)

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

        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\Y", Me.Top.ToString)
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Glaze\X", Me.Left.ToString)
    End Sub

    ''' <summary>
    ''' Handles nmrAussen. A value of zero clears and disables nmrLZR1. That raises nmrLZR1's
    ''' ValueChanged when its value actually changes, so zeros cascade down the chain. For example,
    ''' Aussen set to 0 zeroes LZR1, which zeroes Innen1, then LZR2, then Innen2.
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
    ''' Sums the five spinner values and shows the sum rounded to two decimals. For example, 0.4 +
    ''' 1.6 + 0.4 gives "2.4". The function returns no value, and callers use only its effect on
    ''' txtTotal.
    ''' </summary>
    Private Function calcTotal()
        Dim Total As Double = 0.0
        Total = Val(nmrAussen.Value) + Val(nmrInnen1.Value) + Val(nmrInnen2.Value) + Val(nmrLZR1.Value) + Val(nmrLZR2.Value)
        txtTotal.Text = Math.Round(Total, 2).ToString

    End Function
    ''' <summary>
    ''' Second link of the chain: LZR1 gates Innen1.
    ''' </summary>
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
    ''' Handles nmrInnen1 and gates nmrLZR2, the third link.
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

    ''' <summary>
    ''' LZR2 gates Innen2, the last spinner in the chain.
    ''' </summary>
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
    ''' Handles nmrInnen2, the end of the chain, so it only refreshes the totals.
    ''' </summary>
    Private Sub nmrAussen2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nmrInnen2.ValueChanged
        calcTotal()
        Calculate_F(False)
    End Sub
    ''' <summary>
    ''' Returns GPL.GesamtProfilHoehe minus the glazing layers and the three profile fields A, B and
    ''' C, rounded to two decimals. For example, 10 − (2.4 + 1.4 + 1.4 + 0.5) = 4.3. With GPL
    ''' Nothing the result is 0. If a ZwCAD exception occurs during the subtraction, the
    ''' unsubtracted sum is returned.
    ''' </summary>
    Private Function calculateDepth() As Double
        Dim SumGlaze As Double

        If Not GPL Is Nothing Then
            SumGlaze = CDbl(nmrAussen.Value + nmrLZR1.Value + nmrInnen1.Value + nmrLZR2.Value + nmrInnen2.Value) + ParseLocalDouble(txtprofLinksA.Text) + ParseLocalDouble(txtprofrechtsB.Text) + ParseLocalDouble(txtprofhoheC.Text)
            Try
                SumGlaze = Math.Round(GPL.GesamtProfilHoehe - SumGlaze, 2)
            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            End Try
        Else

        End If
        Return SumGlaze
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
    ''' Profile mode shows grpProfile and uses the tall layout, and any other mode shows grpPunkt
    ''' and the standard layout. View mode (rdbAnsicht) then switches the pick button to boundary
    ''' selection and disables the B and C fields. The other modes use point selection with both
    ''' fields enabled.
    ''' </summary>
    Private Function GroupVisibility()
        Select Case True
            Case rdbProfile.Checked = False
                grpProfile.Visible = False
                grpPunkt.Visible = True
                ResizeFormPanels(0)
            Case rdbProfile.Checked = True
                grpPunkt.Visible = False
                grpProfile.Visible = True
                ResizeFormPanels(1)
        End Select
        Select Case True
            Case rdbAnsicht.Checked = True
                Label7.Text = txBoundSelect
                btnPunkt.ImageKey = "BoundSelect"
                txtHöheC.Enabled = False
                txtRechtsB.Enabled = False
            Case Else
                Label7.Text = txPointSelect
                btnPunkt.ImageKey = "PointSelect"
                txtHöheC.Enabled = True
                txtRechtsB.Enabled = True
        End Select

    End Function

    ''' <summary>
    ''' Text box colours are reset first. Layout 0 puts the buttons at y = 440 and disables OK.
    ''' Layout 1 makes grpProfile 376 high starting at y = 224, so it ends at 600, and the buttons
    ''' move to 605 just below it. Any other value only resets the colours.
    ''' </summary>
    Private Function ResizeFormPanels(ByVal a_byt_PanleProfile As Byte)
        SetBackColorTextBoxes(0)
        Select Case a_byt_PanleProfile
            Case 0 ' standart
                btnZuruck.Location = New System.Drawing.Point(23, 440)
                btnOK.Location = New System.Drawing.Point(192, 440)
                btnAbbrechen.Location = New System.Drawing.Point(361, 440)
                btnOK.Enabled = False
                grpPunkt.Location = New System.Drawing.Point(23, 224)
            Case 1
                grpProfile.Location = New System.Drawing.Point(23, 224)
                grpProfile.Height = 376
                btnZuruck.Location = New System.Drawing.Point(23, 605)
                btnOK.Location = New System.Drawing.Point(192, 605)
                btnAbbrechen.Location = New System.Drawing.Point(361, 605)
        End Select
    End Function


#Region "Dictonaries"
#Region "Delegates"
    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
    End Sub
    ''' <summary>
    ''' "Eigen" is added ahead of the category names taken from column 1 of each Category row.
    ''' Sorted then moves it into alphabetical position. With no category rows the list stays empty,
    ''' and "Eigen" is not added either.
    ''' </summary>
    Private Sub fillCategory()
        cmbGlasCategory.Items.Clear()
        If Not DsGlazing.Tables("Category").Rows.Count <= 0 Then
            If DsGlazing.Tables("Category").Rows.Count > 0 Then
                cmbGlasCategory.Items.Add("Eigen")
                Dim i As Long
                For i = 0 To DsGlazing.Tables("Category").Rows.Count - 1
                    cmbGlasCategory.Items.Add(DsGlazing.Tables("Category").Rows(i).Item(1))
                Next i
                cmbGlasCategory.Sorted = True
            End If
        End If
    End Sub
#End Region
#End Region
#Region "comboBox"
    ''' <summary>
    ''' While the drop-down is open, psGlaze.KeepFocus is set unless psGlaze.Dock equals 0. The
    ''' DropDownClosed handler clears it again.
    ''' </summary>
    Private Sub cmbGlasCategory_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasCategory.DropDown
        If Not psGlaze.Dock.Equals(0) Then psGlaze.KeepFocus = True
    End Sub

    Private Sub cmbGlasCategory_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasCategory.DropDownClosed
        If Not psGlaze.Dock.Equals(0) Then psGlaze.KeepFocus = False
    End Sub

    ''' <summary>
    ''' Unsaved user values are handled as in btnClose_Click. If Save returns False, the handler
    ''' leaves before repopulating, so the glass list still belongs to the previous category.
    ''' </summary>
    Private Sub cmbGlasCategory_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasCategory.SelectedValueChanged
        If m_bln_UserValuesChanged Then
            If MsgBox(txWouldSave, MsgBoxStyle.SystemModal Or MsgBoxStyle.YesNo, txGlazeProg) = MsgBoxResult.Yes Then
                If Save() = False Then
                    Exit Sub
                End If
            Else
                Me.btnNew.Text = txNew
                Me.btnNew.ImageKey = "btnPlus"
                Me.btnSave.Enabled = False
                cmbGlasSelection.DropDownStyle = ComboBoxStyle.DropDownList
                m_bln_UserValuesChanged = False
            End If
        End If

        If cmbGlasCategory.SelectedItem <> "" Then
            Select Case cmbGlasCategory.SelectedItem
                ' For the user's own glasses, the list comes from GLS_Eigen and the first entry is
                ' selected, which runs cmbGlasSelection_SelectedValueChanged. When btnNew is in
                ' its New state, the save button becomes a delete button.
                Case "Eigen"
                    cmbGlasSelection.Items.Clear()
                    If DsGlazing.Tables("GLS_Eigen").Rows.Count > 0 Then
                        If DsGlazing.Tables("GLS_Eigen").Rows.Count > 0 Then
                            Dim i As Long
                            For i = 0 To DsGlazing.Tables("GLS_Eigen").Rows.Count - 1
                                cmbGlasSelection.Items.Add(DsGlazing.Tables("GLS_Eigen").Rows(i).Item("Bez"))
                            Next i
                        End If
                    End If
                    If cmbGlasSelection.Items.Count > 0 Then
                        cmbGlasSelection.SelectedItem = cmbGlasSelection.Items.Item(0)
                        If Me.btnNew.Text = txNew Then
                            Me.btnSave.Text = txDelete
                            Me.btnSave.ImageKey = "Delete"
                            Me.btnSave.Enabled = True
                        End If
                    Else
                        Me.btnSave.Enabled = False
                    End If
                ' For standard categories, the save button returns to Save and is disabled. The
                ' list takes only the GLS rows whose GlasArt equals the selected category, and no
                ' entry is selected automatically.
                Case Else
                    Me.btnSave.Text = txSave
                    Me.btnSave.ImageKey = "Save"
                    Me.btnSave.Enabled = False
                    cmbGlasSelection.Items.Clear()
                    If DsGlazing.Tables("GLS").Rows.Count > 0 Then
                        If DsGlazing.Tables("GLS").Rows.Count > 0 Then
                            Dim b As Boolean
                            Dim i As Long
                            For i = 0 To DsGlazing.Tables("GLS").Rows.Count - 1
                                b = (DsGlazing.Tables("GLS").Rows(i).Item("GlasArt") = cmbGlasCategory.SelectedItem)
                                If b Then cmbGlasSelection.Items.Add(DsGlazing.Tables("GLS").Rows(i).Item("Bez"))
                            Next i
                        End If
                    End If
            End Select
        End If
    End Sub

    Private Sub cmbGlasSelection_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasSelection.DropDown
        If Not psGlaze.Dock.Equals(0) Then psGlaze.KeepFocus = True
    End Sub

    Private Sub cmbGlasSelection_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasSelection.DropDownClosed
        If Not psGlaze.Dock.Equals(0) Then psGlaze.KeepFocus = False
    End Sub

    ''' <summary>
    ''' After the same save prompt, the row whose Bez matches the selection is found. Single quotes
    ''' are doubled so the DataTable.Select filter stays a valid string literal. The save button is
    ''' enabled only for the user's own (GLS_Eigen) glasses.
    ''' </summary>
    Private Sub cmbGlasSelection_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGlasSelection.SelectedValueChanged
        Dim rowGlasSelection() As System.Data.DataRow

        If m_bln_UserValuesChanged Then
            If MsgBox(txSaveOwnChanges, MsgBoxStyle.SystemModal Or MsgBoxStyle.YesNo, txGlazeProg) = MsgBoxResult.Yes Then
                If Not Save() Then
                    Exit Sub
                End If
            Else
                Me.btnNew.Text = txNew
                Me.btnNew.ImageKey = "btnPlus"
                Me.btnSave.Enabled = False
                cmbGlasSelection.DropDownStyle = ComboBoxStyle.DropDownList
                m_bln_UserValuesChanged = False
            End If
        End If
        If cmbGlasCategory.SelectedItem = "Eigen" Then
            rowGlasSelection = DsGlazing.Tables("GLS_Eigen").Select(" Bez= '" & Convert.ToString(cmbGlasSelection.SelectedItem).Replace("'", "''") & "'")
            Me.btnSave.Enabled = True
        Else
            rowGlasSelection = DsGlazing.Tables("GLS").Select(" Bez= '" & Convert.ToString(cmbGlasSelection.SelectedItem).Replace("'", "''") & "'")
            Me.btnSave.Enabled = False
        End If

        If Not rowGlasSelection Is Nothing Then
            If rowGlasSelection.Length > 0 Then
                ' Stored thicknesses are divided by 10. For example, an S1_Staerke of 40 becomes
                ' 4.0. The assignments fire the chain handlers, so a zero gap clears the panes
                ' after it: Z1_Staerke 0 resets Innen1 to 0 even though it was set just before. A
                ' value outside a spinner's Minimum or Maximum makes the assignment throw.
                nmrInnen1.Value = rowGlasSelection(0).Item("S2_Staerke") / 10
                nmrLZR1.Value = rowGlasSelection(0).Item("Z1_Staerke") / 10
                nmrInnen2.Value = rowGlasSelection(0).Item("S3_Staerke") / 10
                nmrLZR2.Value = rowGlasSelection(0).Item("Z2_Staerke") / 10
                nmrAussen.Value = rowGlasSelection(0).Item("S1_Staerke") / 10
            End If
        End If
        ' All five spinners are marked pink even when no row matched, in which case they keep
        ' their previous values. fill_GlasObject then copies whatever is shown.
        nmrInnen1.BackColor = Color.Pink
        nmrLZR1.BackColor = Color.Pink
        nmrInnen2.BackColor = Color.Pink
        nmrLZR2.BackColor = Color.Pink
        nmrAussen.BackColor = Color.Pink
        fill_GlasObject()
    End Sub
#End Region
#Region "classes"
#End Region


    ''' <summary>
    ''' Copies the fields into GPL. GlasDicke1 takes Innen2, GlasDicke2 takes Innen1 and GlasDicke3
    ''' takes Aussen. Both rebate widths use txtProfLFalz, and both rebate heights use txtprofhoheC,
    ''' the same value as LappenDicke.
    ''' </summary>
    Private Sub fill_GlasObject()
        ' The gaps are also reversed: LuftZwischenRaum1 takes LZR2 and LuftZwischenRaum2 takes
        ' LZR1. The values are read from the controls at the time of the call, so the spinners
        ' must already hold the selected glass.
        GPL.GlasDicke1 = CDbl(nmrInnen2.Value)
        GPL.LuftZwischenRaum1 = CDbl(nmrLZR2.Value)
        GPL.GlasDicke2 = CDbl(nmrInnen1.Value)
        GPL.LuftZwischenRaum2 = CDbl(nmrLZR1.Value)
        GPL.GlasDicke3 = CDbl(nmrAussen.Value)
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
    ''' AcInit runs outside the Try, so only exceptions from the insert routines are caught here,
    ''' and only ZwCAD ones. View mode inserts a view, and the other modes call GlasEinf with empty
    ''' arguments.
    ''' </summary>
    Private Sub btnPunkt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPunkt.Click
        AcInit()
        Try
            If rdbAnsicht.Checked Then
                GlasAnsichtEinf()
            Else
                GlasEinf(Nothing, Nothing, "", 0, 0)
            End If

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txGlazeProg)
        End Try

    End Sub

    ''' <summary>
    ''' SP1 holds flat x, y, z triples. The x and y of each point are copied and z is dropped. At
    ''' least 5 elements are needed for two points. More than 6 adds a third point, and more than 9
    ''' adds a fourth and repeats the first. For example, 12 values give p1, p2, p3, p4, p1 as 10
    ''' coordinates.
    ''' </summary>
    Private Function DrawRectangPoint3D(ByVal SP1() As Double, ByVal Layer As String) As ZwSoft.ZwCAD.DatabaseServices.Polyline
        Dim Points(3) As Double

        Points(0) = SP1(0)
        Points(1) = SP1(1)
        Points(2) = SP1(3)
        Points(3) = SP1(4)
        If SP1.Length > 6 Then
            ' ReDim Preserve keeps the coordinates already copied while the array grows.
            ReDim Preserve Points(5)
            Points(4) = SP1(6)
            Points(5) = SP1(7)
        End If
        If SP1.Length > 9 Then
            ReDim Preserve Points(9)
            Points(6) = SP1(9)
            Points(7) = SP1(10)
            Points(8) = SP1(0)
            Points(9) = SP1(1)
        End If
        DrawRectangPoint3D = DrawLWPolyline(Points, True, Layer)
    End Function
End Class
