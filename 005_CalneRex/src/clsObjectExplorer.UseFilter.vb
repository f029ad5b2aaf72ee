' Lets the user filter, search and navigate a tree of drawing entities whose nodes carry an entity
' handle in their Tag, and links those nodes to the CAD drawing. The toolbar handlers highlight
' the selected node's entity, clear that highlight, or pick an entity in the drawing and find its
' node. UseFilter detaches the nodes that fail the active criteria into the shared RemoveList,
' re-attaches them on the next call, and then recounts blocks and groups for the labels.
' FastSearch gathers matching nodes into FastSearchNodes, and the combo items store their index in
' that list, so FastSearch must run before the combo selection and the back/forward buttons use
' it.
Imports System.Data.OleDb

Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The selected node's Tag is passed as the handle. Any exception is swallowed, so a failing
    ''' lookup leaves ActiveEnt at its previous value.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemShow.Click, ToolStripButton1.Click
        Dim hnd As String = ""
        Try
            If TreeViewObjects.SelectedNode IsNot Nothing Then
                hnd = TreeViewObjects.SelectedNode.Tag
                ActiveEnt = HighlightAndZoomSingleEntity(hnd)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only the last entity that Show highlighted is cleared. The redraw command makes the drawing
    ''' drop the highlight from the screen.
    ''' </summary>
    Private Sub ToolStripButtonUnselect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemUnmark.Click, ToolStripButtonUnselect.Click
        If ActiveEnt IsNot Nothing Then
            ActiveEnt.Highlight(False)
            MyDoc.SendCommand("_REDRAW" & vbCr)
        End If
    End Sub

    ''' <summary>
    ''' The user picks an entity in the drawing, and its handle is matched against node Tags
    ''' anywhere below the root node. If nothing matches, the first category node stays selected.
    ''' </summary>
    Private Sub ToolStripButtonSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSelect.Click
        AcInit()
        Dim MySelEnt As ZWCAD.ZcadEntity = Nothing
        Dim AcPoint As Object = Nothing
        Dim MyEntId As String = Nothing
        Dim Mynodes As ArrayList
        Try
            AcadActivate()
            If MyDoc Is Nothing = False Then
                ' GetEntity fills MySelEnt and AcPoint by reference, with txSelect as the prompt.
                ' If no entity is picked, MySelEnt stays Nothing and nothing else happens.
                MyDoc.Utility.GetEntity(MySelEnt, AcPoint, txSelect)
                If MySelEnt Is Nothing = False Then
                    Mynodes = New ArrayList
                    MyEntId = MySelEnt.Handle
                    ' This expects a root node with at least one child; otherwise the exception is
                    ' swallowed and no node is selected.
                    Dim ParentNode As TreeNode = TreeViewObjects.Nodes(0)
                    ' Selecting the first category before the search resets the tree, so a failed
                    ' search does not leave an older selection in place.
                    ActivateNode(ParentNode.Nodes(0))
                    If ParentNode.IsExpanded = False Then
                        ParentNode.Expand()
                    End If
                    SearchNode(ParentNode, MyEntId)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Walks the tree depth first and compares Tags to the handle without regard to case. A
    ''' matching node is selected but its own children are not searched. The scan continues after a
    ''' match, so with several matches the last one visited ends up selected.
    ''' </summary>
    Private Sub SearchNode(ByVal ParentNode As TreeNode, ByVal EntId As String)
        Dim Mynodes As New ArrayList
        If ParentNode.Nodes.Count > 0 Then
            For Each Node As TreeNode In ParentNode.Nodes
                If Node.Tag.ToString.ToLower = EntId.ToLower Then
                    ActivateNode(Node)
                ElseIf Node.Nodes.Count > 0 Then
                    SearchNode(Node, EntId)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' The node needs a parent, so this only works below the root level. The parent is expanded
    ''' first so that EnsureVisible can scroll to a node that is actually shown.
    ''' </summary>
    Private Sub ActivateNode(ByVal Node As TreeNode)
        Node.Parent.Expand()
        Me.TreeViewObjects.SelectedNode = Node
        Node.EnsureVisible()
    End Sub

    ''' <summary>
    ''' Criteria are combined: a child of a category node is hidden if it fails any one of them, and
    ''' only those second-level nodes are examined. ImageId 0, empty strings or a Nothing/empty
    ''' EntList switch the matching criterion off.
    ''' </summary>
    Private Sub UseFilter(ByVal ImageId As Integer, ByVal FilterText As String, ByVal RemoveText As String, ByVal EntList As String())
        Try
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' FirstLoad stays set while the tree is rebuilt, and the Finally block resets it even
            ' on failure.
            FirstLoad = True
            ListViewProperties.Items.Clear()
            TotalFilterBlkGrp = 0
            TotalFilterBlocks = 0
            TotalFilterGroups = 0
            Dim i As Integer
            ' Nodes hidden by the previous call are put back first, so each call filters the full
            ' tree again. All of them go under the first category node whatever their former
            ' parent was, and nodes with ImageIndex 0 are not restored.
            If RemoveList.Count > 0 Then
                For i = 0 To RemoveList.Count - 1
                    Dim Node As TreeNode = RemoveList(i)
                    If Node.ImageIndex > 0 Then
                        Try
                            TreeViewObjects.Nodes(0).Nodes(0).Nodes.Add(Node)
                        Catch ex As Exception
                        End Try
                    End If
                Next
                ' Re-added nodes are appended at the end, so sorting brings back the order of the
                ' tree.
                TreeViewObjects.Sort()
                RemoveList.Clear()
            End If

            Try
                ' Keeps only children whose icon index equals ImageId.
                If ImageId > 0 Then
                    For Each ParentNode As TreeNode In TreeViewObjects.Nodes(0).Nodes
                        If ParentNode Is Nothing = False Then
                            For Each ChildNode As TreeNode In ParentNode.Nodes
                                If ChildNode Is Nothing = False Then
                                    Dim DYNBLK As Boolean = False
                                    If ChildNode.ImageIndex <> ImageId And DYNBLK = False Then
                                        RemoveList.Add(ChildNode)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If

                ' The text match is Contains on the node text, so it is case-sensitive and matches
                ' anywhere in the text.
                If FilterText <> "" Then
                    For Each ParentNode As TreeNode In TreeViewObjects.Nodes(0).Nodes
                        If ParentNode Is Nothing = False Then
                            For Each ChildNode As TreeNode In ParentNode.Nodes
                                If ChildNode Is Nothing = False Then
                                    Dim Txt As String = ChildNode.Text
                                    If Txt.Contains(FilterText) = False Then
                                        If RemoveList.Contains(ChildNode) = False Then
                                            RemoveList.Add(ChildNode)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If

                ' Splits RemoveText on semicolons and skips empty pieces. For example, "A;;B;"
                ' gives "A" and leaves ";B;"; the leading semicolon is dropped, which leaves "B;";
                ' that gives "B", and the loop ends with the list A, B.
                If RemoveText <> "" Then
                    Dim RemoveArr As New ArrayList
                    Dim RemTxt As String = RemoveText
                    Try
                        Do While RemTxt.Length > 0
                            If RemTxt.Contains(";") Then
                                If RemTxt.IndexOf(";") = 0 Then
                                    RemTxt = RemTxt.Substring(RemTxt.IndexOf(";") + 1)
                                    Continue Do
                                End If
                                Dim sTxt As String = RemTxt.Substring(0, RemTxt.IndexOf(";"))
                                RemoveArr.Add(sTxt)
                                RemTxt = RemTxt.Substring(RemTxt.IndexOf(";") + 1)
                            Else
                                Dim sTxt As String = RemTxt
                                RemoveArr.Add(sTxt)
                                RemTxt = ""
                            End If
                        Loop
                    Catch ex As Exception

                    End Try

                    ' A child is hidden if its text contains any one of the pieces.
                    For Each ParentNode As TreeNode In TreeViewObjects.Nodes(0).Nodes
                        If ParentNode Is Nothing = False Then
                            For Each ChildNode As TreeNode In ParentNode.Nodes
                                If ChildNode Is Nothing = False Then
                                    Dim Txt As String = ChildNode.Text
                                    For i = 0 To RemoveArr.Count - 1
                                        Dim RTxt As String = RemoveArr(i)
                                        If Txt.Contains(RTxt) Then
                                            If RemoveList.Contains(ChildNode) = False Then
                                                RemoveList.Add(ChildNode)
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next

                End If
                ' A group node (text contains "(txGroup)") stays only if at least one of its
                ' children has a Tag in EntList, so an empty group is always hidden. Any other
                ' node stays only if its own Tag is in EntList. The match is exact and
                ' case-sensitive.
                If EntList Is Nothing = False Then
                    If EntList.Length > 0 Then

                        For Each ParentNode As TreeNode In TreeViewObjects.Nodes(0).Nodes
                            If ParentNode Is Nothing = False Then
                                For Each ChildNode As TreeNode In ParentNode.Nodes
                                    If ChildNode Is Nothing = False Then
                                        Dim ChildId As String = ChildNode.Tag
                                        Dim ChildTxt As String = ChildNode.Text
                                        If ChildTxt.Contains("(" & txGroup & ")") Then
                                            If ChildNode.Nodes.Count > 0 Then
                                                Dim AddNode As Boolean = False
                                                For c As Integer = 0 To ChildNode.Nodes.Count - 1
                                                    Dim MyNode As TreeNode = ChildNode.Nodes(c)
                                                    Dim MyId As String = MyNode.Tag
                                                    If EntList.Contains(MyId) Then
                                                        AddNode = True
                                                    End If
                                                Next
                                                If AddNode = False Then
                                                    If RemoveList.Contains(ChildNode) = False Then
                                                        RemoveList.Add(ChildNode)
                                                    End If
                                                End If
                                            Else
                                                If RemoveList.Contains(ChildNode) = False Then
                                                    RemoveList.Add(ChildNode)
                                                End If
                                            End If
                                        Else
                                            If EntList.Contains(ChildId) = False Then
                                                If RemoveList.Contains(ChildNode) = False Then RemoveList.Add(ChildNode)
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next


                    End If
                End If
                ' Nodes are detached only after all criteria have been collected, because removing
                ' them inside the For Each loops would change the collections being enumerated.
                ' They stay in RemoveList so that the next call can restore them.
                If RemoveList.Count > 0 Then
                    For i = 0 To RemoveList.Count - 1
                        Dim Node As TreeNode = RemoveList(i)
                        Node.Remove()
                    Next
                End If

            Catch ex As Exception
            End Try


            ' Recount over what remains. Each group adds one group, and each of its children whose
            ' icon is in BlkImages adds one block and one block-in-group; every non-group node
            ' adds one block whatever its icon. For example, one group with two block children
            ' plus three plain nodes gives Blocks 5, BlkGrp 2, Groups 1.
            For Each ParentNode As TreeNode In TreeViewObjects.Nodes(0).Nodes
                If ParentNode Is Nothing = False Then
                    For Each ChildNode As TreeNode In ParentNode.Nodes
                        If ChildNode Is Nothing = False Then
                            Dim ChildId As String = ChildNode.Tag
                            Dim ChildTxt As String = ChildNode.Text
                            If ChildTxt.Contains("(" & txGroup & ")") Then
                                TotalFilterGroups += 1
                                For c As Integer = 0 To ChildNode.Nodes.Count - 1
                                    Dim MyNode As TreeNode = ChildNode.Nodes(c)
                                    Dim MyId As String = MyNode.Tag
                                    If BlkImages.Contains(MyNode.ImageIndex) Then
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
            Label1.Text = txTotalBlocks & ": " & TotalFilterBlocks.ToString & " (" & txThereOf & ": " & TotalFilterBlkGrp.ToString & " )"
            Label2.Text = txTotalGrp & ": " & TotalFilterGroups.ToString


        Catch ex As Exception

        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
            FirstLoad = False
        End Try
    End Sub
    ''' <summary>
    ''' Enter runs the search at once, and any other key marks the text as changed.
    ''' </summary>
    Private Sub ToolStripComboBoxSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripComboBoxSearch.KeyDown
        If e.KeyCode = Keys.Enter Then
            FastSearch()
        Else
            FastSearchModified = True
        End If
    End Sub

    ''' <summary>
    ''' FastSearch clears FastSearchModified when the text is not empty, so an Enter already handled
    ''' in KeyDown is not repeated here. With empty text the flag stays set, and KeyUp calls
    ''' FastSearch again.
    ''' </summary>
    Private Sub ToolStripComboBoxSearch_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripComboBoxSearch.KeyUp
        If e.KeyCode = Keys.Enter Then
            If FastSearchModified Then FastSearch()
        Else
            FastSearchModified = True
        End If
    End Sub
    ''' <summary>
    ''' The result list and the combo items are rebuilt from scratch on each search, so earlier hits
    ''' are discarded.
    ''' </summary>
    Private Sub FastSearch()
        ListViewProperties.Items.Clear()
        FastSearchNodes = New ArrayList
        ToolStripComboBoxSearch.Items.Clear()

        If ToolStripComboBoxSearch.Text <> "" Then
            FastSearchModified = False
            Dim SrchText As String = ToolStripComboBoxSearch.Text
            ' Only the first category node's children and their direct children are searched, by
            ' case-sensitive substring match on the node text.
            For Each Node As TreeNode In Me.TreeViewObjects.Nodes(0).Nodes(0).Nodes
                If Node.Text.Contains(SrchText) Then
                    If FastSearchNodes.Contains(Node) = False Then FastSearchNodes.Add(Node)
                End If
                For Each ChildNode As TreeNode In Node.Nodes
                    If ChildNode.Text.Contains(SrchText) Then
                        If FastSearchNodes.Contains(ChildNode) = False Then FastSearchNodes.Add(ChildNode)
                    End If
                Next
            Next
            ' The second pass searches the first table of RsXml and adds nodes whose handle
            ' appears in the Referenz column of matching rows.
            If Me.clsObjName.RsXml.Tables.Count > 0 Then
                Dim SqlText As String = ""
                ' Escapes the input for a DataTable.Select LIKE pattern. A quote is doubled and
                ' the wildcard and bracket characters are wrapped in brackets, so "50%" becomes
                ' "50[%]" and is matched literally.
                For Each ch As Char In SrchText
                    Select Case ch
                        Case "'"c
                            SqlText &= "''"
                        Case "["c, "]"c, "*"c, "%"c
                            SqlText &= "[" & ch & "]"
                        Case Else
                            SqlText &= ch
                    End Select
                Next
                Dim txSql As String = "PositionsNummer like '%" & SqlText & "%' OR Bezeichnung like '%" & SqlText & "%' OR BezLang like '%" & SqlText & "%' OR Material like '%" & SqlText & "%' OR " & _
                                "Material like '%" & SqlText & "%' OR Länge like '%" & SqlText & "%' OR WinkelLinks like '%" & SqlText & "%' OR WinkelRechts like '%" & SqlText & "%' OR " & _
                                "Gewicht like '%" & SqlText & "%' OR Bemerkung like '%" & SqlText & "%' OR ZusatzText like '%" & SqlText & "%' OR Referenz like '%" & SqlText & "%'"
                Dim FoundRows() As DataRow = Me.clsObjName.RsXml.Tables(0).Select(txSql)
                ' Builds a list of handles that starts and ends with a semicolon. A Referenz value
                ' "1A, 2B" has its spaces removed and its commas turned into semicolons, which
                ' gives ";1A;2B;". Wrapping each Tag in semicolons at the lookup then matches
                ' whole handles only, so "1" does not match inside "1A".
                Dim EntList As String = ";"
                If FoundRows.Count > 0 Then
                    For i As Integer = 0 To FoundRows.Count - 1
                        Dim Handle As String = FoundRows(i).Item("Referenz")
                        EntList &= Handle.Replace(" ", "").Replace(",", ";") & ";"
                    Next
                End If
                For Each Node As TreeNode In Me.TreeViewObjects.Nodes(0).Nodes(0).Nodes
                    If EntList.Contains(";" & Node.Tag & ";") Then
                        If FastSearchNodes.Contains(Node) = False Then FastSearchNodes.Add(Node)
                    End If
                    For Each ChildNode As TreeNode In Node.Nodes
                        If EntList.Contains(";" & ChildNode.Tag & ";") Then
                            If FastSearchNodes.Contains(ChildNode) = False Then FastSearchNodes.Add(ChildNode)
                        End If
                    Next
                Next
            End If
            ' Reached even when nothing matched, in which case the combo is left empty.
            FillSearchCombo()
        Else
            ' With empty text no search is done; only the tooltip is set, and the results are
            ' already cleared above.
            ToolStripComboBoxSearch.ToolTipText = txFastSearch
        End If
    End Sub

    ''' <summary>
    ''' Each item's ID is its index in FastSearchNodes. Setting SelectedIndex to 0 raises
    ''' SelectedIndexChanged, which jumps to the first hit.
    ''' </summary>
    Private Sub FillSearchCombo()
        If FastSearchNodes.Count > 0 Then
            Dim i As Integer
            For i = 0 To FastSearchNodes.Count - 1
                Dim TxtItem As String = FastSearchNodes(i).Text
                Dim MyItem As New MyComboitem(i, TxtItem, Nothing, 0)
                ToolStripComboBoxSearch.Items.Add(MyItem)
            Next
            FastSearchPointer = 0
            ToolStripComboBoxSearch.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The item ID is used to fetch the node, so FastSearchNodes has to match the combo items as
    ''' FillSearchCombo left them. The parent is expanded before EnsureVisible so the node can be
    ''' shown. Storing the selected index in FastSearchPointer is what the back and forward buttons
    ''' step from.
    ''' </summary>
    Private Sub ToolStripComboBoxSearch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBoxSearch.SelectedIndexChanged
        Dim MyItem As MyComboitem = ToolStripComboBoxSearch.SelectedItem
        Dim MyIndex As Integer = MyItem.ID
        Dim MyNode As TreeNode = FastSearchNodes(MyIndex)
        MyNode.Parent.Expand()
        MyNode.EnsureVisible()
        Me.TreeViewObjects.SelectedNode = MyNode
        FastSearchPointer = ToolStripComboBoxSearch.SelectedIndex
        MyNode.Expand()
    End Sub

    ''' <summary>
    ''' Steps back one hit and wraps from the first to the last one. For example, with 3 items and
    ''' the pointer at 0, index 2 is selected. With one item or none, nothing happens.
    ''' </summary>
    Private Sub ToolStripButtonBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonBack.Click
        Dim MyPoint As Integer = Me.FastSearchPointer
        If ToolStripComboBoxSearch.Items.Count > 1 Then
            If MyPoint = 0 Then
                MyPoint = ToolStripComboBoxSearch.Items.Count - 1
            Else
                MyPoint -= 1
            End If
            ' Setting SelectedIndex raises the selection handler, which moves to the node and
            ' updates FastSearchPointer.
            ToolStripComboBoxSearch.SelectedIndex = MyPoint
        End If
    End Sub

    ''' <summary>
    ''' Steps forward one hit and wraps from the last to the first one. For example, with 3 items
    ''' and the pointer at 2, index 0 is selected.
    ''' </summary>
    Private Sub ToolStripButtonFor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonFor.Click
        Dim MyPoint As Integer = Me.FastSearchPointer
        If ToolStripComboBoxSearch.Items.Count > 1 Then
            If ToolStripComboBoxSearch.Items.Count - 1 = Me.FastSearchPointer Then
                MyPoint = 0
            Else
                MyPoint += 1
            End If
            ToolStripComboBoxSearch.SelectedIndex = MyPoint
        End If
    End Sub

#Region "Language"

#End Region
End Class
