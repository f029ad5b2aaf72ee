' Designer-generated part of a Windows Forms user control that appears to manage layers. It
' declares the control's child controls as WithEvents fields: several tool strips with their
' buttons and separators, two tool strip containers, a tab page, and a data grid view with two
' text columns. It overrides Dispose so that the designer's component container is released before
' the base class cleans up. It also declares two public events for outside code to handle, plus
' two private fields, a mode number and a removal list.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsLayers
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base class still disposes the control even if disposing the
        ' component container throws.
        Try
            ' The container is released only on an explicit Dispose call (disposing is True), not
            ' during finalization, and only if it was ever created, because it stays Nothing when
            ' no designer component needed it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base UserControl releases the window handle and the child controls, so this call
            ' must run last and must always run.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls through Handles clauses, and Friend opens
    ''' them to other code in the same assembly.
    ''' </summary>
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton20 As System.Windows.Forms.ToolStripButton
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
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonOpenXml As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' DwgChanged uses an explicit delegate type, so every handler must match the signature of
    ''' DwgChangedEventHandler.
    ''' </summary>
    Public Event DwgChanged As DwgChangedEventHandler
    ''' <summary>
    ''' xMode holds 0 until something assigns it, so any code that reads it must treat 0 as the
    ''' starting mode.
    ''' </summary>
    Dim xMode As Integer

    ''' <summary>
    ''' RemoveList is Nothing until an ArrayList is assigned to it, so adding items before that
    ''' throws. Its items are stored as Object and must be cast when read.
    ''' </summary>
    Dim RemoveList As ArrayList

    ''' <summary>
    ''' SetLayername also uses an explicit delegate type, so subscribers must match the signature of
    ''' SetLayernameEventHandler.
    ''' </summary>
    Public Event SetLayername As SetLayernameEventHandler

End Class
