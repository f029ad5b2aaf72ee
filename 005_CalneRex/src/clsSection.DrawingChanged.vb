Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.DatabaseServices
Imports telvovan = TELVOVAN_Lib

Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Takes no parameters, so listeners learn only that a change happened, not which document
    ''' changed.
    ''' </summary>
    Public Delegate Sub DwgChangedEventHandler()

    ''' <summary>
    ''' Re-raises cev's DrawingChanged as DwgChanged and drops sender and event args, so subscribers
    ''' need no ZwCAD types.
    ''' </summary>
    Private Sub cev_DrawingChanged(sender As Object, e As ZwSoft.ZwCAD.ApplicationServices.DocumentCollectionEventArgs) Handles cev.DrawingChanged
        ' RaiseEvent does nothing when no handler is attached.
        RaiseEvent DwgChanged()
    End Sub

End Class
