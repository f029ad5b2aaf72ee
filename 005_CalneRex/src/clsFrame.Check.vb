' Drives the frame dialog: picking library entries for the top, side, bottom and divider parts,
' keeping the size fields consistent, and deciding when drawing is allowed. A part button opens
' the modal frmLib, which hands its choice back through the txtTrans1/txtTrans2 boxes. An Exec
' routine then copies that pair into the matching part fields and calls Check_BtnOk. Check_BtnOk
' scores the enabled part fields and the finished conditions, and enables btDraw and btnScriptSave
' only at exactly seven. Size edits recompute section sizes as the user types, and on leaving a
' field they are held to a minimum built from Read_Param profile data. Changing the category or
' subcategory saves it to the registry and, unless chkMixed is checked, clears and locks the part
' fields.
#Region "Imports"
Imports System.Math
Imports System.Data.OleDb
#End Region

Partial Public Class clsFrame
    Inherits UserControl

#Region "Buttons"

    ''' <summary>
    ''' Cycles the button image UR1 → UR2 → UR3 → UR1 and keeps URk in step (1, 2, 3). Any other
    ''' ImageKey leaves both unchanged.
    ''' </summary>
    Private Sub btPic9_Click(sender As Object, e As System.EventArgs) Handles btPic9.Click
        Select Case btPic9.ImageKey
            Case "UR1.bmp"
                btPic9.ImageKey = "UR2.bmp"
                URk = 2
            Case "UR2.bmp"
                btPic9.ImageKey = "UR3.bmp"
                URk = 3
            Case "UR3.bmp"
                btPic9.ImageKey = "UR1.bmp"
                URk = 1
        End Select

    End Sub

    ''' <summary>
    ''' Together with RadioButton2_CheckedChanged this keeps exactly one of the pair checked.
    ''' Unchecking button 1 checks button 2, whose handler then finds button 1 already unchecked, so
    ''' the chain stops after one hop.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            RadioButton2.Checked = False
        Else
            RadioButton2.Checked = True
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            RadioButton1.Checked = False
        Else
            RadioButton1.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Wired to both check boxes, but only chkDimensions decides whether the radio pair can be
    ''' used. Toggling chkMixed just re-applies the chkDimensions state.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles chkDimensions.CheckedChanged, chkMixed.CheckedChanged
        If chkDimensions.Checked Then
            RadioButton1.Enabled = True
            RadioButton2.Enabled = True
        Else
            RadioButton1.Enabled = False
            RadioButton2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' While the list is open, psFrame.KeepFocus is set when psFrame.Dock is not equal to 0.
    ''' ComboBox1_DropDownClosed clears it again under the same test, so the two must stay paired.
    ''' </summary>
    Private Sub ComboBox1_DropDown(sender As Object, e As System.EventArgs) Handles ComboBox1.DropDown
        If Not psFrame.Dock.Equals(0) Then
            psFrame.KeepFocus = True
        End If
    End Sub

    Private Sub ComboBox1_DropDownClosed(sender As Object, e As System.EventArgs) Handles ComboBox1.DropDownClosed
        If Not psFrame.Dock.Equals(0) Then
            psFrame.KeepFocus = False
        End If
    End Sub

    ''' <summary>
    ''' Maps the displayed category text (column 1) back to its key (column 0). It saves the key,
    ''' refills the subcategory list and saves the resulting SubCategory. The loop does not stop at
    ''' a match, so with duplicate display texts the last matching row wins.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        'Update Combo2 (SubCategory)
        Dim i As Long

        If Not m_dts_Category Is Nothing Then
            If m_dts_Category.Tables(0).Rows.Count > 0 Then
                For i = 0 To m_dts_Category.Tables(0).Rows.Count - 1
                    Debug.Print(CStr(m_dts_Category.Tables(0).Rows(i)(1)))
                    If m_dts_Category.Tables(0).Rows(i)(1) = ComboBox1.SelectedItem Then
                        Category = m_dts_Category.Tables(0).Rows(i)(0).ToString
                        Call set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category", Category)
                        ' The subcategory list depends on the new Category, so it has to be
                        ' refilled before SubCategory is written to the registry.
                        Call Fill_SubCategory(Category, SubCategory)
                        Call set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory", SubCategory)
                    End If
                Next
                ' This runs whenever the data set has rows, even if no row matched. Without
                ' chkMixed, picks made for the old category are discarded.
                If chkMixed.Checked = False Then Call Dialog_Reset()
            End If
        End If

    End Sub

    Private Sub ComboBox2_DropDown(sender As Object, e As System.EventArgs) Handles ComboBox2.DropDown
        If Not psFrame.Dock.Equals(0) Then
            psFrame.KeepFocus = True
        End If
    End Sub

    Private Sub ComboBox2_DropDownClosed(sender As Object, e As System.EventArgs) Handles ComboBox2.DropDownClosed
        If Not psFrame.Dock.Equals(0) Then
            psFrame.KeepFocus = False
        End If
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        'SubCategory übernehmen und speichern
        Dim i As Long

        If Not m_dts_SubCategory Is Nothing Then
            If m_dts_SubCategory.Tables(0).Rows.Count > 0 Then
                For i = 0 To m_dts_SubCategory.Tables(0).Rows.Count - 1
                    If m_dts_SubCategory.Tables(0).Rows(i)(1) = ComboBox2.SelectedItem Then
                        SubCategory = m_dts_SubCategory.Tables(0).Rows(i)(0).ToString
                        Call set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory", SubCategory)
                    End If
                Next
                If chkMixed.Checked = False Then Call Dialog_Reset()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaves txtOb1 enabled but disables the first field of every other part. ExecOb tests exactly
    ''' that disabled state to re-seed the left, right and bottom parts from the next top selection
    ''' and to re-enable the horizontal divider.
    ''' </summary>
    Private Sub Dialog_Reset()
        'Wenn Lib geändert worden ist, dann Dlg-Ctrs deaktivieren
        txtOb1.Text = "" : txtOb2.Text = ""
        txtLi1.Text = "" : txtLi1.Enabled = False : txtLi2.Text = ""
        txtRe1.Text = "" : txtRe1.Enabled = False : txtRe2.Text = ""
        txtUn1.Text = "" : txtUn1.Enabled = False : txtUn2.Text = ""
        txtHo1.Text = "" : txtHo1.Enabled = False : txtHo2.Text = ""
        txtVe1.Text = "" : txtVe1.Enabled = False : txtVe2.Text = ""
        btLi.Enabled = False : btLiS.Enabled = False
        btRe.Enabled = False : btReS.Enabled = False
        btUn.Enabled = False : btUnS.Enabled = False
        btHo.Enabled = False : btHoS.Enabled = False
        btVe.Enabled = False : btVeS.Enabled = False
        txtPoint1.Text = ""
    End Sub

    ''' <summary>
    ''' Returns True only when the dialog ends with OK. Only then are txtTrans1/txtTrans2
    ''' overwritten, so on cancel the Exec routines are skipped and the part fields keep their
    ''' values.
    ''' </summary>
    Public Function GetLIB() As Boolean
        Dim frmLib As New frmLib
        frmLib.SCategory = Category
        frmLib.SSubCategory = SubCategory
        frmLib.ShowDialog()
        If frmLib.DialogResult = Windows.Forms.DialogResult.OK Then
            txtTrans1.Text = frmLib.txtTrans1
            txtTrans2.Text = frmLib.txtTrans2
            GetLIB = True
        Else
            GetLIB = False
        End If
        frmLib.Dispose()
    End Function

    ''' <summary>
    ''' Same hand-over as GetLIB, but it calls BlockSelect instead of passing the category filter
    ''' and showing the dialog here.
    ''' </summary>
    Private Function GetBlock() As Boolean
        Dim frmLib As New frmLib
        frmLib.BlockSelect()
        If frmLib.DialogResult = Windows.Forms.DialogResult.OK Then
            txtTrans1.Text = frmLib.txtTrans1
            txtTrans2.Text = frmLib.txtTrans2
            GetBlock = True
        Else
            GetBlock = False
        End If
        frmLib.Dispose()
    End Function

    ''' <summary>
    ''' Each part button follows the same order: btnToggle_Click with no sender, then the library
    ''' pick, then the Exec routine for that part only on OK.
    ''' </summary>
    Private Sub btOb_Click(sender As Object, e As System.EventArgs) Handles btOb.Click
        btnToggle_Click(Nothing, Nothing)
        If GetLIB() Then
            Call ExecOb()
        End If
    End Sub

    Private Sub btLi_Click(sender As Object, e As System.EventArgs) Handles btLi.Click
        btnToggle_Click(Nothing, Nothing)
        If GetLIB() Then
            Call ExecLi()
        End If
    End Sub

    Private Sub btRe_Click(sender As Object, e As System.EventArgs) Handles btRe.Click
        btnToggle_Click(Nothing, Nothing)
        If GetLIB() Then
            Call ExecRe()
        End If
    End Sub

    Private Sub btUn_Click(sender As Object, e As System.EventArgs) Handles btUn.Click
        btnToggle_Click(Nothing, Nothing)
        If GetLIB() Then
            Call ExecUn()
        End If
    End Sub

    Private Sub btHo_Click(sender As Object, e As System.EventArgs) Handles btHo.Click
        btnToggle_Click(Nothing, Nothing)
        If GetLIB() Then
            Call ExecHo()
        End If
    End Sub

    Private Sub btVe_Click(sender As Object, e As System.EventArgs) Handles btVe.Click
        btnToggle_Click(Nothing, Nothing)
        If GetLIB() Then
            Call ExecVe()
        End If
    End Sub

#End Region
#Region "Check/calc"
    ''' <summary>
    ''' Only ever enables btDraw and never disables it. Check_BtnOk is what turns the button off
    ''' again.
    ''' </summary>
    Private Sub Check_BtnOkLay()
        If Not TextBoxLay1.Text = "" Then
            btDraw.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Score rule. The six first part fields give at most 6. Each axis with a division (count text
    ''' not "1") but an empty second field loses 1. The active tab adds 1 if its own condition
    ''' holds. Example: all six enabled, txtTeilungV = "3", txtHo2 empty, txtPoint1 = "1" gives 6 −
    ''' 1 + 1 = 6, so drawing stays disabled.
    ''' </summary>
    Private Sub Check_BtnOk()
        'Bedingung prüfen, um btnOK zu aktivieren
        'Typ Object, Left1, Hoehe1(H), Hoehe2(B), Breite1, Breite2 muss vorhanden sein
        'Bei Teilung entweder Hoehe2 && Breite2 vorhanden, dann pro Zeile/Spalte die gleiche Labelung
        'Bei Teilung Hoehe2 or Breite2 vorhanden, muss die Labelung in jeder Zeile/Spalte unterschiedlich sein
        CheckTeilung()
        ' CheckTeilung runs first because it sets txtHo1/txtVe1 to enabled when their axis is
        ' undivided. That way a hidden, unneeded divider field still counts toward the score.
        Dim N As Integer = 0
        If txtOb1.Enabled Then N += 1
        If txtLi1.Enabled Then N += 1
        If txtRe1.Enabled Then N += 1
        If txtUn1.Enabled Then N += 1
        If txtHo1.Enabled Then N += 1
        If txtVe1.Enabled Then N += 1
        ' txtHo2 pairs with the vertical count and txtVe2 with the horizontal one. The test
        ' compares text, so only the exact string "1" counts as undivided.
        If txtHo2.Text = "" And txtTeilungV.Text <> "1" Then N -= 1 'Bedingungen, wenn Teilung vorhanden ist, aber keine Labelung
        If txtVe2.Text = "" And txtTeilungH.Text <> "1" Then N -= 1 'Bedingungen, wenn Teilung vorhanden ist, aber keine Labelung
        ' Tab 0 needs a point choice of "1". Any other tab needs at least one of the six layout
        ' distances filled in.
        If TabControl1.SelectedIndex = 0 Then 'Rahmengestaltung
            If txtPoint1.Text = "1" Or txtPoint2.Text = "1" Then N += 1
        Else 'Abstand zum Balken
            If TextBoxLay1.Text <> "" Or TextBoxLay2.Text <> "" Or TextBoxLay3.Text <> "" _
                Or TextBoxLay4.Text <> "" Or TextBoxLay5.Text <> "" Or TextBoxLay6.Text <> "" Then N += 1

        End If

        ' Seven is reachable only with all six part fields enabled, no division missing its label
        ' and the tab condition met.
        If N = 7 Then 'btnOK aktivieren, wenn alle Bedingungen erfüllt sind
            btDraw.Enabled = True
            btnScriptSave.Enabled = True
        Else
            btDraw.Enabled = False
            btnScriptSave.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Minimum bar size from profile data. H = True gives the width: n1 × profile 6 + profiles 2
    ''' and 3. False gives the height: n2 × profile 5 + profiles 1 and 4. It returns 0 when
    ''' Read_Param fails or a division count is not a whole number, and CheckPrfSum treats 0 as "no
    ''' check".
    ''' </summary>
    Private Function CalcPrfSum(ByVal H As Boolean) As Double
        'Calc minimum Höhe/Breite des Balkens
        If Not Read_Param() Then Return 0
        Dim Fill As Integer = 0
        Dim Fill2 As Integer = 0
        ' Par holds one 18-entry block per profile, starting at 1, 19, 37, 55, 73 and 91. The
        ' first entry of each block is a type code.
        Dim prf1 As Integer = Convert.ToInt16(Par(1))
        Dim prf2 As Integer = Convert.ToInt16(Par(19))
        Dim prf3 As Integer = Convert.ToInt16(Par(37))
        Dim prf4 As Integer = Convert.ToInt16(Par(55))
        If Not Par(73) = "" Then Fill = Convert.ToInt16(Par(73))
        If Not Par(91) = "" Then Fill2 = Convert.ToInt16(Par(91))

        Dim Prf1H As Double
        Dim Prf2H As Double
        Dim Prf3H As Double
        Dim Prf4H As Double
        Dim Prf5H As Double
        Dim Prf6H As Double
        Dim PrfSum As Double
        Dim n1 As Short
        Dim n2 As Short
        ' A type code below 5 takes the value at block offset 5, otherwise the one at offset 4.
        ' Example: prf1 = 3 reads Par(6), and prf1 = 7 reads Par(5).
        If prf1 < 5 Then Prf1H = Convert.ToDouble(Par(6)) Else Prf1H = Convert.ToDouble(Par(5))
        If prf2 < 5 Then Prf2H = Convert.ToDouble(Par(24)) Else Prf2H = Convert.ToDouble(Par(23))
        If prf3 < 5 Then Prf3H = Convert.ToDouble(Par(42)) Else Prf3H = Convert.ToDouble(Par(41))
        If prf4 < 5 Then Prf4H = Convert.ToDouble(Par(60)) Else Prf4H = Convert.ToDouble(Par(59))
        ' The Else belongs to the inner If. An empty or zero fill code leaves Prf5H (or Prf6H) at
        ' 0, so the divider adds nothing however many divisions there are.
        If Fill > 0 Then If Fill < 5 Then Prf5H = Convert.ToDouble(Par(78)) Else Prf5H = Convert.ToDouble(Par(77))
        If Fill2 > 0 Then If Fill2 < 5 Then Prf6H = Convert.ToDouble(Par(96)) Else Prf6H = Convert.ToDouble(Par(95))
        ' Subtracting 1 turns the section count into the number of inner dividers. Example:
        ' txtTeilungH = "3", Prf6H = 50, Prf2H = Prf3H = 60 gives a minimum width of 2 × 50 + 60 +
        ' 60 = 220.
        If Not Short.TryParse(txtTeilungH.Text, n1) OrElse Not Short.TryParse(txtTeilungV.Text, n2) Then Return 0
        n1 -= 1 'Anz. v. Spalten
        n2 -= 1 'Anz. v. Zeilen
        PrfSum = 0
        If H Then
            PrfSum = n1 * Prf6H + Prf2H + Prf3H
            Return PrfSum
        Else
            PrfSum = n2 * Prf5H + Prf1H + Prf4H
            Return PrfSum
        End If

    End Function

    ''' <summary>
    ''' H = True checks the width (txtBreite) and False the height (txtHoehe), matching which field
    ''' or division count just lost focus.
    ''' </summary>
    Private Sub CheckPrfSum(ByVal H As Boolean)
        'Abgleich der Balkengröße mit minimum Höhe/Breite bei Änderung der Abstände/Höhe/Breite
        Dim B1 As Double
        Dim H1 As Double
        Dim Min1 As Double
        Dim Min2 As Double

        ' Both sizes must parse even though only one is checked. Otherwise nothing is corrected.
        If Not Double.TryParse(txtHoehe.Text, H1) OrElse Not Double.TryParse(txtBreite.Text, B1) Then Exit Sub

        If H Then
            Min1 = CalcPrfSum(True) 'berechne Mindestbreite
            ' Min1 > 0 skips the check when the minimum could not be computed. Writing txtBreite
            ' raises its TextChanged, so txtMassH is recomputed from the corrected width.
            If B1 < Min1 And Min1 > 0 Then
                MsgBox(txMinWidth, MsgBoxStyle.Critical)
                B1 = Min1
                txtBreite.Text = Min1.ToString
            End If
        Else
            Min2 = CalcPrfSum(False) 'Berechne Mindesthöhe
            If H1 < Min2 And Min2 > 0 Then
                MsgBox(txMinHeight, MsgBoxStyle.Critical)
                H1 = Min2
                txtHoehe.Text = Min2.ToString
            End If
        End If
    End Sub

#End Region
#Region "txt"

    Private Sub txtHoehe_LostFocus(sender As Object, e As System.EventArgs) Handles txtHoehe.LostFocus
        Call CheckPrfSum(False)
    End Sub
    ''' <summary>
    ''' Section height = total height / vertical count. Example: 2000 / 2 = 1000 goes to txtMassV.
    ''' txtTeilungV_TextChanged does the same so both inputs keep txtMassV current.
    ''' </summary>
    Private Sub txtHoehe_TextChanged(sender As Object, e As EventArgs) Handles txtHoehe.TextChanged
        Dim H As Double
        Dim Y As Double
        Dim Z As Double
        ' Writing the default inside this handler raises TextChanged again, and the nested call
        ' already computes the result. The field can therefore never stay empty.
        If txtHoehe.Text = "" Then txtHoehe.Text = "2000"
        If txtTeilungV.Text = "" Then txtTeilungV.Text = "2"
        If Not Double.TryParse(txtHoehe.Text, H) OrElse Not Double.TryParse(txtTeilungV.Text, Z) Then Exit Sub
        Y = H / Z
        txtMassV.Text = Y.ToString
    End Sub

    ''' <summary>
    ''' Non-numeric text leaves the field as typed and runs neither the minimum check nor
    ''' Check_BtnOk.
    ''' </summary>
    Private Sub txtTeilungV_LostFocus(sender As Object, e As System.EventArgs) Handles txtTeilungV.LostFocus
        Dim T As Double
        If Not Double.TryParse(txtTeilungV.Text, T) Then Exit Sub

        ' Counts below 1 are forced to "1", for example 0 or 0.5. A fractional count of 1 or more
        ' passes here, but CalcPrfSum then returns 0, so no minimum is enforced.
        If T < 1 Then
            MsgBox(txSmallerThen1, MsgBoxStyle.Critical)
            T = 1
            txtTeilungV.Text = "1"
        End If
        ' The count is settled first, so the minimum height and the score use the final value.
        Call CheckPrfSum(False)
        Call Check_BtnOk()
    End Sub
    Private Sub txtTeilungV_TextChanged(sender As Object, e As EventArgs) Handles txtTeilungV.TextChanged
        Dim H As Double
        Dim Y As Double
        Dim Z As Double
        If txtHoehe.Text = "" Then txtHoehe.Text = "2000"
        If txtTeilungV.Text = "" Then txtTeilungV.Text = "2"
        If Not Double.TryParse(txtHoehe.Text, H) OrElse Not Double.TryParse(txtTeilungV.Text, Z) Then Exit Sub
        Y = H / Z
        txtMassV.Text = Y.ToString
    End Sub
    Private Sub txtBreite_LostFocus(sender As Object, e As System.EventArgs) Handles txtBreite.LostFocus
        'Prf-Summe prüfen und Berichtigen, wenn nicht stimmig
        Call CheckPrfSum(True)
    End Sub
    ''' <summary>
    ''' Same as the height pair, for width: for example 1000 / 2 = 500 goes to txtMassH. Empty width
    ''' becomes "1000" and an empty count becomes "2".
    ''' </summary>
    Private Sub txtBreite_TextChanged(sender As Object, e As EventArgs) Handles txtBreite.TextChanged
        Dim B As Double
        Dim Y As Double
        Dim Z As Double
        If txtBreite.Text = "" Then txtBreite.Text = "1000"
        If txtTeilungH.Text = "" Then txtTeilungH.Text = "2"
        If Not Double.TryParse(txtBreite.Text, B) OrElse Not Double.TryParse(txtTeilungH.Text, Z) Then Exit Sub
        Y = B / Z
        txtMassH.Text = Y.ToString
    End Sub

    Private Sub txtTeilungH_LostFocus(sender As Object, e As System.EventArgs) Handles txtTeilungH.LostFocus
        Dim T As Double
        If Not Double.TryParse(txtTeilungH.Text, T) Then Exit Sub
        If T < 1 Then
            MsgBox(txSmallerThen1, MsgBoxStyle.Critical)
            T = 1
            txtTeilungH.Text = "1"
        End If
        Call CheckPrfSum(True)
        Call Check_BtnOk()
    End Sub
    Private Sub txtTeilungH_TextChanged(sender As Object, e As EventArgs) Handles txtTeilungH.TextChanged
        Dim B As Double
        Dim Y As Double
        Dim Z As Double
        If txtBreite.Text = "" Then txtBreite.Text = "1000"
        If txtTeilungH.Text = "" Then txtTeilungH.Text = "2"
        If Not Double.TryParse(txtBreite.Text, B) OrElse Not Double.TryParse(txtTeilungH.Text, Z) Then Exit Sub
        Y = B / Z
        txtMassH.Text = Y.ToString
    End Sub
    ''' <summary>
    ''' An undivided axis gets its divider field enabled but hidden, with its buttons off, so
    ''' Check_BtnOk still counts it. A divided axis shows the field and buttons, but enables the
    ''' field only once a top part is chosen; with no top part it keeps its previous enabled state.
    ''' </summary>
    Private Sub CheckTeilung()

        If txtTeilungV.Text = "1" Then 'keine Unterteilung Höhe -> txtHo1 ausblenden
            txtHo1.Enabled = True
            txtHo1.Visible = False
            btHo.Enabled = False
            btHoS.Enabled = False
        Else
            If Not txtOb1.Text = "" Then
                txtHo1.BackColor = Color.White
                txtHo1.Enabled = True
            End If
            txtHo1.Visible = True
            btHo.Enabled = True
            btHoS.Enabled = True
        End If
        If txtTeilungH.Text = "1" Then 'keine Unterteilung Breite -> txtVe1 ausblenden
            txtVe1.Enabled = True
            txtVe1.Visible = False
            btVe.Enabled = False
            btVeS.Enabled = False
        Else
            If Not txtOb1.Text = "" Then
                txtVe1.BackColor = Color.White
                txtVe1.Enabled = True
            End If
            txtVe1.Visible = True
            btVe.Enabled = True
            btVeS.Enabled = True
        End If
    End Sub

