' Declares the controls and private state of a Windows Forms user control that shows a layer table
' grid and several tool strips of paired toggle buttons, backed by two image lists. Every control
' field is declared WithEvents, so methods of the class can bind handlers to it with Handles
' clauses. The private fields for mode, timing, a removal list and two fonts start at their
' default values. Dispose releases the component container before the base control tears itself
' down.
Imports TELVOVAN_Lib

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsLayers
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Container for components owned by the control; it may be Nothing, which is why Dispose
    ''' checks it before disposing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' A WithEvents field routes its control's events to any method that names it in a Handles
    ''' clause; assigning a new control to the field moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents ToolStripButton19 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripCmd3 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton26 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton24 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton27 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton28 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton29 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton25 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TabPageTable As System.Windows.Forms.TabPage
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewLayertable As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStripContainer2 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonLayOn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLayOff As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLayThaw As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLayFreeze As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLayLock As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLayUnlock As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLayPrintable As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLayUnprintable As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripContainer3 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' The L-suffixed buttons form a second set that matches the eight buttons of the strip above,
    ''' one for each of the same states.
    ''' </summary>
    Friend WithEvents ToolStripButtonLayOnL As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLayOffL As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLayThawL As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLayFreezeL As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLayLockL As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLayUnlockL As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLayPrintableL As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLayUnprintableL As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonFilter As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton30 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton21 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton23 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton22 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton31 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImageListLayerFunctions As System.Windows.Forms.ImageList
    Friend WithEvents ImageListLayerMenu As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonOpenXml As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Both integers read as 0 until assigned.
    ''' </summary>
    Private Greyone As Integer
    Private xMode As Integer

    ''' <summary>
    ''' ArrayList holds untyped Object items, so readers must cast each entry; the field is Nothing
    ''' until a list is created.
    ''' </summary>
    Private RemoveList As ArrayList
    ''' <summary>
    ''' Date fields start at Date.MinValue until assigned, so any real timestamp compares later than
    ''' them.
    ''' </summary>
    Private LastObjectChange As Date
    Private LastObjectModifiedHandler As Date

    ''' <summary>
    ''' Font objects hold GDI handles; both fields stay Nothing until assigned.
    ''' </summary>
    Private FontRegular As Font
    Private FontBold As Font

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes base disposal run even if disposing the components throws.
        Try
            ' disposing is False when called from the finalizer, where managed objects must not be
            ' touched, so components are released only on an explicit Dispose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
