' Forwards the DrawingChanged notification from the cev field to this control's DwgChanged event,
' dropping the document collection arguments.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.DatabaseServices
Imports Bricscad.Runtime

Imports TELVOVAN_Lib
Imports TELVOVAN_Lib.LibApplication
Imports TELVOVAN_Lib.LibEnvironment
Imports TELVOVAN_Lib.LibMath
Imports System.Windows.Forms
Imports TELVOVAN_Lib.Entity

Partial Public Class clsSection
    Inherits UserControl

    ''' <summary>
    ''' Takes no parameters, so subscribers learn only that a drawing change happened, not which
    ''' document.
    ''' </summary>
    Public Delegate Sub DwgChangedEventHandler()

    Private Sub cev_DrawingChanged(sender As Object, e As DocumentCollectionEventArgs) Handles cev.DrawingChanged
        RaiseEvent DwgChanged()
    End Sub

End Class
