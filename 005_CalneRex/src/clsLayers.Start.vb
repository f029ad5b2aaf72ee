' Drives a docked ZwCAD layer panel that shows the active drawing's layers in either a list view
' or a grid, chosen by CheckActiveTabcontrol(). Start picks the mode: mode 1 loads layers at once
' and hides the toolbars, while mode 0 polls with Timer2 until a drawing is found, then loads and
' attaches the document event handlers. Editor events (CLAYER change, selection, layer-record
' add/modify/erase) set the highlight colours, or schedule a reload through Timer3 and Timer4.
' Each timer waits while CMDNAMES is non-empty, so no refresh runs during a command.
' LastObjectChange is shared by these paths as a common debounce clock.
Option Explicit On
#Disable Warning BC42016 ' Impl. Typkonvertierung von  in 
#Disable Warning BC42016 ' Impl. Typkonvertierung von  in 
#Disable Warning BC42016 ' Impl. Typkonvertierung von  in 

Imports System.ComponentModel.TypeConverter
Imports ZwSoft.ZwCAD
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.GraphicsInterface


Partial Public Class clsLayers
    Inherits UserControl
#Region "Declarations" '=====================================================================================

    'New class vars
    Public RestoreMe As Boolean = False
    ''' <summary>
    ''' Current layer name used in mode 1 in place of the CLAYER system variable when the grid
    ''' colours the current layer's cells.
    ''' </summary>
    Private Clayer As String = "0"
    Private CurrentMatSwitch As String = "MATOFF"
    Private CurrentLTSwitch As String = "LTOFF"
    ''' <summary>
    ''' Name of the drawing last seen by the Timer2 poll; it starts empty, so the first tick with an
    ''' open document always counts as a change.
    ''' </summary>
    Private CDrawing As String = ""
    ''' <summary>
    ''' Semicolon-separated name filters; it is replaced by the registry value in GetSettings only
    ''' when that value is non-empty, so this default survives a missing key.
    ''' </summary>
    Public Filterlist As String = "DIM_;TELVOVAN_;_DOTS"
    '===== End Class vars
    Private Firstloading As Boolean = True
    ''' <summary>
    ''' True while an implied (pickfirst) selection exists; while set, SetItemBackColor clears the
    ''' selection of each item it colours.
    ''' </summary>
    Private PickFirstSelected As Boolean = False
    ''' <summary>
    ''' Re-entry guard for the Timer2 tick handler; it is reset in that handler's Finally block, so
    ''' an early exit cannot leave it stuck at True.
    ''' </summary>
    Private Timer1Running As Boolean = False
    ''' <summary>
    ''' Held True only while HighlightObjectlayersListview recolours the list.
    ''' </summary>
    Private RestrainAutoRefresh As Boolean = False
    ''' <summary>
    ''' Number of ObjectModified events since the last reset of LastObjectModifiedHandler, used to
    ''' throttle bursts.
    ''' </summary>
    Private ObjChgCounter As Integer = 0


    'Creating the strings here makes the program not catching them
    'So they are passed in the sub initialice as arguments
    'To make sure that they of the right language
    Private txModulName As String = "CALDATEC - Layers"
    Private txShowAll As String = "Alle anzeigen"
    Private txNoPsLayer As String = "Keine 0-Layer anzeigen"
    Private txNoXref As String = "Keine Xref-Layer"

    Private txSteel As String = "Stahl"
    Private txCn As String = "CN-Stahl"
    Private txAlu As String = "Aluminium"
    Private txGm As String = "Buntmetall"
    Private txPl As String = "Kunststoff"
    Private txWo As String = "Holz"
    Private txGl As String = "Glas"
    Private txWall As String = "Wand"
    Private txVis As String = "Ansichten"

    Private txCont As String = "Ausgezogen"
    Private txEdge As String = "Ansichtskante"
    Private txHidd As String = "Verdeckt"
    Private txCent As String = "Strichpunkt"
    Private txText As String = "Text"
    Private txHatch As String = "Schraffur"

    Private txFilter As String = "Filterliste: Layer, welche einen Filter im Namen beinhalten, werden nicht angezeigt. Mit Semikolon ; trennen. Ausschalten mit ;"

#End Region ' Declarations ====================================================================================
#Region "Start" '================================================================================================
    ''' <summary>
    ''' Builds the control, creates the timers and the removal list, binds help to the "Layer"
    ''' keyword, prepares regular and bold fonts from the control font, and assigns toolbar images.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Timer2 to Timer4 are WithEvents fields, because their Tick events are bound with
        ' Handles; assigning new instances here connects those handlers to the new timers.
        Timer2 = New Timer
        Timer3 = New Timer
        Timer4 = New Timer
        RemoveList = New Collections.ArrayList
        hp.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
        hp.SetHelpKeyword(Me, "Layer")
        FontRegular = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Regular)
        FontBold = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        ' Each layer function has two buttons (with and without the L suffix) that share one image
        ' index, in the order on, off, thaw, freeze, unlock, lock, printable, unprintable.
        ToolStripButtonLayOnL.Image = ImageListLayerFunctions.Images(0)
        ToolStripButtonLayOn.Image = ImageListLayerFunctions.Images(0)
        ToolStripButtonLayOffL.Image = ImageListLayerFunctions.Images(1)
        ToolStripButtonLayOff.Image = ImageListLayerFunctions.Images(1)
        ToolStripButtonLayThawL.Image = ImageListLayerFunctions.Images(2)
        ToolStripButtonLayThaw.Image = ImageListLayerFunctions.Images(2)
        ToolStripButtonLayFreezeL.Image = ImageListLayerFunctions.Images(3)
        ToolStripButtonLayFreeze.Image = ImageListLayerFunctions.Images(3)
        ToolStripButtonLayUnlockL.Image = ImageListLayerFunctions.Images(4)
        ToolStripButtonLayUnlock.Image = ImageListLayerFunctions.Images(4)
        ToolStripButtonLayLockL.Image = ImageListLayerFunctions.Images(5)
        ToolStripButtonLayLock.Image = ImageListLayerFunctions.Images(5)
        ToolStripButtonLayPrintableL.Image = ImageListLayerFunctions.Images(6)
        ToolStripButtonLayPrintable.Image = ImageListLayerFunctions.Images(6)
        ToolStripButtonLayUnprintableL.Image = ImageListLayerFunctions.Images(7)
        ToolStripButtonLayUnprintable.Image = ImageListLayerFunctions.Images(7)
        ToolStripButton1.Image = ImageListLayerMenu.Images(11)
        ToolStripButton2.Image = ImageListLayerMenu.Images(15)
        ToolStripButton3.Image = ImageListLayerMenu.Images(20)
        ToolStripButton4.Image = ImageListLayerMenu.Images(14)
        ToolStripButton6.Image = ImageListLayerMenu.Images(13)
        ToolStripButton5.Image = ImageListLayerMenu.Images(23)
        ToolStripButton7.Image = ImageListLayerMenu.Images(12)
        ToolStripButton9.Image = ImageListLayerMenu.Images(17)
        ToolStripButton8.Image = ImageListLayerMenu.Images(5)
        ToolStripButton10.Image = ImageListLayerMenu.Images(8)
        ToolStripButton11.Image = ImageListLayerMenu.Images(19)
        ToolStripButton12.Image = ImageListLayerMenu.Images(24)
        ToolStripButton30.Image = ImageListLayerMenu.Images(6)
        ToolStripButton21.Image = ImageListLayerMenu.Images(18)
        ToolStripButton25.Image = ImageListLayerMenu.Images(21)
        ToolStripButton26.Image = ImageListLayerMenu.Images(3)
        ToolStripButton24.Image = ImageListLayerMenu.Images(22)
        ToolStripButton27.Image = ImageListLayerMenu.Images(9)
        ToolStripButton28.Image = ImageListLayerMenu.Images(10)
        ToolStripButton29.Image = ImageListLayerMenu.Images(4)
        ToolStripButton23.Visible = False
        ' Hooks the hosting form's Closing event so that settings are saved, but only if a form is
        ' found; only ZwCAD runtime exceptions are caught here.
        Try
            Dim d As Form = Me.FindForm()
            If Not IsNothing(d) Then AddHandler d.Closing, AddressOf Handler_ParentFormClosing
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Entry point after construction. Mode 1 loads at once, mode 0 defers loading to the Timer2
    ''' poll, and any other mode only fills the filter combo.
    ''' </summary>
    Public Sub Start(Optional ByVal Mode As Integer = 0)

        ' Both debounce clocks start now, so the 2 s and 5.5 s windows in the event handlers are
        ' measured from start-up rather than from an unset date.
        LastObjectChange = Now
        LastObjectModifiedHandler = Now
        Try

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        End Try
        Try
            xMode = Mode
            ' The filter combo is filled before the mode branch, so every mode gets it.
            FillComboFilter()
            ' Mode 1 loads layers before reading settings, then hides the switch and command
            ' toolbars, both main toolbars and the current-layer box.
            If Mode = 1 Then
                'Und der rest ...
                LoadLayers()
                GetSettings()

                ToolStripSwitch.Visible = False
                ToolStripCmd1.Visible = False
                ToolStripCmd2.Visible = False
                ToolStripCmd3.Visible = False

                ToolStrip1.Visible = False
                ToolStrip2.Visible = False
                TextBoxCLayer.Visible = False

            ElseIf Mode = 0 Then
                'Load Mode 0
                Timer2.Interval = 2500
                ' Polls every 2.5 s for an active drawing; an already running timer is left alone,
                ' so calling Start again does not restart its interval.
                If Not Timer2.Enabled Then Timer2.Start()
            End If 'Mode 0



        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try

    End Sub
    ''' <summary>
    ''' Persists the control states and the filter list when the hosting form closes.
    ''' </summary>
    Private Sub Handler_ParentFormClosing(ByVal sender As Object, ByVal e As Object)
        SaveSettings()
    End Sub

    ''' <summary>
    ''' Restores each top-level control's state under a registry path built from the control's Name,
    ''' then the filter list.
    ''' </summary>
    Private Sub GetSettings()
        ProgName = "TELVOVAN-Tools\" & Name
        For Each o As Control In Me.Controls
            ReadControls(o, 0)
        Next
        Dim tmp As String = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\TELVOVAN-Tools\clsLayers\Filterlist")
        ' An empty or missing registry value keeps the current Filterlist instead of clearing it.
        If tmp <> "" Then Filterlist = tmp
    End Sub ' GetSettings
    ''' <summary>
    ''' Mirror of GetSettings; it must use the same ProgName and registry key, or the values would
    ''' not be read back.
    ''' </summary>
    Public Sub SaveSettings()

        ProgName = "TELVOVAN-Tools\" & Name

        For Each o As Control In Me.Controls
            SaveControls(o, 0)
        Next
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\TELVOVAN-Tools\clsLayers\Filterlist", Filterlist)
    End Sub

#End Region '================================================================================================
#Region "SetListview: HighlightCurrentLayer, SelectionHighlight" '==============================================
    Delegate Function DelgGetLayersTag(ByVal I As Integer) As String
    ''' <summary>
    ''' Returns the layer name stored in a list item's Tag, marshalling to the UI thread through
    ''' Invoke when called from another thread; MakeSureVisible and SetItemBackColor use the same
    ''' pattern.
    ''' </summary>
    Private Function GetLayersTag(ByVal I As Integer) As String
        If Me.InvokeRequired Then
            Dim d As New DelgGetLayersTag(AddressOf GetLayersTag)
            Return MyBase.Invoke(d, New Object() {I})
        Else
            Return ListViewLayers.Items(I).Tag
        End If
    End Function

    Delegate Sub DelgSetItemBackColor(ByVal I As Integer, ByVal C As System.Drawing.Color)
    Private Sub SetItemBackColor(ByVal I As Integer, ByVal C As System.Drawing.Color)
        If Me.InvokeRequired Then
            Dim d As New DelgSetItemBackColor(AddressOf SetItemBackColor)
            Me.Invoke(d, New Object() {I, C})
        Else
            ' While a pickfirst selection exists, the item is deselected so that only the back
            ' colour marks it.
            If PickFirstSelected Then ListViewLayers.Items(I).Selected = False
            ListViewLayers.Items(I).BackColor = C
        End If
    End Sub

    Delegate Sub DelgMakeSureVisible(ByVal I As Integer)
    Private Sub MakeSureVisible(ByVal I As Integer)
        If Me.InvokeRequired Then
            Dim d As New DelgMakeSureVisible(AddressOf MakeSureVisible)
            Me.Invoke(d, New Object() {I})
        Else
            ListViewLayers.Items(I).EnsureVisible()
        End If
    End Sub

