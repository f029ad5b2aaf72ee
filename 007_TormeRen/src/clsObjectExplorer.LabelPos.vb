' Event handlers for a user control that lists drawing entities in TreeViewObjects, where most
' node Tags hold an entity handle and a parent Tag may instead be "Model". SearchIdentBlocks fills
' the shared Greyone list with highlighted top-level nodes. The label-position and delete handlers
' then work through that list, so identifying blocks must come before either of them.
' Invisible-entity and same-name searches use selection sets with DXF group-code filters and match
' the handles they find against node Tags. Filter settings are kept in fields between openings of
' the filter dialog and copied back only when it closes with OK.
Imports BricscadApp
Imports BricscadDb
Imports Bricscad.ApplicationServices
Imports System.Runtime.InteropServices
Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

    Public Delegate Sub DwgChangedEventHandler()

    Private Delegate Sub DelgFillTree()

    Private Delegate Sub DelgFillList()

    Private Delegate Sub DelgEnableTreeview(ByVal Enable As Boolean)

    Private Delegate Sub DelgTreeViewObjectsExpand(ByVal xNode As TreeNode)

    ''' <summary>
    ''' Serves both the toolbar button and the menu item. For each Greyone node that is a block
    ''' reference, it finds the centre of the block's bounding box, maps it through the parent
    ''' block's scale, rotation and insertion point, and places a label there. The label's second
    ''' point is offset by (50, 60). Any exception ends the whole loop silently.
    ''' </summary>
    Private Sub ToolStripButtonLabelPos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonLabelPos.Click, ToolStripMenuItemPos.Click

        Try

            ' Lage is the anchor point and PosLage the label point; both are handed to clsObjName
            ' as three-element arrays.
            Dim Lage(2) As Object

            Dim PosLage(2) As Object

            Dim RealPos(2) As Double
            RealPos(0) = 0
            RealPos(1) = 0
            RealPos(2) = 0

            If Greyone.Count > 0 Then

                For i As Integer = 0 To Greyone.Count - 1

                    Dim xNode As TreeNode = Greyone(i)

                    Dim rotation As Double = 0

                    Dim xWeite As Double = 1

                    Dim yHeight As Double = 1

                    ' Reset on every pass so a parent insertion point found for an earlier node is
                    ' not reused for a node directly under "Model".
                    RealPos = New Double(2) {}

                    'Global Pos Values needed Test if inside a definition
                    Dim x1Node As TreeNode = xNode.Parent

                    ' A parent Tag is either "Model" or a handle. Only a block-reference parent
                    ' changes the defaults (rotation 0, scales 1, origin 0,0,0), and those
                    ' defaults leave the point unchanged.
                    If Not x1Node.Tag = "Model" Then

                        Dim EntiParent As AcadEntity = MyDoc.HandleToObject(x1Node.Tag)

                        If EntiParent.ObjectName = "AcDbBlockReference" Then

                            Dim Ent1 As AcadBlockReference = EntiParent

                            RealPos = Ent1.InsertionPoint

                            rotation = Ent1.Rotation

                            xWeite = Ent1.XScaleFactor

                            yHeight = Ent1.YScaleFactor

                        End If
                    End If

                    Dim nvalue As String = xNode.Tag

                    Dim ent As AcadEntity = MyDoc.HandleToObject(nvalue)

                    If ent.ObjectName = "AcDbBlockReference" Then

                        Dim entiblk As AcadBlockReference = ent

                        Dim MinExtent As Object = Nothing

                        Dim MaxExtent As Object = Nothing

                        entiblk.GetBoundingBox(MinExtent, MaxExtent)

                        ' Half the width and half the height of the bounding box; adding them to
                        ' the minimum corner gives its centre.
                        Dim px As Double = (MaxExtent(0) - MinExtent(0)) / 2

                        Dim py As Double = (MaxExtent(1) - MinExtent(1)) / 2

                        Dim x, y As Object

                        ' Example: min (10,20), max (30,60) gives px 10 and py 20, so the centre
                        ' is (20,40). With parent scales 2 and 1 this becomes (40,40). With no
                        ' rotation and insertion point (100,0), Lage is (140,40,0) and PosLage is
                        ' (190,100,0).
                        x = (MinExtent(0) + px) * xWeite
                        y = (MinExtent(1) + py) * yHeight

                        ' A nonzero parent rotation sends the scaled point through
                        ' Trigo.GetNewX/GetNewY before the insertion point is added. A zero
                        ' rotation skips that step.
                        If rotation <> 0 Then

                            Dim newx As Double = Trigo.GetNewX(x, y, rotation)
                            Dim newy As Double = Trigo.GetNewY(x, y, rotation)

                            Lage(0) = newx + RealPos(0)
                            Lage(1) = newy + RealPos(1)

                        Else

                            Lage(0) = x + RealPos(0)
                            Lage(1) = y + RealPos(1)

                        End If

                        ' The Z value is always flattened to 0, whatever the parent's insertion Z.
                        Lage(2) = 0.0


                        PosLage(0) = Lage(0) + 50
                        PosLage(1) = Lage(1) + 60
                        PosLage(2) = Lage(2)

                        Dim entx(0) As AcadEntity

                        entx(0) = ent

                        ' clsObjName.objname runs first with the entity wrapped in a one-element
                        ' array, and xmlPositionsNummer is read right after it. Pos_Create is used
                        ' when that value is non-empty; otherwise a plain leader is drawn between
                        ' the two points.
                        clsObjName.objname(entx)

                        If Not clsObjName.xmlPositionsNummer = "" Then

                            clsObjName.Pos_Create(Lage, PosLage, True)

                        Else

                            clsObjName.DrawLeader(Lage, PosLage, Nothing, 0.0)

                        End If

                    End If

                Next

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds FastSearchNodes from entities whose DXF code 60 (visibility) is 1, meaning
    ''' invisible, and code 67 is 0, meaning model space. The search combo is cleared first and
    ''' refilled by FillSearchCombo at the end.
    ''' </summary>
    Private Sub ToolStripButtonUnvisible_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonUnvisible.Click

        FastSearchNodes = New ArrayList

        ToolStripComboBoxSearch.Items.Clear()

        ' Starts with ";" and every handle is followed by ";", so the text reads ";h1;h2;".
        ' Searching for ";tag;" then matches whole handles only; for example, tag "1A" is not
        ' found inside ";21A;".
        Dim TextFilter As String = ";"

        Try

            Dim SelSet As AcadSelectionSet = Nothing

            ' The set name is built from the time of day. The set is deleted once its handles have
            ' been copied into TextFilter.
            SelSet = MyDoc.SelectionSets.Add(CStr(TimeOfDay) & "Ent")

            Dim FilterType(1) As Short

            FilterType(0) = 60
            FilterType(1) = 67

            Dim FilterData(1) As Object

            FilterData(0) = 1
            FilterData(1) = 0

            SelSet.Select(AcSelect.acSelectionSetAll, , , FilterType, FilterData)

            If SelSet.Count > 0 Then

                For i As Integer = 0 To SelSet.Count - 1

                    Dim ent As AcadEntity = SelSet(i)

                    Dim handle As String = ent.Handle

                    TextFilter &= handle & ";"

                Next

            End If
            SelSet.Delete()

            'Search Visible = 0

            For Each sn1 As TreeNode In TreeViewObjects.Nodes(0).Nodes(0).Nodes

                If TextFilter.Contains(";" & sn1.Tag & ";") Then

                    If Not FastSearchNodes.Contains(sn1) Then

                        FastSearchNodes.Add(sn1)

                    End If

                End If

                For Each sn2 As TreeNode In sn1.Nodes

                    If TextFilter.Contains(";" & sn2.Tag & ";") Then

                        If Not FastSearchNodes.Contains(sn2) Then

                            FastSearchNodes.Add(sn2)

                        End If

                    End If

                    For Each sn3 As TreeNode In sn2.Nodes

                        If TextFilter.Contains(";" & sn3.Tag & ";") Then

                            If Not FastSearchNodes.Contains(sn3) Then

                                FastSearchNodes.Add(sn3)

                            End If

                        End If

                        For Each sn4 As TreeNode In sn3.Nodes

                            If TextFilter.Contains(";" & sn4.Tag & ";") Then

                                If Not FastSearchNodes.Contains(sn4) Then

                                    FastSearchNodes.Add(sn4)

                                End If

                            End If


                            For Each sn5 As TreeNode In sn4.Nodes

                                If TextFilter.Contains(";" & sn5.Tag & ";") Then

                                    If Not FastSearchNodes.Contains(sn5) Then

                                        FastSearchNodes.Add(sn5)

                                    End If

                                End If

                            Next

                        Next

                    Next

                Next

            Next

            FillSearchCombo()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Clears the previous highlight, then selects every model-space INSERT whose name equals
    ''' BlkName, ignoring case. Matching direct children of Nodes(0).Nodes(0) are added to Greyone
    ''' and coloured LightBlue; nested nodes are not searched.
    ''' </summary>
    Private Sub SearchIdentBlocks(ByVal BlkName As String)

        Dim FilterT As New ArrayList

        Try

            If Not Greyone Is Nothing Then

                For i = 0 To Greyone.Count - 1

                    Dim xNode As TreeNode = Greyone(i)

                    xNode.BackColor = Color.Transparent

                Next

                Greyone.Clear()

            End If

            Dim SelSet As AcadSelectionSet = Nothing

            SelSet = MyDoc.SelectionSets.Add(CStr(TimeOfDay) & "Ent")

            Dim FilterType(1) As Short

            ' DXF code 0 filters on entity type and code 67 = 0 restricts the search to model
            ' space.
            FilterType(0) = 0

            FilterType(1) = 67

            Dim FilterData(1) As Object

            FilterData(0) = "INSERT"
            FilterData(1) = 0

            SelSet.Select(AcSelect.acSelectionSetAll, , , FilterType, FilterData)

            If SelSet.Count > 0 Then

                For i As Integer = 0 To SelSet.Count - 1

                    Dim EntName As String = SelSet(i).Name

                    If EntName.ToLower = BlkName.ToLower Then

                        Dim Handle As String = SelSet(i).Handle.ToString

                        FilterT.Add(Handle)

                    End If

                Next

                If FilterT.Count > 0 Then

                    For i As Integer = 0 To TreeViewObjects.Nodes(0).Nodes(0).Nodes.Count - 1

                        Dim xNode As TreeNode = TreeViewObjects.Nodes(0).Nodes(0).Nodes.Item(i)

                        Dim sHandle As String = xNode.Tag

                        If FilterT.Contains(sHandle) Then

                            If Not Greyone.Contains(xNode) Then

                                Greyone.Add(xNode)

                                xNode.BackColor = Color.LightBlue

                            End If

                        End If

                    Next

                End If

            End If

            ' Runs only when no exception occurred earlier.
            SelSet.Delete()

        Catch ex As Exception

        End Try

    End Sub


    Private Sub ToolStripMenuItemAttrib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAttrib.Click

        Try

            Dim xNode As TreeNode = TreeViewObjects.SelectedNode

            Dim nvalue As String = xNode.Tag

            Dim doc As AcadDocument = Acad.ActiveDocument

            ' The handle goes into an AutoLISP (handent "...") expression, so EATTEDIT receives
            ' the entity without a pick. vbCr submits the command line. The command goes to
            ' Acad.ActiveDocument rather than MyDoc.
            doc.SendCommand("_.EATTEDIT (handent """ & nvalue & """)" & vbCr)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripMenuItemIdent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemIdent.Click

        Try

            Dim xNode As TreeNode = TreeViewObjects.SelectedNode

            Dim nvalue As String = xNode.Tag

            Dim ent As AcadEntity = Nothing

            ent = MyDoc.HandleToObject(nvalue)

            ' Only block references start a same-name search; any other entity type does nothing.
            If ent.ObjectName = "AcDbBlockReference" Then

                Dim blk As AcadBlockReference = ent

                SearchIdentBlocks(blk.Name)


            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ObjektAuswählenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjektAuswählenToolStripMenuItem.Click

        Dim nvalue As String = ""

        ' With no selected node nothing is sent to basCADComDotNET.SelectObjects.
        If Not TreeViewObjects.SelectedNode Is Nothing Then

            nvalue = TreeViewObjects.SelectedNode.Tag

            basCADComDotNET.SelectObjects(nvalue)


        End If

    End Sub

    ''' <summary>
    ''' Deletes the entity behind every Greyone node and removes that node from the tree. The
    ''' entity's layer is thawed, unlocked and switched on first, and each flag is restored only if
    ''' this code changed it.
    ''' </summary>
    Private Sub ToolStripMenuItemDelContext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemDelContext.Click

        Try

            If Greyone.Count > 0 Then

                For i As Integer = 0 To Greyone.Count - 1

                    Dim xNode As TreeNode = Greyone(i)

                    Dim nvalue As String = xNode.Tag

                    Dim ent As AcadEntity = MyDoc.HandleToObject(nvalue)

                    Dim nLayerName As String = ent.Layer

                    Dim nLayer As AcadLayer = MyDoc.Layers.Item(nLayerName)

                    Dim lock As Boolean = False

                    ' Despite its name, Visible records that the layer was off before the delete
                    ' and must be switched off again.
                    Dim Visible As Boolean = False

                    Dim freeze As Boolean = False

                    If nLayer.Freeze Then

                        nLayer.Freeze = False

                        freeze = True

                    End If

                    If nLayer.Lock Then

                        nLayer.Lock = False

                        lock = True

                    End If

                    If nLayer.LayerOn = False Then

                        nLayer.LayerOn = True

                        Visible = True

                    End If

                    ent.Delete()
                    xNode.Remove()

                    If lock Then

                        nLayer.Lock = True

                    End If

                    If Visible Then

                        nLayer.LayerOn = False

                    End If

                    If freeze Then

                        nLayer.Freeze = True

                    End If

                Next

                ' The list is cleared because all its nodes have just been removed from the tree.
                Greyone.Clear()

            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripButtonFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonFilter.Click

        ' Only one filter dialog exists at a time; clicking again while it is open does nothing.
        If frmFilterDialog Is Nothing Then

            frmFilterDialog = New frmFilter

            frmFilterDialog.myDoc = MyDoc

            frmFilterDialog.TopMost = True

            ' The dialog is shown only when FillComboFilter returns True, and it is seeded with
            ' the filter state saved from the last OK. Otherwise it is disposed right away and the
            ' field reset.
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
    ''' On OK the dialog's values replace the stored filter fields and UseFilter applies them. On
    ''' any close the form is disposed and the field set to Nothing, so the next click builds a new
    ''' dialog.
    ''' </summary>
    Private Sub frmFilterDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles frmFilterDialog.FormClosing

        If frmFilterDialog.DialogResult = Windows.Forms.DialogResult.OK Then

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

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click

        Try

            Cursor = Cursors.WaitCursor

            ' FirstLoad stays True while nodes are moved back, and the Finally block resets it
            ' together with the cursor.
            FirstLoad = True

            ListViewProperties.Items.Clear()

            If RemoveList.Count > 0 Then

                For i As Integer = 0 To RemoveList.Count - 1

                    Dim xNode As TreeNode = RemoveList(i)

                    ' Only nodes whose ImageIndex is above 0 go back under Nodes(0).Nodes(0).
                    ' RemoveList is cleared afterwards either way.
                    If xNode.ImageIndex > 0 Then

                        TreeViewObjects.Nodes(0).Nodes(0).Nodes.Add(xNode)

                    End If

                Next

                TreeViewObjects.Sort()

                RemoveList.Clear()

            End If

            ' With TotalBlocks 12 and TotalBlkGrp 3, the label reads txTotalBlocks & ": 12 (" &
            ' txThereOf & ": 3 )".
            Label1.Text = txTotalBlocks & ": " & TotalBlocks.ToString & " (" & txThereOf & ": " & TotalBlkGrp.ToString & " )"

            Label2.Text = txTotalGrp & ": " & TotalGroups.ToString

        Catch ex As Exception


        Finally

            Cursor = Cursors.Default

            FirstLoad = False

        End Try

    End Sub

    Private Sub ButtonCollapse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCollapse.Click

        If SplitContainer2.Panel2Collapsed = False Then

            SplitContainer2.Panel2Collapsed = True


        Else

            SplitContainer2.Panel2Collapsed = False


        End If

        ' Called directly after the toggle so the button image and tooltip match the new panel
        ' state.
        SplitContainer2_ClientSizeChanged()

    End Sub

    Private Sub SplitContainer2_ClientSizeChanged()

        ' The tooltip object is created on first use and reused after that.
        If tt1 Is Nothing Then

            tt1 = New ToolTip()

        End If

        ' Collapsed shows image 0 with txExpand; expanded shows image 1 with txCollapse.
        If SplitContainer2.Panel2Collapsed = True Then

            ButtonCollapse.ImageIndex = 0

            tt1.SetToolTip(ButtonCollapse, txExpand)

        Else

            ButtonCollapse.ImageIndex = 1

            tt1.SetToolTip(ButtonCollapse, txCollapse)


        End If

    End Sub

    ''' <summary>
    ''' Collects handles from the second level of the tree and opens them in a non-modal
    ''' frmObjExBlockList. A node whose text contains "(" &amp; txGroup &amp; ")" adds its children
    ''' whose ImageIndex is in BlkImages; any other node adds its own Tag.
    ''' </summary>
    Private Sub ToolStripButtonShowList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonShowList.Click

        Dim CheckList As New ArrayList

        If TreeViewObjects.Nodes.Count > 0 Then

            For Each xn As TreeNode In TreeViewObjects.Nodes(0).Nodes

                If xn Is Nothing Then

                    Continue For

                End If

                For Each xs As TreeNode In xn.Nodes

                    If Not xs Is Nothing Then

                        Dim FilterName As String = xs.Tag

                        Dim xText As String = xs.Text

                        If xText.Contains("(" & txGroup & ")") Then

                            ' TotalFilterGroups is only ever incremented here, never reset.
                            TotalFilterGroups += 1

                            For i As Integer = 0 To xs.Nodes.Count - 1

                                Dim xc As TreeNode = xs.Nodes(i)

                                Dim xHandle As String = xc.Tag

                                If BlkImages.Contains(xc.ImageIndex) Then

                                    CheckList.Add(xHandle)

                                End If

                            Next

                        Else

                            CheckList.Add(FilterName)

                        End If

                    End If

                Next

            Next

            Dim ofrmFilterList As New frmObjExBlockList

            ofrmFilterList.BlkObjects = CheckList

            ofrmFilterList.myDoc = MyDoc

            ofrmFilterList.clsObjName = clsObjName

            ofrmFilterList.TopMost = True

            ofrmFilterList.Show()


        End If

    End Sub

End Class
