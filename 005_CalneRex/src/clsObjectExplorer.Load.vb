' Hosts a drawing explorer that shows the active ZWCAD drawing's model space as a tree, with a
' two-column name/property list beside it. The Load handler prepares collections, list columns and
' saved control settings. A reload attaches to the running ZWCAD instance and starts FillTree on a
' worker thread. FillTree, like FillList2 and EnableTreeview, re-invokes itself on the UI thread
' before touching controls. MyDwg holds the drawing the tree was built from. When ZWCAD reports a
' drawing change, Reload compares it with the active document and enables the tree only while they
' match.
Imports TELVOVAN_Lib
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Interop
Imports ZwSoft.ZwCAD.Interop.Common
Imports System.Threading
Imports Common = TELVOVAN_Lib.Common

Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Shared by all instances and untyped, so its dataset members are resolved late at run time;
    ''' SearchFileId and List2NewNote read it.
    ''' </summary>
    Public Shared clsDbTools = Nothing

    ''' <summary>
    ''' Declared WithEvents so its Tick is handled by Timer1_Elapsed.
    ''' </summary>
    Private WithEvents Timer1 As System.Windows.Forms.Timer
    Private WithEvents frmFilterDialog As frmFilter
    ''' <summary>
    ''' Its DrawingChanged event drives DrawingChanged below, which in turn calls Reload.
    ''' </summary>
    Public WithEvents cev As CADEvents

    ''' <summary>
    ''' Creates the timer and the filter, removal and grey lists, binds help, sets the list columns
    ''' and restores control settings. Any failure is shown in a system-modal box, and the control
    ''' still loads.
    ''' </summary>
    Private Sub clsObjectExplorer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Timer1 = New System.Windows.Forms.Timer()
        ComboFilter = New ArrayList
        RemoveList = New ArrayList
        Greyone = New ArrayList
        frmFilter = New frmFilter
        hp.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
        hp.SetHelpKeyword(Me, "Objectexplorer")

        ' Image indexes are kept as given; their meaning is not set here.
        BlkImages = {6, 9, 10, 13, 14, 16, 20}

        ToolStripComboBoxSearch.ToolTipText = txComboSearch

        ProgressBar1.ForeColor = Color.AliceBlue
        Try
            List2ColumnsAdd()

            ResetForm()
            GetSettings()

            ' Cleared only after setup succeeds, so an exception leaves FirstLoad at its prior
            ' value.
            FirstLoad = False

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub


    ''' <summary>
    ''' Gives a node a placeholder child tagged "dummy" so the tree draws an expand marker before
    ''' its real children are loaded.
    ''' </summary>
    Private Sub AddDummyNode(Node As TreeNode)
        Dim dummyNode As New TreeNode
        dummyNode.Text = "dummy"
        dummyNode.Tag = "dummy"
        Node.Nodes.Add(dummyNode)
    End Sub
    Private Sub FillTree()
        ' Runs on the worker thread started by ThreadReload, so it hands itself to the UI thread,
        ' which owns every control touched below.
        If Me.InvokeRequired Then
            Dim d As New DelgFillTree(AddressOf FillTree)
            Me.Invoke(d)
            Exit Sub
        End If
        TreeViewObjects.Enabled = True
        TreeViewObjects.Nodes.Clear()
        frmFilter.ComboBoxFilter.Items.Clear()
        ListViewProperties.Items.Clear()
        frmFilter.ComboBoxFilter.Text = txShowAll
        ComboFilter.Clear()
        ' ComboFilter entries use the form "id;text"; id 0 is the show-all entry.
        ComboFilter.Add("0" & ";" & txShowAll)
        Try
            ' FirstLoad stays True while the tree is built and is reset once it is done.
            FirstLoad = True
            TreeViewObjects.BeginUpdate()

            MyDoc = Acad.ActiveDocument
            Dim MyDoc1 = MyDoc.FullName.ToString

            If MyDoc1 = "" Then MyDoc1 = MyDoc.Name   'If drawing is not saved so far
            ' Recorded so Reload can tell whether a later active drawing is still this one.
            MyDwg = MyDoc1

            clsObjName = New clsObjName
            clsObjName.myApp = Acad
            clsObjName.myDoc = MyDoc
            clsObjName.ReadPosXml("", False)

            Dim NodeRoot As New TreeNode
            NodeRoot.Text = MyDoc1
            NodeRoot.Tag = "Root"
            TreeViewObjects.Nodes.Add(NodeRoot)
            NodeRoot.ImageIndex = 0
            NodeRoot.SelectedImageIndex = 0

            'Model
            Dim NodeMs As New TreeNode
            NodeMs.Text = txModelspace
            NodeMs.Tag = "Model"
            NodeRoot.Nodes.Add(NodeMs)
            AddDummyNode(NodeMs)
            NodeMs.ImageIndex = 1
            NodeMs.SelectedImageIndex = 1

            NodeRoot.Expand()
            NodeMs.Expand()

            ' Fills the model-space node, which starts with only its dummy child.
            TreeViewObjectsExpand(NodeMs)

            ProgressBar1.Value = ProgressBar1.Maximum
            ThreadWorking = False
            FirstLoad = False
            ' Model may have no child node (an empty drawing); the first one is selected if any.
            If NodeMs.Nodes.Count > 0 Then TreeViewObjects.SelectedNode = NodeMs.Nodes(0)
            ProgressBar1.Value = 0

        Catch ex As Exception
            ' On failure the tree is emptied rather than left half built, and the worker flag is
            ' cleared so a later reload can start.
            TreeViewObjects.Nodes.Clear()
            ThreadWorking = False
            ProgressBar1.Value = 0
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Finally
            ' In Finally so the BeginUpdate above is always balanced and the tree repaints, even
            ' after an error.
            TreeViewObjects.EndUpdate()
        End Try

        Exit Sub
    End Sub

    ''' <summary>
    ''' Sorts one level of nodes in place by Text. For each position i, it scans j from the end down
    ''' to i+1 and swaps any pair out of order. Example, ascending: with ["b","a"], i=0 and j=1 give
    ''' "b".CompareTo("a") &gt; 0, so both are removed, "a" goes in at 0 and "b" at 1.
    ''' </summary>
    Public Sub SortNodes _
        (ByVal NodesCollection As System.Windows.Forms.TreeNodeCollection _
        , Optional ByVal Ascending As Boolean = True)

        Dim i As Integer
        Dim j As Integer
        Dim Result As Integer
        Dim NodeX As TreeNode
        Dim NodeY As TreeNode
        'sort the order of sub nodes
        For i = 0 To NodesCollection.Count
            j = NodesCollection.Count
            Do While j > i
                j -= 1

                'get the nodes to compare
                NodeX = NodesCollection.Item(i)
                NodeY = NodesCollection.Item(j)

                'compare both nodes
                Result = NodeX.Text.CompareTo(NodeY.Text)

                'switch nodes position in sort order is wrong
                If (Ascending And (Result > 0)) Or _
                    ((Not Ascending) And (Result < 0)) Then
                    ' Both nodes are removed before reinserting. Because i < j, inserting at i
                    ' first leaves index j pointing at the right slot.
                    With NodesCollection
                        .Remove(NodeX)
                        .Remove(NodeY)
                        .Insert(i, NodeY)
                        .Insert(j, NodeX)
                    End With
                End If
            Loop
        Next
    End Sub
    Private Sub GetSettings()
        ' Both this and SaveSettings use the same prefix plus this control's Name, so reading and
        ' saving run under the same ProgName.
        ProgName = "TELVOVAN-Tools\" & Me.Name
        For Each ctl As Control In Me.Controls
            ReadControls(ctl, 0)
        Next
    End Sub

    Private Sub SaveSettings()
        ProgName = "TELVOVAN-Tools\" & Me.Name
        For Each ctl As Control In Me.Controls
            SaveControls(ctl, 0)
        Next
    End Sub

    Private Sub AcInit()
        ' Binds to a ZWCAD instance that is already running; this throws if none is running, since
        ' AcInit itself does not catch here.
        Acad = GetObject(Nothing, "ZWCAD+.Application")
        Try
            ' ActiveDocument fails when no drawing is open, which leaves MyDoc as Nothing for
            ' Reload to handle.
            MyDoc = Acad.ActiveDocument
        Catch ex As Exception
            MyDoc = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Wraps each item with its text for Column, sorts the wrappers with SortComparer and re-adds
    ''' the items in the new order. The direction is stored on the first column header.
    ''' </summary>
    Private Sub listView1_Sort(ByVal Column As Integer, ByVal Ascending As Boolean)
        With ListViewProperties

            Dim i As Integer
            Dim colHead As ColHeader = .Columns(0)
            colHead.ascending = Ascending

            Dim lvCnt As Integer = .Items.Count

            .BeginUpdate()

            Dim arr As New ArrayList

            For i = 0 To lvCnt - 1
                arr.Add(New SortWrapper(.Items.Item(i), Column))
            Next

            arr.Sort(0, arr.Count, New SortWrapper.SortComparer(colHead.ascending))

            .Items.Clear()
            For i = 0 To lvCnt - 1
                .Items.Add(DirectCast(arr.Item(i), SortWrapper).sortItem)
            Next
            .EndUpdate()

        End With
    End Sub

    Private Sub listView1_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs)
        With ListViewProperties

            Dim colHead As ColHeader = .Columns.Item(e.Column)
            ' The direction flips on every click, so clicking one column again reverses its order.
            colHead.ascending = Not (colHead.ascending)

            Dim lvCnt As Integer = .Items.Count

            .BeginUpdate()

            Dim arr As New ArrayList

            Dim i As Integer
            For i = 0 To lvCnt - 1
                arr.Add(New SortWrapper(.Items.Item(i), e.Column))
            Next

            arr.Sort(0, arr.Count, New SortWrapper.SortComparer(colHead.ascending))

            .Items.Clear()
            For i = 0 To lvCnt - 1
                .Items.Add(DirectCast(arr.Item(i), SortWrapper).sortItem)
            Next
            .EndUpdate()

        End With
    End Sub

    Private Function SearchFileId(ByVal FilePath As String) As Integer
        ' Single quotes are doubled so the path stays inside the filter's quoted literal, e.g. a'b
        ' becomes 'a''b'. The Id of the first match is returned; 0 means no row.
        Dim Rows() As DataRow = clsDbTools.dsFiles.Tables(0).Select("Location = '" & Replace(FilePath, "'", "''") & "'")
        If Rows.Count > 0 Then
            Return Rows(0).Item("Id")
        Else
            Return 0
        End If
    End Function

    Private Sub List2ColumnsAdd()
        With ListViewProperties
            .Columns.Clear()
            .Columns.Add(New ColHeader("name", 110, HorizontalAlignment.Left, True))
            .Columns.Add(New ColHeader("property", 250, HorizontalAlignment.Left, True))

        End With
    End Sub

    Private Sub FillList2()
        If Me.InvokeRequired Then
            Dim d As New DelgFillList(AddressOf FillList2)
            Me.Invoke(d)
            Exit Sub
        End If

        ListViewProperties.Items.Clear()
        ListViewProperties.ShowItemToolTips = True

        ' Removing before adding keeps exactly one ColumnClick handler however often FillList2
        ' runs.
        RemoveHandler ListViewProperties.ColumnClick, AddressOf listView1_ColumnClick
        AddHandler ListViewProperties.ColumnClick, AddressOf listView1_ColumnClick
        ' Every refill comes back sorted by the first column, ascending.
        listView1_Sort(0, True)
    End Sub

    Private Sub ResetForm()
        Try
            ListViewProperties.Items.Clear()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Matches either FullName or Name, ignoring case, so an unsaved drawing can be found by its
    ''' name. The shared AcDoc is left set to the last document checked.
    ''' </summary>
    Private Function CheckAcadDocument(ByVal Drawing As String) As ZWCAD.ZcadDocument
        For i As Integer = 0 To Acad.Documents.Count - 1
            AcDoc = Acad.Documents.Cast(Of Object).ElementAtOrDefault(i)
            If AcDoc.FullName.ToLower = Drawing.ToLower Then Return AcDoc
            If AcDoc.Name.ToLower = Drawing.ToLower Then Return AcDoc
        Next
        Return Nothing
    End Function

    Private Sub List2NewNote()
        '############# Neuen Eintrag erstellen ##################

        Dim NewEntry As New frmAddNote

        Dim New1 As Integer = 1
        Try
            Dim ListName As String

            If ListViewProperties.SelectedItems.Count = 0 Then
                MsgBox(txNoSelected, MsgBoxStyle.SystemModal)
                Exit Sub
            End If

            Dim ActiveI As String = ListViewProperties.SelectedItems(0).Tag

            ' Takes the text after "@/" in the item's Tag. If "@/" is absent, IndexOf gives -1, so
            ' Substring(1) drops only the first character.
            Dim ActiveComponent As String = (ActiveI.Substring(ActiveI.IndexOf("@/") + 2))

            ListName = ListViewProperties.SelectedItems(0).Text

            ' Reloads the notes table before the dialog opens, so the dialog works on current
            ' rows.
            clsDbTools.GetDataset("tbDocumentsNotes", clsDbTools.dsDocumentsNotes)
            NewEntry.IndexT = New1
            NewEntry.clsDbTools = clsDbTools
            NewEntry.ActiveI = ActiveI
            NewEntry.Lv = ListViewProperties
            NewEntry.dsDocuments = clsDbTools.dsDocuments
            NewEntry.dsOptions = clsDbTools.dsPluginData
            NewEntry.ShowDialog()

            ' Refreshes the list after the dialog closes, whatever the user chose.
            FillList2()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Finally
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here,
            ' on every way out.
            NewEntry.Dispose()
        End Try
    End Sub

    Private Sub ToolStripButtonReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonReload.Click
        clsObjName = New clsObjName
        ThreadReload()
    End Sub

    Private Sub ToolStripButtonCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCopy.Click
        Try

        Catch ex As Exception
        Finally
        End Try
    End Sub

    Private Sub ToolStripButtonDelLayout_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonDelLayout.Click, ToolStripMenuItemDelete.Click
        Try
            If ListViewProperties.SelectedItems.Count = 0 Then
                MsgBox(txNoSelected, MsgBoxStyle.SystemModal)
                Exit Sub
            End If


        Catch ex As Exception
        Finally
        End Try
    End Sub

    Private Sub ToolStripButtonProperties_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemProp.Click
        Try

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Finally
        End Try
    End Sub

    Private Sub ToolStripButtonNewIndex_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonNewNote.Click, ToolStripMenuItemIndex.Click
        Try
            List2NewNote()
        Catch ex As Exception
        Finally
        End Try
    End Sub

    Private Sub EnableTreeview(ByVal En As Boolean)
        If Me.InvokeRequired Then
            Dim d As New DelgEnableTreeview(AddressOf EnableTreeview)
            Me.Invoke(d, New Object() {En})
            Exit Sub
        End If
        If En = True Then
            TreeViewObjects.Enabled = True
        Else
            TreeViewObjects.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Calls Reload, then stops the timer. If Reload throws, Stop is skipped and the timer keeps
    ''' firing.
    ''' </summary>
    Private Sub Timer1_Elapsed(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        Debug.Print("clsLayouts: Timer running")
        Try
            Reload()
            Timer1.Stop()
        Catch ex As Exception
            Debug.Print("**** Timer1 Error: " & Err.Description)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Listeners get DwgChanged first; the tree state is only rechecked while this control is
    ''' enabled.
    ''' </summary>
    Public Sub DrawingChanged(sender As Object, e As ZwSoft.ZwCAD.ApplicationServices.DocumentCollectionEventArgs) Handles cev.DrawingChanged
        RaiseEvent DwgChanged()
        If Enabled Then Reload()
    End Sub

    ''' <summary>
    ''' Does not rebuild the tree. It only enables it when the active drawing (FullName, or Name if
    ''' unsaved) matches MyDwg, ignoring case, and disables it otherwise, including when no drawing
    ''' is open.
    ''' </summary>
    Public Sub Reload()
        AcInit()
        Dim MyDoc1 As String = ""
        If Not MyDoc Is Nothing Then
            MyDoc1 = MyDoc.FullName
            If MyDoc1 = "" Then MyDoc1 = MyDoc.Name   'If drawing is not saved so far
        End If

        If MyDoc1.ToLower <> MyDwg.ToLower Then
            EnableTreeview(False)
        Else
            EnableTreeview(True)
        End If
    End Sub

    ''' <summary>
    ''' Starts FillTree on a new thread when none is recorded. If one is recorded, it waits 400 ms.
    ''' A finished thread is cleared and the loop starts a fresh one, while a live one is left
    ''' alone.
    ''' </summary>
    Private Sub ThreadReload()
        Try
            EntList = New ArrayList
            AcInit()
            Do
                If th1 Is Nothing Then 'Check if Thread isnt started
                    StopLoad = False
                    ThreadWorking = True
                    th1 = New Thread(AddressOf FillTree)
                    th1.Name = "TreeReload 1"
                    Debug.Print("**** Start Thread TreeReload 1 ****")
                    th1.Start()
                    ' Leaves the whole Try, so the "already started" message is printed only when
                    ' a running thread blocked a new start.
                    Exit Try
                End If

                Thread.Sleep(400)
                If Not th1.IsAlive Then 'Works after a Thread has been started
                    th1 = Nothing
                Else
                    Exit Do
                End If
            Loop
            Debug.Print("**** Thread 1 already started ****")
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub


End Class
