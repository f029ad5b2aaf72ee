' Connects a tree of drawing objects to the open CAD document and lets the user narrow and search
' that tree. The tree has a root, a level of category nodes below it, and block or group nodes
' below those; a node's Tag holds an entity handle. The toolbar handlers use that handle to
' highlight and zoom to an entity, or they let the user pick an entity in the drawing and then
' find its node. UseFilter detaches non-matching nodes into the shared RemoveList, puts them back
' at the start of the next call, and then recounts what is visible. FastSearch gathers hits into
' FastSearchNodes and lists them in the search combo, whose item IDs index that list;
' FastSearchPointer holds the current position for the back and forward buttons.
Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

#Region " Variables "


#End Region


#Region "Toolbar-Events"

    ''' <summary>
    ''' Highlights and zooms to the entity behind the selected node and keeps it in ActiveEnt, so
    ''' the unselect button can later clear the highlight. Any exception is swallowed, so nothing
    ''' changes if the Tag is not a valid handle.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim handle As String = ""
        Try
            If TreeViewObjects.SelectedNode IsNot Nothing Then
                ' The node's Tag is expected to hold the entity handle as a string.
                handle = TreeViewObjects.SelectedNode.Tag
                ActiveEnt = HighlightAndZoomSingleEntity(handle)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Clears the highlight on the last entity that was zoomed to. A redraw is then sent to the
    ''' document so the change shows on screen. ActiveEnt is not reset, so pressing the button again
    ''' repeats the same calls.
    ''' </summary>
    Private Sub ToolStripButtonUnselect_Click(ByVal sender As Object, ByVal e As EventArgs)
        If ActiveEnt IsNot Nothing Then
            ActiveEnt.Highlight(False)
            ' The trailing carriage return submits the command string, just as Enter would on the
            ' command line.
            MyDoc.SendCommand("_REDRAW" & vbCr)
        End If
    End Sub

    ''' <summary>
    ''' Prompts the user to pick one entity in the drawing and then selects the tree node whose Tag
    ''' equals that entity's handle. If nothing is picked, gcObject stays Nothing and the tree is
    ''' left alone. Exceptions are swallowed, including one raised when the pick is cancelled.
    ''' </summary>
    Private Sub ToolStripButtonSelect_Click(ByVal sender As Object, ByVal e As EventArgs)
        AcInit()
        Dim gcObject As GcadVbaLib.GcadEntity, picObject As Object = Nothing
        gcObject = Nothing
        Dim SelectedHandle As String
        Dim [Handles] As ArrayList
        Dim TnParent As TreeNode
        Try
            AcadActivate()
            If MyDoc IsNot Nothing Then
                ' GetEntity fills gcObject with the picked entity and picObject with the pick
                ' point, and shows txSelect as the prompt.
                MyDoc.Utility.GetEntity(gcObject, picObject, txSelect)
                If gcObject IsNot Nothing Then
                    [Handles] = New ArrayList
                    SelectedHandle = gcObject.Handle
                    With TreeViewObjects
                        TnParent = .Nodes(0)
                        ' First selects the first category node. If the handle is never found, the
                        ' selection stays there rather than on an old node.
                        ActivateNode(TnParent.Nodes(0))
                        If TnParent.IsExpanded = False Then
                            TnParent.Expand()
                        End If
                        ' The search starts at the root, so every level of the tree is scanned.
                        SearchNode(TnParent, SelectedHandle)
                    End With

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Searches depth first for nodes whose Tag matches EntId. The comparison ignores case because
    ''' both sides are lowercased. The children of a matching node are not searched. The scan does
    ''' not stop at the first hit, so if several nodes match, each one is activated and the last one
    ''' found ends up selected. Every child node is assumed to have a Tag.
    ''' </summary>
    Private Sub SearchNode(ByVal ParentNode As TreeNode, ByVal EntId As String)
        Dim TnChild As TreeNode
        Dim ChildNodes As New ArrayList
        If ParentNode.Nodes.Count > 0 Then
            For Each TnChild In ParentNode.Nodes
                If TnChild.Tag.ToString.ToLower = EntId.ToLower Then
                    ActivateNode(TnChild)
                Else
                    If TnChild.Nodes.Count > 0 Then
                        SearchNode(TnChild, EntId)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Expands the node's parent, selects the node and scrolls it into view. The node needs a
    ''' parent, so a root node cannot be passed in.
    ''' </summary>
    Private Sub ActivateNode(ByVal Node As TreeNode)
        Node.Parent.Expand()
        TreeViewObjects.SelectedNode = Node
        Node.EnsureVisible()
    End Sub

