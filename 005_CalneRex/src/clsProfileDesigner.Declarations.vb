' Holds two WithEvents references whose raised events Handles clauses in this user control can
' bind.
Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

    Public WithEvents cev As CADEvents

    Private WithEvents ClsFunc As clsBore

#End Region

End Class
