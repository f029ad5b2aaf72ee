' Lets the user navigate and filter the object tree of the explorer control, whose first root node
' holds category nodes and whose entity nodes carry the entity handle string in their Tag. Show
' and pick link the tree to the drawing: one highlights and zooms to the selected node's entity,
' the other picks an entity in the drawing and selects its node. UseFilter detaches second-level
' nodes that fail any active filter and records their parents in RemoveParents, so the next call
' can first reattach them and always filter the complete tree. FastSearch collects matching nodes
' into FastSearchNodes and lists them in the search combo box, and the back and forward buttons
' cycle through them using FastSearchPointer.
Imports BrxApp = Bricscad.ApplicationServices.Application
Imports BrxDb = Bricscad.DatabaseServices
Imports BrxCmd = Bricscad.EditorInput
Imports BrxGe = Teigha.Geometry
Imports BrxColor = Teigha.Colors
Imports Teigha.Runtime
Imports System.Data.OleDb
Imports BricscadDb = Teigha.DatabaseServices
Imports BricscadApp = Bricscad.ApplicationServices
Imports System.Math
Imports System.Collections
Imports System.Data.SqlClient
Imports TELVOVAN_Lib
Imports TELVOVAN_Lib.Common
Imports TD_Mgd
Imports BrxMgd
Imports System.Text.RegularExpressions
Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

