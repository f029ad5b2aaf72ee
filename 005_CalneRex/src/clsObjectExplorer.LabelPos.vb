' Event handlers for the object explorer control, which works on the CAD document through a tree
' whose nodes keep entity handles in their Tag. Each handler turns a handle back into an entity
' with MyDoc.HandleToObject, then labels, selects, deletes or edits it. The shared list Greyone
' holds the highlighted nodes: SearchIdentBlocks fills it, and the label and delete handlers use
' it. The invisible-object search fills FastSearchNodes for FillSearchCombo. The filter dialog
' lives in one field, so only one is open at a time, and its closing handler writes the chosen
' settings back.
Imports System.Threading
Imports CalneRex.TELVOVAN_Lib

Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

    Private Delegate Sub DelgFillTree()
    Private Delegate Sub DelgFillList()
    Private Delegate Sub DelgEnableTreeview(ByVal Enable As Boolean)
    Private Delegate Sub DelgTreeViewObjectsExpand(ByVal xNode As TreeNode)
    Public Delegate Sub DwgChangedEventHandler()


    ''' <summary>
    ''' For each block reference node in Greyone, finds the centre of its bounding box and applies
    ''' the parent block's scale, rotation and insertion point. It then places a position label, or
    ''' a leader, offset by (50, 60) from that point. The empty Catch means that a failure on one
    ''' node silently skips all the nodes after it.
    ''' </summary>
    Private Sub ToolStripButtonLabelPos_Click(sender As Object, e As EventArgs) Handles _
        ToolStripButtonLabelPos.Click, ToolStripMenuItemPos.Click
        Try
            ' The point and move arrays are Object arrays reused for every node, because
            ' clsObjName takes them in that form.
            Dim lPointVector(2), lMoveVector(2) As Object
            Dim rMoveVector(2) As Double
            rMoveVector(0) = 0
            rMoveVector(1) = 0
            rMoveVector(2) = 0
            'Anzeigeort der Positionsnummer hinzufügen 
            If Greyone.Count > 0 Then 'growone = Liste mit ausgesuchten Objekten (oder alle Objekte einer Gruppe)
                For i = 0 To Greyone.Count - 1
                    Dim xNode As TreeNode = CType(Greyone(i), TreeNode)
                    Dim rAngle As Double = 0
                    Dim XScale As Double = 1
                    Dim YScale As Double = 1
                    ' ReDim resets rMoveVector to zeros for each node, so an insertion point from
                    ' the previous node's parent is not carried over.
                    ReDim rMoveVector(2)
                    Dim pNode As TreeNode = xNode.Parent
                    ' A parent tagged "Model" is the model space root and adds no transform, so
                    ' the default scale 1, angle 0 and the zero move vector are used.
                    If Not pNode.Tag = "Model" Then
                        Dim sEntHandle As String = CType(pNode.Tag, String)
                        ' The parent's Tag is taken as a handle. Only a block reference parent
                        ' adds scale, rotation and offset; any other entity type keeps the
                        ' defaults.
                        Dim Ent As ZWCAD.ZcadEntity = CType(MyDoc.HandleToObject(sEntHandle), ZWCAD.ZcadEntity)
                        If Ent.ObjectName = "AcDbBlockReference" Then
                            Dim BlkRef As ZWCAD.ZcadBlockReference = CType(Ent, ZWCAD.ZcadBlockReference)
                            ' InsertionPoint comes back as a three-element array, and it replaces
                            ' the zero move vector set for this node.
                            rMoveVector = CType(BlkRef.InsertionPoint(), Double())
                            rAngle = BlkRef.Rotation
                            XScale = BlkRef.XScaleFactor
                            YScale = BlkRef.YScaleFactor
                        End If
                    End If
                    Dim sHandle As String = CType(xNode.Tag, String)
                    Dim oEnt As ZWCAD.ZcadEntity = CType(MyDoc.HandleToObject(sHandle), ZWCAD.ZcadEntity)
                    If oEnt.ObjectName = "AcDbBlockReference" Then
                        Dim tBlkRef As ZWCAD.ZcadBlockReference = CType(oEnt, ZWCAD.ZcadBlockReference)
                        Dim tMinExt As Object = Nothing
                        Dim tMaxExt As Object = Nothing
                        ' GetBoundingBox fills the two ByRef objects with the minimum and maximum
                        ' corner arrays, which are indexed as X and Y below.
                        tBlkRef.GetBoundingBox(tMinExt, tMaxExt)
                        ' The centre is the minimum plus half the extent, multiplied by the parent
                        ' scale. For example, min (10,20) and max (30,60) give the centre (20,40);
                        ' with XScale 2 this becomes (40,40).
                        Dim extX As Double = (tMaxExt(0) - tMinExt(0)) / 2
                        Dim extY As Double = (tMaxExt(1) - tMinExt(1)) / 2
                        Dim lX As Object = (tMinExt(0) + extX) * XScale
                        Dim lY As Object = (tMinExt(1) + extY) * YScale
                        ' With a rotated parent, Trigo rotates the scaled centre by rAngle before
                        ' the insertion point is added. Without rotation the offset is added
                        ' directly, so insertion (100,200) turns (40,40) into (140,240).
                        If Not rAngle = 0 Then 'Drehung vom MOVEVEKTOR berücksichtigen
                            Dim nX As Double = CDbl(Trigo.GetNewX(CDbl(lX), CDbl(lY), rAngle))
                            Dim nY As Double = CDbl(Trigo.GetNewY(CDbl(lX), CDbl(lY), rAngle))
                            lPointVector(0) = nX + rMoveVector(0)
                            lPointVector(1) = nY + rMoveVector(1)

                        Else
                            lPointVector(0) = lX + rMoveVector(0)
                            lPointVector(1) = lY + rMoveVector(1)
                        End If
                        ' Z is fixed at 0. The label target is 50 units right and 60 up from the
                        ' point, so (140,240) gives a move vector of (190,300).
                        lPointVector(2) = 0.0
                        lMoveVector(0) = lPointVector(0) + 50
                        lMoveVector(1) = lPointVector(1) + 60
                        lMoveVector(2) = lPointVector(2)
                        'EntList an clsObjName übergeben
                        Dim ObjArray(0) As ZWCAD.ZcadEntity
                        ObjArray(0) = oEnt
                        ' clsObjName receives the entity as a one-element array first. A non-empty
                        ' xmlPositionsNummer afterwards decides between a position number and a
                        ' plain leader.
                        clsObjName.objname(ObjArray)
                        If clsObjName.xmlPositionsNummer <> "" Then
                            clsObjName.Pos_Create(lPointVector, lMoveVector, True)
                        Else
                            clsObjName.DrawLeader(lPointVector, lMoveVector, Nothing, 0)
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Collects every entity with DXF group 60 = 1 (invisible) and group 67 = 0 (model space). It
    ''' then gathers the matching tree nodes into FastSearchNodes and shows them in the search
    ''' combo.
    ''' </summary>
    Private Sub ToolStripButtonUnvisible_Click(sender As Object, e As EventArgs) _
        Handles ToolStripButtonUnvisible.Click
        'Unsichtbare Objekte in Group
        FastSearchNodes = New ArrayList
        ToolStripComboBoxSearch.Items.Clear()
        ' Handles are joined as ";h1;h2;", so searching for ";" & tag & ";" matches whole handles
        ' only. For example, ";1A;2B;" contains ";2B;" but not ";B;".
        Dim EntString As String = ";"
        Dim SSet As ZWCAD.ZcadSelectionSet = Nothing
        Try
            ' The selection set name is built from the current time plus "Ent". The set is deleted
            ' after use here, or in the Catch block if an error occurs.
            SSet = MyDoc.SelectionSets.Add(CStr(TimeOfDay) & "Ent")
            Dim lGroupCodes(1) As Short
            lGroupCodes(0) = 60
            lGroupCodes(1) = 67
            Dim lFilterValues(1) As Object
            lFilterValues(0) = 1
            lFilterValues(1) = 0
            SSet.Select(ZWCAD.ZcSelect.zcSelectionSetAll, , , lGroupCodes, lFilterValues)
            If SSet.Count > 0 Then 'nichts selektiert --> Abbruch
                For j = 0 To SSet.Count - 1
                    Dim xEnt As ZWCAD.ZcadEntity = SSet(j)
                    Dim sEntHandle As String = xEnt.Handle
                    EntString = EntString & sEntHandle & ";"
                Next
            End If
            SSet.Delete()
            ' Setting SSet to Nothing after Delete stops the Catch block from deleting the set a
            ' second time.
            SSet = Nothing
            '-> Focus
            For Each xNode As TreeNode In TreeViewObjects.Nodes(0).Nodes(0).Nodes
                If EntString.Contains(";" & CStr(xNode.Tag) & ";") Then
                    If Not FastSearchNodes.Contains(xNode) Then
                        FastSearchNodes.Add(xNode)
                    End If
                End If
                For Each yNode As TreeNode In xNode.Nodes
                    If EntString.Contains(";" & CStr(yNode.Tag) & ";") Then
                        If Not FastSearchNodes.Contains(yNode) Then
                            FastSearchNodes.Add(yNode)
                        End If
                    End If
                    For Each zNode As TreeNode In yNode.Nodes
                        If EntString.Contains(";" & CStr(zNode.Tag) & ";") Then
                            If Not FastSearchNodes.Contains(zNode) Then
                                FastSearchNodes.Add(zNode)
                            End If
                        End If
                        For Each xxNode As TreeNode In zNode.Nodes
                            If EntString.Contains(";" & CStr(xxNode.Tag) & ";") Then
                                If Not FastSearchNodes.Contains(xxNode) Then
                                    FastSearchNodes.Add(xxNode)
                                End If
                            End If
                            For Each yyNode As TreeNode In xxNode.Nodes
                                If EntString.Contains(";" & CStr(yyNode.Tag) & ";") Then
                                    If Not FastSearchNodes.Contains(yyNode) Then
                                        FastSearchNodes.Add(yyNode)
                                    End If
                                End If
                            Next
                        Next
                    Next
                Next
            Next
            ' Rebuilds the combo from FastSearchNodes; the combo items were cleared at the start.
            FillSearchCombo()
        Catch ex As Exception
            If Not SSet Is Nothing Then
                Try
                    SSet.Delete()
                Catch
                End Try
            End If
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the current highlight and empties Greyone. It then selects all INSERT entities in
    ''' model space (group 0 = "INSERT", group 67 = 0) and collects the handles of those whose block
    ''' name matches BlkName, ignoring case. Top-level object nodes with those handles are
    ''' highlighted light blue and added to Greyone.
    ''' </summary>
    Private Sub SearchIdentBlocks(ByVal BlkName As String)
        Dim hList As New ArrayList
        Try
            If Not Greyone Is Nothing Then
                For a = 0 To Greyone.Count - 1
                    Dim tNode As TreeNode = CType(Greyone(a), TreeNode)
                    tNode.BackColor = Color.Transparent
                Next
                Greyone.Clear()
            End If
            Dim SSet As ZWCAD.ZcadSelectionSet = Nothing
            ' A time-based name is used, as in the invisible search. If an error occurs before the
            ' Delete below, the set stays in the document.
            SSet = MyDoc.SelectionSets.Add(CStr(TimeOfDay) & "Ent")
            Dim lGroupCodes(1) As Short
            lGroupCodes(0) = 0
            lGroupCodes(1) = 67
            Dim lFilterValues(1) As Object
            lFilterValues(0) = "INSERT"
            lFilterValues(1) = 0
            SSet.Select(ZWCAD.ZcSelect.zcSelectionSetAll, , , lGroupCodes, lFilterValues)
            If SSet.Count > 0 Then 'nichts selektiert --> Abbruch

                For i = 0 To SSet.Count - 1
                    Dim xName As String = CType(SSet(i), ZWCAD.ZcadBlockReference).Name
                    ' ToLower on both sides makes the name match case-insensitive, so "Door"
                    ' matches "DOOR".
                    If xName.ToLower = BlkName.ToLower Then
                        Dim sNr As String = SSet(i).Handle.ToString
                        hList.Add(sNr)
                    End If
                Next
                If hList.Count > 0 Then
                    ' Only the direct children of Nodes(0).Nodes(0) are compared, so block
                    ' references shown inside group nodes are not highlighted.
                    For s = 0 To TreeViewObjects.Nodes(0).Nodes(0).Nodes.Count - 1
                        Dim xNode As TreeNode = TreeViewObjects.Nodes(0).Nodes(0).Nodes(s)
                        Dim sNr As String = CStr(xNode.Tag)
                        If hList.Contains(sNr) Then
                            If Not Greyone.Contains(xNode) Then
                                Greyone.Add(xNode)
                                xNode.BackColor = Color.LightBlue
                            End If
                        End If
                    Next
                End If
            End If
            SSet.Delete()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the attribute editor for the selected node's entity. The entity is passed as the LISP
    ''' expression (handent "handle"), where ChrW(34) supplies the quotes and vbCr submits the
    ''' command line.
    ''' </summary>
    Private Sub ToolStripMenuItemAttrib_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemAttrib.Click
        Try
            Dim xNode As TreeNode = TreeViewObjects.SelectedNode
            Dim sEntHandle As String = CType(xNode.Tag, String)
            ' This local MyDoc is the active document and hides the class field inside this
            ' handler.
            Dim MyDoc As ZWCAD.ZcadDocument = Acad.ActiveDocument
            MyDoc.SendCommand("_.EATTEDIT" & " (handent " & ChrW(34) & sEntHandle & ChrW(34) & ")" & vbCr)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Works only on a block reference. It highlights every model-space reference that uses the
    ''' same block name as the selected node.
    ''' </summary>
    Private Sub ToolStripMenuItemIdent_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemIdent.Click
        Try
            Dim xNode As TreeNode = TreeViewObjects.SelectedNode
            Dim sEntHandle As String = CType(xNode.Tag, String)
            Dim Ent As ZWCAD.ZcadEntity = Nothing
            Ent = CType(MyDoc.HandleToObject(sEntHandle), ZWCAD.ZcadEntity)
            If Not Ent.ObjectName = "AcDbBlockReference" Then Exit Sub
            Dim BlkRef As ZWCAD.ZcadBlockReference = CType(Ent, ZWCAD.ZcadBlockReference)
            SearchIdentBlocks(BlkRef.Name)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Passes the selected node's handle to the CAD selection helper. Nothing happens when no node
    ''' is selected.
    ''' </summary>
    Private Sub ObjektAuswählenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles _
        ObjektAuswählenToolStripMenuItem.Click
        Dim sHandle As String = ""
        If Not TreeViewObjects.SelectedNode Is Nothing Then
            sHandle = CStr(TreeViewObjects.SelectedNode.Tag)
            basCADComDotNET.SelectObjects(sHandle)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the entity of every node in Greyone, and its tree node. Before each Delete, a
    ''' frozen, locked or switched-off layer is thawed, unlocked or switched on, so that Delete can
    ''' act on the entity.
    ''' </summary>
    Private Sub ToolStripMenuItemDelContext_Click(sender As Object, e As EventArgs) _
        Handles ToolStripMenuItemDelContext.Click
        Try
            If Greyone.Count > 0 Then
                For i = 0 To Greyone.Count - 1
                    Dim xNode As TreeNode = CType(Greyone(i), TreeNode)
                    Dim sEntHandle As String = CType(xNode.Tag, String)
                    Dim Ent As ZWCAD.ZcadEntity = CType(MyDoc.HandleToObject(sEntHandle), ZWCAD.ZcadEntity)
                    Dim Laname As String = Ent.Layer
                    Dim oLayer As ZWCAD.ZcadLayer = MyDoc.Layers.Item(Laname)
                    ' The three flags record only the states this loop changed, so after deletion
                    ' just those are put back and other layer settings are left alone.
                    Dim LayerLockstatus As Boolean = False
                    Dim LayerOff As Boolean = False
                    Dim LayerFreeze As Boolean = False
                    If oLayer.Freeze Then
                        oLayer.Freeze = False
                        LayerFreeze = True
                    End If
                    If oLayer.Lock Then
                        oLayer.Lock = False
                        LayerLockstatus = True
                    End If
                    If Not oLayer.LayerOn Then
                        oLayer.LayerOn = True
                        LayerOff = True
                    End If
                    Ent.Delete()
                    xNode.Remove()
                    If LayerLockstatus Then oLayer.Lock = True
                    If LayerOff Then oLayer.LayerOn = False
                    If LayerFreeze Then oLayer.Freeze = True
                Next
                ' Greyone is cleared only when every deletion succeeded. After an exception, the
                ' nodes already removed are still listed.
                Greyone.Clear()
            End If
        Catch ex As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Creates the filter dialog only when none is open. If FillComboFilter reports False, the new
    ''' dialog is disposed without being shown. The dialog opens modeless and is handled when it
    ''' closes.
    ''' </summary>
    Private Sub ToolStripButtonFilter_Click(sender As Object, e As EventArgs) Handles ToolStripButtonFilter.Click
        If frmFilterDialog Is Nothing Then
            frmFilterDialog = New frmFilter
            frmFilterDialog.myDoc = MyDoc
            frmFilterDialog.TopMost = True
            If FillComboFilter(frmFilterDialog.ComboBoxFilter) Then
                frmFilterDialog.ImageId = ImageId
                frmFilterDialog.EntList = FilterEntList
                frmFilterDialog.TextBoxStatus.Text = FilterEntText
                frmFilterDialog.TextBoxFilterName.Text = FilterName
                frmFilterDialog.TextBox1.Text = RemoveText
                frmFilterDialog.Show()
            Else
                frmFilterDialog.Dispose()
                frmFilterDialog = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' The stored filter settings and UseFilter are updated only on OK. On any result the dialog is
    ''' disposed and the field is cleared, so the next click builds a fresh one.
    ''' </summary>
    Private Sub frmFilterDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles frmFilterDialog.FormClosing
        If frmFilterDialog.DialogResult = System.Windows.Forms.DialogResult.OK Then
            ImageId = frmFilterDialog.ImageId
            FilterName = frmFilterDialog.TextBoxFilterName.Text
            RemoveText = frmFilterDialog.TextBox1.Text
            FilterEntList = frmFilterDialog.EntList
            FilterEntText = frmFilterDialog.TextBoxStatus.Text
            UseFilter(ImageId, FilterName, RemoveText, FilterEntList)
        End If
        frmFilterDialog.Dispose()
        frmFilterDialog = Nothing
    End Sub

    ''' <summary>
    ''' Puts the nodes held in RemoveList back under the top-level object node, sorts the tree and
    ''' refreshes the count labels. FirstLoad stays True while this runs and is reset in Finally.
    ''' </summary>
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        Try
            Cursor = Cursors.WaitCursor
            FirstLoad = True
            Me.ListViewProperties.Items.Clear()
            If RemoveList.Count > 0 Then
                For i = 0 To RemoveList.Count - 1
                    Dim oNode As TreeNode = CType(RemoveList(i), TreeNode)
                    ' Only nodes with an ImageIndex above 0 are re-added. Nodes with image 0 are
                    ' dropped when RemoveList is cleared.
                    If oNode.ImageIndex > 0 Then
                        Me.TreeViewObjects.Nodes(0).Nodes(0).Nodes.Add(oNode)
                    End If
                Next
                TreeViewObjects.Sort()
                RemoveList.Clear()
            End If
            Label1.Text = txTotalBlocks & ": " & TotalBlocks.ToString & " (" & txThereOf & ": " & TotalBlkGrp.ToString & " )"
            Label2.Text = txTotalGrp & ": " & TotalGroups.ToString
        Catch ex As Exception
        Finally
            Cursor = Cursors.Default
            FirstLoad = False
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the second panel, then refreshes the button image and tooltip to match the new
    ''' state.
    ''' </summary>
    Private Sub ButtonCollapse_Click(sender As Object, e As EventArgs) Handles ButtonCollapse.Click
        If Not SplitContainer2.Panel2Collapsed Then
            SplitContainer2.Panel2Collapsed = True
        Else
            SplitContainer2.Panel2Collapsed = False
        End If
        SplitContainer2_ClientSizeChanged()
    End Sub

    ''' <summary>
    ''' The tooltip is created on first use. Image 0 and the expand text mark the collapsed state;
    ''' image 1 and the collapse text mark the expanded state.
    ''' </summary>
    Private Sub SplitContainer2_ClientSizeChanged()
        If tt1 Is Nothing Then
            tt1 = New ToolTip
        End If
        If SplitContainer2.Panel2Collapsed Then
            ButtonCollapse.ImageIndex = 0
            tt1.SetToolTip(ButtonCollapse, txExpand)
        Else
            ButtonCollapse.ImageIndex = 1
            tt1.SetToolTip(ButtonCollapse, txCollapse)
        End If
    End Sub

    ''' <summary>
    ''' Builds a list of block reference handles and opens it in a modeless list form. A
    ''' second-level node whose text contains "(" &amp; txGroup &amp; ")" counts as a group, and it
    ''' adds only those children whose ImageIndex is in BlkImages. Any other second-level node adds
    ''' its own handle.
    ''' </summary>
    Private Sub ToolStripButtonShowList_Click(sender As Object, e As EventArgs) Handles ToolStripButtonShowList.Click
        Dim BlkObjects As New ArrayList
        If TreeViewObjects.Nodes.Count > 0 Then
            For Each xNode1 As TreeNode In TreeViewObjects.Nodes(0).Nodes
                If Not xNode1 Is Nothing Then
                    For Each xNode2 As TreeNode In xNode1.Nodes
                        If Not xNode2 Is Nothing Then
                            Dim xNode2Handle As String = CType(xNode2.Tag, String)
                            Dim xNode2Description As String = xNode2.Text
                            If xNode2Description.Contains("(" & txGroup & ")") Then
                                ' TotalFilterGroups is not reset in this handler, so repeated
                                ' clicks keep adding to it.
                                TotalFilterGroups += 1
                                For j = 0 To xNode2.Nodes.Count - 1
                                    Dim xNode3 As TreeNode = xNode2.Nodes(j)
                                    Dim xNode3Handle As String = CType(xNode3.Tag, String)
                                    If BlkImages.Contains(xNode3.ImageIndex) Then 'Nur Blockreferenzen
                                        BlkObjects.Add(xNode3Handle)
                                    End If
                                Next
                            Else
                                BlkObjects.Add(xNode2Handle)
                            End If
                        End If
                    Next
                End If
            Next
            Dim mList As New frmObjExBlockList
            mList.BlkObjects = BlkObjects
            mList.myDoc = MyDoc
            mList.clsObjName = clsObjName
            mList.TopMost = True
            mList.Show()
        End If
    End Sub


End Class
