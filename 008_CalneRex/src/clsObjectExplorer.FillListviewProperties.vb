' Shows the properties of the drawing entity picked in the object tree in a two-column list, and
' lets the user edit some of them. TreeViewObjects_AfterSelect keeps a highlighted multi-selection
' in Greyone, stores the clicked node in curNode and calls FillListviewProperties.
' FillListviewProperties reads the entity through the GcadVbaLib object model
' (MyDoc.HandleToObject), using the node's Tag as the handle string, and adds rows for entity
' data, position data read by clsObjName.ReadPosXml, and block attributes. ListView2_DoubleClick,
' also reached by Enter, reopens the same entity through the GrxCAD managed database inside a lock
' and transaction, changes the chosen property, commits, redraws and refills the list. Column
' changes are saved unless FirstLoad is set.
Imports GrxCAD.ApplicationServices
Imports GrxCAD.ApplicationServices.Application
Imports GrxCAD.DatabaseServices
Imports GrxCAD.EditorInput

Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

#Region "Sprachdatei"

#End Region

    ''' <summary>
    ''' Edits the property of the first selected row. The branch is chosen by comparing that row's
    ''' first-column text with the localized captions (txColor, txLinetype, txLayer, txVisible), so
    ''' these must match the captions FillListviewProperties writes. Enter calls this with Nothing
    ''' arguments, which are never read.
    ''' </summary>
    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        'Eigenschaften ändern -> Nicht voll funktionsfähig
        If ListViewProperties.SelectedItems.Count > 0 And Not IsNothing(curNode) Then
            Try
                Dim acDoc As GrxCAD.ApplicationServices.Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
                ' Without an active drawing there is nothing to lock or edit.
                If IsNothing(acDoc) Then Exit Sub
                Dim ed As Editor = acDoc.Editor
                Dim db As Database = acDoc.Database
                ' The lock is needed because this runs from a control event and not from a
                ' command. The transaction is disposed before the lock at the End Using lines.
                Using AcDocCurrent As DocumentLock = acDoc.LockDocument()
                    Using trX As Transaction = db.TransactionManager.StartTransaction
                        Dim hString As String = curNode.Tag
                        ' The tag holds the handle as hexadecimal text. For example, "1A3" is
                        ' parsed as 419 and then widened to Long for the Handle constructor.
                        Dim Handle As Long = Convert.ToInt32(hString, 16)
                        Dim hObject As New GrxCAD.DatabaseServices.Handle(Handle)
                        ' The first argument False asks for an existing id only, without creating
                        ' one for an unknown handle.
                        Dim BjObjectID As ObjectId = db.GetObjectId(False, hObject, 0)
                        ' The object is opened for read and then upgraded right away, so every
                        ' branch below can write to it. Assigning to Entity means an object that
                        ' is not an entity throws and ends in the Catch.
                        Dim AcObj As Entity = trX.GetObject(BjObjectID, OpenMode.ForRead)
                        AcObj.UpgradeOpen()
                        ' Colour branch: the dialog starts with the entity's current colour. The
                        ' colour is assigned only on OK and only when it really differs.
                        If ListViewProperties.SelectedItems(0).Text = txColor Then
                            Dim cd As GrxCAD.Windows.ColorDialog
                            cd = New GrxCAD.Windows.ColorDialog
                            cd.Color = AcObj.Color
                            Dim dlgResult As System.Windows.Forms.DialogResult = cd.ShowDialog()
                            If dlgResult = System.Windows.Forms.DialogResult.OK Then
                                If AcObj.Color <> cd.Color Then AcObj.Color = cd.Color
                            End If
                        ElseIf ListViewProperties.SelectedItems(0).Text = txLinetype Then
                            ' Linetype branch, the same pattern as the colour branch but on
                            ' LinetypeId.
                            Dim ltDlg As GrxCAD.Windows.LinetypeDialog 'grxDatabase: holt Linetype
                            ltDlg = New GrxCAD.Windows.LinetypeDialog
                            ltDlg.Linetype = AcObj.LinetypeId
                            Dim dlgResult As System.Windows.Forms.DialogResult = ltDlg.ShowDialog()
                            If dlgResult = System.Windows.Forms.DialogResult.OK Then
                                If AcObj.LinetypeId <> ltDlg.Linetype Then AcObj.LinetypeId = ltDlg.Linetype
                            End If
                        ElseIf ListViewProperties.SelectedItems(0).Text = txLayer Then
                            ' Layer branch: the list dialog is preset with the layer shown in the
                            ' row's second column. An empty name returned on OK leaves the layer
                            ' unchanged.
                            Dim frmDia As frmDialogList
                            frmDia = New frmDialogList
                            frmDia.LayerName = ListViewProperties.SelectedItems(0).SubItems(1).Text
                            frmDia.ShowDialog()
                            If frmDia.DialogResult = System.Windows.Forms.DialogResult.OK Then
                                If frmDia.LayerName <> "" Then AcObj.Layer = frmDia.LayerName
                            End If
                        ElseIf ListViewProperties.SelectedItems(0).Text = txVisible Then 'grxDatabase: auf invisible setzen
                            ' No dialog here, the value simply toggles. If the row shows txYes the
                            ' entity is hidden; any other text makes it visible.
                            If ListViewProperties.SelectedItems(0).SubItems(1).Text = txYes Then
                                AcObj.Visible = False
                            Else
                                AcObj.Visible = True
                            End If
                        ElseIf AcObj.AcadObject.entityname = "AcDbBlockReference" Then
                            Dim ABlkRef As GrxCAD.DatabaseServices.BlockReference = AcObj
                            If ABlkRef.AttributeCollection.Count > 0 Then
                                Dim Tagname As String = ListViewProperties.SelectedItems(0).Text
                                Dim TagWert As String = ListViewProperties.SelectedItems(0).SubItems(1).Text
                                ' InputBox returns an empty string on Cancel, so an empty entry is
                                ' treated like Cancel and no attribute is written.
                                Dim TagWertNew As String = InputBox(txAttribEdit & " - " & txWarning, txModulName, TagWert)
                                If TagWertNew <> "" Then
                                    Dim atc As GrxCAD.DatabaseServices.AttributeCollection = ABlkRef.AttributeCollection
                                    ' All attribute references are scanned, so every attribute
                                    ' whose tag matches is updated, not only the first one.
                                    For Each objId As ObjectId In atc
                                        Dim atrf As GrxCAD.DatabaseServices.AttributeReference = _
                                                          TryCast(trX.GetObject(objId, OpenMode.ForRead, False), GrxCAD.DatabaseServices.AttributeReference)
                                        ' Tags are compared in upper case, so "pos" and "POS"
                                        ' match.
                                        If atrf.Tag.ToUpper = Tagname.ToUpper Then
                                            atrf.UpgradeOpen()
                                            atrf.TextString = TagWertNew
                                            atrf.Dispose()
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' The commit runs on every path that reaches this line, even when no
                        ' branch changed anything. The regen and screen update then redraw the
                        ' drawing, and refilling the list shows the values just stored.
                        trX.Commit()
                        GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.Regen()
                        GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.UpdateScreen()
                        FillListviewProperties(curNode)
                    End Using
                End Using
            Catch ex As System.Exception
                ' Any failure skips the commit. Disposing an uncommitted transaction discards its
                ' changes, so the message is the only effect.
                MsgBox("ChangeProperties: " & Err.Description, MsgBoxStyle.SystemModal)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Column order is saved at once. While FirstLoad is True the initial layout is being built and
    ''' must not overwrite the stored settings.
    ''' </summary>
    Private Sub ListView2_ColumnReordered(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnReorderedEventArgs)
        If FirstLoad = False Then SaveSettings()
    End Sub

    ''' <summary>
    ''' The same rule applies to column widths: they are saved only after the first load.
    ''' </summary>
    Private Sub ListView2_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs)
        If FirstLoad = False Then SaveSettings()
    End Sub

    ''' <summary>
    ''' Keyboard shortcuts for the property list: F2 runs the properties button handler, Delete runs
    ''' the layout-delete button handler, Enter edits like a double-click, and Ctrl+A selects every
    ''' row. F5 and Insert are deliberately ignored.
    ''' </summary>
    Private Sub ListView2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.F2 Then
            ToolStripButtonProperties_Click(Nothing, Nothing)
        ElseIf e.KeyValue = Keys.F5 Then 'Update
            Exit Sub
        ElseIf e.KeyValue = Keys.Delete Then
            ToolStripButtonDelLayout_Click(Nothing, Nothing)
        ElseIf e.KeyValue = Keys.Insert Then 'nix
            Exit Sub
        ElseIf e.KeyValue = Keys.Enter Then
            ListView2_DoubleClick(Nothing, Nothing)
        ElseIf e.Control = True And e.KeyCode = Keys.A Then
            Dim itm As ListViewItem
            For Each itm In ListViewProperties.Items
                itm.Selected = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Maintains a highlighted multi-selection in Greyone. Shift extends it over a range of sibling
    ''' nodes, Ctrl adds the clicked node, and a plain click restarts it with only the clicked node.
    ''' Nothing happens while FirstLoad is True.
    ''' </summary>
    Private Sub TreeViewObjects_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        If FirstLoad = True Then Exit Sub

        Dim Node As TreeNode = TreeViewObjects.SelectedNode
        curNode = Node
        ' The clicked node is highlighted first, whichever mode applies below.
        Node.BackColor = Color.LightBlue
        If My.Computer.Keyboard.ShiftKeyDown = True Then
            If Not Greyone Is Nothing Then
                'Bereich auswählen
                Dim no1 As TreeNode = Greyone(Greyone.Count - 1)
                'letzter ausgewählter Node
                Dim no2 As TreeNodeCollection = If(Node.Parent Is Nothing, TreeViewObjects.Nodes, Node.Parent.Nodes)
                'Nodes des Parent Node
                For i = 0 To no2.Count - 1
                    Dim nox As TreeNode = no2(i)
                    ' Only nodes below the anchor, up to and including the clicked node, are
                    ' added. For example, with the anchor at index 2 and a click at index 5,
                    ' indexes 3, 4 and 5 are added; a click above the anchor adds nothing.
                    If nox.Index > no1.Index And nox.Index <= Node.Index Then
                        Greyone.Add(nox)
                        nox.BackColor = Color.LightBlue
                    End If
                Next
            End If
        Else
            If My.Computer.Keyboard.CtrlKeyDown = True Then
                ' Ctrl-click adds the node only once, so repeated Ctrl-clicks do not duplicate it.
                If Greyone.Contains(Node) = False Then Greyone.Add(Node)
            Else
                'Regulär
                If Not Greyone Is Nothing Then
                    For i = 0 To Greyone.Count - 1
                        Dim nox As TreeNode = Greyone(i)
                        ' Nodes from the previous selection get their normal background back
                        ' before the list is cleared.
                        nox.BackColor = Color.Transparent
                    Next
                    Greyone.Clear()
                End If
                ' Greyone was just cleared, so this test passes and the clicked node becomes the
                ' only selected node.
                If Greyone.Contains(Node) = False Then
                    Greyone.Add(Node)
                    Node.BackColor = Color.LightBlue
                End If
            End If
        End If

        ' The property list always shows the node clicked last, whatever the selection mode.
        FillListviewProperties(Node) 'Listview 2
    End Sub

    ''' <summary>
    ''' Rebuilds the property list for one node. Rows with image 1 (visible, layer, colour,
    ''' linetype, attributes) are the ones ListView2_DoubleClick has a branch for. Rows with image 0
    ''' are informational. Position data rows are AliceBlue and attribute rows are LavenderBlush.
    ''' </summary>
    Private Sub FillListviewProperties(ByVal Node As TreeNode)
        'Listview 2 mit Einträgen aus Item füllen
        ListViewProperties.Items.Clear()
        ' The attribute and ident menu entries start hidden. Only a block reference under the
        ' model node shows them again below.
        ToolStripMenuItemAttrib.Visible = False
        ToolStripMenuItemIdent.Visible = False

        ' With no node, the list stays empty and both menu entries stay hidden.
        If Node Is Nothing Then Exit Sub
        'Node.Tag = Handle
        Dim Handle As String = Node.Tag
        ' Only nodes with an image index above 2 are read as entities. For other nodes the list
        ' stays empty.
        If Node.ImageIndex > 2 Then
            Try
                Dim AcObj As GcadVbaLib.GcadEntity = Nothing
                ' The handle is passed here as the hexadecimal text itself. The double-click path
                ' converts the same text to a number instead.
                AcObj = MyDoc.HandleToObject(Handle)
                If Not AcObj Is Nothing Then
                    Dim item As ListViewItem = New ListViewItem()
                    item.Text = txObjectId
                    item.SubItems.Add(Handle)
                    item.ImageIndex = 0
                    ListViewProperties.Items.Add(item)
                    ' One extra row depends on the object type: the block name for block
                    ' references, or the closed state for polylines.
                    If AcObj.ObjectName = "AcDbBlockReference" Then
                        Dim ABlkRef As GcadVbaLib.GcadBlockReference = AcObj
                        Dim item0 As ListViewItem = New ListViewItem()
                        item0.ImageIndex = 0
                        item0.Text = txBlkName
                        item0.SubItems.Add(ABlkRef.Name)
                        ListViewProperties.Items.Add(item0)
                    ElseIf AcObj.ObjectName = "AcDbPolyline" Or AcObj.ObjectName = "AcDbLWPolyline" Then
                        Dim item0 As ListViewItem = New ListViewItem()
                        item0.ImageIndex = 0
                        item0.Text = txClosed
                        Dim lwpoly As GcadVbaLib.GcadLWPolyline = CType(AcObj, GcadVbaLib.GcadLWPolyline)
                        If lwpoly.Closed = True Then
                            item0.SubItems.Add(txYes)
                        Else
                            item0.SubItems.Add(txNo)
                        End If
                        ListViewProperties.Items.Add(item0)
                    ElseIf AcObj.ObjectName = "AcDb2dPolyline" Then 'PolyLayer
                        Dim item0 As ListViewItem = New ListViewItem()
                        item0.ImageIndex = 0
                        item0.Text = txClosed
                        Dim pline As GcadVbaLib.GcadPolyline = CType(AcObj, GcadVbaLib.GcadPolyline)
                        If pline.Closed = True Then
                            item0.SubItems.Add(txYes)
                        Else
                            item0.SubItems.Add(txNo)
                        End If
                        ListViewProperties.Items.Add(item0)
                    End If
                    ' These four common rows carry the exact captions that the double-click
                    ' handler compares against.
                    Dim item1 As ListViewItem = New ListViewItem()
                    item1.Text = txVisible 'grxDatabase
                    If AcObj.Visible = True Then 'grxDatabase
                        item1.SubItems.Add(txYes)
                    Else
                        item1.SubItems.Add(txNo)
                    End If
                    item1.ImageIndex = 1
                    ListViewProperties.Items.Add(item1)
                    Dim item2 As ListViewItem = New ListViewItem()
                    item2.ImageIndex = 1
                    item2.Text = txLayer
                    item2.SubItems.Add(AcObj.Layer.ToString) 'grxDatabase: Layer
                    ListViewProperties.Items.Add(item2)
                    Dim item3 As ListViewItem = New ListViewItem()
                    item3.ImageIndex = 1
                    item3.Text = txColor
                    item3.SubItems.Add(AcObj.color.ToString) 'Farbe
                    ListViewProperties.Items.Add(item3)
                    Dim item4 As ListViewItem = New ListViewItem()
                    item4.ImageIndex = 1
                    item4.Text = txLinetype
                    item4.SubItems.Add(AcObj.Linetype.ToString) '"BYLAYER"
                    ListViewProperties.Items.Add(item4)
                    '"Layer", "Color", "LinType"

                    If clsObjName.ReadPosXml(Handle, True) = True Then
                        Dim bgColor As Color = Color.AliceBlue
                        If clsObjName.xmlPositionsNummer <> "" Then
                            Dim item5 As ListViewItem = New ListViewItem()
                            item5.ImageIndex = 0
                            item5.BackColor = bgColor
                            item5.Text = clsObjName.txPosition
                            item5.SubItems.Add(clsObjName.xmlPositionsNummer)
                            ListViewProperties.Items.Add(item5)
                        End If
                        If clsObjName.xmlBezeichnung <> "" Then
                            Dim item6 As ListViewItem = New ListViewItem()
                            item6.ImageIndex = 0
                            item6.BackColor = bgColor
                            item6.Text = clsObjName.txDescription
                            item6.SubItems.Add(clsObjName.xmlBezeichnung)
                            ListViewProperties.Items.Add(item6)
                        End If
                        If clsObjName.xmlBezLang <> "" Then
                            Dim item7 As ListViewItem = New ListViewItem()
                            item7.ImageIndex = 0
                            item7.BackColor = bgColor
                            item7.Text = clsObjName.txDescrLong
                            item7.SubItems.Add(clsObjName.xmlBezLang)
                            ListViewProperties.Items.Add(item7)
                        End If
                        If clsObjName.xmlMaterial <> "" Then
                            Dim item8 As ListViewItem = New ListViewItem()
                            item8.ImageIndex = 0
                            item8.BackColor = bgColor
                            item8.Text = txMaterial
                            item8.SubItems.Add(clsObjName.xmlMaterial)
                            ListViewProperties.Items.Add(item8)
                        End If
                        If clsObjName.xmlStück <> "" Then
                            Dim item9 As ListViewItem = New ListViewItem()
                            item9.ImageIndex = 0
                            item9.BackColor = bgColor
                            item9.Text = txNumber
                            item9.SubItems.Add(clsObjName.xmlStück)
                            ListViewProperties.Items.Add(item9)
                        End If
                        If clsObjName.xmlLänge <> "" Then
                            Dim item10 As ListViewItem = New ListViewItem()
                            item10.ImageIndex = 0
                            item10.BackColor = bgColor
                            item10.Text = txLength
                            item10.SubItems.Add(clsObjName.xmlLänge)
                            ListViewProperties.Items.Add(item10)
                        End If
                        If clsObjName.xmlWinkelLinks <> "" Then
                            Dim item10 As ListViewItem = New ListViewItem()
                            item10.ImageIndex = 0
                            item10.BackColor = bgColor
                            item10.Text = txAngL
                            item10.SubItems.Add(clsObjName.xmlWinkelLinks)
                            ListViewProperties.Items.Add(item10)
                        End If
                        If clsObjName.xmlWinkelRechts <> "" Then
                            Dim item10 As ListViewItem = New ListViewItem()
                            item10.ImageIndex = 0
                            item10.BackColor = bgColor
                            item10.Text = txAngR
                            item10.SubItems.Add(clsObjName.xmlWinkelRechts)
                            ListViewProperties.Items.Add(item10)
                        End If
                        If clsObjName.xmlGewicht <> "" Then
                            Dim item11 As ListViewItem = New ListViewItem()
                            item11.ImageIndex = 0
                            item11.BackColor = bgColor
                            item11.Text = txWeight
                            item11.SubItems.Add(clsObjName.xmlGewicht)
                            ListViewProperties.Items.Add(item11)
                        End If
                        If clsObjName.xmlOberfläche <> "" Then
                            Dim item12 As ListViewItem = New ListViewItem()
                            item12.ImageIndex = 0
                            item12.BackColor = bgColor
                            item12.Text = txSurface
                            item12.SubItems.Add(clsObjName.xmlOberfläche)
                            ListViewProperties.Items.Add(item12)
                        End If
                        If clsObjName.xmlBemerkung <> "" Then
                            Dim item13 As ListViewItem = New ListViewItem()
                            item13.ImageIndex = 0
                            item13.BackColor = bgColor
                            item13.Text = txRemark
                            item13.SubItems.Add(clsObjName.xmlBemerkung)
                            ListViewProperties.Items.Add(item13)
                        End If
                        If clsObjName.xmlHauptposition <> "" Then
                            Dim item14 As ListViewItem = New ListViewItem()
                            item14.ImageIndex = 0
                            item14.BackColor = bgColor
                            item14.Text = txMain '"Hauptposition"
                            item14.SubItems.Add(clsObjName.xmlHauptposition)
                            ListViewProperties.Items.Add(item14)
                        End If
                        If clsObjName.xmlBreite <> "" Then
                            Dim item14 As ListViewItem = New ListViewItem()
                            item14.ImageIndex = 0
                            item14.BackColor = bgColor
                            item14.Text = txWidth '"Breite"
                            item14.SubItems.Add(clsObjName.xmlBreite)
                            ListViewProperties.Items.Add(item14)
                        End If
                        If clsObjName.xmlHöhe <> "" Then
                            Dim item15 As ListViewItem = New ListViewItem()
                            item15.ImageIndex = 0
                            item15.BackColor = bgColor
                            item15.Text = txHeight '"Höhe"
                            item15.SubItems.Add(clsObjName.xmlHöhe)
                            ListViewProperties.Items.Add(item15)
                        End If
                        If clsObjName.xmlTiefe <> "" Then
                            Dim item16 As ListViewItem = New ListViewItem()
                            item16.ImageIndex = 0
                            item16.BackColor = bgColor
                            item16.Text = txDepth '"Tiefe"
                            item16.SubItems.Add(clsObjName.xmlTiefe)
                            ListViewProperties.Items.Add(item16)
                        End If
                        If clsObjName.XmlImportInStückliste <> "" Then
                            Dim item17 As ListViewItem = New ListViewItem()
                            item17.ImageIndex = 0
                            item17.BackColor = bgColor
                            item17.Text = txImport '"In Stückliste importieren"
                            item17.SubItems.Add(clsObjName.XmlImportInStückliste) '0 oder 1
                            ListViewProperties.Items.Add(item17)
                        End If
                    End If

                    ' The ident and attribute menu entries are shown only when the parent node's
                    ' Tag is "Model". The attribute rows are still listed for blocks elsewhere.
                    If AcObj.ObjectName = "AcDbBlockReference" Then 'ToolStripMenuItemIdent ToolStripMenuItemAttrib
                        If Node.Parent.Tag = "Model" Then ToolStripMenuItemIdent.Visible = True
                        Dim bgColor As Color = Color.LavenderBlush
                        Dim A1BlkRef As GcadVbaLib.GcadBlockReference = AcObj
                        If A1BlkRef.HasAttributes = True Then
                            If Node.Parent.Tag = "Model" Then ToolStripMenuItemAttrib.Visible = True
                            Dim arrAtribute = A1BlkRef.GetAttributes
                            ' One row per attribute, tag in the first column and text in the
                            ' second. The double-click handler matches on this tag text, ignoring
                            ' case.
                            For i As Integer = 0 To arrAtribute.Length - 1
                                Dim item18 As ListViewItem = New ListViewItem()
                                item18.ImageIndex = 1
                                item18.BackColor = bgColor
                                item18.Text = arrAtribute(i).Tagstring
                                item18.SubItems.Add(arrAtribute(i).Textstring)
                                ListViewProperties.Items.Add(item18)
                            Next
                        End If
                    End If
                End If
            Catch ex As System.Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Child loading on expand is skipped while ThreadWorking is True. Otherwise the expanding node
    ''' is passed to TreeViewObjectsExpand.
    ''' </summary>
    Private Sub TreeViewObjects_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        If ThreadWorking = True Then Exit Sub
        Dim Node As TreeNode = e.Node
        'Expand All Childs
        If Not Node Is Nothing Then TreeViewObjectsExpand(e.Node)
    End Sub

End Class
