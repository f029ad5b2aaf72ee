' Passes a document-collection notification from the host CAD application on to listeners of this
' user control as an event with no arguments.
Option Strict Off
Option Explicit On

Imports GrxCAD.Colors
Imports GrxCAD.DatabaseServices
Imports GrxCAD.EditorInput
Imports GrxCAD.Geometry

Imports GrxCAD.Runtime
Imports GrxCAD.GraphicsInterface

Imports GrxCAD.ApplicationServices

Imports a = TELVOVAN_Lib.Algorithm
Imports c = CalneRex.clsConstants
Imports e = TELVOVAN_Lib.Entity
Imports l = TELVOVAN_Lib.Layout
Imports p = CalneRex.clsPolyline
Imports s = CalneRex.Section
Imports t = TELVOVAN_Lib.Table
Imports u = TELVOVAN_Lib.UserInput


Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

#Region "Properties"

    ''' <summary>
    ''' Delegate type with no parameters, so handlers of this shape get no sender or document
    ''' details.
    ''' </summary>
    Public Delegate Sub DwgChangedEventHandler()

    ''' <summary>
    ''' Discards sender and the event arguments, so DwgChanged handlers cannot tell which document
    ''' was involved.
    ''' </summary>
    Private Sub cev_DrawingChanged(sender As Object, e As DocumentCollectionEventArgs)
        RaiseEvent DwgChanged()
    End Sub

#End Region

End Class
