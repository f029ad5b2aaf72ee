' Splits the semicolon-separated text in two sets of six text boxes into the 108 slots of Par, 18
' slots per box, and fills the Ho and Ve field pairs from the txtTrans1/txtTrans2 pair. Each btXxS
' click handler runs btnToggle_Click and AcFocus first, then calls its Exec routine only when
' GetBlock returns True. ExecHo and ExecVe finish with Check_BtnOk, so the OK button state follows
' the fields they change. Read_Param reports whether every slot received a non-empty value.
Partial Public Class clsFrame
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Ho takes the transfer values only when txtTrans1 is non-empty; otherwise both Ho boxes are
    ''' cleared, and txtHo1 is disabled and turned yellow.
    ''' </summary>
    Private Overloads Sub ExecHo()
        Dim c As Color

        If txtTrans1.Text <> "" Then
            txtHo1.Text = txtTrans1.Text
            txtHo2.Text = txtTrans2.Text
            txtHo1.Enabled = True
            txtHo1.BackColor = System.Drawing.Color.White
            ' Ve is seeded with the same transfer values only while it is still empty, so an
            ' existing Ve entry is kept.
            If txtVe1.Text = "" Then
                txtVe1.Enabled = True
                btVe.Enabled = True
                btVeS.Enabled = True
                txtVe1.BackColor = System.Drawing.Color.White
                txtVe1.Text = txtTrans1.Text
                txtVe2.Text = txtTrans2.Text
            End If
        Else
            txtHo1.Text = ""
            txtHo2.Text = ""
            txtHo1.Enabled = False
            txtHo1.BackColor = System.Drawing.Color.Yellow
        End If
        Check_BtnOk()
    End Sub

    ''' <summary>
    ''' Same fill-or-clear rule as ExecHo, applied to the Ve boxes only, leaving Ho untouched.
    ''' </summary>
    Private Overloads Sub ExecVe()
        Dim c As Color

        If txtTrans1.Text <> "" Then
            txtVe1.Text = txtTrans1.Text
            txtVe2.Text = txtTrans2.Text
            txtVe1.Enabled = True
            txtVe1.BackColor = System.Drawing.Color.White
        Else
            txtVe1.Text = ""
            txtVe2.Text = ""
            txtVe1.Enabled = False
            txtVe1.BackColor = System.Drawing.Color.Yellow
        End If
        Check_BtnOk()
    End Sub

    Private Sub btObS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btObS.Click
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() Then ExecOb()
    End Sub

    Private Sub btLiS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLiS.Click
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() Then ExecLi()
    End Sub

    Private Sub btReS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReS.Click
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() Then ExecRe()
    End Sub

    Private Sub btUnS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUnS.Click
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() Then ExecUn()
    End Sub

    Private Sub btHoS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHoS.Click
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() Then ExecHo()
    End Sub

    Private Sub btVeS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVeS.Click
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() Then ExecVe()
    End Sub

    Private Sub Read_ParamLay()
        Dim pa As String = ""
        Dim pb As String = ""
        Dim k As Integer = 0

        ' Boxes map to slot ranges 1-18, 19-36, 37-54, 55-72, 73-90 and 91-108; pa is reloaded at
        ' the start of each range.
        For k = 1 To 108
            If k = 1 Then pa = txt1b.Text
            If k = 19 Then pa = txt2b.Text
            If k = 37 Then pa = txt3b.Text
            If k = 55 Then pa = txt4b.Text
            If k = 73 Then pa = txt5b.Text
            If k = 91 Then pa = txt6b.Text
            If InStr(pa, ";") > 0 Then
                pb = Mid(pa, 1, InStr(pa, ";") - 1)
            Else
                pb = pa
            End If
            ' pa is shortened only while a ";" remains, so once the last field is reached it
            ' repeats. Example: "a;b" gives slot 1 = "a", then slots 2 to 18 all "b".
            If InStr(pa, ";") > 0 Then
                pa = Mid(pa, InStr(pa, ";") + 1)
            End If
            Par(k) = pb
        Next
    End Sub

    Private Function Read_Param() As Boolean
        Dim op As Boolean
        Dim k As Integer
        Dim pa As String = ""
        Dim pb As String = ""

        op = True
        For k = 1 To 108
            If k = 1 Then pa = txtOb2.Text
            If k = 19 Then pa = txtLi2.Text
            If k = 37 Then pa = txtRe2.Text
            If k = 55 Then pa = txtUn2.Text
            If k = 73 Then pa = txtHo2.Text
            If k = 91 Then pa = txtVe2.Text
            If InStr(pa, ";") > 0 Then
                pb = Mid(pa, 1, InStr(pa, ";") - 1)
            Else
                pb = pa
            End If
            If InStr(pa, ";") > 0 Then
                pa = Mid(pa, InStr(pa, ";") + 1)
            End If
            Par(k) = pb
            ' An empty piece, from an empty box, an empty field such as "a;;b", or a trailing ";",
            ' makes the result False, but every slot is still filled.
            If pb = "" Then
                op = False
            End If
        Next
        Read_Param = op
    End Function

End Class
