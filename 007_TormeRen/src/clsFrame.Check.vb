' Handles the input side of the frame control: toggle buttons, category choice saved under the
' current user's registry key, picks from the frmLib dialog copied into a chain of member fields,
' and width, height and division fields. A pick travels from frmLib through txtTrans1/txtTrans2
' into an Exec method, which fills its field and unlocks the next fields. ExecOb, ExecLi and focus
' loss on a division field end in Check_BtnOk, which enables drawing and script saving only when
' all seven conditions hold. Width and height edits recompute the size of one division at once; on
' focus loss they are checked against a minimum summed from Par values.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.BoundaryRepresentation

Partial Public Class clsFrame
   Inherits System.Windows.Forms.UserControl

   ''' <summary>
   ''' Two-state toggle: the image key and MRk move together, 1 to 2 and back. An image key other
   ''' than MR1.bmp or MR2.bmp leaves both unchanged.
   ''' </summary>
   Private Sub btPic8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPic8.Click
      If btPic8.ImageKey = "MR1.bmp" Then
         btPic8.ImageKey = "MR2.bmp"
         MRk = 2
      ElseIf btPic8.ImageKey = "MR2.bmp" Then
         btPic8.ImageKey = "MR1.bmp"
         MRk = 1
      End If
   End Sub


   ''' <summary>
   ''' Three-state cycle UR1, UR2, UR3, then back to UR1, with URk holding the matching number. An
   ''' unknown image key changes nothing.
   ''' </summary>
   Private Sub btPic9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPic9.Click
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
   ''' Keeps the two radio buttons opposite. Setting RadioButton2 raises its own handler, which sets
   ''' RadioButton1 to the state it already has, so no further events follow and the loop ends.
   ''' </summary>
   Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
      If RadioButton1.Checked Then RadioButton2.Checked = False Else RadioButton2.Checked = True
   End Sub

   Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
      If RadioButton2.Checked Then RadioButton1.Checked = False Else RadioButton1.Checked = True
   End Sub

   ''' <summary>
   ''' Shared by both check boxes, but only chkDimensions decides whether the radio buttons can be
   ''' used. Toggling chkMixed just re-applies the current chkDimensions state.
   ''' </summary>
   Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDimensions.CheckedChanged, chkMixed.CheckedChanged
      If chkDimensions.Checked Then
         RadioButton1.Enabled = True
         RadioButton2.Enabled = True
      Else
         RadioButton1.Enabled = False
         RadioButton2.Enabled = False
      End If
   End Sub

   'Frame Kombboxen werden bei Eingabe verdeckt
   Private Sub ComboBox1_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDown
      ' KeepFocus is raised only while the list is open and only when the panel is docked.
      ' DropDownClosed clears it under the same test, so both handlers must keep the same
      ' condition or the flag could stay set.
      If Not psFrame.Dock = eToolDockingStatus.Floating Then
         psFrame.KeepFocus = True
      End If
   End Sub
   Private Sub ComboBox1_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDownClosed
      If Not psFrame.Dock = eToolDockingStatus.Floating Then
         psFrame.KeepFocus = False
      End If
   End Sub
   Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
      ' Runs before the data set is loaded, so a missing set is ignored. Column 1 holds the text
      ' shown in the combo box and column 0 the key that is stored.
      If m_dts_Category Is Nothing Then Exit Sub
      If m_dts_Category.Tables(0).Rows.Count > 0 Then

         For i As Long = 0 To m_dts_Category.Tables(0).Rows.Count - 1
            Debug.Print(m_dts_Category.Tables(0).Rows(i)(1))
            ' The loop does not stop at the first match. If two rows show the same text, each
            ' match writes the registry again and the last one wins.
            If m_dts_Category.Tables(0).Rows(i).Item(1) = ComboBox1.SelectedItem Then
               Category = m_dts_Category.Tables(0).Rows(i).Item(0).ToString
               set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category", Category)
               ' SubCategory is written after Fill_SubCategory, so the value it holds once that
               ' call returns is the one saved.
               Fill_SubCategory(Category, SubCategory)
               set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory", SubCategory)
            End If
         Next

         ' Unless chkMixed is ticked, a category change clears every member field, so parts picked
         ' under the old category are not kept.
         If Not chkMixed.Checked Then Dialog_Reset()
      End If
   End Sub

   Private Sub ComboBox2_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.DropDown
      If Not psFrame.Dock = eToolDockingStatus.Floating Then
         psFrame.KeepFocus = True
      End If
   End Sub
   Private Sub ComboBox2_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.DropDownClosed
      If Not psFrame.Dock = eToolDockingStatus.Floating Then
         psFrame.KeepFocus = False
      End If
   End Sub
   Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
      If m_dts_SubCategory Is Nothing Then Exit Sub
      If m_dts_SubCategory.Tables(0).Rows.Count > 0 Then

         For i As Long = 0 To m_dts_SubCategory.Tables(0).Rows.Count - 1
            ' Same lookup as the category combo: the shown text is matched in column 1, the key in
            ' column 0 is saved, and a later duplicate overrides an earlier one.
            If m_dts_SubCategory.Tables(0).Rows(i).Item(1) = ComboBox2.SelectedItem Then
               SubCategory = m_dts_SubCategory.Tables(0).Rows(i).Item(0).ToString
               set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory", SubCategory)
            End If
         Next

         If Not chkMixed.Checked Then Dialog_Reset()
      End If
   End Sub

   ''' <summary>
   ''' Clears every member field and disables every field after txtOb1, along with their buttons.
   ''' txtOb1 and btOb are left usable, so filling restarts from ExecOb, which unlocks the rest
   ''' again.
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
   ''' Opens frmLib modally with the current Category and SubCategory. On OK it copies the two
   ''' results into txtTrans1/txtTrans2, where the Exec methods read them. The form is disposed in
   ''' both branches.
   ''' </summary>
   Public Function GetLIB() As Boolean
      Dim SpiraldrahtLIB As New frmLib
      SpiraldrahtLIB.SCategory = Category
      SpiraldrahtLIB.SSubCategory = SubCategory
      SpiraldrahtLIB.ShowDialog()
      If SpiraldrahtLIB.DialogResult = Windows.Forms.DialogResult.OK Then
         txtTrans1.Text = SpiraldrahtLIB.txtTrans1
         txtTrans2.Text = SpiraldrahtLIB.txtTrans2
         SpiraldrahtLIB.Dispose()
         Return True
      Else
         SpiraldrahtLIB.Dispose()
         Return False
      End If
   End Function

   ''' <summary>
   ''' Like GetLIB, but frmLib is not shown with ShowDialog; BlockSelect sets the result, which is
   ''' checked the same way.
   ''' </summary>
   Private Function GetBlock() As Boolean
      Dim SpiraldrahtLIB As New frmLib
      SpiraldrahtLIB.BlockSelect()
      If SpiraldrahtLIB.DialogResult = Windows.Forms.DialogResult.OK Then
         txtTrans1.Text = SpiraldrahtLIB.txtTrans1
         txtTrans2.Text = SpiraldrahtLIB.txtTrans2
         Return True
      Else
         Return False
      End If
   End Function

   Private Sub btOb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOb.Click
      ' btnToggle_Click runs with no sender or arguments before the dialog opens. The Exec step
      ' runs only when the dialog ends with OK.
      Call btnToggle_Click(Nothing, Nothing)
      If GetLIB() Then ExecOb()
   End Sub

   Private Sub btLi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLi.Click
      Call btnToggle_Click(Nothing, Nothing)
      If GetLIB() Then ExecLi()
   End Sub

   Private Sub btRe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRe.Click
      Call btnToggle_Click(Nothing, Nothing)
      If GetLIB() Then ExecRe()
   End Sub

   Private Sub btUn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUn.Click
      Call btnToggle_Click(Nothing, Nothing)
      If GetLIB() Then ExecUn()
   End Sub

   Private Sub btHo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHo.Click
      Call btnToggle_Click(Nothing, Nothing)
      If GetLIB() Then ExecHo()
   End Sub

   Private Sub btVe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVe.Click
      Call btnToggle_Click(Nothing, Nothing)
      If GetLIB() Then ExecVe()
   End Sub

   ''' <summary>
   ''' Only ever enables btDraw. Clearing TextBoxLay1 later does not disable it again.
   ''' </summary>
   Private Sub Check_BtnOkLay()
      If Not TextBoxLay1.Text = ("") Then btDraw.Enabled = True
   End Sub

   Private Sub Check_BtnOk()
      Dim iCounter As Integer

      ' CheckTeilung must run first: when a division count is "1" it marks txtHo1 or txtVe1 as
      ' enabled, so that member counts as done even though it is hidden.
      CheckTeilung()

      'Zählt ausgeführte Bedingungen
      iCounter = 0
      ' Each enabled field adds one, so six can come from the member fields.
      If txtOb1.Enabled = True Then iCounter += 1
      If txtLi1.Enabled = True Then iCounter += 1
      If txtRe1.Enabled = True Then iCounter += 1
      If txtUn1.Enabled = True Then iCounter += 1
      If txtHo1.Enabled = True Then iCounter += 1
      If txtVe1.Enabled = True Then iCounter += 1
      ' A middle member that is needed, because its division count is not "1", but has no second
      ' value takes one away again.
      If (txtHo2.Text = "" And txtTeilungV.Text <> "1") Then iCounter -= 1
      If (txtVe2.Text = "" And txtTeilungH.Text <> "1") Then iCounter -= 1
      ' One more point comes from the active tab: tab 0 needs a "1" in either point box, the other
      ' tab needs any filled layer box. Example: six enabled fields, txtHo2 and txtVe2 filled and
      ' txtPoint1 "1" give 7; an empty txtVe2 with txtTeilungH "3" gives 6, which keeps both
      ' buttons off.
      If TabControl1.SelectedIndex = 0 Then
         If txtPoint1.Text = "1" Or txtPoint2.Text = "1" Then iCounter += 1
      Else
         If Not TextBoxLay1.Text = ("") Or Not TextBoxLay2.Text = ("") Or Not TextBoxLay3.Text = ("") Or Not TextBoxLay4.Text = ("") Or Not TextBoxLay5.Text = ("") Or Not TextBoxLay6.Text = ("") Then iCounter += 1
      End If

      'Prüft ob alle Bedingungen erfüllt sind
      If iCounter = 7 Then
         btDraw.Enabled = True
         btnScriptSave.Enabled = True
      Else
         btDraw.Enabled = False
         btnScriptSave.Enabled = False
      End If
   End Sub

   ''' <summary>
   ''' Returns the smallest total profile width (H True) or height (H False), or 0 when the
   ''' parameters cannot be read or a division box does not parse. Callers treat 0 as no limit.
   ''' </summary>
   Private Function CalcPrfSum(ByVal H As Boolean) As Double
      Dim Hcount As Integer
      Dim Hmat3 As Double
      Dim lMat2 As Integer
      Dim Vmat1 As Double
      Dim lMat1 As Integer
      Dim mat1 As Double
      Dim Hcount2 As Integer
      Dim FSum As Double
      Dim Hmat1 As Double
      Dim HL, VL As Short
      Dim Vcount As Integer
      Dim Vmat2 As Double
      Dim lMat3 As Integer
      Dim mat3 As Double

      If Not (Read_Param()) Then Return 0

      Hcount = 0
      lMat3 = 0
      ' Par is read in blocks of 18 starting at 1, 19, 37, 55, 73 and 91. The first entry of each
      ' block is a type code; codes below 5 take the entry five places on, other codes take the
      ' entry four places on. Example: Par(1) = "3" picks Par(6), Par(1) = "7" picks Par(5).
      lMat1 = System.Convert.ToInt16(Par(1))
      lMat2 = System.Convert.ToInt16(Par(19))
      Hcount2 = System.Convert.ToInt16(Par(37))
      Vcount = System.Convert.ToInt16(Par(55))
      ' These two blocks may be empty. Their count then stays 0, Hmat3 and mat3 stay 0 and add
      ' nothing to the sum.
      If Not Par(73) = "" Then Hcount = System.Convert.ToInt16(Par(73))
      If Not Par(91) = "" Then lMat3 = System.Convert.ToInt16(Par(91))

      If lMat1 < 5 Then
         mat1 = System.Convert.ToDouble(Par(6)) 'Lamie
      Else
         mat1 = System.Convert.ToDouble(Par(5)) 'Alu
      End If
      If lMat2 < 5 Then
         Vmat1 = System.Convert.ToDouble(Par(24)) 'Lamie
      Else
         Vmat1 = System.Convert.ToDouble(Par(23)) 'Alu
      End If
      If Hcount2 < 5 Then
         Hmat1 = System.Convert.ToDouble(Par(42)) 'Lamie
      Else
         Hmat1 = System.Convert.ToDouble(Par(41)) 'Alu
      End If
      If Vcount < 5 Then
         Vmat2 = System.Convert.ToDouble(Par(60)) 'Lamie
      Else
         Vmat2 = System.Convert.ToDouble(Par(59)) 'Alu
      End If
      'Mittelstreben
      If Hcount > 0 Then
         If Hcount < 5 Then
            Hmat3 = System.Convert.ToDouble(Par(78)) 'Lamie
         Else
            Hmat3 = System.Convert.ToDouble(Par(77)) 'Alu
         End If
      End If
      If lMat3 > 0 Then
         If lMat3 < 5 Then
            mat3 = System.Convert.ToDouble(Par(96)) 'Lamie
         Else
            mat3 = System.Convert.ToDouble(Par(95)) 'Alu
         End If
      End If

      ' The division count is rounded to a whole number; the count of middle members is one less
      ' than the divisions.
      Dim dTeilH, dTeilV As Double
      If Not Double.TryParse(txtTeilungH.Text, dTeilH) OrElse Not Double.TryParse(txtTeilungV.Text, dTeilV) Then Return 0
      ' Convert.ToInt16 on a Double rounds half to even, so 2.5 divisions become 2 and 3.5 become
      ' 4.
      HL = System.Convert.ToInt16(dTeilH) - 1
      VL = System.Convert.ToInt16(dTeilV) - 1
      FSum = 0

      ' Example for H True with txtTeilungH "3": HL = 2, so FSum = 2 * mat3 + Vmat1 + Hmat1. With
      ' txtTeilungH "1", HL = 0 and only the two outer values count.
      If H Then
         FSum = HL * mat3 + Vmat1 + Hmat1
         Return FSum
      Else
         FSum = VL * Hmat3 + mat1 + Vmat2
         Return FSum
      End If
   End Function

   Private Sub CheckPrfSum(ByVal H As Boolean)
      Dim lHoehe As Double
      Dim lBreite As Double
      Dim MinF As Double
      Dim lMinH As Double

      ' Works only when both size boxes parse; otherwise it does nothing.
      If Not Double.TryParse(txtHoehe.Text, lHoehe) OrElse Not Double.TryParse(txtBreite.Text, lBreite) Then Exit Sub

      If H Then
         MinF = CalcPrfSum(True)
         ' The MinF > 0 test keeps a failed calculation from resetting the width. Writing
         ' txtBreite.Text raises its TextChanged handler, which updates the division size.
         ' Assigning lBreite changes only the local copy.
         If lBreite < MinF And MinF > 0 Then
            MsgBox(txMinWidth, vbCritical)
            lBreite = MinF
            txtBreite.Text = MinF.ToString
         End If
      Else
         ' Same rule for the height: a result of 0 means no check, and the written text recomputes
         ' txtMassV through TextChanged.
         lMinH = CalcPrfSum(False)
         If lHoehe < lMinH And lMinH > 0 Then
            MsgBox(txMinHeight, vbCritical)
            lHoehe = lMinH
            txtHoehe.Text = lMinH.ToString
         End If
      End If
   End Sub

   Private Sub txtHoehe_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHoehe.LostFocus
      CheckPrfSum(False)
   End Sub
   ''' <summary>
   ''' Puts defaults back into empty boxes. Those assignments raise TextChanged again, and the inner
   ''' call works out the size, so the box never stays empty. Example: height 2000 with 2 divisions
   ''' gives 1000 in txtMassV.
   ''' </summary>
   Private Sub txtHoehe_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHoehe.TextChanged
      Dim lHoehe As Double
      Dim lMass As Double
      Dim lTeilung As Double
      If txtHoehe.Text = "" Then txtHoehe.Text = "2000"
      If txtTeilungV.Text = "" Then txtTeilungV.Text = "2"
      If Not Double.TryParse(txtHoehe.Text, lHoehe) Then Exit Sub
      If Not Double.TryParse(txtTeilungV.Text, lTeilung) Then Exit Sub
      lMass = lHoehe / lTeilung
      txtMassV.Text = lMass.ToString
   End Sub

   ''' <summary>
   ''' A count below 1, for example 0.5, is reported and set to "1". Text that does not parse skips
   ''' the minimum check and Check_BtnOk entirely.
   ''' </summary>
   Private Sub txtTeilungV_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTeilungV.LostFocus
      Dim Teilung As Double
      If Not Double.TryParse(txtTeilungV.Text, Teilung) Then Exit Sub
      If Teilung < 1 Then
         MsgBox(txSmallerThen1, vbCritical)
         Teilung = 1
         txtTeilungV.Text = "1"
      End If
      ' A new vertical count changes how many middle members go into the height sum, so the height
      ' is checked again before the buttons are updated.
      CheckPrfSum(False)  'Check profilsumme-höhe
      Check_BtnOk()
   End Sub

   ''' <summary>
   ''' Same calculation as txtHoehe_TextChanged, so txtMassV follows whichever of the two boxes
   ''' changes.
   ''' </summary>
   Private Sub txtTeilungV_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTeilungV.TextChanged
      Dim lHoehe As Double
      Dim lMass As Double
      Dim lTeilung As Double
      If txtHoehe.Text = "" Then txtHoehe.Text = "2000"
      If txtTeilungV.Text = "" Then txtTeilungV.Text = "2"
      If Not Double.TryParse(txtHoehe.Text, lHoehe) Then Exit Sub
      If Not Double.TryParse(txtTeilungV.Text, lTeilung) Then Exit Sub
      lMass = lHoehe / lTeilung
      txtMassV.Text = lMass.ToString
   End Sub

   Private Sub txtBreite_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBreite.LostFocus
      CheckPrfSum(True)
   End Sub
   ''' <summary>
   ''' Width counterpart of the height handler. The default is 1000 with 2 divisions, giving 500 in
   ''' txtMassH.
   ''' </summary>
   Private Sub txtBreite_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBreite.TextChanged
      Dim lBreite As Double
      Dim lMass As Double
      Dim lTeilung As Double
      If txtBreite.Text = "" Then txtBreite.Text = "1000"
      If txtTeilungH.Text = "" Then txtTeilungH.Text = "2"
      If Not Double.TryParse(txtBreite.Text, lBreite) Then Exit Sub
      If Not Double.TryParse(txtTeilungH.Text, lTeilung) Then Exit Sub
      lMass = lBreite / lTeilung
      txtMassH.Text = lMass.ToString
   End Sub

   ''' <summary>
   ''' Same clamping as txtTeilungV_LostFocus, but it checks the width sum, because this count sets
   ''' HL in CalcPrfSum.
   ''' </summary>
   Private Sub txtTeilungH_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTeilungH.LostFocus
      Dim Teilung As Double
      If Not Double.TryParse(txtTeilungH.Text, Teilung) Then Exit Sub
      If Teilung < 1 Then
         MsgBox(txSmallerThen1, vbCritical)
         Teilung = 1
         txtTeilungH.Text = "1"
      End If
      CheckPrfSum(True)
      Check_BtnOk()
   End Sub

   Private Sub txtTeilungH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTeilungH.TextChanged
      Dim lBreite As Double
      Dim lMass As Double
      Dim lTeilung As Double
      If txtBreite.Text = "" Then txtBreite.Text = "1000"
      If txtTeilungH.Text = "" Then txtTeilungH.Text = "2"
      If Not Double.TryParse(txtBreite.Text, lBreite) Then Exit Sub
      If Not Double.TryParse(txtTeilungH.Text, lTeilung) Then Exit Sub
      lMass = lBreite / lTeilung
      txtMassH.Text = lMass.ToString
   End Sub

   ''' <summary>
   ''' A count of exactly "1" hides the matching middle-member field but marks it enabled, so
   ''' Check_BtnOk still counts it. Any other text shows the field. It is enabled and turned white
   ''' only once txtOb1 has a value.
   ''' </summary>
   Private Sub CheckTeilung()

      If txtTeilungV.Text = "1" Then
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
      If txtTeilungH.Text = "1" Then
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

   ''' <summary>
   ''' Stores the current pick in row Row and unlocks the next row's field and buttons, so rows fill
   ''' in order 1 to 6. Row 6 unlocks nothing; rows 7 and 8 change nothing. An empty pick leaves
   ''' every row as it is.
   ''' </summary>
   Private Sub ExecLay(ByVal Row As Integer)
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
   ''' A pick for Ob is copied into each of Li, Re and Un that is still disabled and unlocks it, so
   ''' the first Ob pick after Dialog_Reset fills all three. Fields that are already enabled keep
   ''' their own picks. Ho is unlocked and whitened but gets no value.
   ''' </summary>
   Private Sub ExecOb()
      Dim Color As Color
      If Not txtTrans1.Text = "" Then
         txtOb1.Text = txtTrans1.Text
         txtOb2.Text = txtTrans2.Text
         If Not txtLi1.Enabled Then
            txtLi1.Enabled = True
            btLi.Enabled = True
            btLiS.Enabled = True
            txtLi1.BackColor = Color.White
            txtLi1.Text = txtTrans1.Text
            txtLi2.Text = txtTrans2.Text

         End If
         If Not txtRe1.Enabled Then
            txtRe1.Enabled = True
            btRe.Enabled = True
            btReS.Enabled = True
            txtRe1.BackColor = Color.White
            txtRe1.Text = txtTrans1.Text
            txtRe2.Text = txtTrans2.Text
         End If
         If Not txtUn1.Enabled Then
            txtUn1.Enabled = True
            btUn.Enabled = True
            btUnS.Enabled = True
            txtUn1.BackColor = Color.White
            txtUn1.Text = txtTrans1.Text
            txtUn2.Text = txtTrans2.Text
         End If
         If Not txtHo1.Enabled Then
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
   ''' A pick replaces the Li values. An empty pick clears and disables txtLi1, so Check_BtnOk
   ''' counts one condition fewer and the draw button turns off.
   ''' </summary>
   Private Sub ExecLi()
      Dim Color As Color
      If Not txtTrans1.Text = "" Then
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
