' Copies a block's parameter text, fetched by GetBlock, into one of six slots (Ob, Li, Re, Un, Ho,
' Ve) and splits slot strings into the shared Par array. Each selection button toggles the panel,
' focuses the drawing and calls its Exec routine only when GetBlock returns True. The Exec routine
' copies txtTrans1/txtTrans2 into the slot's two boxes, or clears the slot and marks it yellow
' when txtTrans1 is empty, then calls Check_BtnOk. Read_ParamLay and Read_Param fill Par(1..108)
' as six blocks of 18 semicolon-separated values.
Imports BricsCAD.DatabaseServices
Imports Bricscad.Runtime
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices

Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Public Class clsFrame
    Inherits System.Windows.Forms.UserControl

    Private Sub ExecRe()
        If txtTrans1.Text <> "" Then
            txtRe1.Text = txtTrans1.Text
            txtRe2.Text = txtTrans2.Text
        Else
            ' An empty transfer clears both boxes, but only the first box is disabled and turned
            ' yellow.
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
            ' A successful Ho pick also fills the Ve slot when Ve is still empty, re-enabling its
            ' box and both Ve buttons so Ve starts with the same block.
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

    ''' <summary>
    ''' GetBlock runs after the toggle and focus change. A False result exits before ExecOb, so the
    ''' slot keeps its previous contents.
    ''' </summary>
    Private Sub btObS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btObS.Click
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() = False Then Exit Sub
        ExecOb()
    End Sub

    Private Sub btLiS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLiS.Click
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() = False Then Exit Sub
        ExecLi()
    End Sub

    Private Sub btReS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReS.Click
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() = False Then Exit Sub
        ExecRe()

    End Sub
    Private Sub btUnS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUnS.Click
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() = False Then Exit Sub
        ExecUn()
    End Sub
    Private Sub btHoS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHoS.Click
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() = False Then Exit Sub
        ExecHo()
    End Sub

    Private Sub btVeS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVeS.Click
        btnToggle_Click(Nothing, Nothing)
        AcFocus()
        If GetBlock() = False Then Exit Sub
        ExecVe()
    End Sub
    Private Sub Read_ParamLay()
        Dim IT As Integer
        Dim SL As String = ""
        Dim STP As String = ""
        ' Each box feeds 18 consecutive entries: Par(1-18) come from txt1b, Par(19-36) from txt2b,
        ' and so on. SL is reloaded only at the first index of each block.
        For IT = 1 To 108
            If IT = 1 Then SL = txt1b.Text
            If IT = 19 Then SL = txt2b.Text
            If IT = 37 Then SL = txt3b.Text
            If IT = 55 Then SL = txt4b.Text
            If IT = 73 Then SL = txt5b.Text
            If IT = 91 Then SL = txt6b.Text
            If InStr(SL, ";") > 0 Then
                STP = Mid(SL, 1, InStr(SL, ";") - 1)
            Else
                STP = SL
            End If
            ' When no semicolon is left, SL is not shortened, so the last token fills the rest of
            ' the block. For example, "A;B" gives Par(1)="A" and Par(2..18)="B".
            If InStr(SL, ";") > 0 Then SL = Mid(SL, InStr(SL, ";") + 1)
            Par(IT) = STP
        Next
    End Sub

    Private Function Read_Param() As Boolean
        Dim IT As Integer
        Dim SL As String = ""
        Dim STP As String = ""
        Read_Param = True
        ' Same split as Read_ParamLay, but it reads the second box of each selected slot.
        For IT = 1 To 108
            If IT = 1 Then SL = txtOb2.Text
            If IT = 19 Then SL = txtLi2.Text
            If IT = 37 Then SL = txtRe2.Text
            If IT = 55 Then SL = txtUn2.Text
            If IT = 73 Then SL = txtHo2.Text
            If IT = 91 Then SL = txtVe2.Text
            If InStr(SL, ";") > 0 Then
                STP = Mid(SL, 1, InStr(SL, ";") - 1)
            Else
                STP = SL
            End If
            If InStr(SL, ";") > 0 Then SL = Mid(SL, InStr(SL, ";") + 1)
            Par(IT) = STP
            ' Any empty value makes the result False, yet the loop still fills all 108 entries.
            ' For example, "A;;B" gives Par(2)="" and "A;" leaves Par(2..18) empty, and either
            ' gives False, as does an empty box.
            If STP = "" Then Read_Param = False
        Next
    End Function

End Class