#End Region

#Region "Fast Search"

#Region "Filter"

    ''' <summary>
    ''' Rebuilds the filtered view of the tree. First it restores the nodes removed by the previous
    ''' call. Then it collects every second-level node that fails any active criterion: a different
    ''' image, text missing FilterText, text containing a RemoveText token, or a handle outside
    ''' EntList. Those nodes are detached, and the block and group counters and labels are
    ''' recomputed. When every criterion is empty or zero, the call only restores the tree and
    ''' recounts it.
    ''' </summary>
    Private Sub UseFilter(ByVal ImageId As Integer, ByVal FilterText As String, ByVal RemoveText As String, ByVal EntList() As String)

        Dim TnParent, TnBlkGrp, TnEnt, TnChild As TreeNode
        Dim tx, rx, BezName As String
        Dim IntKey As Integer
        Try
            Me.Cursor = Cursors.WaitCursor
            ' FirstLoad stays True while the tree is being rebuilt. The Finally block resets it
            ' and the cursor even if an exception is thrown.
            FirstLoad = True
            ListViewProperties.Items.Clear()
            TotalFilterBlkGrp = 0
            TotalFilterBlocks = 0
            TotalFilterGroups = 0

            ' Removed nodes are added back under the first category node whatever their original
            ' parent was. A node with ImageIndex 0 is not added back, and the Clear call then
            ' drops it for good.
            If RemoveList.Count > 0 Then
                For IntKey = 0 To RemoveList.Count - 1
                    TnChild = RemoveList(IntKey)
                    If TnChild.ImageIndex > 0 Then
                        Try
                            ' Adding a node that is still attached to a tree throws, for example
                            ' after an earlier call failed before its removal step. The per-node
                            ' Try lets the rest of the list be restored.
                            TreeViewObjects.Nodes(0).Nodes(0).Nodes.Add(TnChild)
                        Catch ex As Exception

                        End Try
                    End If
                Next
                ' Restored nodes are appended at the end of the collection, so the tree is sorted
                ' again to put them back in order.
                TreeViewObjects.Sort()
                RemoveList.Clear()
            End If
            Try
                ' An ImageId of zero or less turns off the image criterion. Otherwise every
                ' second-level node with a different ImageIndex is marked for removal.
                If ImageId > 0 Then
                    For Each TnParent In TreeViewObjects.Nodes(0).Nodes
                        If TnParent IsNot Nothing Then
                            For Each TnBlkGrp In TnParent.Nodes
                                If TnBlkGrp IsNot Nothing Then
                                    Dim BlkExist As Boolean = False
                                    If TnBlkGrp.ImageIndex <> ImageId And BlkExist = False Then
                                        RemoveList.Add(TnBlkGrp)
                                    End If
                                        
                                End If
                                
                            Next
                        End If


                    Next
                End If
                ' The match is case-sensitive. A node is kept only if its text contains
                ' FilterText.
                If FilterText <> "" Then
                    For Each TnParent In TreeViewObjects.Nodes(0).Nodes
                        If TnParent IsNot Nothing Then
                            For Each TnBlkGrp In TnParent.Nodes
                                If TnBlkGrp IsNot Nothing Then
                                    BezName = TnBlkGrp.Text
                                    ' For example, the filter "Rohr" keeps "Rohr 40x40" and marks
                                    ' "rohr 40x40" for removal.
                                    If BezName.Contains(FilterText) = False Then
                                        If RemoveList.Contains(TnBlkGrp) = False Then
                                            RemoveList.Add(TnBlkGrp)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
                ' RemoveText is a list separated by semicolons. A node whose text contains any one
                ' of the tokens is marked for removal.
                If RemoveText <> "" Then
                    Dim FilterList As New ArrayList
                    tx = RemoveText
                    Try
                        ' Empty segments are skipped. For example, ";A;;B" is consumed as "A;;B",
                        ' then ";B", then "B", which gives the tokens "A" and "B".
                        Do While tx.Length > 0
                            If tx.Contains(";") Then
                                If tx.IndexOf(";") = 0 Then
                                    tx = tx.Substring(tx.IndexOf(";") + 1)
                                Else
                                    rx = tx.Substring(0, tx.IndexOf(";"))
                                    FilterList.Add(rx)
                                    tx = tx.Substring(tx.IndexOf(";") + 1)
                                End If
                            Else
                                rx = tx
                                FilterList.Add(rx)
                                tx = ""
                            End If
                        Loop
                    Catch ex As Exception

                    End Try
                    For Each TnParent In TreeViewObjects.Nodes(0).Nodes
                        If TnParent IsNot Nothing Then
                            For Each TnBlkGrp In TnParent.Nodes
                                If TnBlkGrp IsNot Nothing Then
                                    BezName = TnBlkGrp.Text
                                    For IntKey = 0 To FilterList.Count - 1
                                        tx = FilterList(IntKey)
                                        If BezName.Contains(tx) Then
                                            If RemoveList.Contains(TnBlkGrp) = False Then
                                                RemoveList.Add(TnBlkGrp)
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next

                End If
                ' A Nothing or empty EntList turns off the handle criterion.
                If EntList IsNot Nothing Then
                    If EntList.Length > 0 Then
                        For Each TnParent In TreeViewObjects.Nodes(0).Nodes
                            If TnParent IsNot Nothing Then
                                For Each TnBlkGrp In TnParent.Nodes
                                    If TnBlkGrp IsNot Nothing Then
                                        Dim Handle As String = TnBlkGrp.Tag
                                        Dim BlkName As String = TnBlkGrp.Text
                                        ' A group node is recognised by its text containing the
                                        ' group marker in brackets. A group is kept if at least
                                        ' one of its children's handles is in EntList. A group
                                        ' with no children is always removed.
                                        If BlkName.Contains("(" & txGroup & ")") Then
                                            If TnBlkGrp.Nodes.Count > 0 Then
                                                Dim BlockExist As Boolean = False
                                                For IntKey = 0 To TnBlkGrp.Nodes.Count - 1
                                                    TnEnt = TnBlkGrp.Nodes(IntKey)
                                                    Dim EntHandle As String = TnEnt.Tag
                                                    If EntList.Contains(EntHandle) Then BlockExist = True
                                                Next
                                                If BlockExist = False Then
                                                    If RemoveList.Contains(TnBlkGrp) = False Then
                                                        RemoveList.Add(TnBlkGrp)
                                                    End If
                                                End If
                                            Else
                                                If RemoveList.Contains(TnBlkGrp) = False Then
                                                    RemoveList.Add(TnBlkGrp)
                                                End If
                                            End If

                                        Else
                                            ' A node that is not a group is kept only if its own
                                            ' handle is in EntList.
                                            If EntList.Contains(Handle) = False Then
                                                If RemoveList.Contains(TnBlkGrp) = False Then
                                                    RemoveList.Add(TnBlkGrp)
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
                ' Nodes are detached only after every scan has finished, so no For Each loop runs
                ' over a collection that is changing. The nodes remain in RemoveList so that the
                ' next call can restore them.
                If RemoveList.Count > 0 Then
                    For IntKey = 0 To RemoveList.Count - 1
                        TnBlkGrp = RemoveList(IntKey)
                        TnBlkGrp.Remove()
                    Next
                End If

            Catch ex As Exception

            End Try
            ' The counters cover only the nodes that are still attached. Each group adds one to
            ' TotalFilterGroups, and each of its children whose image is in BlkImages adds one to
            ' both TotalFilterBlocks and TotalFilterBlkGrp. Each node that is not a group adds one
            ' block. For example, one group with two block children plus three plain nodes gives 5
            ' blocks, 2 of them in groups, and 1 group.
            For Each TnParent In TreeViewObjects.Nodes(0).Nodes
                If TnParent IsNot Nothing Then
                    For Each tNode As TreeNode In TnParent.Nodes
                        If tNode IsNot Nothing Then
                            Dim handle As String = tNode.Tag
                            Dim BNode As String = tNode.Text
                            If BNode.Contains("(" + txGroup + ")") Then
                                TotalFilterGroups += 1
                                For IntKey = 0 To tNode.Nodes.Count - 1
                                    Dim ChildTn As TreeNode = tNode.Nodes(IntKey)
                                    Dim EntHandle As String = ChildTn.Tag
                                    If BlkImages.Contains(ChildTn.ImageIndex) Then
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

            Label1.Text = txTotalBlocks + ": " & TotalFilterBlocks.ToString & " (" + txThereOf + ": " & TotalFilterBlkGrp.ToString & " )"
            Label2.Text = txTotalGrp + ": " & TotalFilterGroups.ToString
            
        Catch ex As Exception
            
        Finally
            Me.Cursor = Cursors.Default
            FirstLoad = False
        End Try
    End Sub

