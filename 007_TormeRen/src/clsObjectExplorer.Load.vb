' Builds a tree of the active CAD drawing, with a root node and a Modelspace node, and keeps a
' property list beside it. ThreadReload attaches to the running application through AcInit and
' starts FillTree on the worker thread th1, but only when no earlier load thread is still alive.
' FillTree marshals itself onto the UI thread, resets the filter combo and the list, records the
' drawing name in MyDwg and expands Modelspace. Reload runs when the drawing changes and enables
' the tree only while the active document still matches MyDwg. The list sorts through SortWrapper
' comparers and keeps the sort direction on its ColHeader columns.
Imports System.Runtime.InteropServices.Marshal
Imports Common.ProgressBar
Imports Teigha.DatabaseServices
Imports Teigha.DynamicBlockReferencePropertyData
Imports Teigha.DynamicBlockReferenceProperty
Imports System.Threading
Imports Teigha.Geometry
Imports BricscadApp
Imports Bricscad.ApplicationServices
Imports Common.clsCommon
Imports System.IO
Imports VectorGraphics.Image

Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Shared by every instance and declared without a type, so members such as dsFiles and
    ''' GetDataset are resolved late-bound at run time.
    ''' </summary>
    Public Shared clsDbTools = Nothing

    Private WithEvents Timer1 As System.Windows.Forms.Timer

    Private WithEvents frmFilterDialog As frmFilter

    ''' <summary>
    ''' Declared WithEvents, so assigning a CADEvents object wires it to DrawingChanged.
    ''' </summary>
    Public WithEvents cev As CADEvents 'events for reacting when drawing changed

    ''' <summary>
    ''' The collections are created before anything reads them. List2ColumnsAdd must run before any
    ''' sort, because listView1_Sort casts Columns(0) to ColHeader. If any step throws, the later
    ''' steps are skipped and the error is shown modally.
    ''' </summary>
    Private Sub clsObjectExplorer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Timer1 = New System.Windows.Forms.Timer
        ComboFilter = New ArrayList
        RemoveList = New ArrayList
        Greyone = New ArrayList

        frmFilter = New frmFilter

        hp.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
        hp.SetHelpKeyword(Me, "Objectexplorer")

        BlkImages = New Double() {6, 9, 10, 13, 14, 16, 20}

        ToolStripComboBoxSearch.ToolTipText = txComboSearch
        ProgressBar1.ForeColor = Color.AliceBlue

        Try 'Try

            List2ColumnsAdd()
            ResetForm()
            GetSettings()
            FirstLoad = False
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub

#Region "TreeView"

    ''' <summary>
    ''' Adds a child tagged "dummy" so the tree shows an expand sign before any real children exist;
    ''' the tag separates this placeholder from real nodes.
    ''' </summary>
    Private Sub AddDummyNode(Node As TreeNode)
        'TreeView 1-------------------------------------------
        Dim NodeDummy1 As New TreeNode()
        NodeDummy1.Text = "dummy"
        NodeDummy1.Tag = "dummy"
        Node.Nodes.Add(NodeDummy1)
    End Sub

    ''' <summary>
    ''' On th1, InvokeRequired is true, so Invoke runs the whole body on the UI thread while the
    ''' worker blocks until it returns.
    ''' </summary>
    Private Sub FillTree() ' works async - function runs in ThreadStart

        If Me.InvokeRequired Then
            Dim d As New DelgFillTree(AddressOf FillTree)
            Me.Invoke(d)
        Else
            TreeViewObjects.Enabled = True
            TreeViewObjects.Nodes.Clear()
            frmFilter.ComboBoxFilter.Items.Clear()
            ListViewProperties.Items.Clear()
            frmFilter.ComboBoxFilter.Text = txShowAll
            ComboFilter.Clear()
            ComboFilter.Add("0;" & txShowAll)

            Try 'Try

                ' Stays True while the tree is being built and is cleared after Modelspace has
                ' been expanded.
                FirstLoad = True

                ' The matching EndUpdate is in Finally, so the tree redraws even when loading
                ' throws.
                TreeViewObjects.BeginUpdate() 'dont draw tree until all data are loaded

                MyDoc = Acad.ActiveDocument
                Dim sDoc As String = MyDoc.FullName
                ' When FullName is empty, Name is used instead. The result names the root node and
                ' is stored in MyDwg, which Reload compares against.
                If sDoc = "" Then
                    sDoc = MyDoc.Name
                End If
                MyDwg = sDoc

                clsObjName = New clsObjName
                clsObjName.myApp = Acad
                clsObjName.myDoc = MyDoc
                clsObjName.ReadPosXml("", False)

                '-------------------------------------------------------treenode Root
                Dim NodeRoot As New TreeNode()
                NodeRoot.Text = sDoc
                NodeRoot.Tag = "Root"
                TreeViewObjects.Nodes.Add(NodeRoot)
                NodeRoot.ImageIndex = 0
                NodeRoot.SelectedImageIndex = 0
                '--------------------------------------------------------
                '-------------------------treenode Model
                Dim NodeModelspace As New TreeNode()
                NodeModelspace.Text = txModelspace
                NodeModelspace.Tag = "Model"
                NodeRoot.Nodes.Add(NodeModelspace)        ' Add Node - must be here  
                '---------------------------------------------------
                'add dummy node to Modelspace to make the + sign available
                AddDummyNode(NodeModelspace)

                ' fill child nodes
                '--------------------------
                NodeModelspace.ImageIndex = 1
                NodeModelspace.SelectedImageIndex = 1

                NodeRoot.Expand()
                NodeModelspace.Expand()

                ' Fills Modelspace directly instead of waiting for the user to expand it.
                TreeViewObjectsExpand(NodeModelspace)

                ' The bar is shown full and then reset to zero once loading is done.
                ProgressBar1.Value = ProgressBar1.Maximum
                ThreadWorking = False
                FirstLoad = False
                ' Modelspace may have no children after the expand, so the first child is only
                ' selected when one exists.
                If NodeModelspace.Nodes.Count > 0 Then
                    TreeViewObjects.SelectedNode = NodeModelspace.Nodes.Item(0)
                End If
                ProgressBar1.Value = 0

            Catch ex As Exception
                ' On failure the partial tree is cleared and the busy flag and progress bar are
                ' reset before the message appears.
                TreeViewObjects.Nodes.Clear()
                ThreadWorking = False
                ProgressBar1.Value = 0
                MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            Finally
                TreeViewObjects.EndUpdate()
            End Try
        End If
    End Sub


