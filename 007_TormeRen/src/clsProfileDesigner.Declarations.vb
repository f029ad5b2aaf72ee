' Declares fields whose events this user control handles through WithEvents.
Imports System.Math
Imports System.Data.OleDb

Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl


    Public WithEvents cev As CADEvents
    Private WithEvents ClsFunc As clsBore

End Class
