Partial Public Class frmRubberRectangle

    ''' <summary>
    ''' Begins the rubber band at the mouse position; only the left button may start it. The
    ''' control's MouseMove then follows the mouse (ctl_MouseMove) and MouseUp completes it.
    ''' </summary>
    Public Sub Start(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then
            MsgBox(txRubberLeftMouse)
            Exit Sub
        End If
        Dim c As Control = CType(sender, Control)
        _anchor = New Size(MousePosition)
        _Rectangle = New Rectangle(MousePosition, Size.Empty)
        AddHandler c.MouseMove, AddressOf ctl_MouseMove
        AddHandler c.MouseUp, AddressOf ctl_MouseUp
        DrawRect()
    End Sub

End Class
