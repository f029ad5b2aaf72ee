' Relays BricsCAD application, document, database and editor events through one object as its own
' public events, so the rest of the program can subscribe here rather than to each drawing.
' BaseEvents hooks document activation and destruction on the document manager. Each activation
' re-attaches the per-document handlers through AddDocumentHandlers and then raises
' DrawingChanged. StopDocumentHandlers detaches the per-document handlers from whichever drawing
' is active when it is called. Most handlers print their name and re-raise their arguments
' unchanged.
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Bricscad
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices

Partial Public Class CADEvents
	Public Started As Boolean = False

	Public Sub New()
	End Sub

	''' <summary>
	''' DrawingClosed and DocumentEnded raise this with e set to Nothing, so subscribers must not
	''' assume e is present; only DrawingCh passes real activation arguments.
	''' </summary>
	Public Event DrawingChanged(sender As Object, e As DocumentCollectionEventArgs)
	Public Event LayoutSwitched(sender As Object, e As Object)
	Public Event LockModeChanged(sender As Object, e As DocumentLockModeChangedEventArgs)
	Public Event DocumentActivated(sender As Object, e As DocumentCollectionEventArgs)
	Public Event VariableChanged(sender As Object, e As Object)
	Public Event SelectionChanged(sender As Object, e As EventArgs)
	Public Event ObjectModified(sender As Object, e As ObjectEventArgs)
	Public Event ObjectAdded(sender As Object, e As ObjectEventArgs)
	Public Event ObjectDeleted(sender As Object, e As ObjectErasedEventArgs)
	''' <summary>
	''' Unlike the other events, this one carries a variable name and value instead of sender and
	''' args, and only SysVarCh raises it.
	''' </summary>
	Public Event SysVarChanged(ByVal SysvarName As String, ByVal newVal As Object)
	Public Event PointMonitorChanged(sender As Object, e As PointMonitorEventArgs)
	Public Event CommandWillStart(sender As Object, e As CommandEventArgs)
	Public Event CommandEnded(sender As Object, e As CommandEventArgs)

	''' <summary>
	''' Calling this twice attaches each manager handler twice, so every activation or destruction
	''' would then be relayed twice.
	''' </summary>
	Public Sub BaseEvents()
		AddHandler Application.DocumentManager.DocumentActivated, AddressOf DrawingCh
		AddHandler Application.DocumentManager.DocumentDestroyed, AddressOf DocumentEnded
	End Sub

	Public Sub StopDocumentHandlers()
		' Any exception during removal is swallowed, so a failure part-way through leaves the
		' remaining handlers attached.
		Try
			Dim d As Document = Application.DocumentManager.MdiActiveDocument
			' Database, editor and command handlers belong to a specific document, so with no
			' active drawing the method returns without detaching anything, including the two
			' manager-level handlers below.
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

		Catch ex As System.Exception
		End Try
	End Sub

	''' <summary>
	''' Lets a caller signal a closed drawing, using the same Nothing-argument shape as
	''' DocumentEnded.
	''' </summary>
	Public Sub DrawingClosed(sender As Object)
		RaiseEvent DrawingChanged(sender, Nothing)
	End Sub

	Private Sub PointMonitorCh(sender As Object, e As PointMonitorEventArgs)
		RaiseEvent PointMonitorChanged(sender, e)
	End Sub

	Private Sub DrawingCh(sender As Object, e As DocumentCollectionEventArgs)
		Debug.Print("DrawingCh")
		' Handlers are re-attached before DrawingChanged is raised, so subscribers reacting to the
		' switch already receive the new drawing's per-document events.
		AddDocumentHandlers()
		RaiseEvent DrawingChanged(sender, e)
	End Sub

	Private Sub LayoutSw(sender As Object, e As Object)
		Debug.Print("LayoutSw")
		RaiseEvent LayoutSwitched(sender, e)
	End Sub

	Private Sub LockModeCh(sender As Object, e As DocumentLockModeChangedEventArgs)
		Debug.Print("LockModeCh")
		RaiseEvent LockModeChanged(sender, e)
	End Sub

	Public Sub DocumentAc(sender As Object, e As DocumentCollectionEventArgs)
		Debug.Print("DocumentAc")
		RaiseEvent DocumentActivated(sender, e)
	End Sub

	Public Sub VariableCh(sender As Object, e As Object)
		Debug.Print("VariableCh")
		RaiseEvent VariableChanged(sender, e)
	End Sub

	Public Sub SysVarCh(ByVal SysvarName As String, ByVal newVal As Object)
		Debug.Print("SysVarCh")
		RaiseEvent SysVarChanged(SysvarName, newVal)
	End Sub

	Public Sub SelectionCh(sender As Object, e As EventArgs)
		Debug.Print("SelectionCh")
		RaiseEvent SelectionChanged(sender, e)
	End Sub

	Public Sub ObjectMod(sender As Object, e As ObjectEventArgs)
		Debug.Print("ObjectMod")
		RaiseEvent ObjectModified(sender, e)
	End Sub

	Public Sub ObjectAdd(sender As Object, e As ObjectEventArgs)
		Debug.Print("ObjectAdd")
		RaiseEvent ObjectAdded(sender, e)
	End Sub

	Public Sub ObjectDel(sender As Object, e As ObjectErasedEventArgs)
		Debug.Print("ObjectDel")
		RaiseEvent ObjectDeleted(sender, e)
	End Sub

	Public Sub CmdWillStart(sender As Object, e As CommandEventArgs)
		Debug.Print("CmdWillStart")
		RaiseEvent CommandWillStart(sender, e)
	End Sub

	Public Sub CmdEnded(sender As Object, e As CommandEventArgs)
		Debug.Print("CmdEnded")
		RaiseEvent CommandEnded(sender, e)
	End Sub

	''' <summary>
	''' Only prints the global command name and raises none of this class's events.
	''' </summary>
	Public Sub AppCmdEnded(ByVal sender As Object, ByVal e As Bricscad.ApplicationServices.CommandEventArgs)
		Dim txt As String = e.GlobalCommandName
		Debug.Print("AppCmdEnded: " & txt)
	End Sub

	Public Sub DocumentEnded(sender As Object, e As DocumentDestroyedEventArgs)
		Debug.Print("DocumentEnded")
		Dim d As Document = Application.DocumentManager.MdiActiveDocument
		' DocumentDestroyed fires for every closed drawing, but DrawingChanged is raised only when
		' no active document remains, meaning after the last drawing has closed.
		If d Is Nothing Then
			RaiseEvent DrawingChanged(sender, Nothing)
		End If
	End Sub
End Class
