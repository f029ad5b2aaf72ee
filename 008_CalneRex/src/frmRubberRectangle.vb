' Lets the user drag a rubber-band rectangle in screen coordinates, then closes and leaves the
' normalized result in _Rectangle. Mouse moves resize _Rectangle from the anchor to the cursor and
' redraw an inverted frame. A left-button release on the form marks a client-area selection.
' Escape, Enter or releasing any other button finish through Complete.
Imports System.Math

Public Class frmRubberRectangle
    Public _Rectangle As Rectangle

    Private _Selection As Rectangle = System.Drawing.Rectangle.Empty
    Private _anchor As Size
    Private txRubberLeftMouse As String ="Rubberband darf nur bei gedrückter linker Maustaste gestartet werden"

    Public ReadOnly Property Rectangle() As Rectangle
        Get
            ' Works on a copy, so the stored _Rectangle keeps its negative size while dragging;
            ' for example X=50, Width=-20 becomes X=30, Width=20.
            Dim r As Rectangle = _Rectangle
            With r
                ' Normalize Rectangle
                If .Width < 0 Then .X += .Width : .Width = -.Width
                If .Height < 0 Then .Y += .Height : .Height = -.Height
                Return r
            End With
        End Get
    End Property

    Private Function CheckRect()
        Dim rect As Rectangle = _Rectangle
        With rect
            ' L holds the bottom edge and B the left edge, despite their names; for example X=100,
            ' Width=-40 gives Right 60 < Left 100, so X becomes 60 and Width 40.
            Dim L As Double = .Bottom
            Dim T As Double = .Top
            Dim R As Double = .Right
            Dim B As Double = .Left
            If R < B Then .X = R
            If T > L Then .Y = L
            .Width = Abs(R - B)
            .Height = Abs(L - T)
            Return rect
        End With

    End Function

    Private Sub ctl_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Drawing a reversible frame again at the same place erases it, so this call removes the
        ' old frame and the call after the resize draws the new one.
        DrawRect()
        ' MousePosition is in screen coordinates, as DrawReversibleFrame expects; the size goes
        ' negative when dragging up or left.
        With MousePosition
            _Rectangle.Size = _
                 New Size(.X - _anchor.Width, .Y - _anchor.Height)
        End With
        DrawRect()

    End Sub

    Private Sub ctl_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        DrawRect()
        Dim c As Control = CType(sender, Control)
        RemoveHandler c.MouseMove, AddressOf ctl_MouseMove
        RemoveHandler c.MouseUp, AddressOf ctl_MouseUp
        Complete()
    End Sub

    Private Sub frmRubberRectangle_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        _Selection = Nothing
        _Rectangle = Nothing
        _anchor = Nothing


    End Sub

    Private Sub frmRubberRectangle_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Or e.KeyCode = Keys.Enter Then
            Complete()
        End If

    End Sub

    Private Sub frmRubberRectangle_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = MouseButtons.Left Then
            Start(sender, e)
        End If

    End Sub

    Private Sub frmRubberRectangle_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button = MouseButtons.Left Then
            If Not _Selection.IsEmpty Then
                Invalidate(_Selection)
            End If
            ' The Rectangle property has non-negative width and height, so the selection is
            ' converted from screen to client coordinates already normalized.
            _Selection = RectangleToClient(Rectangle)
            Invalidate(_Selection)
        Else
            Complete()
        End If

    End Sub
    Private Sub Complete()
        _Rectangle = CheckRect()
        ClearSelection()
        Me.Close()

    End Sub

    Private Sub ClearSelection()
        Invalidate(_Selection)
        _Selection = System.Drawing.Rectangle.Empty
    End Sub

    Private Sub DrawRect()
        ControlPaint.DrawReversibleFrame(_Rectangle, Color.Yellow, FrameStyle.Thick)
    End Sub
End Class
