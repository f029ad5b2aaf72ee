' Four public routines each store a fixed code ("o1", "o2", "u1" or "u2") in the shared field
' stufe and then call MaterialKopfN(False), which can read the code from stufe. The field must be
' set before that call. Any runtime error goes to a handler that shows its number and description
' in a system-modal critical message box, titled with txScrewdesigner and the routine's name, and
' then clears it.
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    Public Sub Material_S_o1N()
        On Error GoTo Err_Renamed
        ' Set before the call so that MaterialKopfN sees this routine's code in the shared field.
        stufe = "o1"
        MaterialKopfN(False)
' A normal run also falls through to this label, but Err.Number is then 0, so no message appears.
Err_Renamed:
        If Err.Number <> 0 Then
            MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Material_S_o1N")
            ' Clearing the error means no error is left behind for the caller.
            Err.Clear()
        End If

    End Sub
    Public Sub Material_S_o2N()
        On Error GoTo Err_Renamed
        stufe = "o2"
        MaterialKopfN(False)
Err_Renamed:
        If Err.Number <> 0 Then
            MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Material_S_o2N")
            Err.Clear()
        End If

    End Sub

    Public Sub Material_S_u1N()
        On Error GoTo Err_Renamed
        stufe = "u1"
        MaterialKopfN(False)
Err_Renamed:
        If Err.Number <> 0 Then
            MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " -  Material_S_u1N")
            Err.Clear()
        End If

    End Sub
    Public Sub Material_S_u2N()
        On Error GoTo Err_Renamed
        stufe = "u2"
        MaterialKopfN(False)
Err_Renamed:
        If Err.Number <> 0 Then
            MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Material_S_u2N")
            Err.Clear()
        End If

    End Sub

End Class