#Region "Sort nodes"
    Public Sub SortNodes(ByVal NodesCollection As TreeNodeCollection, _
       Optional ByVal Ascending As Boolean = True)
        Dim Top As Integer = NodesCollection.Count
        For I As Integer = 0 To Top
            Dim Bottom As Integer = NodesCollection.Count
            Do While Bottom > I
                Bottom -= 1
                Dim Node1 As TreeNode = NodesCollection(I)
                Dim Node2 As TreeNode = NodesCollection(Bottom)
                Dim Compare As Integer = Node1.Text.CompareTo(Node2.Text)
                ' And binds tighter than OrElse, so this reads (Ascending And Compare > 0) OrElse
                ' (Not Ascending And Compare < 0).
                If Ascending And Compare > 0 OrElse Not Ascending And Compare < 0 Then
                    With NodesCollection
                        .Remove(Node1)
                        .Remove(Node2)
                        .Insert(I, Node2)
                        .Insert(Bottom, Node1)
                    End With
                End If
            Loop
        Next
    End Sub
    '--------------------------------------------------------------------
#End Region

#End Region

    ''' <summary>
    ''' Sets the shared ProgName before walking the top-level Controls, so each ReadControls call
    ''' runs under this control's Name.
    ''' </summary>
    Private Sub GetSettings() ' GetSettings

        ProgName = "TELVOVAN-Tools\" & Name

        For Each ctl As Control In Controls
            ReadControls(ctl, 0)
        Next
    End Sub

    ''' <summary>
    ''' Mirrors GetSettings with the same ProgName, so the values saved here are written under the
    ''' same name they are read from.
    ''' </summary>
    Private Sub SaveSettings() ' SaveSettings

        ProgName = "TELVOVAN-Tools\" & Name

        For Each ctl As Control In Controls
            SaveControls(ctl, 0)
        Next
    End Sub

    ''' <summary>
    ''' GetObject with no path attaches to an already running instance by its ProgID and throws when
    ''' none is running. Only the ActiveDocument lookup is guarded, so with no open document MyDoc
    ''' becomes Nothing.
    ''' </summary>
    Private Sub AcInit()
        Acad = GetObject(, "BricscadApp.AcadApplication")
        Try
            MyDoc = Acad.ActiveDocument
        Catch ex As Exception
            MyDoc = Nothing
        End Try
    End Sub


#Region "List2 Liste 2 Columns"
    ''' <summary>
    ''' The direction is always stored on column 0, whichever column is sorted. MaxItems is read
    ''' before Clear, so the re-add loop uses the original count.
    ''' </summary>
    Private Sub listView1_Sort(Column As Integer, Ascending As Boolean)
        Dim hti As ColHeader = CType(ListViewProperties.Columns(0), ColHeader) 'save sort direction with column 0
        hti.ascending = Ascending

        Dim MaxItems As Integer = ListViewProperties.Items.Count
        ListViewProperties.BeginUpdate()
        '-----------------------------
        Dim SortArr As New ArrayList()
        For i As Integer = 0 To MaxItems - 1
            SortArr.Add(New SortWrapper(ListViewProperties.Items(i), Column))
        Next
        SortArr.Sort(0, SortArr.Count, New SortWrapper.SortComparer(hti.ascending))
        '----------------------------
        ListViewProperties.Items.Clear()
        For i As Integer = 0 To MaxItems - 1
            ListViewProperties.Items.Add(CType(SortArr(i), SortWrapper).sortItem)
        Next
        ListViewProperties.EndUpdate()
    End Sub

    ''' <summary>
    ''' Toggles the clicked column's own flag, so each column remembers its direction and repeated
    ''' clicks alternate between ascending and descending.
    ''' </summary>
    Private Sub listView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)

        Dim hti As ColHeader = CType(ListViewProperties.Columns(e.Column), ColHeader)
        hti.ascending = Not hti.ascending

        Dim MaxItems As Integer = ListViewProperties.Items.Count
        ListViewProperties.BeginUpdate()
        '-----------------------------
        Dim SortArr As New ArrayList()
        For i As Integer = 0 To MaxItems - 1
            SortArr.Add(New SortWrapper(ListViewProperties.Items(i), e.Column))
        Next
        SortArr.Sort(0, SortArr.Count, New SortWrapper.SortComparer(hti.ascending))
        '----------------------------
        ListViewProperties.Items.Clear()
        For i As Integer = 0 To MaxItems - 1
            ListViewProperties.Items.Add(CType(SortArr(i), SortWrapper).sortItem)
        Next
        ListViewProperties.EndUpdate()
    End Sub

    ''' <summary>
    ''' Filters with a DataTable.Select expression. Single quotes are doubled so a path such as
    ''' C:\it's.dwg stays one literal. Returns the Id of the first match, or 0 when nothing matches.
    ''' </summary>
    Private Function SearchFileId(FilePath As String) As Integer ' searches the FileId of the file
        Dim dr() As DataRow 'Datarow array to hold the result
        dr = clsDbTools.dsFiles.Tables(0).Select("Location = '" & Replace(FilePath, "'", "''") & "'")
        If dr.Count > 0 Then
            Return dr(0)("Id")
        End If
        Return 0
    End Function

    Private Sub List2ColumnsAdd()

        With ListViewProperties
            .Columns.Clear()
            .Columns.Add(New ColHeader("name", 110, HorizontalAlignment.Left, True))
            .Columns.Add(New ColHeader("property", 250, HorizontalAlignment.Left, True))
        End With

    End Sub


    ''' <summary>
    ''' The items are cleared before sorting. RemoveHandler before AddHandler keeps exactly one
    ''' ColumnClick handler attached, however often this runs.
    ''' </summary>
    Private Sub FillList2()
        If Me.InvokeRequired Then
            Dim d As New DelgFillList(AddressOf FillList2)
            Me.Invoke(d)
        Else

            ListViewProperties.Items.Clear()

            ListViewProperties.ShowItemToolTips = True
            RemoveHandler ListViewProperties.ColumnClick, AddressOf listView1_ColumnClick
            AddHandler ListViewProperties.ColumnClick, AddressOf listView1_ColumnClick
            listView1_Sort(0, True)
        End If
    End Sub

    ''' <summary>
    ''' Any error while clearing the list is swallowed.
    ''' </summary>
    Private Sub ResetForm()
        Try
            ListViewProperties.Items.Clear()
        Catch ex As Exception

        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Matches case-insensitively against either FullName or Name and returns the first hit, or
    ''' Nothing. The shared AcDoc is left pointing at the last document checked.
    ''' </summary>
    Private Function CheckAcadDocument(Drawing As String) As BricscadApp.AcadDocument
        For Iz As Integer = 0 To Acad.Documents.Count - 1
            AcDoc = Acad.Documents(Iz)
            If AcDoc.FullName.ToLower = Drawing.ToLower Then
                Return AcDoc
            End If
            If AcDoc.Name.ToLower = Drawing.ToLower Then
                Return AcDoc
            End If
        Next
        Return Nothing
    End Function