#End Region

#Region "DDE-Execute commands"
    ''' <summary>
    ''' Layout rows form a chain. Filling row N (1–5) unlocks row N + 1's field and buttons, so rows
    ''' can only be filled in order. Row 6 just stores, rows 7 and 8 do nothing, and an empty
    ''' transfer value changes nothing.
    ''' </summary>
    Private Sub ExecLay(ByVal Row As Integer)
        'von Layform an clsFrame gesendete Daten im dlg übergeben
        If Not txtTrans1.Text = "" Then

            Select Case Row
                Case 1
                    txt1.Text = txtTrans1.Text
                    txt1b.Text = txtTrans2.Text
                    txt2.Enabled = True
                    bt2.Enabled = True
                    btS2.Enabled = True
                    txt2.BackColor = Color.White
                Case 2
                    txt2.Text = txtTrans1.Text
                    txt2b.Text = txtTrans2.Text
                    txt3.Enabled = True
                    bt3.Enabled = True
                    btS3.Enabled = True
                    txt3.BackColor = Color.White
                Case 3
                    txt3.Text = txtTrans1.Text
                    txt3b.Text = txtTrans2.Text
                    txt4.Enabled = True
                    bt4.Enabled = True
                    btS4.Enabled = True
                    txt4.BackColor = Color.White
                Case 4
                    txt4.Text = txtTrans1.Text
                    txt4b.Text = txtTrans2.Text
                    txt5.Enabled = True
                    bt5.Enabled = True
                    btS5.Enabled = True
                    txt5.BackColor = Color.White
                Case 5
                    txt5.Text = txtTrans1.Text
                    txt5b.Text = txtTrans2.Text
                    txt6.Enabled = True
                    bt6.Enabled = True
                    btS6.Enabled = True
                    txt6.BackColor = Color.White
                Case 6
                    txt6.Text = txtTrans1.Text
                    txt6b.Text = txtTrans2.Text
                Case 7
                Case 8
            End Select
        End If

    End Sub
    ''' <summary>
    ''' A valid top choice is copied into any disabled left, right or bottom part. The horizontal
    ''' divider is only enabled, not filled, and the vertical divider is left to CheckTeilung. An
    ''' empty choice clears the top part and marks it yellow.
    ''' </summary>
    Private Sub ExecOb()
        If Not txtTrans1.Text = "" Then
            txtOb1.Text = txtTrans1.Text
            txtOb2.Text = txtTrans2.Text
            txtOb1.BackColor = Color.White
            ' Parts that are already enabled keep their own picks. Only parts locked by
            ' Dialog_Reset, or never set, take the top choice.
            If Not txtLi1.Enabled Then 'Wird deaktiviert in dialogbox, wenn LIB geändert wird
                txtLi1.Enabled = True
                btLi.Enabled = True
                btLiS.Enabled = True
                txtLi1.BackColor = Color.White
                txtLi1.Text = txtTrans1.Text
                txtLi2.Text = txtTrans2.Text
            End If
            If Not txtRe1.Enabled Then 'Wird deaktiviert in dialogbox, wenn LIB geändert wird
                txtRe1.Enabled = True
                btRe.Enabled = True
                btReS.Enabled = True
                txtRe1.BackColor = Color.White
                txtRe1.Text = txtTrans1.Text
                txtRe2.Text = txtTrans2.Text
            End If
            If Not txtUn1.Enabled Then 'Wird deaktiviert in dialogbox, wenn LIB geändert wird
                txtUn1.Enabled = True
                btUn.Enabled = True
                btUnS.Enabled = True
                txtUn1.BackColor = Color.White
                txtUn1.Text = txtTrans1.Text
                txtUn2.Text = txtTrans2.Text
            End If
            If Not txtHo1.Enabled Then 'Wird deaktiviert in dialogbox, wenn LIB geändert wird
                txtHo1.Enabled = True
                btHo.Enabled = True
                btHoS.Enabled = True
                txtHo1.BackColor = Color.White
            End If
        Else
            txtOb1.Text = ""
            txtOb2.Text = ""
            txtOb1.BackColor = Color.Yellow
        End If
        ' The score is recomputed after every pick. The CheckTeilung call inside it may now enable
        ' txtVe1, because txtOb1 has text.
        Call Check_BtnOk()
    End Sub

    ''' <summary>
    ''' Unlike ExecOb, an empty choice here disables the field. That drops the score in Check_BtnOk
    ''' and keeps drawing off until the left part is picked again.
    ''' </summary>
    Private Sub ExecLi()
        If Not txtTrans1.Text = "" Then
            txtLi1.Text = txtTrans1.Text
            txtLi2.Text = txtTrans2.Text
            txtLi1.Enabled = True
            txtLi1.BackColor = Color.White
        Else
            txtLi1.Text = ""
            txtLi2.Text = ""
            txtLi1.Enabled = False
            txtLi1.BackColor = Color.Yellow
        End If
        Call Check_BtnOk()
    End Sub

    Private Sub ExecRe()
        If Not txtTrans1.Text = "" Then
            txtRe1.Text = txtTrans1.Text
            txtRe2.Text = txtTrans2.Text
            txtRe1.Enabled = True
            txtRe1.BackColor = Color.White
        Else
            txtRe1.Text = ""
            txtRe2.Text = ""
            txtRe1.Enabled = False
            txtRe1.BackColor = Color.Yellow
        End If
        Call Check_BtnOk()
    End Sub

    ''' <summary>
    ''' Same pattern as ExecLi for the bottom part: a valid pick fills and enables it, and an empty
    ''' one clears, disables and marks it yellow.
    ''' </summary>
    Private Sub ExecUn()
        If Not txtTrans1.Text = "" Then
            txtUn1.Text = txtTrans1.Text
            txtUn2.Text = txtTrans2.Text
            txtUn1.Enabled = True
            txtUn1.BackColor = Color.White
        Else
            txtUn1.Text = ""
            txtUn2.Text = ""
            txtUn1.Enabled = False
            txtUn1.BackColor = Color.Yellow
        End If
        Call Check_BtnOk()
    End Sub

#End Region

End Class
