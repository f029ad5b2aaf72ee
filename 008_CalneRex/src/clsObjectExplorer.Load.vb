' Builds and refreshes an explorer panel for the active CAD drawing, made of a tree of the
' drawing's objects and a two-column property list. The tree is filled on a worker thread by
' ThreadReload, and FillTree then marshals itself back onto the UI thread. FillTree records the
' loaded drawing in MyDwg. Reload and DrawingChanged later compare the active drawing with MyDwg
' and disable the tree while another drawing is active. Property-list sorting wraps each row in a
' SortWrapper, and note creation hands the late-bound clsDbTools datasets to a modal dialog.
Imports System.Threading
Imports GrxCAD.ApplicationServices
Imports CalneRex.Common

Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Late-bound and shared by every instance of the control. It must be assigned before
    ''' SearchFileId or List2NewNote run, because both call members on it.
    ''' </summary>
    Public Shared clsDbTools As Object = Nothing

#Region "loadTempNotes"


#End Region



    '####################################################################################


    ' Form_load mit allen Settings
    Private Sub clsObjectExplorer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Columns are created before ResetForm and GetSettings, so that restored settings act on a
        ' list that already has its headers. FirstLoad is cleared only if all three steps succeed.
        Timer1 = New System.Windows.Forms.Timer
        ComboFilter = New ArrayList
        RemoveList = New ArrayList
        Greyone = New ArrayList
        frmFilter = New frmFilter
        hp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.KeywordIndex)
        hp.SetHelpKeyword(Me, "Objectexplorer")

        BlkImages = New Double() {6, 9, 10, 13, 14, 16, 20}

        ToolStripComboBoxSearch.ToolTipText = txComboSearch
        ProgressBar1.ForeColor = Color.AliceBlue


        Try

            Call List2ColumnsAdd()
            ResetForm()
            GetSettings()
            FirstLoad = False
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try

    End Sub

    ''' <summary>
    ''' A placeholder child makes the tree draw an expand marker on a node whose children have not
    ''' been loaded yet.
    ''' </summary>
    Private Sub AddDummyNode(Node As TreeNode)
        Dim DummyNode As New TreeNode
        DummyNode.Text = "dummy"
        DummyNode.Tag = "dummy"
        Node.Nodes.Add(DummyNode)
    End Sub

    ''' <summary>
    ''' Always reached through ThreadReload on a worker thread, so the first branch re-invokes the
    ''' method on the UI thread before it touches any control.
    ''' </summary>
    Private Sub FillTree()

        If Me.InvokeRequired Then
            Dim setCallBack As New DelgFillTree(AddressOf FillTree)
            Me.Invoke(setCallBack)
        Else
            TreeViewObjects.Enabled = True
            TreeViewObjects.Nodes.Clear()
            frmFilter.ComboBoxFilter.Items.Clear()
            ListViewProperties.Items.Clear()
            frmFilter.ComboBoxFilter.Text = txShowAll
            ComboFilter.Clear()
            ' Entries take the form "key;text", and this first entry uses key 0 for the show-all
            ' choice.
            ComboFilter.Add("0;" & txShowAll)

            Try
                FirstLoad = True
                TreeViewObjects.BeginUpdate()
                MyDoc = Acad.ActiveDocument
                Dim dwg As String = MyDoc.FullName
                ' An unsaved drawing has an empty FullName, so its document Name is used instead.
                ' The same fallback in Reload keeps the two values comparable.
                If dwg = "" Then dwg = MyDoc.Name

                MyDwg = dwg

                clsObjName = New clsObjName
                clsObjName.myApp = Acad
                clsObjName.myDoc = MyDoc

                clsObjName.ReadPosXml("", False)

                Dim ParentNode As New TreeNode
                ParentNode.Text = dwg
                ParentNode.Tag = "Root"
                TreeViewObjects.Nodes.Add(ParentNode)
                ParentNode.ImageIndex = 0
                ParentNode.SelectedImageIndex = 0

                Dim TreeNode1 As New TreeNode
                TreeNode1.Text = txModelspace
                TreeNode1.Tag = "Model"
                ParentNode.Nodes.Add(TreeNode1)

                AddDummyNode(TreeNode1)
                TreeNode1.ImageIndex = 1
                TreeNode1.SelectedImageIndex = 1

                ParentNode.Expand()
                TreeNode1.Expand()
                ' The Model node's children are built by TreeViewObjectsExpand. The selection
                ' below assumes that call left at least one child under the node.
                TreeViewObjectsExpand(TreeNode1)

                ProgressBar1.Value = ProgressBar1.Maximum
                ThreadWorking = False
                FirstLoad = False

                TreeViewObjects.SelectedNode = TreeNode1.Nodes.Item(0)
                ProgressBar1.Value = 0

            Catch ex As Exception

                ' On any failure the half-built tree is discarded, while the Finally block still
                ' ends the update so the control repaints.
                TreeViewObjects.Nodes.Clear()
                ThreadWorking = False
                ProgressBar1.Value = 0
            Finally
                TreeViewObjects.EndUpdate()
            End Try

        End If
    End Sub


    ''' <summary>
    ''' An exchange sort on node text. For each position i it compares node i with every later node,
    ''' going from the last one down, and swaps the two by removing both and reinserting them.
    ''' Example: with nodes b and a, ascending, "b".CompareTo("a") &gt; 0, so b and a are removed, a
    ''' is inserted at 0 and b at 1. Passing Ascending False swaps when the comparison is below
    ''' zero.
    ''' </summary>
    Public Sub SortNodes(ByVal NodesCollection As TreeNodeCollection, Optional ByVal Ascending As Boolean = True)
        ' Dimensionen
        Dim i As Integer
        Dim x As Integer
        Dim Comparison As Integer
        Dim Sorted As Integer
        Dim Node1 As TreeNode
        Dim Node2 As TreeNode
        ' Collection durchlaufen
        For i = 0 To NodesCollection.Count
            ' hinterste Index sichern
            x = NodesCollection.Count
            ' solange noch Items gefunden wurden
            Do While x > i
                ' wieder runterzählen
                x -= 1
                Node1 = NodesCollection(i)
                Node2 = NodesCollection(x)
                ' Knoteninhalt vergleichen
                Comparison = Node1.Text.CompareTo(Node2.Text)
                ' Sortierergebnis ermitteln
                Sorted = CInt(Ascending And Comparison > 0) Or (Not Ascending And Comparison < 0)
                ' Austauschen, wenn Sortierung ungleich
                If Sorted Then
                    With NodesCollection
                        .Remove(Node1)
                        .Remove(Node2)
                        .Insert(i, Node2)
                        .Insert(x, Node1)
                    End With
                End If
            Loop
        Next
    End Sub

    Private Sub GetSettings()
        'Starten
        ProgName = "TELVOVAN-Tools\" & Me.Name
        For Each ctl As Control In Me.Controls
            'all controls in here
            ReadControls(ctl, 0)
        Next
    End Sub

    Private Sub SaveSettings()
        'Starten
        ProgName = "TELVOVAN-Tools\" & Me.Name

        For Each ctl As Control In Me.Controls
            'all controls in here
            SaveControls(ctl, 0)
        Next

    End Sub

    Private Sub AcInit()

        ' GetObject with no path attaches to the CAD instance that is already running. When no
        ' document is open, ActiveDocument throws and MyDoc becomes Nothing.
        Acad = GetObject(, "GCAD.Application")

        Try
            MyDoc = Acad.ActiveDocument
        Catch ex As Exception
            MyDoc = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' The sort direction is stored on column 0's header whatever Column is. Items are copied out,
    ''' sorted through SortWrapper.SortComparer, and re-added between BeginUpdate and EndUpdate.
    ''' </summary>
    Private Sub listView1_Sort(ByVal Column As Integer, Ascending As Boolean)

        With ListViewProperties
            Dim ch As ColHeader = .Columns(0) ' column 0 is always the name
            ch.ascending = Ascending

            ' initialize the item count to use for adding
            Dim rowCount As Integer = .Items.Count

            ' begin updating the ListView
            .BeginUpdate()

            ' go through the items and store them in an arraylist
            ' along with a sortwrapper to sort them
            Dim sortList As New ArrayList()
            For i As Integer = 0 To rowCount - 1
                sortList.Add(New SortWrapper(.Items.Item(i), Column))
            Next

            ' Sort the ArrayList. The SortComparer of the SortWrapper
            ' collates the list
            sortList.Sort(0, sortList.Count, New SortWrapper.SortComparer(ch.ascending))

            ' reorder the ListView by adding the items in the sorted order 
            ' This will be much faster as the listview has not been repainted
            ' since the BeginUpdate() method was called...
            .Items.Clear()
            For i As Integer = 0 To rowCount - 1
                .Items.Add((CType(sortList(i), SortWrapper)).sortItem)
            Next

            ' finalize the list and update
            .EndUpdate()
        End With
    End Sub


    ''' <summary>
    ''' Toggling the header's stored direction makes repeated clicks on the same column alternate
    ''' between ascending and descending.
    ''' </summary>
    Private Sub listView1_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs)

        With ListViewProperties
            Dim ch As ColHeader = .Columns(e.Column)
            ch.ascending = Not ch.ascending

            ' initialize the item count to use for adding
            Dim rowCount As Integer = .Items.Count

            ' begin updating the ListView
            .BeginUpdate()

            ' go through the items and store them in an arraylist
            ' along with a sortwrapper to sort them
            Dim sortList As New ArrayList()
            For i As Integer = 0 To rowCount - 1
                sortList.Add(New SortWrapper(.Items.Item(i), e.Column))
            Next

            ' Sort the ArrayList. The SortComparer of the SortWrapper
            ' collates the list
            sortList.Sort(0, sortList.Count, New SortWrapper.SortComparer(ch.ascending))

            ' reorder the ListView by adding the items in the sorted order 
            ' This will be much faster as the listview has not been repainted
            ' since the BeginUpdate() method was called...
            .Items.Clear()
            For i As Integer = 0 To rowCount - 1
                .Items.Add((CType(sortList(i), SortWrapper)).sortItem)
            Next

            ' finalize the list and update
            .EndUpdate()

        End With
    End Sub


    ''' <summary>
    ''' Single quotes are doubled to escape them in the DataTable filter, so C:\a'b.dwg becomes
    ''' 'C:\a''b.dwg'. LIKE without wildcards acts as an equality test. The Id of the first matching
    ''' row is returned, or 0 if no row matches.
    ''' </summary>
    Private Function SearchFileId(FilePath As String) As Integer
        Dim dr() As DataRow = clsDbTools.dsFiles.Tables(0).Select("Location like '" & Replace(FilePath, "'", "''") & "'")

        If dr.Count > 0 Then
            Return dr(0)("Id")
        Else
            Return 0
        End If

    End Function

    Private Sub List2ColumnsAdd()

        With ListViewProperties
            .Columns.Clear()
            ' Both headers are ColHeader instances, which the sort routines cast back to read and
            ' store their direction.
            .Columns.Add(New ColHeader("name", 110, HorizontalAlignment.Left, True))
            .Columns.Add(New ColHeader("property", 250, HorizontalAlignment.Left, True))
        End With

    End Sub

    Private Sub FillList2()
        If Me.InvokeRequired Then
            Dim setCallBack As New DelgFillList(AddressOf FillList2)
            Me.Invoke(setCallBack)
        Else


            'List2 füllen
            ListViewProperties.Items.Clear()
            ListViewProperties.ShowItemToolTips = True
            ' Removing the handler before adding it means that repeated calls leave exactly one
            ' ColumnClick subscription.
            RemoveHandler ListViewProperties.ColumnClick, AddressOf listView1_ColumnClick
            AddHandler ListViewProperties.ColumnClick, AddressOf listView1_ColumnClick
            Call listView1_Sort(0, True)
        End If
    End Sub


    Private Sub ResetForm()
        'List2 leeren
        Try
            ListViewProperties.Items.Clear()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first open document whose full path or name matches, ignoring case, or Nothing.
    ''' As a side effect it leaves the last document checked in AcDoc.
    ''' </summary>
    Private Function CheckGcadDocument(Drawing As String) As GcadVbaLib.GcadDocument

        For i = 0 To Acad.Documents.Count - 1

            AcDoc = Acad.Documents(i)

            If AcDoc.FullName.ToLower = Drawing.ToLower Then Return AcDoc
            If AcDoc.Name.ToLower = Drawing.ToLower Then
                Return AcDoc
            End If
        Next
        Return Nothing
    End Function

    Private Sub List2NewNote()

        Dim Index As Integer
        Dim frmAddNote As New frmAddNote

        Index = 1
        Try
            Dim DwgPath As String
            Dim Obj1 As String
            Dim ID1 As String
            If ListViewProperties.SelectedItems.Count = 0 Then MsgBox(txNoSelected, MsgBoxStyle.SystemModal) : Exit Sub

            ' The item's Tag holds the drawing path followed by "@/" and an id. If "@/" is absent,
            ' IndexOf gives -1 and Substring(1) returns everything after the first character.
            DwgPath = ListViewProperties.SelectedItems(0).Tag
            ID1 = DwgPath.Substring(DwgPath.IndexOf("@/") + 2)

            Obj1 = ListViewProperties.SelectedItems(0).Text

            ' The notes table is loaded before the dialog opens. The list is rebuilt only after
            ' the modal dialog closes and has been disposed.
            clsDbTools.GetDataset("tbDocumentsNotes", clsDbTools.dsDocumentsNotes)

            frmAddNote.IndexT = Index

            frmAddNote.clsDbTools = clsDbTools

            frmAddNote.ActiveI = DwgPath
            frmAddNote.Lv = ListViewProperties

            frmAddNote.dsDocuments = clsDbTools.dsDocuments
            frmAddNote.dsOptions = clsDbTools.dsPluginData
            frmAddNote.ShowDialog()
            frmAddNote.Dispose()
            Call FillList2()

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Finally

        End Try
    End Sub

    '####################################################################################

    Private Sub ToolStripButtonReload_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs)
        ' A fresh clsObjName is created before the reload, and FillTree then replaces it again on
        ' the UI thread.
        clsObjName = New clsObjName()
        Call ThreadReload()
    End Sub

    Private Sub ToolStripButtonCopy_Click(sender As Object, e As EventArgs)

        Try

        Catch ex As Exception

        Finally
        End Try
    End Sub

    Private Sub ToolStripButtonDelLayout_Click(sender As Object, e As EventArgs)

        Try

            If ListViewProperties.SelectedItems.Count = 0 Then MsgBox(txNoSelected, MsgBoxStyle.SystemModal) : Exit Sub

        Catch ex As Exception

        Finally
        End Try
    End Sub

    Private Sub ToolStripButtonProperties_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs)

        Try

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)

        Finally
        End Try
    End Sub

    Private Sub ToolStripButtonNewIndex_Click(sender As System.Object, e As System.EventArgs)
        Try

            Call List2NewNote()

        Catch ex As Exception

        Finally
        End Try
    End Sub

    Private Sub EnableTreeview(En As Boolean)

        If Me.InvokeRequired Then
            Dim setCallBack As New DelgEnableTreeview(AddressOf EnableTreeview)
            Me.Invoke(setCallBack, En)
        Else

            If En = True Then
                TreeViewObjects.Enabled = True
            Else
                TreeViewObjects.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works as a one-shot: after a Reload that succeeds, the timer stops. If Reload throws, Stop
    ''' is skipped and the timer keeps firing.
    ''' </summary>
    Private Sub Timer1_Elapsed(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        Debug.Print("clsLayouts: Timer running")
        Try
            Call Reload()
            Timer1.Stop()
        Catch ex As Exception
            Debug.Print("**** Timer1 Error: " & Err.Description)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Subscribers get DwgChanged even while the control is disabled; only the Reload depends on
    ''' Enabled.
    ''' </summary>
    Public Sub DrawingChanged(sender As Object, e As DocumentCollectionEventArgs) Handles cev.DrawingChanged

        RaiseEvent DwgChanged()

        If Me.Enabled Then
            Call Reload()
        End If
    End Sub

    ''' <summary>
    ''' Disables the tree when the active drawing differs from the one it was built for, comparing
    ''' without regard to case. For example, after a tree built for C:\a.dwg, switching to b.dwg
    ''' disables it and switching back enables it again. With no open document, dwg stays empty and
    ''' is compared as such.
    ''' </summary>
    Public Sub Reload()
        Call AcInit()

        Dim dwg As String = ""
        If Not MyDoc Is Nothing Then
            dwg = MyDoc.FullName
            If dwg = "" Then dwg = MyDoc.Name
        End If

        If dwg.ToLower <> MyDwg.ToLower Then
            Call EnableTreeview(False)
            Exit Sub
        End If

        Call EnableTreeview(True)

    End Sub

    '####################################################################################
#Region "Start"

    ''' <summary>
    ''' Starts at most one fill thread. If a previous thread exists, the method waits 400 ms. If
    ''' that thread is then dead, it is cleared and the loop starts a new one; if it is still
    ''' running, the request is dropped.
    ''' </summary>
    Private Sub ThreadReload()
        Try

            EntList = New ArrayList
            Call AcInit()


            While True
                If th1 Is Nothing Then
                    StopLoad = False
                    ThreadWorking = True

                    th1 = New Thread(New ThreadStart(AddressOf FillTree))
                    th1.Name = "TreeReload 1"
                    Debug.Print("**** Start Thread TreeReload 1 ****")
                    th1.Start()

                    Exit While
                Else
                    System.Threading.Thread.Sleep(400)
                    If Not th1.IsAlive Then
                        th1 = Nothing
                    Else
                        Debug.Print("**** Thread 1 already started ****")
                        Exit While
                    End If
                End If
            End While

        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class