#Region "List2 Index"
    ''' <summary>
    ''' The selected item's Tag must be a string. The text after "@/" is taken: for "abc@/x/y",
    ''' IndexOf gives 3, plus 2 is 5, which yields "x/y".
    ''' </summary>
    Private Sub List2NewNote()

        Dim frm As frmAddNote = New frmAddNote 'Note Form
        Dim IndexT As Integer = 1

        Try 'Try

            If ListViewProperties.SelectedItems.Count = 0 Then 'No Entity Selected
                MsgBox(txNoSelected, MsgBoxStyle.SystemModal)
                Exit Sub
            End If

            Dim sTL As String = CType(ListViewProperties.SelectedItems.Item(0).Tag, String)
            Dim AdrPathx = sTL.Substring(sTL.IndexOf("@/") + 2)
            Dim ActTitle As String = ListViewProperties.SelectedItems.Item(0).Text

            ' The notes table is loaded before the datasets are handed to the form.
            clsDbTools.GetDataset("tbDocumentsNotes", clsDbTools.dsDocumentsNotes)

            frm.IndexT = IndexT
            frm.clsDbTools = clsDbTools
            frm.ActiveI = sTL
            frm.Lv = ListViewProperties
            frm.dsDocuments = clsDbTools.dsDocuments
            frm.dsOptions = clsDbTools.dsPluginData

            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed in
            ' Finally. The list is refilled afterwards to show the new note.
            frm.ShowDialog()


            FillList2()

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Finally
            frm.Dispose()
        End Try


    End Sub