#Region "Vars"
    ''' <summary>
    ''' Maps each node detached by UseFilter to the parent it had at removal time, because
    ''' TreeNode.Remove clears Parent; it is filled only during removal and cleared once the nodes
    ''' are reattached.
    ''' </summary>
    Private RemoveParents As New Hashtable
#End Region

    ''' <summary>
    ''' The selected node's Tag is handed over as the handle, and the returned entity is kept in
    ''' ActiveEnt so the unmark button can drop its highlight later; any exception leaves ActiveEnt
    ''' unchanged.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click, ToolStripMenuItemShow.Click
        Dim Hd As String = ""
        Try
            If TreeViewObjects.SelectedNode IsNot Nothing Then
                Hd = TreeViewObjects.SelectedNode.Tag
                ActiveEnt = Common.HighlightAndZoomSingleEntity(Hd)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only the entity last shown through the show button is un-highlighted; the trailing vbCr
    ''' makes the command line execute REDRAW.
    ''' </summary>
    Private Sub ToolStripButtonUnselect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonUnselect.Click, ToolStripMenuItemUnmark.Click
        If Not ActiveEnt Is Nothing Then
            ActiveEnt.Highlight(False)
            MyDoc.SendCommand("_REDRAW" & vbCr)
        End If
    End Sub
    ''' <summary>
    ''' Lets the user pick one entity in the drawing with the txSelect prompt, then locates the tree
    ''' node whose Tag equals that entity's handle.
    ''' </summary>
    Private Sub ToolStripButtonSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSelect.Click
        AcInit()
        Dim acentity As BricscadDb.AcadEntity
        Dim pp As Object = Nothing
        acentity = Nothing
        Try

            Dim entPick As BricscadApp.AcadUtility

            basInit.AcadActivate()

            If MyDoc IsNot Nothing Then
                entPick = MyDoc.Utility
                ' GetEntity fills acentity and the pick point pp by reference; any exception, such
                ' as one from an aborted pick, ends the handler silently through the Catch.
                CType(entPick, BricscadApp.IAcadUtility).GetEntity(acentity, pp, txSelect)
                If acentity IsNot Nothing Then

                    Dim EntBlocks As New ArrayList
                    Dim HandleRef As String = acentity.Handle
                    Dim ProjectNode As TreeNode = TreeViewObjects.Nodes(0)
                    ' The first category is selected before the search, so it stays selected when
                    ' no node matches the handle; this needs a project root with at least one
                    ' child.
                    ActivateNode(ProjectNode.Nodes(0))
                    If Not ProjectNode.IsExpanded Then ProjectNode.Expand()
                    SearchNode(ProjectNode, HandleRef)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Depth-first walk comparing each Tag to the handle without regard to case, so handle "1A3F"
    ''' matches Tag "1a3f"; a matching node is not searched further, and every match is activated in
    ''' turn, so the last match visited ends up selected.
    ''' </summary>
    Private Sub SearchNode(ByVal ParentNode As TreeNode, ByVal EntId As String)
        Dim RemoveList As New ArrayList
        If ParentNode.Nodes.Count > 0 Then
            For Each Node As TreeNode In ParentNode.Nodes
                If Node.Tag.ToString.ToLower = EntId.ToLower Then
                    ActivateNode(Node)

                Else
                    If Node.Nodes.Count > 0 Then SearchNode(Node, EntId)
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Expands the parent so the node can be shown, then selects it and scrolls it into view; the
    ''' node must have a parent, so a root node cannot be passed.
    ''' </summary>
    Private Sub ActivateNode(ByVal Node As TreeNode)
        Node.Parent.Expand()
        TreeViewObjects.SelectedNode = Node
        Node.EnsureVisible()
    End Sub
    ''' <summary>
    ''' A second-level node is removed when it fails any active criterion: ImageId of 0 or less,
    ''' empty FilterText or RemoveText, and a Nothing or empty EntList each switch their criterion
    ''' off. FirstLoad stays True while the filter runs and is reset in Finally.
    ''' </summary>
    Private Sub UseFilter(ByVal ImageId As Integer, ByVal FilterText As String, ByVal RemoveText As String, ByVal EntList() As String)
        Try
            Me.Cursor = Cursors.WaitCursor
            FirstLoad = True
            ListViewProperties.Items.Clear()
            TotalFilterBlkGrp = 0
            TotalFilterBlocks = 0
            TotalFilterGroups = 0
            ' Nodes detached by the previous call are reattached first; only nodes with an
            ' ImageIndex above 0 are put back.
            If RemoveList.Count > 0 Then
                For i As Integer = 0 To RemoveList.Count - 1
                    Dim Ent As TreeNode = RemoveList.Item(i)
                    If Ent.ImageIndex > 0 Then
                        Try
                            Dim OldParent As TreeNode = CType(RemoveParents(Ent), TreeNode)
                            ' Without a recorded parent the node falls back to the first category.
                            If OldParent Is Nothing Then OldParent = TreeViewObjects.Nodes(0).Nodes(0)
                            OldParent.Nodes.Add(Ent)
                        Catch ex As Exception

                        End Try
                    End If
                Next
                ' Add appends at the end, so sorting by text puts reattached nodes back into their
                ' place.
                TreeViewObjects.Sort()
                RemoveList.Clear()
                RemoveParents.Clear()
            End If
            Try
                ' Keeps only nodes whose ImageIndex equals ImageId: with ImageId 3, a node with
                ' index 3 stays and one with index 5 is queued for removal.
                If ImageId > 0 Then
                    For Each Ent As TreeNode In TreeViewObjects.Nodes(0).Nodes
                        If Not Ent Is Nothing Then
                            For Each SubEnt As TreeNode In Ent.Nodes
                                If Not SubEnt Is Nothing Then
                                    Dim RemoveIt As Boolean = False
                                    If SubEnt.ImageIndex <> ImageId And Not RemoveIt Then
                                        RemoveList.Add(SubEnt)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
                ' String.Contains compares case-sensitively, so "Beam" does not match a node text
                ' containing "beam".
                If FilterText <> "" Then
                    For Each Ent As TreeNode In TreeViewObjects.Nodes(0).Nodes
                        If Not Ent Is Nothing Then
                            For Each SubEnt As TreeNode In Ent.Nodes
                                If Not SubEnt Is Nothing Then
                                    Dim SearchText As String = SubEnt.Text
                                    If Not SearchText.Contains(FilterText) Then
                                        If Not RemoveList.Contains(SubEnt) Then RemoveList.Add(SubEnt)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
                ' Splits RemoveText at ";" into exclusion terms and skips empty segments: "A;;B;"
                ' gives "A", then the leading ";" of ";B;" is dropped, then "B". Spaces are kept,
                ' so "A; B" yields " B".
                If RemoveText <> "" Then
                    Dim RemoveStringList As New ArrayList
                    Dim RestText As String = RemoveText
                    Try
                        While RestText.Length > 0
                            If RestText.Contains(";") Then
                                If RestText.IndexOf(";") = 0 Then
                                    RestText = RestText.Substring(RestText.IndexOf(";") + 1)
                                    Continue While
                                End If
                                Dim p As String = RestText.Substring(0, RestText.IndexOf(";"))
                                RemoveStringList.Add(p)
                                RestText = RestText.Substring(RestText.IndexOf(";") + 1)
                            Else
                                Dim s As String = RestText
                                RemoveStringList.Add(s)
                                RestText = ""
                            End If
                        End While

                    Catch ex As Exception

                    End Try

                    ' A node is excluded when its text contains any one of the terms.
                    For Each Ent As TreeNode In TreeViewObjects.Nodes(0).Nodes
                        If Not Ent Is Nothing Then
                            For Each SubEnt As TreeNode In Ent.Nodes
                                If Not SubEnt Is Nothing Then
                                    Dim SearchText As String = SubEnt.Text
                                    For ii As Integer = 0 To RemoveStringList.Count - 1
                                        Dim RemSearch As String = RemoveStringList.Item(ii)
                                        If SearchText.Contains(RemSearch) Then
                                            If Not RemoveList.Contains(SubEnt) Then RemoveList.Add(SubEnt)
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
                ' EntList holds handles: a group node (its text contains "(" & txGroup & ")")
                ' stays only if at least one child's Tag is in the list, and a group without
                ' children is removed. Any other node stays only if its own Tag is in the list,
                ' compared exactly and with case.
                If Not EntList Is Nothing Then
                    If EntList.Length > 0 Then
                        For Each SubEnt As TreeNode In TreeViewObjects.Nodes(0).Nodes
                            If Not SubEnt Is Nothing Then
                                For Each SSubEnt As TreeNode In SubEnt.Nodes
                                    If Not SSubEnt Is Nothing Then
                                        Dim EntId As String = SSubEnt.Tag
                                        Dim SearchText As String = SSubEnt.Text
                                        If SearchText.Contains("(" & txGroup & ")") Then
                                            If SSubEnt.Nodes.Count > 0 Then
                                                Dim GroupMember As Boolean = False
                                                For ii As Integer = 0 To SSubEnt.Nodes.Count - 1
                                                    Dim TreeBlock As TreeNode = SSubEnt.Nodes.Item(ii)
                                                    Dim TreeBlockId As String = TreeBlock.Tag
                                                    If EntList.Contains(TreeBlockId) Then
                                                        GroupMember = True
                                                    End If
                                                Next
                                                If Not GroupMember Then
                                                    If Not RemoveList.Contains(SSubEnt) Then RemoveList.Add(SSubEnt)
                                                End If
                                            Else
                                                If Not RemoveList.Contains(SSubEnt) Then RemoveList.Add(SSubEnt)
                                            End If
                                        Else
                                            If Not EntList.Contains(EntId) Then
                                                If Not RemoveList.Contains(SSubEnt) Then RemoveList.Add(SSubEnt)
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
                ' Removal waits until all criteria are checked, so the For Each loops above never
                ' walk a collection that changes under them; the parent is recorded before Remove
                ' clears it.
                If RemoveList.Count > 0 Then
                    For i As Integer = 0 To RemoveList.Count - 1
                        Dim t As TreeNode = RemoveList.Item(i)
                        If t.Parent IsNot Nothing Then RemoveParents(t) = t.Parent
                        t.Remove()
                    Next
                End If
            Catch ex As Exception

            End Try
            ' Counting runs outside the inner Try, so the labels are refreshed even if filtering
            ' stopped early. Example: one group with two block-image children and one other child,
            ' plus three plain nodes, gives 1 group, 5 blocks and 2 blocks in groups.
            For Each Ent As TreeNode In TreeViewObjects.Nodes(0).Nodes
                If Not Ent Is Nothing Then
                    For Each SubEnt As TreeNode In Ent.Nodes
                        If Not SubEnt Is Nothing Then
                            Dim EntId As String = SubEnt.Tag
                            Dim SearchText As String = SubEnt.Text
                            If SearchText.Contains("(" & txGroup & ")") Then
                                TotalFilterGroups += 1
                                For ii As Integer = 0 To SubEnt.Nodes.Count - 1
                                    Dim TreeBlock As TreeNode = SubEnt.Nodes.Item(ii)
                                    Dim TreeBlockId As String = TreeBlock.Tag

                                    If BlkImages.Contains(TreeBlock.ImageIndex) Then
                                        TotalFilterBlkGrp += 1
                                        TotalFilterBlocks += 1
                                    End If
                                Next
                            Else
                                TotalFilterBlocks += 1
                            End If

                        End If
                    Next
                End If

            Next
            ' The first label shows the total blocks with the group-member count in brackets.
            Label1.Text = txTotalBlocks & ": " & TotalFilterBlocks.ToString & " (" & txThereOf & ": " & TotalFilterBlkGrp.ToString & " )"
            Label2.Text = txTotalGrp & ": " & TotalFilterGroups.ToString
        Catch ex As Exception

        Finally
            Me.Cursor = Cursors.Default
            FirstLoad = False
        End Try

    End Sub
    ''' <summary>
    ''' Enter is handled both here and in KeyUp, and each runs FastSearch; because FastSearch
    ''' rebuilds its list from scratch, both runs give the same list. Any other key only marks the
    ''' search as stale.
    ''' </summary>
    Private Sub ToolStripComboBoxSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripComboBoxSearch.KeyDown
        If e.KeyCode = Keys.Enter Then
            FastSearch()
        Else
            FastSearchModified = True
        End If
    End Sub
    Private Sub ToolStripComboBoxSearch_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripComboBoxSearch.KeyUp
        If e.KeyCode = Keys.Enter Then
            FastSearch()
        Else
            FastSearchModified = True
        End If
    End Sub
    ''' <summary>
    ''' Matches nodes in the first category and their direct children by text. It also matches nodes
    ''' whose Tag occurs in the Referenz values of rows found in the first table of RsXml. The
    ''' Contains checks keep each node in the list only once, and empty search text only sets the
    ''' tooltip.
    ''' </summary>
    Private Sub FastSearch()
        ListViewProperties.Items.Clear()
        FastSearchNodes = New ArrayList
        ToolStripComboBoxSearch.Items.Clear()
        If Not ToolStripComboBoxSearch.Text = "" Then
            FastSearchModified = False
            Dim SearchString As String = ToolStripComboBoxSearch.Text

            For Each Ent As TreeNode In TreeViewObjects.Nodes(0).Nodes(0).Nodes
                If Ent.Text.Contains(SearchString) Then
                    If Not FastSearchNodes.Contains(Ent) Then FastSearchNodes.Add(Ent)
                End If
                For Each SuBEnt As TreeNode In Ent.Nodes
                    If SuBEnt.Text.Contains(SearchString) Then
                        If Not FastSearchNodes.Contains(SuBEnt) Then FastSearchNodes.Add(SuBEnt)
                    End If
                Next
            Next
            If Me.clsObjName.RsXml.Tables.Count > 0 Then
                ' Brackets, * and % are wrapped in brackets so the DataTable LIKE treats them
                ' literally, and single quotes are doubled for the string literal: "50%" becomes
                ' "50[%]".
                Dim SafeSearch As String = Regex.Replace(SearchString, "[\[\]\*%]", "[$0]").Replace("'", "''")
                Dim SQLString As String = "PositionsNummer like '%" & SafeSearch & _
                                "%' OR Bezeichnung like '%" & SafeSearch & "%' OR BezLang like '%" & SafeSearch & _
                                "%' OR Material like '%" & SafeSearch & "%' OR Material like '%" & SafeSearch & _
                                "%' OR Länge like '%" & SafeSearch & "%' OR WinkelLinks like '%" & SafeSearch & _
                                "%' OR WinkelRechts like '%" & SafeSearch & "%' OR Gewicht like '%" & SafeSearch & _
                                "%' OR Bemerkung like '%" & SafeSearch & "%' OR ZusatzText like '%" & SafeSearch & _
                                "%' OR Referenz like '%" & SafeSearch & "%'"
                ' Each "like '%x%'" term is a substring test on that column, and the table must
                ' contain every column named in the expression.
                Dim NameRows As DataRow() = Me.clsObjName.RsXml.Tables(0).Select(SQLString)
                Dim SearchStringRef As String = ""
                If NameRows.Count > 0 Then
                    For k As Integer = 0 To NameRows.Count - 1
                        Dim SearchRef As String = NameRows(k).Item("Referenz")
                        ' References are joined with ";" and Tags are tested by containment in the
                        ' joined string, so a Tag matches whenever it occurs inside any reference,
                        ' not only as a whole one.
                        SearchStringRef &= SearchRef & ";"
                    Next
                End If
                For Each Ent As TreeNode In TreeViewObjects.Nodes(0).Nodes(0).Nodes
                    If SearchStringRef.Contains(Ent.Tag) Then
                        If Not FastSearchNodes.Contains(Ent) Then FastSearchNodes.Add(Ent)
                    End If
                    For Each SuBEnt As TreeNode In Ent.Nodes
                        If SearchStringRef.Contains(SuBEnt.Tag) Then
                            If Not FastSearchNodes.Contains(SuBEnt) Then FastSearchNodes.Add(SuBEnt)
                        End If
                    Next
                Next
            End If
            FillSearchCombo()

        Else
            ToolStripComboBoxSearch.ToolTipText = txFastSearch
        End If

    End Sub

    ''' <summary>
    ''' Each item's ID is its index in FastSearchNodes. Setting SelectedIndex to 0 raises
    ''' SelectedIndexChanged, which jumps to the first hit; with no hits the combo stays empty.
    ''' </summary>
    Private Sub FillSearchCombo()

        If FastSearchNodes.Count > 0 Then
            For n As Integer = 0 To FastSearchNodes.Count - 1
                Dim SearchName As String = FastSearchNodes.Item(n).Text
                Dim iTem As New MyComboitem(n, SearchName, Nothing, 0)
                Me.ToolStripComboBoxSearch.Items.Add(iTem)
            Next
            FastSearchPointer = 0
            ToolStripComboBoxSearch.SelectedIndex = 0
        End If

    End Sub
    ''' <summary>
    ''' The item ID leads back to the node; the pointer is taken from the combo's index so the back
    ''' and forward buttons continue from the hit chosen here, and the found node must have a
    ''' parent.
    ''' </summary>
    Private Sub ToolStripComboBoxSearch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBoxSearch.SelectedIndexChanged
        Dim iTem As MyComboitem = ToolStripComboBoxSearch.SelectedItem
        Dim p As Integer = iTem.ID
        Dim Node As TreeNode = FastSearchNodes.Item(p)
        Node.Parent.Expand()
        Node.EnsureVisible()
        TreeViewObjects.SelectedNode = Node
        FastSearchPointer = ToolStripComboBoxSearch.SelectedIndex
        Node.Expand()
    End Sub
    ''' <summary>
    ''' Steps back with wrap-around and needs at least two hits: with four items and pointer 0 it
    ''' selects index 3. Setting SelectedIndex raises SelectedIndexChanged, which updates
    ''' FastSearchPointer.
    ''' </summary>
    Private Sub ToolStripButtonBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonBack.Click
        Dim p As Integer = FastSearchPointer
        If Me.ToolStripComboBoxSearch.Items.Count > 1 Then
            If p = 0 Then
                p = Me.ToolStripComboBoxSearch.Items.Count - 1
            Else
                p = p - 1
            End If
            Me.ToolStripComboBoxSearch.SelectedIndex = p
        End If

    End Sub

    ''' <summary>
    ''' Steps forward with wrap-around: with four items and pointer 3 it selects index 0, otherwise
    ''' the next index.
    ''' </summary>
    Private Sub ToolStripButtonFor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonFor.Click
        Dim p As Integer = FastSearchPointer
        If Me.ToolStripComboBoxSearch.Items.Count > 1 Then
            If Me.ToolStripComboBoxSearch.Items.Count - 1 = FastSearchPointer Then
                p = 0
            Else
                p = p + 1
            End If
            Me.ToolStripComboBoxSearch.SelectedIndex = p
        End If
    End Sub
End Class
