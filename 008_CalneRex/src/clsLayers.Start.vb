' Keeps a layer-list user control in step with the active drawing by reacting to drawing events
' (current layer changes, selection changes, objects modified, added or deleted) and by polling
' timers. Start picks a mode: mode 1 loads layers and saved settings at once, while mode 0 arms
' Timer2, whose tick notices a new drawing, reloads and attaches the cev document handlers. Each
' refresh paints either the list view or the data grid, chosen by CheckActiveTabcontrol. Refreshes
' are held back while CMDNAMES is non-empty and handed to Timer3 or Timer4, which retry until no
' command runs. LastObjectChange is shared by the handlers and timers to space out refreshes.
Imports GrxCAD.ApplicationServices
Imports GrxCAD.DatabaseServices
Imports GrxCAD.EditorInput
Imports Application = GrxCAD.ApplicationServices.Application

Partial Public Class clsLayers
    Inherits System.Windows.Forms.UserControl
#Region "Declarations"

    ''' <summary>
    ''' Time of the last layer table record event or deferred current-layer refresh;
    ''' DetectObjectChanged and Timer4_Tick each wait until more than 2 seconds have passed since
    ''' it.
    ''' </summary>
    Dim LastObjectChange As DateTime = Now

    ''' <summary>
    ''' Start of the current counting window for ObjectModified; ObjChgCounter counts calls since
    ''' this time.
    ''' </summary>
    Dim LastObjectModifiedHandler As DateTime = Now

#End Region
#Region "Initialize"

    ''' <summary>
    ''' Mode 1 fills the control at once and hides its command tools; mode 0 only starts polling.
    ''' Any other value stores xMode and fills the filter combo, nothing more.
    ''' </summary>
    Public Sub Start(Optional Mode As Integer = 0)
        Try

        Catch ex As GrxCAD.Runtime.Exception

        End Try


        Try
            ' Stored so the highlight routines later take Me.Clayer rather than the CLAYER system
            ' variable when the mode is 1.
            xMode = Mode
            FillComboFilter()

            If Mode = 1 Then
                LoadLayers()
                GetSettings()
                'Hide commandbuttons and textbox
                ToolStripSwitch.Visible = False
                ToolStripCmd1.Visible = False
                ToolStripCmd2.Visible = False
                ToolStripCmd3.Visible = False
                ToolStrip1.Visible = False
                ToolStrip2.Visible = False
                TextBoxCLayer.Visible = False


            ElseIf Mode = 0 Then
                ' In mode 0 nothing is loaded here; the Timer2 tick (Timer1_Elapsed) calls Loading
                ' once the drawing name differs from CDrawing.
                Timer2.Interval = 2500 'for switch drawing and setcurrent

                ' The check keeps a second Start call from restarting a timer that is already
                ' running.
                If Not Timer2.Enabled Then Timer2.Start()

            End If

        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Sub
#End Region
#Region "SaveFormPosition"

    ''' <summary>
    ''' SaveSettings runs here, so control states and Filterlist are written when the parent form
    ''' closes.
    ''' </summary>
    Private Sub Handler_ParentFormClosing(sender As Object, e As Object)
        'Required Sub for Form_Closing event
        SaveSettings()
    End Sub
    Private Sub GetSettings()
        Dim C As Control


        ' ProgName is assigned before the controls are walked; SaveSettings builds it the same
        ' way, so reads and writes use the same value.
        ProgName = "TELVOVAN-Tools\" & Me.Name

        ' Only the direct children in Me.Controls are passed, each with 0 as the second argument.
        For Each C In Me.Controls
            ReadControls(C, 0)
        Next

        Dim Value As String = basRegistry.read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\TELVOVAN-Tools\clsLayers\Filterlist")
        ' An empty registry value leaves the current Filterlist as it is.
        If Not Value = "" Then Filterlist = Value
    End Sub
    Sub SaveSettings()
        Dim C As Control
        ProgName = "TELVOVAN-Tools\" & Me.Name
        For Each C In Me.Controls
            SaveControls(C, 0)
        Next
        ' Writes Filterlist to the same key GetSettings reads it from.
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\TELVOVAN-Tools\clsLayers\Filterlist", Filterlist)
    End Sub

#End Region
#Region "VARIABLE CHANGED"
    ''' <summary>
    ''' Invoke moves the call to the UI thread when it comes from another thread; the index must lie
    ''' inside ListViewLayers.Items.
    ''' </summary>
    Private Function GetLayersTag(ByVal I As Integer) As String
        If InvokeRequired Then
            Dim d As New DelgGetLayersTag(AddressOf GetLayersTag)
            Return CStr(Invoke(d, New Object() {I}))
        Else
            Return CStr(ListViewLayers.Items(I).Tag)
        End If

    End Function
    ''' <summary>
    ''' When PickFirstSelected is True the item is also deselected before its back color is set; the
    ''' Invoke path behaves the same way.
    ''' </summary>
    Private Sub SetItemBackColor(ByVal I As Integer, ByVal C As System.Drawing.Color)
        If InvokeRequired Then
            Dim d As New DelgSetItemBackColor(AddressOf SetItemBackColor)
            Invoke(d, New Object() {I, C})
        Else
            If PickFirstSelected Then ListViewLayers.Items(I).Selected = False
            ListViewLayers.Items(I).BackColor = C
        End If
    End Sub
    Private Sub MakeSureVisible(ByVal I As Integer)
        If InvokeRequired Then
            Dim d As New DelgMakeSureVisible(AddressOf MakeSureVisible)
            Invoke(d, New Object() {I})
        Else
            ListViewLayers.Items(I).EnsureVisible()
        End If
    End Sub

#End Region
#Region "Drawing Changed"
    ''' <summary>
    ''' DwgChanged is raised even when the control is disabled, but the list is reloaded only while
    ''' it is enabled.
    ''' </summary>
    Private Sub cev_DrawingChanged(sender As Object, e As DocumentCollectionEventArgs) Handles cev.DrawingChanged
        RaiseEvent DwgChanged()
        If Not Me.Enabled Then Exit Sub
        Loading()
    End Sub
#End Region
#Region "AutoCAD Document Variable Changed"

    ''' <summary>
    ''' Only CLAYER changes are handled. While a command runs the refresh is handed to Timer4, which
    ''' polls each second; otherwise the current layer is shown and highlighted at once.
    ''' </summary>
    Public Sub VariableChanged(sender As Object, e As SystemVariableChangedEventArgs) Handles cev.VariableChanged
        If e.Name <> "CLAYER" Then Exit Sub 'called twice
        Debug.Print("VariableChanged")

        Dim Cmdname As String = Application.GetSystemVariable("CMDNAMES")
        If Not Cmdname = "" Then
            If Not Timer4.Enabled Then
                Timer4.Interval = 1000 'check second
                Timer4.Start()
            End If
            Exit Sub
        Else
            Call ShowCurrentLayer()
            If CheckActiveTabcontrol = 0 Then
                HighlightCurrentLayerListview()
            Else
                HighlightCurrentLayerTable()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Each tick waits until no command runs and more than 2 seconds have passed since
    ''' LastObjectChange. Example: with LastObjectChange at t=0 and ticks at 1 s and 2 s, neither
    ''' tick qualifies; the tick at 3 s refreshes and stops the timer.
    ''' </summary>
    Public Sub Timer4_Tick()

        Dim Cmdname As String = Application.GetSystemVariable("CMDNAMES")
        If Not Cmdname = "" Then
        Else
            Dim CurrentDate As DateTime = Now
            Dim TimeDiff As TimeSpan = CurrentDate - LastObjectChange
            If TimeDiff.TotalSeconds > 2 Then
                Timer4.Stop()

                Call ShowCurrentLayer()

                If CheckActiveTabcontrol = 0 Then
                    HighlightCurrentLayerListview()
                Else
                    HighlightCurrentLayerTable()
                End If
                ' Resetting the time also stops DetectObjectChanged from starting Timer3 for the
                ' next 2 seconds.
                LastObjectChange = Now
            End If
        End If

    End Sub

