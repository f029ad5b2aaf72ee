' Shows and edits the properties of drawing objects picked in the object tree. Selecting a tree
' node sets curNode, updates the highlight set Greyone and rebuilds ListViewProperties for that
' node. The list is filled through the ZWCAD COM objects, found by the hex handle string kept in
' the node's Tag. Edits made by double-click or Enter go through the managed API inside a document
' lock and a transaction, then commit, regenerate and refill the list from curNode. Column layout
' changes are saved and tree expansion is passed to TreeViewObjectsExpand, unless FirstLoad or
' ThreadWorking holds them back.
Imports ZwSoft.ZwCAD
Imports Microsoft.VisualBasic.PowerPacks
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.GraphicsInterface
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime
Imports System.Runtime.InteropServices
Imports acadApp = ZwSoft.ZwCAD.ApplicationServices.Application
Imports acadWind = ZwSoft.ZwCAD.Windows
Imports ZwSoft.ZwCAD.Colors

Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Edits the property in the first selected row of the entity that curNode points to. It
    ''' returns at once when no row is selected, no node is current or no drawing is active. Any
    ''' failure, such as a handle that no longer exists, ends in the message box with the
    ''' transaction uncommitted, so nothing changes. The Enter key also runs it with Nothing
    ''' arguments, which this handler never reads.
    ''' </summary>
    Private Sub ListView2_DoubleClick(sender As Object, e As EventArgs) Handles ListViewProperties.DoubleClick
        If ListViewProperties.SelectedItems.Count > 0 And Not IsNothing(curNode) Then
            Try
                Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
                If doc Is Nothing Then Exit Sub
                Dim ed As Editor = doc.Editor
                Dim db As Database = doc.Database
                ' The document lock is taken for writing from a UI event. Both Using blocks
                ' release the lock and end the transaction even when an exception leaves them.
                Using docLock As DocumentLock = doc.LockDocument()
                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                        Dim strHandle As String = CStr(curNode.Tag)
                        ' Tag holds the handle as a hex string, the same string
                        ' FillListviewProperties passes to HandleToObject. For example "1A3"
                        ' parses to 419. A tag that is not hex throws and lands in the message
                        ' box.
                        Dim lngHandle As Long = Convert.ToInt64(strHandle, 16)
                        Dim hnd As New DatabaseServices.Handle(lngHandle)
                        ' With createIfNotFound False, a handle missing from the database gets no
                        ' new id, so the open below fails instead.
                        Dim objId As ObjectId = db.GetObjectId(False, hnd, 0)
                        Dim ent As Entity = CType(tr.GetObject(objId, OpenMode.ForRead), Entity)
                        ' The entity is opened for write before a branch is chosen, so it is open
                        ' for write even when a dialog is cancelled.
                        ent.UpgradeOpen()
                        ' Rows are matched by their displayed label, so these tx strings must
                        ' equal the labels FillListviewProperties writes. Only the Color,
                        ' Linetype, Layer and Visible rows have fixed branches; other rows fall to
                        ' the block reference case.
                        If ListViewProperties.SelectedItems(0).Text = txColor Then
                            Dim colorDlg As New acadWind.ColorDialog
                            colorDlg.Color = ent.Color
                            Dim resColor As DialogResult = colorDlg.ShowDialog()
                            If resColor = DialogResult.OK Then
                                ' The color is assigned only on a real change, so confirming the
                                ' same color leaves the entity as it was.
                                If ent.Color <> colorDlg.Color Then ent.Color = colorDlg.Color
                            End If
                        ElseIf ListViewProperties.SelectedItems(0).Text = txLinetype Then
                            Dim ltDlg As New acadWind.LinetypeDialog
                            ltDlg.Linetype = ent.LinetypeId
                            Dim resLinetype As DialogResult = ltDlg.ShowDialog()
                            If resLinetype = DialogResult.OK Then
                                If ent.LinetypeId <> ltDlg.Linetype Then ent.LinetypeId = ltDlg.Linetype
                            End If
                        ElseIf ListViewProperties.SelectedItems(0).Text = txLayer Then
                            Dim frmList As New frmDialogList
                            ' The dialog starts from the layer name shown in the row, not from a
                            ' fresh read of the entity.
                            frmList.LayerName = ListViewProperties.SelectedItems(0).SubItems(1).Text
                            frmList.ShowDialog()
                            If frmList.DialogResult = DialogResult.OK Then
                                ' An empty name returned with OK leaves the layer unchanged.
                                If frmList.LayerName <> "" Then ent.Layer = frmList.LayerName
                            End If
                        ElseIf ListViewProperties.SelectedItems(0).Text = txVisible Then
                            ' Toggles from the displayed text: a row reading txYes hides the
                            ' entity, and any other text shows it. The row must therefore have
                            ' been filled with txYes or txNo.
                            If ListViewProperties.SelectedItems(0).SubItems(1).Text = txYes Then
                                ent.Visible = False
                            Else
                                ent.Visible = True
                            End If
                        ElseIf ent.ZcadObject.entityname = "AcDbBlockReference" Then
                            Dim blkRef As BlockReference = CType(ent, BlockReference)
                            If blkRef.AttributeCollection.Count > 0 Then
                                Dim strTag As String = ListViewProperties.SelectedItems(0).Text
                                Dim strOldValue As String = ListViewProperties.SelectedItems(0).SubItems(1).Text
                                ' InputBox returns an empty string on cancel, and the check below
                                ' treats that the same as a cleared value, so an attribute cannot
                                ' be set to empty here.
                                Dim strNewValue As String = InputBox(txAttribEdit & " - " & txWarning, txModulName, strOldValue)
                                If strNewValue <> "" Then
                                    Dim attCol As AttributeCollection = blkRef.AttributeCollection
                                    For Each attId As ObjectId In attCol
                                        Dim attRef As AttributeReference = TryCast(tr.GetObject(attId, OpenMode.ForRead, False), AttributeReference)
                                        ' Tags are compared without case, and every matching
                                        ' attribute gets the new value, not only the first. For
                                        ' example, a row labelled "pos" changes attributes tagged
                                        ' "POS" and "Pos".
                                        If attRef.Tag.ToUpper() = strTag.ToUpper() Then
                                            attRef.UpgradeOpen()
                                            attRef.TextString = strNewValue
                                            attRef.Dispose()
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' The commit comes before the regen, so the redraw and the refilled list,
                        ' which reads the entity through the COM objects, show the new values.
                        tr.Commit()
                        acadApp.DocumentManager.MdiActiveDocument.Editor.Regen()
                        acadApp.DocumentManager.MdiActiveDocument.Editor.UpdateScreen()
                        ' Rebuilds the rows from curNode, so the edited row shows its new value
                        ' and a toggled Visible row flips between txYes and txNo.
                        FillListviewProperties(curNode)
                    End Using
                End Using
            Catch ex As System.Exception
                ' Err.Description holds the message of the caught exception.
                MsgBox("ChangeProperties: " & Err.Description, MsgBoxStyle.SystemModal)
            End Try
        End If
    End Sub

    Private Sub ListView2_ColumnReordered(sender As Object, e As ColumnReorderedEventArgs) Handles ListViewProperties.ColumnReordered
        ' No settings are saved while FirstLoad is True, so column changes made during loading are
        ' not stored; later reordering by the user is.
        If Not FirstLoad Then SaveSettings()
    End Sub

    Private Sub ListView2_ColumnWidthChanged(sender As Object, e As ColumnWidthChangedEventArgs) Handles ListViewProperties.ColumnWidthChanged
        ' Width changes follow the same FirstLoad rule as reordering.
        If Not FirstLoad Then SaveSettings()
    End Sub

    ''' <summary>
    ''' Keyboard shortcuts for the property list, matched by key value. 113 is F2 and opens the
    ''' properties handler, 46 is Delete and runs the delete-layout handler, and 13 is Enter and
    ''' runs the same edit as a double-click. 116 (F5) and 45 (Insert) do nothing here. The called
    ''' handlers receive Nothing as sender and arguments.
    ''' </summary>
    Private Sub ListView2_KeyDown(sender As Object, e As KeyEventArgs) Handles ListViewProperties.KeyDown
        If e.KeyValue = 113 Then
            ToolStripButtonProperties_Click(Nothing, Nothing)
        ElseIf e.KeyValue = 116 Then
            Exit Sub
        ElseIf e.KeyValue = 46 Then
            ToolStripButtonDelLayout_Click(Nothing, Nothing)
        ElseIf e.KeyValue = 45 Then
            Exit Sub
        ElseIf e.KeyValue = 13 Then
            ListView2_DoubleClick(Nothing, Nothing)
        ElseIf e.Control And e.KeyCode = Keys.A Then
            For Each itm As ListViewItem In ListViewProperties.Items
                itm.Selected = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while FirstLoad is True. Otherwise it makes the clicked node the current node
    ''' for later edits, updates Greyone according to the modifier key, and fills the property list
    ''' for that node alone.
    ''' </summary>
    Private Sub TreeViewObjects_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeViewObjects.AfterSelect
        If FirstLoad Then
        Else
            Dim selNode As TreeNode = TreeViewObjects.SelectedNode
            curNode = selNode
            ' The clicked node is highlighted whatever the modifier, so the Ctrl branch needs no
            ' color of its own.
            selNode.BackColor = System.Drawing.Color.LightBlue
            ' Shift adds only the siblings after the last node in Greyone, up to and including the
            ' clicked node. For example, last index 2 and clicked index 5 adds 3, 4 and 5.
            ' Clicking above the last node adds only the clicked node, and the indexes are compared
            ' within the clicked node's parent.
            If My.Computer.Keyboard.ShiftKeyDown Then
                If Greyone IsNot Nothing Then
                    ' With Greyone empty, the clicked node stands in as the last node. No sibling
                    ' then lies after it and up to it, so only the clicked node itself is added.
                    Dim lastNode As TreeNode = If(Greyone.Count > 0, CType(Greyone(Greyone.Count - 1), TreeNode), selNode)
                    Dim parentNode As TreeNode = selNode.Parent
                    ' Top-level nodes have no parent, so their siblings are the tree's root
                    ' collection.
                    Dim siblings As TreeNodeCollection = If(parentNode IsNot Nothing, parentNode.Nodes, TreeViewObjects.Nodes)
                    For i As Integer = 0 To siblings.Count - 1
                        Dim nd As TreeNode = siblings(i)
                        If nd.Index > lastNode.Index And nd.Index <= selNode.Index Then
                            Greyone.Add(nd)
                            nd.BackColor = System.Drawing.Color.LightBlue
                        End If
                    Next
                    ' Puts the clicked node in the set even when it lies above the last node.
                    If Not Greyone.Contains(selNode) Then Greyone.Add(selNode)
                End If
            ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                ' Ctrl adds the node without clearing the others, so earlier highlights stay.
                If Not Greyone.Contains(selNode) Then Greyone.Add(selNode)
            Else
                ' A plain click removes the highlight from each node in the set and empties it, so
                ' the clicked node becomes the only member.
                If Greyone IsNot Nothing Then
                    For i As Integer = 0 To Greyone.Count - 1
                        Dim nd As TreeNode = CType(Greyone(i), TreeNode)
                        nd.BackColor = System.Drawing.Color.Transparent
                    Next
                    Greyone.Clear()
                End If
                If Not Greyone.Contains(selNode) Then
                    Greyone.Add(selNode)
                    selNode.BackColor = System.Drawing.Color.LightBlue
                End If
            End If
            ' Only the clicked node's properties are shown, even when several nodes are
            ' highlighted.
            FillListviewProperties(selNode)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the property rows for one tree node. Both context menu items start hidden and come
    ''' back only for a block reference under a node tagged "Model". Image index 1 marks the rows
    ''' the double-click edit handles (Visible, Layer, Color, Linetype and attributes), and 0 marks
    ''' the others.
    ''' </summary>
    Private Sub FillListviewProperties(Node As TreeNode)
        ListViewProperties.Items.Clear()
        ToolStripMenuItemAttrib.Visible = False
        ToolStripMenuItemIdent.Visible = False
        ' A Nothing node leaves the list empty and both menu items hidden.
        If Node Is Nothing Then Exit Sub
        Dim strHandle As String = CStr(Node.Tag)
        ' Only nodes with an image index above 2 are looked up as entities; for others the list
        ' stays empty.
        If Node.ImageIndex > 2 Then
            Try
                Dim ent As ZWCAD.ZcadEntity = Nothing
                ' The COM document resolves the same hex handle string kept in Tag. Any exception
                ' here ends in the catch, which clears the list.
                ent = CType(MyDoc.HandleToObject(strHandle), ZWCAD.ZcadEntity)
                If ent IsNot Nothing Then
                    Dim itmId As New ListViewItem
                    itmId.Text = txObjectId
                    itmId.SubItems.Add(strHandle)
                    itmId.ImageIndex = 0
                    ListViewProperties.Items.Add(itmId)

                    ' At most one type-specific row follows the id: the block name for block
                    ' references, the closed state for lightweight or 2D polylines, and nothing
                    ' for other types.
                    If ent.ObjectName = "AcDbBlockReference" Then
                        Dim blkName As ZWCAD.ZcadBlockReference = CType(ent, ZWCAD.ZcadBlockReference)
                        Dim itmBlk As New ListViewItem
                        itmBlk.ImageIndex = 0
                        itmBlk.Text = txBlkName
                        itmBlk.SubItems.Add(blkName.Name)
                        ListViewProperties.Items.Add(itmBlk)
                    ElseIf ent.ObjectName = "AcDbPolyline" Or ent.ObjectName = "AcDbLWPolyline" Then
                        Dim itmLwClosed As New ListViewItem
                        itmLwClosed.ImageIndex = 0
                        itmLwClosed.Text = txClosed
                        Dim lwPoly As ZWCAD.ZcadLWPolyline = CType(ent, ZWCAD.ZcadLWPolyline)
                        If lwPoly.Closed Then
                            itmLwClosed.SubItems.Add(txYes)
                        Else
                            itmLwClosed.SubItems.Add(txNo)
                        End If
                        ListViewProperties.Items.Add(itmLwClosed)
                    ElseIf ent.ObjectName = "AcDb2dPolyline" Then
                        Dim itmPolyClosed As New ListViewItem
                        itmPolyClosed.ImageIndex = 0
                        itmPolyClosed.Text = txClosed
                        Dim poly As ZWCAD.ZcadPolyline = CType(ent, ZWCAD.ZcadPolyline)
                        If poly.Closed Then
                            itmPolyClosed.SubItems.Add(txYes)
                        Else
                            itmPolyClosed.SubItems.Add(txNo)
                        End If
                        ListViewProperties.Items.Add(itmPolyClosed)
                    End If

                    Dim itmVisible As New ListViewItem
                    itmVisible.Text = txVisible
                    ' The value is written as txYes or txNo because the double-click toggle
                    ' decides from this exact text.
                    If ent.Visible Then
                        itmVisible.SubItems.Add(txYes)
                    Else
                        itmVisible.SubItems.Add(txNo)
                    End If
                    itmVisible.ImageIndex = 1
                    ListViewProperties.Items.Add(itmVisible)

                    Dim itmLayer As New ListViewItem
                    itmLayer.ImageIndex = 1
                    itmLayer.Text = txLayer
                    ' This text becomes the starting name of the layer dialog in the double-click
                    ' edit.
                    itmLayer.SubItems.Add(ent.Layer.ToString())
                    ListViewProperties.Items.Add(itmLayer)

                    Dim itmColor As New ListViewItem
                    itmColor.ImageIndex = 1
                    itmColor.Text = txColor
                    itmColor.SubItems.Add(ent.color.ToString())
                    ListViewProperties.Items.Add(itmColor)

                    Dim itmLinetype As New ListViewItem
                    itmLinetype.ImageIndex = 1
                    itmLinetype.Text = txLinetype
                    itmLinetype.SubItems.Add(ent.Linetype.ToString())
                    ListViewProperties.Items.Add(itmLinetype)

                    ' Position data comes from clsObjName by handle. When ReadPosXml returns
                    ' False, no position rows appear.
                    If Me.clsObjName.ReadPosXml(strHandle, True) Then
                        Dim clrPos As System.Drawing.Color = System.Drawing.Color.AliceBlue
                        If Me.clsObjName.xmlPositionsNummer <> "" Then
                            ' Each position field gets an AliceBlue row only when it is non-empty,
                            ' and the rows keep this fixed order.
                            Dim itmPos As New ListViewItem
                            itmPos.ImageIndex = 0
                            itmPos.BackColor = clrPos
                            itmPos.Text = Me.clsObjName.txPosition
                            itmPos.SubItems.Add(Me.clsObjName.xmlPositionsNummer)
                            ListViewProperties.Items.Add(itmPos)
                        End If
                        If Me.clsObjName.xmlBezeichnung <> "" Then
                            Dim itmDescr As New ListViewItem
                            itmDescr.ImageIndex = 0
                            itmDescr.BackColor = clrPos
                            itmDescr.Text = Me.clsObjName.txDescription
                            itmDescr.SubItems.Add(Me.clsObjName.xmlBezeichnung)
                            ListViewProperties.Items.Add(itmDescr)
                        End If
                        If Me.clsObjName.xmlBezLang <> "" Then
                            Dim itmDescrLong As New ListViewItem
                            itmDescrLong.ImageIndex = 0
                            itmDescrLong.BackColor = clrPos
                            itmDescrLong.Text = Me.clsObjName.txDescrLong
                            itmDescrLong.SubItems.Add(Me.clsObjName.xmlBezLang)
                            ListViewProperties.Items.Add(itmDescrLong)
                        End If
                        If Me.clsObjName.xmlMaterial <> "" Then
                            Dim itmMaterial As New ListViewItem
                            itmMaterial.ImageIndex = 0
                            itmMaterial.BackColor = clrPos
                            itmMaterial.Text = txMaterial
                            itmMaterial.SubItems.Add(Me.clsObjName.xmlMaterial)
                            ListViewProperties.Items.Add(itmMaterial)
                        End If
                        If Me.clsObjName.xmlStück <> "" Then
                            Dim itmNumber As New ListViewItem
                            itmNumber.ImageIndex = 0
                            itmNumber.BackColor = clrPos
                            itmNumber.Text = txNumber
                            itmNumber.SubItems.Add(Me.clsObjName.xmlStück)
                            ListViewProperties.Items.Add(itmNumber)
                        End If
                        If Me.clsObjName.xmlLänge <> "" Then
                            Dim itmLength As New ListViewItem
                            itmLength.ImageIndex = 0
                            itmLength.BackColor = clrPos
                            itmLength.Text = txLength
                            itmLength.SubItems.Add(Me.clsObjName.xmlLänge)
                            ListViewProperties.Items.Add(itmLength)
                        End If
                        If Me.clsObjName.xmlWinkelLinks <> "" Then
                            Dim itmAngL As New ListViewItem
                            itmAngL.ImageIndex = 0
                            itmAngL.BackColor = clrPos
                            itmAngL.Text = txAngL
                            itmAngL.SubItems.Add(Me.clsObjName.xmlWinkelLinks)
                            ListViewProperties.Items.Add(itmAngL)
                        End If
                        If Me.clsObjName.xmlWinkelRechts <> "" Then
                            Dim itmAngR As New ListViewItem
                            itmAngR.ImageIndex = 0
                            itmAngR.BackColor = clrPos
                            itmAngR.Text = txAngR
                            itmAngR.SubItems.Add(Me.clsObjName.xmlWinkelRechts)
                            ListViewProperties.Items.Add(itmAngR)
                        End If
                        If Me.clsObjName.xmlGewicht <> "" Then
                            Dim itmWeight As New ListViewItem
                            itmWeight.ImageIndex = 0
                            itmWeight.BackColor = clrPos
                            itmWeight.Text = txWeight
                            itmWeight.SubItems.Add(Me.clsObjName.xmlGewicht)
                            ListViewProperties.Items.Add(itmWeight)
                        End If
                        If Me.clsObjName.xmlOberfläche <> "" Then
                            Dim itmSurface As New ListViewItem
                            itmSurface.ImageIndex = 0
                            itmSurface.BackColor = clrPos
                            itmSurface.Text = txSurface
                            itmSurface.SubItems.Add(Me.clsObjName.xmlOberfläche)
                            ListViewProperties.Items.Add(itmSurface)
                        End If
                        If Me.clsObjName.xmlBemerkung <> "" Then
                            Dim itmRemark As New ListViewItem
                            itmRemark.ImageIndex = 0
                            itmRemark.BackColor = clrPos
                            itmRemark.Text = txRemark
                            itmRemark.SubItems.Add(Me.clsObjName.xmlBemerkung)
                            ListViewProperties.Items.Add(itmRemark)
                        End If
                        ' These rows use image index 0, so the edit has no branch of its own for
                        ' them.
                        If Me.clsObjName.xmlHauptposition <> "" Then
                            Dim itmMain As New ListViewItem
                            itmMain.ImageIndex = 0
                            itmMain.BackColor = clrPos
                            itmMain.Text = txMain
                            itmMain.SubItems.Add(Me.clsObjName.xmlHauptposition)
                            ListViewProperties.Items.Add(itmMain)
                        End If
                        If Me.clsObjName.xmlBreite <> "" Then
                            Dim itmWidth As New ListViewItem
                            itmWidth.ImageIndex = 0
                            itmWidth.BackColor = clrPos
                            itmWidth.Text = txWidth
                            itmWidth.SubItems.Add(Me.clsObjName.xmlBreite)
                            ListViewProperties.Items.Add(itmWidth)
                        End If
                        If Me.clsObjName.xmlHöhe <> "" Then
                            Dim itmHeight As New ListViewItem
                            itmHeight.ImageIndex = 0
                            itmHeight.BackColor = clrPos
                            itmHeight.Text = txHeight
                            itmHeight.SubItems.Add(Me.clsObjName.xmlHöhe)
                            ListViewProperties.Items.Add(itmHeight)
                        End If
                        If Me.clsObjName.xmlTiefe <> "" Then
                            Dim itmDepth As New ListViewItem
                            itmDepth.ImageIndex = 0
                            itmDepth.BackColor = clrPos
                            itmDepth.Text = txDepth
                            itmDepth.SubItems.Add(Me.clsObjName.xmlTiefe)
                            ListViewProperties.Items.Add(itmDepth)
                        End If
                        If Me.clsObjName.XmlImportInStückliste <> "" Then
                            Dim itmImport As New ListViewItem
                            itmImport.ImageIndex = 0
                            itmImport.BackColor = clrPos
                            itmImport.Text = txImport
                            itmImport.SubItems.Add(Me.clsObjName.XmlImportInStückliste)
                            ListViewProperties.Items.Add(itmImport)
                        End If
                    End If

                    ' The Ident menu item shows for any block reference under a node tagged
                    ' "Model"; the Attrib item also needs the block to have attributes.
                    If ent.ObjectName = "AcDbBlockReference" Then
                        If Node.Parent.Tag = "Model" Then ToolStripMenuItemIdent.Visible = True
                        Dim clrAtt As System.Drawing.Color = System.Drawing.Color.LavenderBlush
                        Dim blkRef As ZWCAD.ZcadBlockReference = CType(ent, ZWCAD.ZcadBlockReference)
                        If blkRef.HasAttributes Then
                            If Node.Parent.Tag = "Model" Then ToolStripMenuItemAttrib.Visible = True
                            ' GetAttributes returns the attribute references as an array read by
                            ' late binding. Each becomes a LavenderBlush row labelled with its
                            ' tag, which the double-click edit matches without case.
                            Dim varAttribs As Object = blkRef.GetAttributes()
                            For i As Integer = 0 To varAttribs.Length - 1
                                Dim itmAtt As New ListViewItem
                                itmAtt.ImageIndex = 1
                                itmAtt.BackColor = clrAtt
                                itmAtt.Text = varAttribs(i).Tagstring
                                itmAtt.SubItems.Add(varAttribs(i).Textstring)
                                ListViewProperties.Items.Add(itmAtt)
                            Next
                        End If
                    End If
                End If
            Catch ex As System.Exception
                ' On any failure the partly filled list is emptied and both menu items are hidden
                ' again, so no half-built list stays.
                ListViewProperties.Items.Clear()
                ToolStripMenuItemAttrib.Visible = False
                ToolStripMenuItemIdent.Visible = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' While ThreadWorking is True nothing is loaded, but the node still expands because Cancel is
    ''' not set. Otherwise the node goes to TreeViewObjectsExpand.
    ''' </summary>
    Private Sub TreeViewObjects_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles TreeViewObjects.BeforeExpand
        If ThreadWorking Then
        Else
            Dim nd As TreeNode = e.Node
            If nd IsNot Nothing Then TreeViewObjectsExpand(e.Node)
        End If
    End Sub

End Class
