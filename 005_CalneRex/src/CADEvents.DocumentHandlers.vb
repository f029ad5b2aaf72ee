Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput

Partial Public Class CADEvents

    ''' <summary>
    ''' Attaches to the active drawing the forwarders that StopDocumentHandlers detaches. They are
    ''' detached first, so a drawing activated again is not hooked twice. With no active drawing
    ''' nothing is attached and Started stays as it is.
    ''' </summary>
    Public Sub AddDocumentHandlers()
        Dim d As Document = Application.DocumentManager.MdiActiveDocument
        If d Is Nothing Then Exit Sub
        StopDocumentHandlers()
        AddHandler Application.DocumentManager.DocumentActivated, AddressOf DocumentAc
        AddHandler Application.DocumentManager.DocumentLockModeChanged, AddressOf LockModeCh
        AddHandler d.Database.SystemVariableChanged, AddressOf VariableCh
        AddHandler d.ImpliedSelectionChanged, AddressOf SelectionCh
        AddHandler d.Database.ObjectModified, AddressOf ObjectMod
        AddHandler d.Database.ObjectAppended, AddressOf ObjectAdd
        AddHandler d.Database.ObjectErased, AddressOf ObjectDel
        AddHandler d.Editor.PointMonitor, AddressOf PointMonitorCh
        AddHandler d.CommandWillStart, AddressOf CmdWillStart
        AddHandler d.CommandEnded, AddressOf CmdEnded
        AddHandler LayoutManager.Current.LayoutSwitched, AddressOf LayoutSw
        Started = True
    End Sub

    ''' <summary>
    ''' Detaches the per-document forwarders from the active drawing; failures are swallowed. The
    ''' handlers of BaseEvents stay attached.
    ''' </summary>
    Public Sub StopDocumentHandlers()
        Try
            Dim d As Document = Application.DocumentManager.MdiActiveDocument
            If d Is Nothing Then Exit Sub
            RemoveHandler Application.DocumentManager.DocumentActivated, AddressOf DocumentAc
            RemoveHandler Application.DocumentManager.DocumentLockModeChanged, AddressOf LockModeCh
            RemoveHandler d.Database.SystemVariableChanged, AddressOf VariableCh
            RemoveHandler d.ImpliedSelectionChanged, AddressOf SelectionCh
            RemoveHandler d.Database.ObjectModified, AddressOf ObjectMod
            RemoveHandler d.Database.ObjectAppended, AddressOf ObjectAdd
            RemoveHandler d.Database.ObjectErased, AddressOf ObjectDel
            RemoveHandler d.Editor.PointMonitor, AddressOf PointMonitorCh
            RemoveHandler d.CommandWillStart, AddressOf CmdWillStart
            RemoveHandler d.CommandEnded, AddressOf CmdEnded
            RemoveHandler LayoutManager.Current.LayoutSwitched, AddressOf LayoutSw
        Catch ex As System.Exception
        End Try
    End Sub

End Class