#End Region
#Region "Selection Changed"

    Sub SelectionChanged(sender As Object, e As EventArgs) Handles cev.SelectionChanged
        If CheckActiveTabcontrol = 0 Then
            HighlightObjectlayersListview()
        Else
            HighlightObjectlayersTable()
        End If
    End Sub
#End Region
#Region "AutoCAD Object Modified / Added / Deleted  events"
    ''' <summary>
    ''' Calls are throttled. Within 1.5 s of the window start every call is passed on. Between 1.5
    ''' and 5.5 s a call is dropped when ObjChgCounter exceeds 100; otherwise the counter and window
    ''' are reset. Example: 150 changes in the first second all pass; a call at 2 s sees 151 and is
    ''' dropped, and calls keep being dropped until one comes 5.5 s after the window start, resets
    ''' the counter and passes.
    ''' </summary>
    Public Sub ObjectModified(sender As Object, e As ObjectEventArgs) Handles cev.ObjectModified
        'Update to current drawing
        Dim CurrentDate As DateTime = Now
        ObjChgCounter += 1
        Dim TimeDiff As TimeSpan = CurrentDate - LastObjectModifiedHandler
        If TimeDiff.TotalSeconds > 5.5 Then
            ObjChgCounter = 0
            LastObjectModifiedHandler = Now
        End If
        If TimeDiff.TotalSeconds > 1.5 Then
            If ObjChgCounter > 100 Then Exit Sub
            ObjChgCounter = 0
            LastObjectModifiedHandler = Now
        End If
        ' The object's ToString text is compared in DetectObjectChanged with a full type name, so
        ' only objects whose text equals that name lead to a refresh.
        Dim dbObject As String = e.DBObject.ToString
        Call DetectObjectChanged(dbObject)

    End Sub

    ''' <summary>
    ''' Erased objects take the same path as modified ones, with no throttling.
    ''' </summary>
    Public Sub ObjectDeleted(sender As Object, e As ObjectErasedEventArgs) Handles cev.ObjectDeleted
        Dim dbObject As String = e.DBObject.ToString
        Call DetectObjectChanged(dbObject)
    End Sub


    Public Sub ObjectAdded(sender As Object, e As ObjectEventArgs) Handles cev.ObjectAdded
        Dim dbObject As String = e.DBObject.ToString
        Call DetectObjectChanged(dbObject)
    End Sub

    ''' <summary>
    ''' Only layer table records count. Timer3 (1.5 s) starts only when more than 2 s have passed
    ''' since the previous such event, and LastObjectChange moves on every event. Example: events at
    ''' 0, 1 and 2.5 s start Timer3 at most once, because the later two are 1 and 1.5 s after the
    ''' one before.
    ''' </summary>
    Private Sub DetectObjectChanged(ByVal dbObject As String)
        Dim CurrentDate As DateTime = Now
        Debug.Print("RecordChanged")
        Select Case dbObject
            Case = "GrxCAD.DatabaseServices.LayerTableRecord"
                Dim TimeDiff As TimeSpan = CurrentDate - LastObjectChange
                If TimeDiff.TotalSeconds > 2 Then
                    Debug.Print("LayerTableRecordChanged")
                    If Not Timer3.Enabled Then
                        Timer3.Interval = 1500
                        Timer3.Start()
                    End If
                End If
                LastObjectChange = Now

        End Select

    End Sub
    Public Sub ObjectUnSelected(sender As Object, e As SelectionRemovedEventArgs)
    End Sub
    ''' <summary>
    ''' Gathers the layer names of the newly added selection and paints matching list items or grid
    ''' cells LemonChiffon. Matching uses ArrayList.Contains, an exact string comparison.
    ''' </summary>
    Public Sub ObjectSelected(sender As Object, e As SelectionAddedEventArgs)
        Dim ss As ObjectId
        Dim ListSelectedLayer As ArrayList = New ArrayList
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For idx As Integer = 0 To e.AddedObjects.Count - 1
                    ss = e.AddedObjects(idx).ObjectId
                    Dim ent As Entity = DirectCast(tr.GetObject(ss, OpenMode.ForRead), Entity)
                    Dim Sclayer As String = ent.Layer
                    ListSelectedLayer.Add(Sclayer)
                    ' The check runs after the add, so at most 1002 layer names are gathered
                    ' (indexes 0 to 1001).
                    If idx > 1000 Then Exit For
                Next
                tr.Dispose()
            End Using
            Dim count As Integer = 0
            If CheckActiveTabcontrol = 0 Then
                Dim I As Integer
                For I = 0 To ListViewLayers.Items.Count - 1
                    Dim tag As String = GetLayersTag(I) 'Access thread-unsafe control
                    If ListSelectedLayer.Contains(tag) Then
                        ' Set before SetItemBackColor, so each matched item is also deselected.
                        PickFirstSelected = True
                        SetItemBackColor(I, Color.LemonChiffon)  'Access thread-unsafe control
                        ' Only the first matching item is scrolled into view; count grows with
                        ' every match.
                        If count = 0 Then
                            MakeSureVisible(I) 'Access thread-unsafe control
                        End If
                        count += 1
                    Else
                    End If
                Next
            Else
                Dim r As Integer
                ''''Add As Row and column
                For r = 0 To DataGridViewLayertable.Rows.Count - 1
                    Dim c As Integer
                    For c = 0 To DataGridViewLayertable.Columns.Count - 1
                        Dim cell As DataGridViewCell = DataGridViewLayertable(c, r)
                        cell.Selected = False
                        ' Each grid cell is expected to carry the layer name in its Tag; every
                        ' cell is deselected whether it matches or not.
                        Dim CellText$ = cell.Tag.ToString

                        If ListSelectedLayer.Contains(CellText) Then
                            ' The style is read, changed and assigned back to the cell.
                            Dim style As DataGridViewCellStyle = cell.Style
                            style.BackColor = Color.LemonChiffon
                            cell.Style = style
                        Else
                        End If
                    Next
                Next

            End If

        Catch ex As GrxCAD.Runtime.Exception
        Finally
        End Try


    End Sub

    ''' <summary>
    ''' Ticks every 1.5 s while a command runs; once CMDNAMES is empty it stops and reloads the
    ''' layer list, so layer table changes appear only after the command ends.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        'Ktra neu Layer an pickfirst
        Debug.Print("Timer3 clsLayers running")
        Dim Cmdname As String = Application.GetSystemVariable("CMDNAMES")
        If Not Cmdname = "" Then

        Else
            Timer3.Stop()
            Call ShowCurrentLayer()
            Call LoadLayers()
        End If


    End Sub