#End Region


    ''' <summary>
    ''' A fresh clsObjName is created before the reload thread starts, and FillTree replaces it
    ''' again once it runs.
    ''' </summary>
    Private Sub ToolStripButtonReload_Click(sender As Object, e As EventArgs) Handles ToolStripButtonReload.Click
        clsObjName = New clsObjName
        ThreadReload()
    End Sub

    Private Sub ToolStripButtonCopy_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemCopy.Click
        Try


        Catch ex As Exception

        Finally

        End Try

    End Sub

    Private Sub ToolStripButtonDelLayout_Click(sender As Object, e As EventArgs) Handles ToolStripButtonDelLayout.Click, ToolStripMenuItemDelete.Click

        Try

            If ListViewProperties.SelectedItems.Count = 0 Then 'No Entity Selected
                MsgBox(txNoSelected, MsgBoxStyle.SystemModal)
                Exit Sub
            End If

        Catch ex As Exception

        Finally

        End Try
    End Sub

    Private Sub ToolStripButtonProperties_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemProp.Click
        Try

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' List2NewNote already reports its own errors, so this handler adds no message.
    ''' </summary>
    Private Sub ToolStripButtonNewIndex_Click(sender As Object, e As EventArgs) Handles ToolStripButtonNewNote.Click, ToolStripMenuItemIndex.Click
        Try
            List2NewNote()
        Catch ex As Exception

        Finally

        End Try

    End Sub

#Region "Enable Treeview"
    ''' <summary>
    ''' The Boolean is passed through Invoke as a one-element object array so the call is repeated
    ''' on the UI thread.
    ''' </summary>
    Private Sub EnableTreeview(En As Boolean)
        If Me.InvokeRequired Then
            Dim d As New DelgEnableTreeview(AddressOf EnableTreeview)
            Me.Invoke(d, New Object() {En})
        Else
            If En Then
                TreeViewObjects.Enabled = True
            Else
                TreeViewObjects.Enabled = False
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Reload runs before Stop, so each Start gives one reload. If Reload throws, Stop is skipped
    ''' and the timer ticks again.
    ''' </summary>
    Private Sub Timer1_Elapsed(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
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
    ''' DwgChanged is raised for listeners first, and the tree state is refreshed only while the
    ''' control is enabled.
    ''' </summary>
    Public Sub DrawingChanged(sender As Object, e As Bricscad.ApplicationServices.DocumentCollectionEventArgs) Handles cev.DrawingChanged
        RaiseEvent DwgChanged()
        If Me.Enabled Then Reload()
    End Sub

    ''' <summary>
    ''' Does not rebuild the tree. It only enables the tree while the active drawing is the one
    ''' FillTree loaded: switching from A.dwg to B.dwg disables it until A.dwg is active again. With
    ''' no document, sDoc stays "" and the tree is disabled.
    ''' </summary>
    Public Sub Reload()
        AcInit()

        Dim sDoc As String = ""
        If Not MyDoc Is Nothing Then
            sDoc = MyDoc.FullName
            If sDoc = "" Then
                sDoc = MyDoc.Name
            End If
        End If

        If sDoc.ToLower <> MyDwg.ToLower Then

            EnableTreeview(False)

        Else
            EnableTreeview(True)
        End If
    End Sub


    ''' <summary>
    ''' When th1 exists, the loop waits 400 ms. A finished thread is cleared and the loop starts a
    ''' new one, but a thread that is still running is left alone and no second load starts.
    ''' </summary>
    Private Sub ThreadReload()
        Try
            EntList = New ArrayList
            AcInit()

            Do
                If th1 Is Nothing Then
                    StopLoad = False
                    ThreadWorking = True

                    th1 = New Thread(AddressOf FillTree)
                    th1.Name = "TreeReload 1"
                    Debug.Print("**** Start Thread TreeReload 1 ****")
                    th1.Start()
                    Exit Do
                Else
                    Thread.Sleep(400)
                    If Not th1.IsAlive Then
                        th1 = Nothing
                    Else
                        Debug.Print("**** Thread 1 already started ****")
                        Exit Do
                    End If
                End If
            Loop
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub

End Class
