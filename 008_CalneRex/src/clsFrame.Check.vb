' Handles the events of the frame control's input panel. Category and subcategory combo boxes look
' up IDs in the loaded data sets, store them in the current-user registry and can clear the side
' fields through Dialog_Reset. Library picks pass through the hidden txtTrans1/txtTrans2 boxes:
' GetLIB fills them, and the Exec* methods copy them into the top, left, right, bottom and divider
' fields, unlocking later sides as they go. Check_BtnOk and CheckTeilung then count the filled
' sides to decide whether drawing and script saving are allowed. Height, width and division boxes
' keep the per-field size display current and enforce a minimum profile sum.
#Region "Imports"
Imports LT.Dranevan.Prg
#End Region

Partial Public Class clsFrame

  Inherits UserControl


  ''' <summary>
  ''' Toggles between the two MR images and keeps MRk (1 or 2) in step with the image shown; any
  ''' other ImageKey leaves both unchanged.
  ''' </summary>
  Private Sub btPic8_Click(sender As Object, e As EventArgs)

    If btPic8.ImageKey = "MR1.bmp" Then

      btPic8.ImageKey = "MR2.bmp"
      MRk = 2
    ElseIf btPic8.ImageKey = "MR2.bmp" Then

      btPic8.ImageKey = "MR1.bmp"
      MRk = 1

    End If

  End Sub

  ''' <summary>
  ''' Cycles the UR images 1→2→3→1 and sets URk to the new step; an unexpected ImageKey stops the
  ''' cycle.
  ''' </summary>
  Private Sub btPic9_Click(sender As Object, e As EventArgs)

    If btPic9.ImageKey = "UR1.bmp" Then

      btPic9.ImageKey = "UR2.bmp"
      URk = 2

    ElseIf btPic9.ImageKey = "UR2.bmp" Then

      btPic9.ImageKey = "UR3.bmp"
      URk = 3

    ElseIf btPic9.ImageKey = "UR3.bmp" Then

      btPic9.ImageKey = "UR1.bmp"
      URk = 1

    End If

  End Sub

  ''' <summary>
  ''' Keeps the two radio buttons mutually exclusive in both directions; setting the partner
  ''' re-raises its handler, which agrees with the current state and so stops.
  ''' </summary>
  Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs)

    If RadioButton1.Checked Then RadioButton2.Checked = False Else RadioButton2.Checked = True

  End Sub

  Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs)

    If RadioButton2.Checked Then RadioButton1.Checked = False Else RadioButton1.Checked = True

  End Sub

  ''' <summary>
  ''' The radio pair is only usable while chkDimensions is checked.
  ''' </summary>
  Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs)

    If chkDimensions.Checked Then
      RadioButton1.Enabled = True
      RadioButton2.Enabled = True
    Else
      RadioButton1.Enabled = False
      RadioButton2.Enabled = False
    End If

  End Sub

  ''' <summary>
  ''' While the frame is docked, KeepFocus is held during the drop-down so the list can be used;
  ''' DropDownClosed releases it, and a floating frame is never touched.
  ''' </summary>
  Private Sub ComboBox1_DropDown(sender As Object, e As EventArgs)

    If Not basInit.psFrame.Dock.Equals(ANT.Enums.Dock.Floating) Then
      basInit.psFrame.KeepFocus = True
    End If

  End Sub

  Private Sub ComboBox1_DropDownClosed(sender As Object, e As EventArgs)

    If Not basInit.psFrame.Dock.Equals(ANT.Enums.Dock.Floating) Then
      basInit.psFrame.KeepFocus = False
    End If

  End Sub

  ''' <summary>
  ''' Column 1 of each category row holds the display text matched against the selection, and column
  ''' 0 holds the ID that is stored.
  ''' </summary>
  Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs)

    Dim l As Long

    If Not m_dts_Category Is Nothing Then

      If m_dts_Category.Tables(0).Rows.Count > 0 Then

        For l = 0 To (m_dts_Category.Tables(0).Rows.Count - 1)

          Debug.Print(CStr(m_dts_Category.Tables(0).Rows(l)(1)))

          If m_dts_Category.Tables(0).Rows(l)(1) = ComboBox1.SelectedItem Then

            Category = m_dts_Category.Tables(0).Rows(l)(0).ToString

            ' The chosen category is saved under the current-user registry key before the
            ' subcategory list is rebuilt for it.
            basRegistry.Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category") = Category

            ' Fill_SubCategory runs before SubCategory is written to the registry, so the stored
            ' subcategory reflects the refilled list.
            Fill_SubCategory(Category, SubCategory)

            basRegistry.Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory") = SubCategory

          End If

        Next

        ' Unless mixed mode is on, a category change clears all side fields, because blocks from
        ' the old category no longer apply.
        If chkMixed.Checked = False Then

          Dialog_Reset()

        End If

      End If

    End If

  End Sub

  Private Sub ComboBox2_DropDown(sender As Object, e As EventArgs)

    If Not basInit.psFrame.Dock.Equals(ANT.Enums.Dock.Floating) Then
      basInit.psFrame.KeepFocus = True
    End If

  End Sub

  Private Sub ComboBox2_DropDownClosed(sender As Object, e As EventArgs)

    If Not basInit.psFrame.Dock.Equals(ANT.Enums.Dock.Floating) Then
      basInit.psFrame.KeepFocus = False
    End If

  End Sub

  ''' <summary>
  ''' Same lookup as the category combo: column 1 text is matched and the column 0 ID is saved to
  ''' the registry.
  ''' </summary>
  Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs)

    Dim l As Long

    If Not m_dts_SubCategory Is Nothing Then

      If m_dts_SubCategory.Tables(0).Rows.Count > 0 Then

        For l = 0 To (m_dts_SubCategory.Tables(0).Rows.Count - 1)

          If m_dts_SubCategory.Tables(0).Rows(l)(1) = ComboBox2.SelectedItem Then

            SubCategory = m_dts_SubCategory.Tables(0).Rows(l)(0).ToString

            basRegistry.Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory") = SubCategory

          End If

        Next

        If chkMixed.Checked = False Then

          Dialog_Reset()

        End If

      End If

    End If

  End Sub


  ''' <summary>
  ''' Disabling the first field of each non-top side makes ExecOb treat them as empty again, so the
  ''' next top pick reseeds them. txtOb1 itself stays enabled.
  ''' </summary>
  Private Sub Dialog_Reset()

    txtOb1.Text = ""
    txtOb2.Text = ""
    txtLi1.Text = ""
    txtLi1.Enabled = False
    txtLi2.Text = ""
    txtRe1.Text = ""
    txtRe1.Enabled = False
    txtRe2.Text = ""
    txtUn1.Text = ""
    txtUn1.Enabled = False
    txtUn2.Text = ""
    txtHo1.Text = ""
    txtHo1.Enabled = False
    txtHo2.Text = ""
    txtVe1.Text = ""
    txtVe1.Enabled = False
    txtVe2.Text = ""

    btLi.Enabled = False
    btLiS.Enabled = False
    btRe.Enabled = False
    btReS.Enabled = False
    btUn.Enabled = False
    btUnS.Enabled = False
    btHo.Enabled = False
    btHoS.Enabled = False
    btVe.Enabled = False
    btVeS.Enabled = False

    txtPoint1.Text = ""

  End Sub

  ''' <summary>
  ''' The dialog is handed the current category and subcategory. On OK its two result values are
  ''' copied into txtTrans1/txtTrans2, and the Using block disposes the form afterwards.
  ''' </summary>
  Public Function GetLIB() As Boolean

    Using f_frmLib As New frmLib()
    f_frmLib.SCategory = Category
    f_frmLib.SSubCategory = SubCategory
    f_frmLib.ShowDialog()

    If f_frmLib.DialogResult = System.Windows.Forms.DialogResult.OK Then
      txtTrans1.Text = f_frmLib.txtTrans1
      txtTrans2.Text = f_frmLib.txtTrans2
      Return True
    Else
      Return False
    End If
    End Using

  End Function


  Private Function GetBlock() As Boolean

    Dim f_frmLib = New frmLib()
    f_frmLib.BlockSelect()

    If f_frmLib.DialogResult = System.Windows.Forms.DialogResult.OK Then
      txtTrans1.Text = f_frmLib.txtTrans1
      txtTrans2.Text = f_frmLib.txtTrans2
      Return True
    Else
      Return False
    End If

  End Function


  ''' <summary>
  ''' Each side button follows the same order: btnToggle_Click with no sender, then the library
  ''' dialog, and only on OK the matching Exec* method reads txtTrans1/txtTrans2.
  ''' </summary>
  Private Sub btOb_Click(sender As Object, e As EventArgs)

    btnToggle_Click(Nothing, Nothing)
    If GetLIB() Then
      ExecOb()
    End If

  End Sub

  Private Sub btLi_Click(sender As Object, e As EventArgs)

    btnToggle_Click(Nothing, Nothing)
    If GetLIB() Then
      ExecLi()
    End If

  End Sub

  Private Sub btRe_Click(sender As Object, e As EventArgs)

    btnToggle_Click(Nothing, Nothing)
    If GetLIB() Then
      ExecRe()
    End If

  End Sub

  Private Sub btUn_Click(sender As Object, e As EventArgs)

    btnToggle_Click(Nothing, Nothing)
    If GetLIB() Then
      ExecUn()
    End If

  End Sub

  Private Sub btHo_Click(sender As Object, e As EventArgs)

    btnToggle_Click(Nothing, Nothing)
    If GetLIB() Then
      ExecHo()
    End If

  End Sub

  Private Sub btVe_Click(sender As Object, e As EventArgs)

    btnToggle_Click(Nothing, Nothing)
    If GetLIB() Then
      ExecVe()
    End If

  End Sub

  ''' <summary>
  ''' Only ever enables the draw button; it never disables it.
  ''' </summary>
  Private Sub Check_BtnOkLay()

    If TextBoxLay1.Text <> "" Then btDraw.Enabled = True

  End Sub


  ''' <summary>
  ''' Enables drawing only when the count reaches exactly 7: six enabled side fields plus one filled
  ''' point or layer entry. For example, if both divisions are "1", CheckTeilung enables the hidden
  ''' txtHo1 and txtVe1, and nothing is subtracted. Filling top, left, right and bottom plus
  ''' txtPoint1 = "1" then gives 4 + 2 + 1 = 7.
  ''' </summary>
  Private Sub Check_BtnOk()

    ' Prüfung, ob die Felder mit Blockdaten gefüllt sind
    ' wenn ja, dann ist BtnOK.enabled = True
    CheckTeilung()

    Dim Count As Integer = 0

    If txtOb1.Enabled = True Then Count += 1
    If txtLi1.Enabled = True Then Count += 1
    If txtRe1.Enabled = True Then Count += 1
    If txtUn1.Enabled = True Then Count += 1
    If txtHo1.Enabled = True Then Count += 1
    If txtVe1.Enabled = True Then Count += 1

    ' A division count above 1 needs its divider block filled; an empty divider takes one off the
    ' count, so the total cannot reach 7.
    If txtHo2.Text = "" And txtTeilungV.Text <> "1" Then Count -= 1
    If txtVe2.Text = "" And txtTeilungH.Text <> "1" Then Count -= 1

    ' Tab 0 needs a point flag of "1"; any other tab needs at least one layer text.
    If TabControl1.SelectedIndex = 0 Then
      If txtPoint1.Text = "1" Or txtPoint2.Text = "1" Then Count += 1
    Else
      If TextBoxLay1.Text <> "" Or TextBoxLay2.Text <> "" Or TextBoxLay3.Text <> "" Or TextBoxLay4.Text <> "" Or TextBoxLay5.Text <> "" Or TextBoxLay6.Text <> "" Then Count += 1

    End If

    If Count = 7 Then
      btDraw.Enabled = True
      btnScriptSave.Enabled = True
    Else
      btDraw.Enabled = False
      btnScriptSave.Enabled = False
    End If

  End Sub


  ''' <summary>
  ''' Returns the smallest total profile width (H = True) or height (H = False) for the current
  ''' division counts. It returns 0 when the parameters cannot be read or a division box is not a
  ''' number.
  ''' </summary>
  Private Function CalcPrfSum(H As Boolean) As Double

    If Not Read_Param() Then
      Return 0.0
    End If

    Dim UR, UR2, MR, MR2, [OR], OR2 As Integer
    Dim Ri1 As Double
    Dim Ri2 As Double
    Dim Ri3 As Double
    Dim Ri4 As Double
    Dim Ri5 As Double
    Dim Ri6 As Double
    Dim Wert As Double

    [OR] = 0
    OR2 = 0

    UR = Convert.ToInt16(Par(1))
    UR2 = Convert.ToInt16(Par(19))
    MR = Convert.ToInt16(Par(37))
    MR2 = Convert.ToInt16(Par(55))
    ' The two optional profiles may be blank and then stay 0, which leaves Ri5/Ri6 at 0 so divider
    ' profiles add nothing.
    If Par(73) <> "" Then [OR] = Convert.ToInt16(Par(73))
    If Par(91) <> "" Then OR2 = Convert.ToInt16(Par(91))

    ' Each profile picks one of two adjacent parameter slots depending on whether its type value
    ' is below 5.
    If UR < 5 Then
      Ri1 = Convert.ToDouble(Par(6))
    Else
      Ri1 = Convert.ToDouble(Par(5))
    End If
    If UR2 < 5 Then
      Ri2 = Convert.ToDouble(Par(24))
    Else
      Ri2 = Convert.ToDouble(Par(23))
    End If
    If MR < 5 Then
      Ri3 = Convert.ToDouble(Par(42))
    Else
      Ri3 = Convert.ToDouble(Par(41))
    End If
    If MR2 < 5 Then
      Ri4 = Convert.ToDouble(Par(60))
    Else
      Ri4 = Convert.ToDouble(Par(59))
    End If
    If [OR] > 0 Then
      If [OR] < 5 Then
        Ri5 = Convert.ToDouble(Par(78))
      Else
        Ri5 = Convert.ToDouble(Par(77))
      End If
    End If
    If OR2 > 0 Then
      If OR2 < 5 Then
        Ri6 = Convert.ToDouble(Par(96))
      Else
        Ri6 = Convert.ToDouble(Par(95))
      End If
    End If

    Dim EF1, EF2 As Short
    If Not Short.TryParse(txtTeilungH.Text, EF1) OrElse Not Short.TryParse(txtTeilungV.Text, EF2) Then Return 0.0
    ' The number of divider profiles is one less than the number of fields. For example, with
    ' txtTeilungH = "3", EF1 = 2, so the width sum is 2 × Ri6 + Ri2 + Ri3.
    EF1 -= 1
    EF2 -= 1
    Wert = 0

    If H Then
      Wert = EF1 * Ri6 + Ri2 + Ri3
      Return Wert
    Else
      Wert = EF2 * Ri5 + Ri1 + Ri4
      Return Wert
    End If


  End Function


  ''' <summary>
  ''' If the entered width (H) or height is below the computed profile sum, the user is warned and
  ''' the box is raised to that sum. A sum of 0 means no usable parameters, so nothing is checked.
  ''' </summary>
  Private Sub CheckPrfSum(H As Boolean)

    Dim sHoehe, sBreite As Double
    If Not Double.TryParse(txtHoehe.Text, sHoehe) OrElse Not Double.TryParse(txtBreite.Text, sBreite) Then Exit Sub
    Dim Wert1, Wert2 As Double

    If H Then
      Wert2 = CalcPrfSum(True)
      If sBreite < Wert2 And Wert2 > 0 Then

        MsgBox(txMinWidth, vbCritical)
        sBreite = Wert2
        txtBreite.Text = Wert2.ToString
      End If
    Else
      Wert1 = CalcPrfSum(False)
      If sHoehe < Wert1 And Wert1 > 0 Then
        MsgBox(txMinHeight, vbCritical)
        sHoehe = Wert1
        txtHoehe.Text = Wert1.ToString
      End If
    End If

  End Sub

  Private Sub txtHoehe_LostFocus(sender As Object, e As EventArgs)

    CheckPrfSum(False)

  End Sub

  ''' <summary>
  ''' Keeps txtMassV as height divided by vertical division, e.g. 2000 / 2 = 1000. Empty boxes get
  ''' the defaults 2000 and 2; writing a default raises TextChanged again, which computes the same
  ''' result.
  ''' </summary>
  Private Sub txtHoehe_TextChanged(sender As Object, e As EventArgs)

    Dim sHoehe, sTeiler As Double
    Dim sMassV As Double

    If txtHoehe.Text = "" Then txtHoehe.Text = "2000"
    If txtTeilungV.Text = "" Then txtTeilungV.Text = "2"

    If Not Double.TryParse(txtHoehe.Text, sHoehe) OrElse Not Double.TryParse(txtTeilungV.Text, sTeiler) Then Exit Sub
    sMassV = sHoehe / sTeiler

    txtMassV.Text = sMassV.ToString

  End Sub

  ''' <summary>
  ''' Division counts below 1 are forced to 1 before the minimum height is checked and the draw
  ''' button state is recalculated.
  ''' </summary>
  Private Sub txtTeilungV_LostFocus(sender As Object, e As EventArgs)

    Dim sTeilungV As Double
    If Not Double.TryParse(txtTeilungV.Text, sTeilungV) Then Exit Sub

    If sTeilungV < 1 Then
      MsgBox(txSmallerThen1, vbCritical)
      sTeilungV = 1
      txtTeilungV.Text = "1"
    End If

    CheckPrfSum(False)
    Check_BtnOk()

  End Sub

  Private Sub txtTeilungV_TextChanged(sender As Object, e As EventArgs)

    Dim sHoehe, sTeiler As Double
    Dim sMassV As Double

    If txtHoehe.Text = "" Then txtHoehe.Text = "2000"
    If txtTeilungV.Text = "" Then txtTeilungV.Text = "2"

    If Not Double.TryParse(txtHoehe.Text, sHoehe) OrElse Not Double.TryParse(txtTeilungV.Text, sTeiler) Then Exit Sub
    sMassV = sHoehe / sTeiler

    txtMassV.Text = sMassV.ToString

  End Sub

  Private Sub txtBreite_LostFocus(sender As Object, e As EventArgs)
    CheckPrfSum(True)
  End Sub

  ''' <summary>
  ''' Horizontal twin of the height handler, with a default width of 1000: txtMassH = width /
  ''' horizontal division.
  ''' </summary>
  Private Sub txtBreite_TextChanged(sender As Object, e As EventArgs)

    Dim sBreite, sTeiler As Double
    Dim sMassH As Double

    If txtBreite.Text = "" Then txtBreite.Text = "1000"
    If txtTeilungH.Text = "" Then txtTeilungH.Text = "2"

    If Not Double.TryParse(txtBreite.Text, sBreite) OrElse Not Double.TryParse(txtTeilungH.Text, sTeiler) Then Exit Sub
    sMassH = sBreite / sTeiler

    txtMassH.Text = sMassH.ToString

  End Sub

  Private Sub txtTeilungH_LostFocus(sender As Object, e As EventArgs)
    Dim sTeilungH As Double
    If Not Double.TryParse(txtTeilungH.Text, sTeilungH) Then Exit Sub
    If sTeilungH < 1 Then
      MsgBox(txSmallerThen1, vbCritical)
      sTeilungH = 1
      txtTeilungH.Text = "1"
    End If

    CheckPrfSum(True)
    Check_BtnOk()
  End Sub

  Private Sub txtTeilungH_TextChanged(sender As Object, e As EventArgs)

    Dim sBreite, sTeiler As Double
    Dim sMassH As Double

    If txtBreite.Text = "" Then txtBreite.Text = "1000"
    If txtTeilungH.Text = "" Then txtTeilungH.Text = "2"

    If Not Double.TryParse(txtBreite.Text, sBreite) OrElse Not Double.TryParse(txtTeilungH.Text, sTeiler) Then Exit Sub
    sMassH = sBreite / sTeiler

    txtMassH.Text = sMassH.ToString

  End Sub

  ''' <summary>
  ''' When a division is "1", its divider field is hidden but enabled, so it still counts in
  ''' Check_BtnOk while its buttons stay off. Otherwise the field is shown, and it is enabled only
  ''' once a top block exists.
  ''' </summary>
  Private Sub CheckTeilung()

    If txtTeilungV.Text = "1" Then

      txtHo1.Enabled = True
      txtHo1.Visible = False
      btHo.Enabled = False
      btHoS.Enabled = False
    Else
      If txtOb1.Text <> "" Then
        txtHo1.BackColor = Color.White
        txtHo1.Enabled = True
      End If
      txtHo1.Visible = True
      btHo.Enabled = True
      btHoS.Enabled = True
    End If
    If txtTeilungH.Text = "1" Then
      txtVe1.Enabled = True
      txtVe1.Visible = False
      btVe.Enabled = False
      btVeS.Enabled = False
    Else
      If txtOb1.Text <> "" Then
        txtVe1.BackColor = Color.White
        txtVe1.Enabled = True
      End If
      txtVe1.Visible = True
      btVe.Enabled = True
      btVeS.Enabled = True
    End If
  End Sub

  ''' <summary>
  ''' Rows 1–5 store the picked block and unlock the next row. Row 6 only stores, and rows 7 and 8
  ''' do nothing. An empty txtTrans1 leaves every row unchanged.
  ''' </summary>
  Private Sub ExecLay(Row As Integer)
    If txtTrans1.Text <> "" Then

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
  ''' The top block seeds left, right and bottom with the same block if they are still disabled, so
  ''' one pick can fill the frame. The horizontal divider is only unlocked, not filled, and the
  ''' vertical divider is left to CheckTeilung.
  ''' </summary>
  Private Sub ExecOb()

    If txtTrans1.Text <> "" Then
      txtOb1.Text = txtTrans1.Text
      txtOb2.Text = txtTrans2.Text
      If txtLi1.Enabled = False Then
        txtLi1.Enabled = True
        btLi.Enabled = True
        btLiS.Enabled = True
        txtLi1.BackColor = Color.White
        txtLi1.Text = txtTrans1.Text
        txtLi2.Text = txtTrans2.Text
      End If
      If txtRe1.Enabled = False Then
        txtRe1.Enabled = True
        btRe.Enabled = True
        btReS.Enabled = True
        txtRe1.BackColor = Color.White
        txtRe1.Text = txtTrans1.Text
        txtRe2.Text = txtTrans2.Text
      End If
      If txtUn1.Enabled = False Then
        txtUn1.Enabled = True
        btUn.Enabled = True
        btUnS.Enabled = True
        txtUn1.BackColor = Color.White
        txtUn1.Text = txtTrans1.Text
        txtUn2.Text = txtTrans2.Text
      End If
      If txtHo1.Enabled = False Then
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
    Check_BtnOk()

  End Sub


  ''' <summary>
  ''' An empty pick clears the left side and disables it, which lowers the count in Check_BtnOk and
  ''' makes the next top pick reseed it.
  ''' </summary>
  Private Sub ExecLi()

    If txtTrans1.Text <> "" Then
      txtLi1.Text = txtTrans1.Text
      txtLi2.Text = txtTrans2.Text
    Else
      txtLi1.Text = ""
      txtLi2.Text = ""
      txtLi1.Enabled = False
      txtLi1.BackColor = Color.Yellow
    End If
    Check_BtnOk()

  End Sub


End Class
