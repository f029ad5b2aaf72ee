' Turns the six Ob, Li, Re, Un, Ho and Ve rows of the frame into semicolon-separated field
' strings, and flattens them into the shared Par array. Each "S" button calls btnToggle_Click and
' AcFocus and then asks GetBlock; only if that returns True does it call the matching Exec
' routine. That routine copies the txtTrans1/txtTrans2 pair into its row and then calls
' Check_BtnOk. Read_ParamLay and Read_Param each fill Par(1) to Par(108) as six consecutive blocks
' of 18 slots, one block per text box.
Partial Public Class clsFrame
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' If txtTrans1 is empty, the row is cleared, and only its first box is disabled and painted
    ''' yellow to flag the missing value.
    ''' </summary>
    Private Sub ExecRe()
        If txtTrans1.Text <> "" Then
            txtRe1.Text = txtTrans1.Text
            txtRe2.Text = txtTrans2.Text
        Else
            txtRe1.Text = ""
            txtRe2.Text = ""
            txtRe1.Enabled = False
            txtRe1.BackColor = Color.Yellow
        End If
        Check_BtnOk()
    End Sub

    Private Sub ExecUn()
        If txtTrans1.Text <> "" Then
            txtUn1.Text = txtTrans1.Text
            txtUn2.Text = txtTrans2.Text
        Else
            txtUn1.Text = ""
            txtUn2.Text = ""
            txtUn1.Enabled = False
            txtUn1.BackColor = Color.Yellow
        End If
        Check_BtnOk()
    End Sub

    Private Sub ExecHo()
        If txtTrans1.Text <> "" Then
            txtHo1.Text = txtTrans1.Text
            txtHo2.Text = txtTrans2.Text
            ' The Ve row is filled from the same source only while it is still empty, so an
            ' existing Ve value is kept.
            If txtVe1.Text = "" Then
                txtVe1.Enabled = True
                btVe.Enabled = True
                btVeS.Enabled = True
                txtVe1.BackColor = Color.White
                txtVe1.Text = txtTrans1.Text
                txtVe2.Text = txtTrans2.Text
            End If
        Else
            txtHo1.Text = ""
            txtHo2.Text = ""
            txtHo1.Enabled = False
            txtHo1.BackColor = Color.Yellow
        End If
        Check_BtnOk()
    End Sub

    Private Sub ExecVe()
        If txtTrans1.Text <> "" Then
            txtVe1.Text = txtTrans1.Text
            txtVe2.Text = txtTrans2.Text
        Else
            txtVe1.Text = ""
            txtVe2.Text = ""
            txtVe1.Enabled = False
            txtVe1.BackColor = Color.Yellow
        End If
        Check_BtnOk()
    End Sub

    Private Sub btObS_Click(sender As System.Object, e As System.EventArgs)
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        ' GetBlock returning False skips the copy, leaving the row and the OK button state
        ' unchanged.
        If GetBlock() Then ExecOb()
    End Sub

    Private Sub btLiS_Click(sender As System.Object, e As System.EventArgs)
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() Then ExecLi()
    End Sub

    Private Sub btReS_Click(sender As System.Object, e As System.EventArgs)
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() Then ExecRe()
    End Sub

    Private Sub btUnS_Click(sender As System.Object, e As System.EventArgs)
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() Then ExecUn()
    End Sub

    Private Sub btHoS_Click(sender As System.Object, e As System.EventArgs)
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() Then ExecHo()
    End Sub

    Private Sub btVeS_Click(sender As System.Object, e As System.EventArgs)
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() Then ExecVe()
    End Sub

    Private Sub Read_ParamLay()
        Dim Chaine$ = ""
        Dim Pff$ = ""
        ' Chaine$ is reloaded at slots 1, 19, 37, 55, 73 and 91, so each box supplies exactly 18
        ' slots and any fields past the 18th are dropped.
        For i As Integer = 1 To 108
            If i = 1 Then Chaine$ = txt1b.Text
            If i = 19 Then Chaine$ = txt2b.Text
            If i = 37 Then Chaine$ = txt3b.Text
            If i = 55 Then Chaine$ = txt4b.Text
            If i = 73 Then Chaine$ = txt5b.Text
            If i = 91 Then Chaine$ = txt6b.Text
            If InStr(Chaine$, ";") > 0 Then
                Pff$ = Mid(Chaine$, 1, InStr(Chaine$, ";") - 1)
            Else
                ' Once no semicolon is left, Chaine$ stays unchanged, so the last field repeats:
                ' "a;b" gives "a", then "b" in each of the other 17 slots.
                Pff$ = Chaine$
            End If
            If InStr(Chaine$, ";") > 0 Then
                Chaine$ = Mid(Chaine$, InStr(Chaine$, ";") + 1)
            End If
            Par(i) = Pff$
        Next
    End Sub

    ''' <summary>
    ''' Uses the same 18-slot split as Read_ParamLay, reading the second box of each row, and
    ''' returns True only if every one of the 108 slots is non-empty.
    ''' </summary>
    Private Function Read_Param() As Boolean
        Dim Chaine$ = ""
        Dim Pff$ = ""
        Read_Param = True
        For i As Integer = 1 To 108
            If i = 1 Then Chaine$ = txtOb2.Text
            If i = 19 Then Chaine$ = txtLi2.Text
            If i = 37 Then Chaine$ = txtRe2.Text
            If i = 55 Then Chaine$ = txtUn2.Text
            If i = 73 Then Chaine$ = txtHo2.Text
            If i = 91 Then Chaine$ = txtVe2.Text
            If InStr(Chaine$, ";") > 0 Then
                Pff$ = Mid(Chaine$, 1, InStr(Chaine$, ";") - 1)
            Else
                Pff$ = Chaine$
            End If
            If InStr(Chaine$, ";") > 0 Then
                Chaine$ = Mid(Chaine$, InStr(Chaine$, ";") + 1)
            End If
            Par(i) = Pff$
            ' An empty box, or a trailing or doubled semicolon such as "a;", produces an empty
            ' slot and makes the result False, but filling continues to slot 108.
            If Pff$ = "" Then Read_Param = False
        Next
    End Function

End Class