#End Region

#Region "mix"

    ''' <summary>
    ''' Enter runs the search. Any other key marks the search text as changed since the last search.
    ''' </summary>
    Private Sub ToolStripComboBoxSearch_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            FastSearch()
        Else
            FastSearchModified = True
        End If
    End Sub

    Private Sub ToolStripComboBoxSearch_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            FastSearch()
        Else
            FastSearchModified = True
        End If
    End Sub

    ''' <summary>
    ''' Collects the nodes that match the combo text and lists them in the combo. Text matches are
    ''' case-sensitive and cover the children and grandchildren of the first category node. Rows of
    ''' the first table in RsXml also count: if any of several columns contains the text, its
    ''' Referenz value is matched against node Tags. Each hit is added once, in the order it is
    ''' found. An empty search text only sets the tooltip, after the earlier hits have been cleared.
    ''' </summary>
    Private Sub FastSearch()
        Dim SearchText As String, TnP, TnC, TnE, TnQ As TreeNode
        Dim strFilter, SearchReferenzString As String
        Dim Rows() As DataRow
        ListViewProperties.Items.Clear()
        FastSearchNodes = New ArrayList
        ' The earlier hit list and combo items are cleared first, so IDs from an old search cannot
        ' point into the new FastSearchNodes.
        ToolStripComboBoxSearch.Items.Clear()
        If ToolStripComboBoxSearch.Text <> "" Then
            FastSearchModified = False
            SearchText = ToolStripComboBoxSearch.Text
            For Each TnP In TreeViewObjects.Nodes(0).Nodes(0).Nodes
                If TnP.Text.Contains(SearchText) Then
                    If FastSearchNodes.Contains(TnP) = False Then
                        FastSearchNodes.Add(TnP)
                    End If

                End If
                For Each TnC In TnP.Nodes
                    
                    If TnC.Text.Contains(SearchText) Then
                        If FastSearchNodes.Contains(TnC) = False Then
                            FastSearchNodes.Add(TnC)
                        End If
                    End If

                Next
            Next

            If clsObjName.RsXml.Tables.Count > 0 Then
                Dim SafeText As New System.Text.StringBuilder
                ' Escapes the text for a LIKE pattern in DataTable.Select. Brackets, asterisks and
                ' percent signs are wrapped in brackets so they match literally, and single quotes
                ' are doubled so the string literal stays closed. For example, 50% becomes 50[%]
                ' and O'Neil becomes O''Neil.
                For Each ch As Char In SearchText
                    Select Case ch
                        Case "["c, "]"c, "*"c, "%"c
                            SafeText.Append("[" & ch & "]")
                        Case "'"c
                            SafeText.Append("''")
                        Case Else
                            SafeText.Append(ch)
                    End Select
                Next
                strFilter = "PositionsNummer like '%" & SafeText.ToString & "%' OR Bezeichnung like '%" _
                   & SafeText.ToString & "%' OR BezLang like '%" & SafeText.ToString & "%' OR Material like '%" _
                   & SafeText.ToString & "%' OR Material like '%" & SafeText.ToString & "%' OR Länge like '%" _
                   & SafeText.ToString & "%' OR WinkelLinks like '%" & SafeText.ToString & "%' OR WinkelRechts like '%" _
                   & SafeText.ToString & "%' OR Gewicht like '%" & SafeText.ToString & "%' OR Bemerkung like '%" _
                   & SafeText.ToString & "%' OR ZusatzText like '%" & SafeText.ToString & "%' OR Referenz like '%" _
                   & SafeText.ToString & "%'"
                Rows = clsObjName.RsXml.Tables(0).Select(strFilter)
                ' The references of all matching rows are joined with semicolons, for example
                ' "A12;B7;".
                SearchReferenzString = ""
                If Rows.Count > 0 Then
                    For IntKey = 0 To Rows.Count - 1
                        Dim t As String = Rows(IntKey)("Referenz")
                        SearchReferenzString += t & ";"
                    Next
                End If
                
                For Each TnE In TreeViewObjects.Nodes(0).Nodes(0).Nodes
                    ' The test looks for the Tag as a substring of the joined string, not as an
                    ' exact match against each reference.
                    If SearchReferenzString.Contains(TnE.Tag) Then
                        If FastSearchNodes.Contains(TnE) = False Then
                            FastSearchNodes.Add(TnE)
                        End If
                    End If
                    For Each TnQ In TnE.Nodes
                        If SearchReferenzString.Contains(TnQ.Tag) Then
                            If FastSearchNodes.Contains(TnQ) = False Then
                                FastSearchNodes.Add(TnQ)
                            End If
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
    ''' Adds one combo item per hit, using the hit's position in FastSearchNodes as its ID. Setting
    ''' SelectedIndex to 0 raises SelectedIndexChanged, which jumps to the first hit right away.
    ''' With no hits, the combo stays empty.
    ''' </summary>
    Private Sub FillSearchCombo()
        Dim IntKey As Integer
        Dim StrText As String
        Dim NewItem As MyComboItem
        If FastSearchNodes.Count > 0 Then
            For IntKey = 0 To FastSearchNodes.Count - 1
                StrText = FastSearchNodes(IntKey).Text
                NewItem = New MyComboItem(IntKey, StrText, Nothing, Nothing)
                ToolStripComboBoxSearch.Items.Add(NewItem)
            Next
            FastSearchPointer = 0
            ToolStripComboBoxSearch.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Looks up the hit through the selected item's ID, then reveals, selects and expands its node.
    ''' The position is recorded in FastSearchPointer for the back and forward buttons. Every hit
    ''' lies below the category level, so Parent is never Nothing.
    ''' </summary>
    Private Sub ToolStripComboBoxSearch_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim ItemId As Integer
        Dim objItem As MyComboitem
        objItem = ToolStripComboBoxSearch.SelectedItem
        ItemId = objItem.ID
        Dim TreeNode As TreeNode = FastSearchNodes(ItemId)
        TreeNode.Parent.Expand()
        TreeNode.EnsureVisible()
        TreeViewObjects.SelectedNode = TreeNode
        FastSearchPointer = ToolStripComboBoxSearch.SelectedIndex
        TreeNode.Expand()
    End Sub

    ''' <summary>
    ''' Steps to the previous hit and wraps from the first to the last. With three hits, a pointer
    ''' of 0 becomes 2. Setting SelectedIndex runs the selection handler, which updates the pointer.
    ''' With one hit or none, nothing happens.
    ''' </summary>
    Private Sub ToolStripButtonBack_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim SearchPointer As Integer
        SearchPointer = FastSearchPointer

        If ToolStripComboBoxSearch.Items.Count > 1 Then
            If SearchPointer = 0 Then
                SearchPointer = ToolStripComboBoxSearch.Items.Count - 1
            Else
                SearchPointer -= 1
            End If
            ToolStripComboBoxSearch.SelectedIndex = SearchPointer
        End If
    End Sub

    ''' <summary>
    ''' Steps to the next hit and wraps from the last to the first. With three hits, a pointer of 2
    ''' becomes 0. It needs at least two hits, the same as stepping back.
    ''' </summary>
    Private Sub ToolStripButtonFor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim SearchPointer As Integer
        SearchPointer = FastSearchPointer

        If ToolStripComboBoxSearch.Items.Count > 1 Then
            If ToolStripComboBoxSearch.Items.Count - 1 = FastSearchPointer Then
                SearchPointer = 0
            Else
                SearchPointer += 1
            End If
            ToolStripComboBoxSearch.SelectedIndex = SearchPointer
        End If
    End Sub

#End Region

#End Region

End Class
