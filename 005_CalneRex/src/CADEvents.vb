' Relays ZwCAD document, editor and database events to subscribers through this class's own
' events. BaseEvents hooks document activation and destruction on the document manager. Each
' activation runs AddDocumentHandlers and then raises DrawingChanged. Most other handlers re-raise
' the matching event with the same sender and arguments. A system variable change raises two
' events: VariableChanged with the raw arguments, then SysVarChanged with the name and the value
' read back from the application.
#Region "Imports"

Imports ZwSoft.ZwCAD
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Windows
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports Microsoft.Win32

#End Region

Partial Public Class CADEvents
    Public Started As Boolean = False
    ' Declare some variables for the event handlers
    Public Event DrawingChanged(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
    ''' <summary>
    ''' Events declared without an access modifier are Public in Visual Basic, so outside code can
    ''' handle these just like DrawingChanged.
    ''' </summary>
    Event LayoutSwitched(ByVal sender As Object, ByVal e As LayoutEventArgs)
    Event LockModeChanged(ByVal sender As Object, ByVal e As DocumentLockModeChangedEventArgs)
    Event DocumentActivated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
    Event VariableChanged(ByVal sender As Object, ByVal e As SystemVariableChangedEventArgs)
    Event SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
    Event ObjectModified(ByVal sender As Object, ByVal e As ObjectEventArgs)
    Event ObjectAdded(ByVal sender As Object, ByVal e As ObjectEventArgs)
    Event ObjectDeleted(ByVal sender As Object, ByVal e As ObjectErasedEventArgs)
    Event SysVarChanged(ByVal SysvarName As String, ByVal newVal As Object)
    Event PointMonitorChanged(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
    Event CommandWillStart(ByVal sender As Object, ByVal e As CommandEventArgs)
    Event CommandEnded(ByVal sender As Object, ByVal e As CommandEventArgs)

    ''' <summary>
    ''' Call this once to start the relay; each further call adds the same handlers again, so every
    ''' activation and destruction would be reported once more per call.
    ''' </summary>
    Public Sub BaseEvents()
        AddHandler Application.DocumentManager.DocumentActivated, AddressOf DrawingCh
        AddHandler Application.DocumentManager.DocumentDestroyed, AddressOf DocumentEnded
    End Sub

    Private Sub PointMonitorCh(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        RaiseEvent PointMonitorChanged(sender, e)
    End Sub

    Private Sub DrawingCh(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)

        ' AddDocumentHandlers runs on every activation, before DrawingChanged subscribers are
        ' notified.
        AddDocumentHandlers()
        RaiseEvent DrawingChanged(sender, e)
    End Sub

    Private Sub LayoutSw(ByVal sender As Object, ByVal e As LayoutEventArgs)

        RaiseEvent LayoutSwitched(sender, e)
    End Sub

    Private Sub LockModeCh(ByVal sender As Object, ByVal e As DocumentLockModeChangedEventArgs)

        RaiseEvent LockModeChanged(sender, e)
    End Sub

    Public Sub DocumentAc(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)

        RaiseEvent DocumentActivated(sender, e)
    End Sub

    Public Sub VariableCh(ByVal sender As Object, ByVal e As SystemVariableChangedEventArgs)

        RaiseEvent VariableChanged(sender, e)
        ' The value is read from the application when the change arrives, so SysVarChanged carries
        ' the variable's current value paired with its name.
        SysVarCh(e.Name, Application.GetSystemVariable(e.Name))
    End Sub

    Public Sub SysVarCh(ByVal SysvarName As String, ByVal newVal As Object)

        RaiseEvent SysVarChanged(SysvarName, newVal)
    End Sub

    Public Sub SelectionCh(ByVal sender As Object, ByVal e As EventArgs)

        RaiseEvent SelectionChanged(sender, e)
    End Sub

    Public Sub ObjectMod(ByVal sender As Object, ByVal e As ObjectEventArgs)

        RaiseEvent ObjectModified(sender, e)
    End Sub

    Public Sub ObjectAdd(ByVal sender As Object, ByVal e As ObjectEventArgs)

        RaiseEvent ObjectAdded(sender, e)
    End Sub

    Public Sub ObjectDel(ByVal sender As Object, ByVal e As ObjectErasedEventArgs)

        RaiseEvent ObjectDeleted(sender, e)
    End Sub

    Public Sub CmdWillStart(ByVal sender As Object, ByVal e As CommandEventArgs)

        RaiseEvent CommandWillStart(sender, e)
    End Sub

    Public Sub CmdEnded(ByVal sender As Object, ByVal e As CommandEventArgs)

        RaiseEvent CommandEnded(sender, e)
    End Sub

    Public Sub AppCmdEnded(ByVal sender As Object, ByVal e As CommandEventArgs)
        ' The command name is only written to debug output and is not passed on to subscribers.
        Dim sTemp As String = e.GlobalCommandName
        Debug.Print("AppCmdEnded: " & sTemp)
    End Sub

    Public Sub DocumentEnded(ByVal sender As Object, ByVal e As DocumentDestroyedEventArgs)

        Debug.Print("DocumentEnded")

        ' If no document is active after the destruction, DrawingChanged is raised so that
        ' subscribers can react to the empty state.
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then
            ' Für evtl Haupfenster
            RaiseEvent DrawingChanged(sender, Nothing)
        End If

    End Sub
End Class
