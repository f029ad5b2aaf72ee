' Declares the control's public events and the WithEvents fields whose events can be bound with
' Handles clauses elsewhere in the partial class.
Partial Public Class clsLayers
Inherits System.Windows.Forms.UserControl

#Region "CADEvents"

    Public Event DwgChanged As DwgChangedEventHandler

#End Region

#Region "ComboIcon"

    ''' <summary>
    ''' ComboIcon control
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents MyCombo As ComboIcon

#End Region

#Region "Timer"

    ''' <summary>
    ''' WithEvents timers start as Nothing, and any Handles-bound Tick handlers attach only once an
    ''' instance is assigned.
    ''' </summary>
    Private WithEvents Timer2 As System.Windows.Forms.Timer
    Private WithEvents Timer3 As System.Windows.Forms.Timer
    Private WithEvents Timer4 As System.Windows.Forms.Timer

#End Region

#Region "CAD Events"

    ''' <summary>
    ''' Autocad Events Objekt
    ''' </summary>
    ''' <remarks></remarks>
    Public WithEvents cev As CADEvents

#End Region

    Public Event SetLayername As SetLayernameEventHandler

End Class