#End Region ' SetListview ==============================================================================================

#Region "cev_Eventsub" '==============================================================================
    ''' <summary>
    ''' Raises DwgChanged on every drawing switch but reloads the layers only when the control is
    ''' enabled.
    ''' </summary>
    Private Sub cev_DrawingChanged(ByVal sender As Object, ByVal e As ZwSoft.ZwCAD.ApplicationServices.DocumentCollectionEventArgs) Handles cev.DrawingChanged

        RaiseEvent DwgChanged()
        If Me.Enabled Then Loading()

    End Sub
    ''' <summary>
    ''' Reacts only to CLAYER. If a command is running, the refresh is handed to Timer4; otherwise
    ''' the current layer is shown and highlighted at once.
    ''' </summary>
    Public Sub VariableChanged(ByVal sender As Object, ByVal e As ZwSoft.ZwCAD.DatabaseServices.SystemVariableChangedEventArgs) Handles cev.VariableChanged
        If e.Name <> "CLAYER" Then Exit Sub  'wenns nicht die abgefragte Vbariable ist, rausspringen
        Debug.Print("VariableChanged")

        Dim cmdN As String = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CMDNAMES")
        ' CMDNAMES non-empty means a command is active; Timer4 is started only if it is idle, so
        ' repeated changes during one command queue a single refresh.
        If cmdN <> "" Then
            If Not Timer4.Enabled Then
                Timer4.Interval = 1000
                Timer4.Start()
            End If
            Exit Sub
        Else
            ShowCurrentLayer()
            ' A result of 0 selects the list view path; any other value selects the grid path. The
            ' same routing is used in Timer4_Tick and SelectionChanged.
            If CheckActiveTabcontrol() = 0 Then
                HighlightCurrentLayerListview()
            Else
                HighlightCurrentLayerTable()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Deferred CLAYER refresh. It keeps ticking every second while a command runs, or while the
    ''' last layer change is 2 s or less old, and stops only after it has refreshed.
    ''' </summary>
    Public Sub Timer4_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        'Timer for the trigger layerChanged


        Dim cmdN As String = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CMDNAMES")
        If cmdN <> "" Then
            Exit Sub
        Else
            Dim Time2 As Date = Now
            Dim diffS As TimeSpan = Time2 - LastObjectChange
            ' Example: if a layer record changed 1.2 s ago, this tick returns without stopping,
            ' and the next tick 1 s later (2.2 s) passes.
            If diffS.TotalSeconds > 2 Then
                Timer4.Stop()

                ShowCurrentLayer()
                If CheckActiveTabcontrol() = 0 Then
                    HighlightCurrentLayerListview()
                Else
                    HighlightCurrentLayerTable()
                End If
                ' Resetting the shared clock also restarts the 2 s quiet window that
                ' DetectObjectChanged checks before it schedules Timer3.
                LastObjectChange = Now
            End If

        End If


    End Sub

    Public Sub SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cev.SelectionChanged
        If CheckActiveTabcontrol() = 0 Then
            HighlightObjectlayersListview()
        Else
            HighlightObjectlayersTable()
        End If

    End Sub

    ''' <summary>
    ''' Throttles modification bursts. Events within 1.5 s of the last reset always pass to
    ''' DetectObjectChanged. Between 1.5 s and 5.5 s, an event passes, and resets the counter and
    ''' clock, only if 100 or fewer events have arrived since the reset. After 5.5 s the counter is
    ''' cleared first, so the event always passes.
    ''' </summary>
    Public Sub ObjectModified(ByVal sender As Object, ByVal e As ZwSoft.ZwCAD.DatabaseServices.ObjectEventArgs) Handles cev.ObjectModified
        Dim Time2 As Date = Now
        ObjChgCounter += 1
        Dim diffS As TimeSpan = Time2 - LastObjectModifiedHandler

        If diffS.TotalSeconds > 5.5 Then
            ObjChgCounter = 0
            LastObjectModifiedHandler = Now
        End If

        ' diffS was taken before any reset above, so after a 5.5 s gap this branch also runs, with
        ' the counter already 0. Example: 150 events in the first second all pass, and an event at
        ' 2 s is dropped because the count is 151.
        If diffS.TotalSeconds > 1.5 Then
            If ObjChgCounter > 100 Then Exit Sub
            ObjChgCounter = 0
            LastObjectModifiedHandler = Now

        End If
        ' The object's string form is compared with the full LayerTableRecord type name in
        ' DetectObjectChanged.
        Dim DBObject As String = e.DBObject.ToString
        DetectObjectChanged(DBObject)
    End Sub
    Public Sub ObjectDeleted(ByVal sender As Object, ByVal e As ObjectErasedEventArgs) Handles cev.ObjectDeleted
        Dim DBObject As String = e.DBObject.ToString
        DetectObjectChanged(DBObject)

    End Sub
    Public Sub ObjectAdded(ByVal sender As Object, ByVal e As ZwSoft.ZwCAD.DatabaseServices.ObjectEventArgs) Handles cev.ObjectAdded
        Dim DBObject As String = e.DBObject.ToString
        DetectObjectChanged(DBObject)
    End Sub

    ''' <summary>
    ''' Only layer table records count. A reload through Timer3 is scheduled only when the previous
    ''' layer change is more than 2 s old.
    ''' </summary>
    Private Sub DetectObjectChanged(ByVal dbObject As String)
        Dim Time2 As Date = Now
        System.Diagnostics.Debug.Print("RecordChanged")
        Dim diffS As TimeSpan
        Select Case dbObject
            Case "ZwSoft.ZwCAD.DatabaseServices.LayerTableRecord"
                diffS = Time2 - LastObjectChange
                If diffS.TotalSeconds > 2 Then
                    System.Diagnostics.Debug.Print("LayerTableRecordChanged")
                    If Not Timer3.Enabled Then
                        Timer3.Interval = 1500
                        Timer3.Start()
                    End If
                End If
                ' Updated on every layer-record event, so a continuous burst triggers once:
                ' changes at 0 s, 1 s and 2.5 s schedule only at 0 s, because each later gap is 2
                ' s or less.
                LastObjectChange = Now

        End Select
    End Sub
    Public Sub ObjectUnSelected(ByVal sender As Object, ByVal e As ZwSoft.ZwCAD.EditorInput.SelectionRemovedEventArgs)
    End Sub
    ''' <summary>
    ''' Colours the list items or grid cells whose layer matches an entity just added to the
    ''' selection. Colours of non-matching entries are not reset here.
    ''' </summary>
    Public Sub ObjectSelected(ByVal sender As Object, ByVal e As ZwSoft.ZwCAD.EditorInput.SelectionAddedEventArgs)
        Try


            Dim layers As New Collections.ArrayList
            Dim MyDoc As ZwSoft.ZwCAD.ApplicationServices.Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument

            Dim MyDB As Database = MyDoc.Database
            Using objx As Transaction = MyDB.TransactionManager.StartTransaction()
                For n = 0 To e.AddedObjects.Count - 1
                    Dim id As ObjectId = e.AddedObjects.Item(n).ObjectId
                    Dim ent As Entity = objx.GetObject(id, OpenMode.ForRead)
                    Dim uLayer As String = ent.Layer
                    layers.Add(uLayer)
                    ' The check follows the Add, so at most 1002 layer names (indexes 0 to 1001)
                    ' are collected from a large selection.
                    If n > 1000 Then Exit For
                Next
            End Using
            Dim z As Integer = 0
            If CheckActiveTabcontrol() = 0 Then
                For I As Integer = 0 To ListViewLayers.Items.Count - 1
                    Dim tag As String = GetLayersTag(I)
                    ' ArrayList.Contains compares strings exactly, so a layer name that differs
                    ' only in case does not match.
                    If layers.Contains(tag) Then
                        PickFirstSelected = True
                        SetItemBackColor(I, Color.LemonChiffon)
                        If z = 0 Then MakeSureVisible(I)
                        z += 1
                    End If
                Next
            Else
                ' Every cell in the grid is deselected, and only the cells that match are
                ' recoloured.
                For Y As Integer = 0 To DataGridViewLayertable.Rows.Count - 1
                    For x As Integer = 0 To DataGridViewLayertable.Columns.Count - 1
                        Dim Cell As DataGridViewCell = DataGridViewLayertable(x, Y)
                        Cell.Selected = False
                        Dim layercell As String = Cell.Tag.ToString
                        If layers.Contains(layercell) Then
                            Dim bb As DataGridViewCellStyle = Cell.Style
                            bb.BackColor = Color.LemonChiffon
                            Cell.Style = bb
                        End If

                    Next

                Next
            End If
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Reloads layers after a layer-record change, but waits while a command runs; the timer stops
    ''' only once the reload happens.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick

        Dim cmdN As String = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CMDNAMES")
        If cmdN <> "" Then
            Exit Sub
        Else
            Timer3.Stop()
            ShowCurrentLayer()
            LoadLayers()
        End If

    End Sub

    ''' <summary>
    ''' Handles Timer2, the mode 0 poll. Once a drawing name different from CDrawing is found, it
    ''' stops the poll, loads the layers and attaches the document handlers if they are not yet
    ''' started. Later drawing switches reach Loading through cev_DrawingChanged.
    ''' </summary>
    Private Sub Timer1_Elapsed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick


        ' A tick that arrives while the previous one is still inside Loading returns at once.
        If Timer1Running Then
            Debug.Print("Timer1 clsLayers already running")
            Exit Sub
        End If

        Dim cmdN As String = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CMDNAMES")
        If cmdN <> "" Then
            Exit Sub
        End If


        Try
            Timer1Running = True

            Dim MyDoc As ZwSoft.ZwCAD.ApplicationServices.Document
            MyDoc = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument

            If MyDoc Is Nothing Then
                Timer1Running = False
                Exit Sub
            End If

            Dim MyEd As Editor = MyDoc.Editor
            Dim MyDb As Database = MyDoc.Database
            Dim currentDrawing As String

            'CurrentDrawingFullname ist unzuverlässig, falsch
            currentDrawing = GetCurrentDrawingFullname()
            ' When the full-name helper yields nothing, the document's Name is used, so the
            ' comparison below always has a value.
            If currentDrawing = "" Then
                currentDrawing = MyDoc.Name
            End If

            If currentDrawing <> CDrawing Then
                CDrawing = currentDrawing
                ' The poll is stopped before Loading, so a long load cannot be started a second
                ' time by later ticks.
                Timer2.Stop()
                Loading()
                If Not cev.Started Then cev.AddDocumentHandlers()
            End If

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        Finally
            Timer1Running = False
        End Try

    End Sub

    Private Sub Timer1_ElapsedActiveX(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Colours the list from the editor's implied (pickfirst) selection: matching layers get
    ''' LemonChiffon, the item at index Greyone gets LightBlue, and other items become Transparent.
    ''' With no selection, the current layer is highlighted instead.
    ''' </summary>
    Private Sub HighlightObjectlayersListview()
        Try
            RestrainAutoRefresh = True

            Dim layers As New Collections.ArrayList
            ' Keeps the previous pickfirst state, so the loop still runs once after the selection
            ' is cleared; with an empty layer list it then resets every item's colour.
            Dim pickFS As Boolean = PickFirstSelected
            Dim MyDoc As ZwSoft.ZwCAD.ApplicationServices.Document
            MyDoc = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            Dim MyEd As Editor = MyDoc.Editor

            ' A failed or empty implied selection leaves SSet as Nothing, which clears
            ' PickFirstSelected; an entity that cannot be read is skipped by the inner Catch.
            Dim PromptSelResult As PromptSelectionResult = MyEd.SelectImplied()
            Dim SSet As SelectionSet = Nothing
            If PromptSelResult.Status = PromptStatus.OK Then
                SSet = PromptSelResult.Value
            End If
            Dim MyDB As Database = MyDoc.Database
            If Not SSet Is Nothing Then
                If SSet.Count > 0 Then
                    PickFirstSelected = True
                    pickFS = True
                    Using objx As Transaction = MyDB.TransactionManager.StartTransaction()
                        For n = 0 To SSet.Count - 1
                            Dim id As ObjectId
                            Try
                                id = SSet.Item(n).ObjectId
                                Dim ent As Entity = objx.GetObject(id, OpenMode.ForRead)
                                Dim uLayer As String = ent.Layer
                                layers.Add(uLayer)
                            Catch exx As ZwSoft.ZwCAD.Runtime.Exception
                            End Try
                        Next
                    End Using
                Else
                    PickFirstSelected = False
                End If
            Else
                PickFirstSelected = False
            End If

            Dim c As Integer = 0 'Zählt die Anzahl unterschiedlicher selektierter Layer, um ein -Items(0).ensurevisible machen zu können
            ' Only the first matching item is scrolled into view.
            If pickFS Then
                For i As Integer = 0 To ListViewLayers.Items.Count - 1
                    Dim tag As String = GetLayersTag(i)
                    If layers.Contains(tag) Then
                        SetItemBackColor(i, Color.LemonChiffon)
                        If c = 0 Then
                            MakeSureVisible(i)
                            c += 1
                        End If
                    Else
                        If i <> Greyone Then
                            SetItemBackColor(i, Color.Transparent)
                        Else
                            SetItemBackColor(i, Color.LightBlue)
                        End If
                    End If
                Next
            End If
            ' Runs after the reset loop, so the current-layer highlight is applied on top of the
            ' cleared colours.
            If Not PickFirstSelected Then
                HighlightCurrentLayerListview()
            End If


        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox("HighlightObjectlayersListview: " & Err.Description, MsgBoxStyle.SystemModal)
        Finally
            RestrainAutoRefresh = False
        End Try

    End Sub

    Delegate Sub DelgHighlightObjectlayersTable()
    ''' <summary>
    ''' Grid version of the pickfirst highlight, marshalled to the UI thread. Each cell is
    ''' deselected and then coloured LemonChiffon if its layer is selected, LightBlue if it is the
    ''' current layer, and White otherwise.
    ''' </summary>
    Private Sub HighlightObjectlayersTable()

        If Me.InvokeRequired Then
            Dim d As New DelgHighlightObjectlayersTable(AddressOf HighlightObjectlayersTable)
            Me.Invoke(d)
        Else
            Try
                Dim layers As New Collections.ArrayList
                Dim pickFS As Boolean = PickFirstSelected
                Dim MyDoc As ZwSoft.ZwCAD.ApplicationServices.Document
                MyDoc = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
                Dim MyEd As Editor = MyDoc.Editor
                Dim PromptSelResult As PromptSelectionResult = MyEd.SelectImplied()
                Dim SSet As SelectionSet = Nothing
                If PromptSelResult.Status = PromptStatus.OK Then
                    SSet = PromptSelResult.Value
                End If
                Dim MyDB As Database = MyDoc.Database
                If Not SSet Is Nothing Then
                    If SSet.Count > 0 Then
                        PickFirstSelected = True
                        pickFS = True
                        Using objx As Transaction = MyDB.TransactionManager.StartTransaction()
                            For n = 0 To SSet.Count - 1
                                Dim id As ObjectId
                                Try
                                    id = SSet.Item(n).ObjectId
                                    Dim ent As Entity = objx.GetObject(id, OpenMode.ForRead)
                                    Dim uLayer As String = ent.Layer
                                    layers.Add(uLayer)
                                Catch exx As ZwSoft.ZwCAD.Runtime.Exception
                                End Try
                            Next
                        End Using
                    Else
                        PickFirstSelected = False
                    End If
                Else
                    PickFirstSelected = False
                End If
                ' Read once before the loop and compared for every non-matching cell; in mode 1 the
                ' control's own current layer is used, as in the other highlight methods.
                Dim LayerSystemVariable As String = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CLAYER")
                If xMode = 1 Then LayerSystemVariable = Clayer
                If pickFS Then
                    For Y As Integer = 0 To DataGridViewLayertable.Rows.Count - 1
                        For x As Integer = 0 To DataGridViewLayertable.Columns.Count - 1
                            Dim Cell As DataGridViewCell = DataGridViewLayertable(x, Y)
                            Cell.Selected = False
                            Dim layercell As String = Cell.Tag.ToString
                            If layers.Contains(layercell) Then
                                Dim bb As DataGridViewCellStyle = Cell.Style
                                bb.BackColor = Color.LemonChiffon
                                Cell.Style = bb
                            Else
                                Dim bb As DataGridViewCellStyle = Cell.Style
                                ' The current-layer comparison ignores case, while the selection
                                ' match through Contains does not.
                                If layercell.ToUpper = LayerSystemVariable.ToUpper Then
                                    bb.BackColor = Color.LightBlue
                                Else
                                    bb.BackColor = Color.White
                                End If
                                Cell.Style = bb
                            End If
                        Next
                    Next
                End If
            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Finally
            End Try
        End If
    End Sub

#End Region ' cev_Eventsub =============================================================================================

End Class
