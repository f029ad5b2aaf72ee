' Four entry points that differ only in the code written to the shared field stufe ("o1", "o2",
' "u1", "u2") before each calls MaterialKopfN(False); any run-time error is shown in a critical,
' system-modal message box titled with that entry point's name and then cleared, so the caller
' never sees it.
Partial Public Class clsScrewdesigner
	Inherits System.Windows.Forms.UserControl


    Public Sub Material_S_o1N()

        On Error GoTo ErrorHandler

        ' The field is set before the call because the argument is always False, so stufe is the
        ' only value that tells the four calls apart.
        stufe = "o1"
        Call MaterialKopfN(False)
' Successful runs also fall through to this label; Err.Number is then 0, so no box appears.
ErrorHandler:
        If Err.Number = 0 Then
        Else
            MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txScrewdesigner & " - Material_S_o1N")
            Err.Clear()
        End If
    End Sub
    Public Sub Material_S_o2N()

        On Error GoTo ErrorHandler

        stufe = "o2"
        Call MaterialKopfN(False)
ErrorHandler:
        If Err.Number = 0 Then
        Else
            MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txScrewdesigner & " - Material_S_o2N")
            Err.Clear()
        End If
    End Sub
    Public Sub Material_S_u1N()

        On Error GoTo ErrorHandler

        stufe = "u1"
        Call MaterialKopfN(False)
ErrorHandler:
        If Err.Number = 0 Then
        Else
            MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txScrewdesigner & " -  Material_S_u1N")
            Err.Clear()
        End If
    End Sub
    Public Sub Material_S_u2N()

        On Error GoTo ErrorHandler

        stufe = "u2"
        Call MaterialKopfN(False)
ErrorHandler:
        If Err.Number = 0 Then
        Else
            MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txScrewdesigner & " - Material_S_u2N")
            Err.Clear()
        End If
    End Sub


End Class