#End Region

#Region "Timer_Tick"

    ''' <summary>
    ''' Handles Timer2.Tick. Timer1Running stops a new tick from working while an earlier one is
    ''' still running, and ticks are skipped while a command runs, when no document is active or
    ''' when the application is not quiescent.
    ''' </summary>
    Private Sub Timer1_Elapsed(sender As Object, e As System.EventArgs) Handles Timer2.Tick
        'dang ky nghiem nhat la goi su kien tu timer
        If Timer1Running Then
            Debug.Print("Timer1 clsLayers already running")
            Exit Sub
        Else
            Dim Cmdname As String = Application.GetSystemVariable("CMDNAMES")
            If Not Cmdname = "" Then
                Exit Sub
            End If

            Try
                ' The flag is set inside the Try, so the Finally clears it on every path,
                ' including the early exits below.
                Timer1Running = True
                Dim doc As Document = Application.DocumentManager.MdiActiveDocument
                If doc Is Nothing Then
                    Timer1Running = False
                    Exit Sub
                End If
                Dim ed As Editor = doc.Editor
                Dim db As Database = doc.Database

                If Not Application.IsQuiescent Then
                    Debug.Print("AutoCAD busy - Exiting Timer1 clsLayers")
                    Exit Sub
                End If

                Dim Dwg As String = GetCurrentDrawingFullname()
                If Dwg = "" Then
                    ' When no full name is returned, the document name is used for the comparison
                    ' with CDrawing.
                    Dwg = doc.Name
                End If
                ' Only a change of drawing triggers work: Timer2 is stopped, the control reloads,
                ' and the cev document handlers are attached if they have not been started yet.
                If Not Dwg = CDrawing Then
                    CDrawing = Dwg
                    Timer2.Stop()
                    Loading()
                    If Not cev.Started Then cev.AddDocumentHandlers()

                Else


                End If
            Catch ex As GrxCAD.Runtime.Exception
            Finally
                Timer1Running = False
            End Try
        End If
    End Sub

    Private Sub Timer1_ElapsedActiveX(ByVal sender As Object, ByVal e As EventArgs)

    End Sub


#End Region

#Region "Handlers"


    ''' <summary>
    ''' Timer2 is stopped and RestrainAutoRefresh is held True until the Finally. Handler starts
    ''' with the previous PickFirstSelected, so when an earlier selection is cleared the repaint
    ''' loop still runs with an empty list, painting every item Transparent except Greyone; then the
    ''' current layer is highlighted again.
    ''' </summary>
    Private Sub HighlightObjectlayersListview()
        Try
            Timer2.Stop()
            RestrainAutoRefresh = True

            Dim ListSelectedLayer As ArrayList = New ArrayList
            Dim Handler As Boolean = PickFirstSelected

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor
            Dim promptResult As PromptSelectionResult = ed.SelectImplied
            Dim ss As GcadVbaLib.GcadSelectionSet = Nothing
            If promptResult.Status = PromptStatus.OK Then
                Dim ssOK As GcadVbaLib.GcadSelectionSet
                ssOK = AcDoc.PickfirstSelectionSet
                ' The drawing's own pickfirst set is read; it is not deleted.
                ss = ssOK

            End If

            AcInit()
            If AcDoc Is Nothing Then
                Exit Sub
            End If
            Dim db As Database = doc.Database
            If Not ss Is Nothing Then
                If ss.Count > 0 Then
                    PickFirstSelected = True
                    Handler = True
                    ' Layer names are read through the selection set entries; an exception on one
                    ' entry skips only that entry.
                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                        For ii As Integer = 0 To ss.Count - 1
                            Try
                                Dim Sclayer As String = ss(ii).Layer
                                ListSelectedLayer.Add(Sclayer)
                            Catch ex As GrxCAD.Runtime.Exception
                            End Try
                        Next
                        tr.Dispose()
                    End Using
                Else
                    PickFirstSelected = False
                End If
            Else
                PickFirstSelected = False
            End If

            Dim count As Integer = 0
            If Handler Then
                Dim I As Integer
                For I = 0 To ListViewLayers.Items.Count - 1
                    Dim tag As String = GetLayersTag(I)
                    If ListSelectedLayer.Contains(tag) Then
                        SetItemBackColor(I, Color.LemonChiffon)
                        ' count grows only inside this branch, so only the first matching item is
                        ' scrolled into view.
                        If count = 0 Then
                            MakeSureVisible(I) 'Access thread-unsafe control
                            count += 1
                        End If
                    Else
                        ' Greyone is the index HighlightCurrentLayerListview last found for the
                        ' current layer; it keeps LightBlue when not part of the selection.
                        If Not I = Greyone Then
                            SetItemBackColor(I, Color.Transparent)
                        Else
                            SetItemBackColor(I, Color.LightBlue)
                        End If
                    End If
                Next
            End If

            If Not PickFirstSelected Then
                HighlightCurrentLayerListview()
            End If
        Catch ex As GrxCAD.Runtime.Exception
            ' Only GrxCAD runtime exceptions reach this message box.
            MsgBox("HighlightObjectlayersListview: " & Err.Description, MsgBoxStyle.SystemModal)
        Finally
            RestrainAutoRefresh = False
        End Try

    End Sub

    ''' <summary>
    ''' The whole method runs on the UI thread through Invoke. Cells of selected layers become
    ''' LemonChiffon (exact match), the current layer's cells LightBlue (case-insensitive match) and
    ''' all others White; as in the list view, Handler keeps the previous PickFirstSelected so that
    ''' clearing a selection repaints the grid.
    ''' </summary>
    Private Sub HighlightObjectlayersTable()


        If Me.InvokeRequired Then
            Dim d As New DelgHighlightObjectlayersTable(AddressOf HighlightObjectlayersTable)
            Me.Invoke(d)
        Else
            Try
                Dim ListSelectedLayer As ArrayList = New ArrayList
                Dim Handler As Boolean = PickFirstSelected

                Dim doc As Document = Application.DocumentManager.MdiActiveDocument
                Dim ed As Editor = doc.Editor
                Dim db As Database = doc.Database
                Dim promptResult As PromptSelectionResult = ed.SelectImplied

                Dim ss As GcadVbaLib.GcadSelectionSet
                ss = basCADComDotNET.PickfirstGstarCAD
                If Not ss Is Nothing Then
                    If ss.Count > 0 Then
                        PickFirstSelected = True
                        Handler = True
                        Using tr As Transaction = db.TransactionManager.StartTransaction()
                            For ii As Integer = 0 To ss.Count - 1
                                Try
                                    ' Each entity is opened for read in the transaction to take
                                    ' its layer; a failing entity is skipped.
                                    Dim Sclayer As String = DirectCast(tr.GetObject(ss(ii).ObjectId, OpenMode.ForRead), Entity).Layer
                                    ListSelectedLayer.Add(Sclayer)

                                Catch ex As GrxCAD.Runtime.Exception
                                End Try
                            Next
                            tr.Dispose()
                        End Using
                    Else
                        PickFirstSelected = False
                    End If
                    ' The selection set is deleted after reading, whether or not it held any
                    ' objects.
                    ss.Delete()
                Else
                    PickFirstSelected = False
                End If

                ' The current layer is compared case-insensitively through ToUpper. In Mode 1 the
                ' control's own current layer is used.
                Dim Clayer As String = Application.GetSystemVariable("CLAYER")
                If xMode = 1 Then Clayer = Me.Clayer

                If Handler Then
                    Dim r As Integer
                    For r = 0 To DataGridViewLayertable.Rows.Count - 1
                        Dim c As Integer
                        For c = 0 To DataGridViewLayertable.Columns.Count - 1
                            Dim cell As DataGridViewCell = DataGridViewLayertable(c, r)
                            cell.Selected = False
                            Dim celltext As String = cell.Tag.ToString

                            If ListSelectedLayer.Contains(celltext) Then
                                Dim style As DataGridViewCellStyle
                                style = cell.Style
                                style.BackColor = Color.LemonChiffon
                                cell.Style = style
                            Else
                                Dim style As DataGridViewCellStyle
                                style = cell.Style
                                ' Example: a cell tagged "Layer1" counts as current when Clayer is
                                ' "LAYER1".
                                If celltext.ToUpper = Clayer.ToUpper Then
                                    style.BackColor = Color.LightBlue
                                Else
                                    style.BackColor = Color.White
                                End If

                                cell.Style = style
                            End If
                        Next
                    Next

                End If

            Catch ex As GrxCAD.Runtime.Exception
            Finally
            End Try
        End If
    End Sub

    ''' <summary>
    ''' BeginUpdate is paired with EndUpdate in the Finally, so the list view repaints once even on
    ''' error. Matching items are selected, scrolled into view and painted LightBlue, others
    ''' Transparent; Greyone takes the index of the match and keeps its old value when no item
    ''' matches.
    ''' </summary>
    Private Sub HighlightCurrentLayerListview()
        If Me.InvokeRequired Then
            Dim d As New DelgCurrentLayerListview(AddressOf HighlightCurrentLayerListview)
            Me.Invoke(d)
        Else
            Try
                ListViewLayers.BeginUpdate()
                Dim Clayer As String = Application.GetSystemVariable("CLAYER")
                If xMode = 1 Then Clayer = Me.Clayer
                Dim i As Integer
                For i = 0 To ListViewLayers.Items.Count - 1
                    If ListViewLayers.Items(i).Tag = Clayer Then
                        Greyone = i
                        ListViewLayers.Items(i).Selected = True
                        ListViewLayers.Items(i).EnsureVisible()
                        ListViewLayers.Items(i).BackColor = Color.LightBlue
                    Else
                        ListViewLayers.Items(i).BackColor = Color.Transparent
                    End If
                Next
            Catch ex As GrxCAD.Runtime.Exception
            Finally
                ListViewLayers.EndUpdate()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Unlike the list view version, the layer name is compared case-insensitively and nothing is
    ''' selected; matching cells become LightBlue and every other cell White.
    ''' </summary>
    Private Sub HighlightCurrentLayerTable()
        If Me.InvokeRequired Then
            Dim d As New DelgCurrentLayerTreeview(AddressOf HighlightCurrentLayerTable)
            Me.Invoke(d)
        Else
            Try
                Dim Clayer As String = Application.GetSystemVariable("CLAYER")
                If xMode = 1 Then Clayer = Me.Clayer
                Dim r As Integer
                For r = 0 To DataGridViewLayertable.Rows.Count - 1
                    Dim c As Integer
                    For c = 0 To DataGridViewLayertable.Columns.Count - 1
                        Dim cell As DataGridViewCell = DataGridViewLayertable(c, r)
                        If cell.Tag.ToString.ToUpper = Clayer.ToUpper Then
                            Dim style As DataGridViewCellStyle = cell.Style
                            style.BackColor = Color.LightBlue
                            cell.Style = style
                        Else
                            Dim style As DataGridViewCellStyle = cell.Style
                            style.BackColor = Color.White
                            cell.Style = style
                        End If
                    Next
                Next
            Catch ex As GrxCAD.Runtime.Exception
            End Try
        End If
    End Sub


#End Region

End Class
