' Shows the properties of the drawing object picked in the object tree and lets the user edit some
' of them from the property list. Each tree node's Tag holds the object's handle as a hexadecimal
' string. Selecting a node sets curNode and calls FillListviewProperties, which reads the object
' through the COM API and builds one row per property. Double-clicking a row, or pressing Enter,
' reopens the same handle through the managed database API inside a transaction, changes the
' property named by the row's label, commits, regenerates and rebuilds the list. Node
' multi-selection, key shortcuts and saving the column layout are handled here as well.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Windows
Imports BricscadApp
Imports BricscadDb
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.DatabaseServices

Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Edits the property on the first selected row for the entity behind curNode. The row's
    ''' first-column text picks the branch, so the labels must match the tx* strings that
    ''' FillListviewProperties writes. Any exception, including a failed cast to Entity, ends in the
    ''' message box and no commit.
    ''' </summary>
    Private Sub ListView2_DoubleClick(ByVal sender As Object, _
     ByVal e As System.EventArgs) Handles ListViewProperties.DoubleClick
        ' Needs a selected row and a current node. Only SelectedItems(0) is used, so a Ctrl+A
        ' multi-selection still edits just one property.
        If ListViewProperties.SelectedItems.Count > 0 _
         And Not IsNothing(curNode) Then
            Dim AcadDoc As Document
            Dim MyDbase As Database
            Dim MyEditor As Editor
            Try
                AcadDoc = Bricscad. _
                  ApplicationServices.Application _
                  .DocumentManager.MdiActiveDocument
                ' Without an active document there is no database to open, so the handler returns
                ' silently.
                If AcadDoc Is Nothing Then
                    Exit Sub
                End If
                MyEditor = AcadDoc.Editor()
                MyDbase = AcadDoc.Database()
                ' The document lock must be held before the transaction starts, because this
                ' handler runs from a window event rather than from a command. Both Using blocks
                ' release in reverse order, even when an exception is thrown.
                Using doclock As DocumentLock = AcadDoc.LockDocument()
                    Using MT As Teigha.DatabaseServices.Transaction = MyDbase. _
                            TransactionManager.StartTransaction()
                        Dim tt As String = curNode.Tag
                        ' Turns the hex handle text stored on the node into its numeric value, for
                        ' example a Tag of "2F" gives 47. A Tag that is not valid hex throws here,
                        ' and the Catch below reports it.
                        Dim handleint64 As Int64 = Convert.ToInt64(tt, 16)
                        Dim nodehandle As New Teigha.DatabaseServices.Handle(handleint64)
                        ' Passing False asks for an existing id only, so a handle with no object
                        ' gives a null id and the GetObject call below fails.
                        Dim OID = MyDbase.GetObjectId(False, nodehandle, 0)
                        Dim MySelObj As Teigha.DatabaseServices.Entity
                        ' Opened for write up front so the color, linetype, layer and visibility
                        ' branches can assign directly. The attribute branch works on the
                        ' attribute references, not on this entity.
                        MySelObj = CType(MT.GetObject(OID, OpenMode.ForWrite),  _
                                Teigha.DatabaseServices.Entity)
                        ' The label checks run in this order, so an attribute whose tag text
                        ' equals one of these property labels is handled by the property branch
                        ' and not as an attribute.
                        If ListViewProperties.SelectedItems(0).Text = txColor Then
                            Dim dlg As New ColorDialog
                            dlg.Color = MySelObj.Color
                            Dim ret = dlg.ShowDialog()
                            If ret = DialogResult.OK Then
                                ' Writes the color only when the dialog returns OK and the chosen
                                ' color differs, so OK with no change leaves the entity untouched.
                                If MySelObj.Color <> dlg.Color Then
                                    MySelObj.Color = dlg.Color
                                End If
                            End If
                        ElseIf ListViewProperties.SelectedItems(0).Text = txLinetype Then
                            ' Same pattern as the color branch, comparing ObjectIds of the
                            ' linetype record.
                            Dim dlg As New LinetypeDialog
                            dlg.Linetype = MySelObj.LinetypeId
                            Dim ret = dlg.ShowDialog()
                            If ret = DialogResult.OK Then
                                If MySelObj.LinetypeId <> dlg.Linetype Then
                                    MySelObj.LinetypeId = dlg.Linetype
                                End If
                            End If
                        ElseIf ListViewProperties.SelectedItems(0).Text = txLayer Then
                            Dim dlg As New frmDialogList
                            ' The dialog is seeded with the layer name shown in the list rather
                            ' than with one read from the entity.
                            dlg.LayerName = ListViewProperties.SelectedItems(0).SubItems(1).Text
                            dlg.ShowDialog()
                            If dlg.DialogResult = DialogResult.OK Then
                                ' An empty name from the dialog is treated as no choice and leaves
                                ' the layer as it is.
                                If Not dlg.LayerName = "" Then
                                    MySelObj.Layer = dlg.LayerName
                                End If
                            End If
                        ElseIf ListViewProperties.SelectedItems(0).Text = txVisible Then
                            ' Visibility flips on the displayed Yes/No text, not on the entity's
                            ' own flag. The refresh at the end of this handler keeps that text in
                            ' step with the entity after each toggle.
                            If ListViewProperties.SelectedItems(0).SubItems(1).Text = txYes Then
                                MySelObj.Visible = False
                            Else
                                MySelObj.Visible = True
                            End If
                        ElseIf MySelObj.AcadObject().entityname = "AcDbBlockReference" Then
                            Dim bref As BlockReference = MySelObj
                            If bref.AttributeCollection.Count > 0 Then
                                Dim FindName As String = ListViewProperties.SelectedItems(0).Text
                                Dim FindValue As String = ListViewProperties.SelectedItems(0).SubItems(1).Text
                                ' InputBox returns an empty string both on Cancel and on empty
                                ' input. Because of that, an attribute value cannot be cleared
                                ' from here.
                                Dim arslt As String = InputBox(txAttribEdit & " - " & txWarning, txModulName, FindValue)
                                If Not arslt = "" Then
                                    For Each objId As ObjectId In bref.AttributeCollection
                                        Dim attref As Teigha.DatabaseServices.AttributeReference = TryCast((MT.GetObject(objId, OpenMode.ForRead, False)), Teigha.DatabaseServices.AttributeReference)
                                        ' Tags are compared case-insensitively, and the loop does
                                        ' not stop at the first match, so every attribute carrying
                                        ' that tag gets the new value.
                                        If attref.Tag().ToUpper = FindName.ToUpper Then
                                            ' Each attribute is opened for read and raised to
                                            ' write only when its tag matches, so non-matching
                                            ' attributes are never opened for write.
                                            attref.UpgradeOpen()
                                            attref.TextString = arslt
                                            attref.Dispose()
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' Without Commit, the end of the Using block would roll back every change
                        ' made above.
                        MT.Commit()
                        ' Regen and UpdateScreen make the changed color, layer or visibility show
                        ' in the drawing right away.
                        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.Regen()
                        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.UpdateScreen()
                        ' Rebuilds the list from the edited entity, so the next double-click sees
                        ' current values. The visibility toggle depends on this.
                        FillListviewProperties(curNode)
                    End Using
                End Using
            Catch ex As System.Exception
                MsgBox("ChangeProperties: " & Err.Description, MsgBoxStyle.SystemModal)
            End Try
        End If
    End Sub
    Private Sub ListView2_ColumnReordered(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.ColumnReorderedEventArgs) Handles ListViewProperties.ColumnReordered
        ' Column changes made while FirstLoad is True are not persisted, so only the user's own
        ' reordering reaches SaveSettings.
        If Me.FirstLoad = False Then
            SaveSettings()
        End If
    End Sub
    Private Sub ListView2_ColumnWidthChanged(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles ListViewProperties.ColumnWidthChanged
        If Me.FirstLoad = False Then
            SaveSettings()
        End If
    End Sub
    Private Sub ListView2_KeyDown(ByVal sender As Object, _
     ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListViewProperties.KeyDown
        ' Key values 113 and 116 are F2 and F5. F2 runs the properties toolbar action, and F5 and
        ' Insert are swallowed with no action.
        If e.KeyValue = 113 Then  '' F2
            ToolStripButtonProperties_Click(Nothing, Nothing)
        ElseIf e.KeyValue = 116 Then  '' F5
            Exit Sub
        ElseIf e.KeyValue = Keys.Delete Then
            ' Delete runs the same handler as the delete-layout toolbar button.
            ToolStripButtonDelLayout_Click(Nothing, Nothing)
        ElseIf e.KeyValue = Keys.Insert Then
            Exit Sub
        ElseIf e.KeyValue = Keys.Enter Then
            ' Enter acts like a double-click on the current row.
            ListView2_DoubleClick(Nothing, Nothing)
        ElseIf e.Control And e.KeyCode = Keys.A Then
            For Each ite As ListViewItem In ListViewProperties.Items
                ite.Selected = True
            Next
        End If
    End Sub
    ''' <summary>
    ''' Keeps curNode, the node the edit handler reopens, and the Greyone list of highlighted nodes
    ''' in step with the tree selection. It then fills the property list for the newly selected
    ''' node. Selection events during FirstLoad are ignored.
    ''' </summary>
    Private Sub TreeViewObjects_AfterSelect(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewObjects.AfterSelect
        If FirstLoad Then Exit Sub
        Dim selNode = Me.TreeViewObjects.SelectedNode
        Me.curNode = selNode
        selNode.BackColor = Color.LightBlue
        If My.Computer.Keyboard.ShiftKeyDown Then
            ' Shift extends the highlight only among the selected node's siblings, and only if
            ' something was highlighted before. Root nodes are excluded because they have no
            ' parent.
            If Not Me.Greyone Is Nothing AndAlso Me.Greyone.Count > 0 AndAlso Not selNode.Parent Is Nothing Then   '' shift means select all between
                ' The range starts after the last node added to Greyone. Only its Index is used,
                ' so it is compared as if it shared selNode's parent.
                Dim lscur As TreeNode = Me.Greyone(Me.Greyone.Count - 1) ''last selected treenode
                Dim elt As TreeNode = selNode.Parent
                For i As Integer = 0 To elt.Nodes.Count - 1
                    Dim child As TreeNode = elt.Nodes(i)
                    ' Adds the siblings with indexes above the last highlighted one, up to and
                    ' including the selected node. For example, last Index 2 and selected Index 5
                    ' adds 3, 4 and 5. Shift-selecting upward adds nothing.
                    If (child.Index > lscur.Index) And (child.Index <= _
                        selNode.Index) Then
                        Me.Greyone.Add(child) '' enthält Index aller selektierten
                        child.BackColor = Color.LightBlue
                    End If
                Next
            End If
        Else
            ' Ctrl adds the node to the highlighted set without clearing the others, and a node
            ' already in the set is not added twice.
            If My.Computer.Keyboard.CtrlKeyDown Then
                If Not Me.Greyone.Contains(selNode) Then
                    Me.Greyone.Add(selNode) '' enthält Index aller selektierten
                End If
            Else
                ' A plain click resets the highlight of every previously marked node and empties
                ' Greyone. The clicked node then becomes the only entry.
                If Not Me.Greyone Is Nothing Then
                    '' selektierte nodes wieder deselektieren
                    Dim elt = Me.Greyone
                    For i As Integer = 0 To Me.Greyone.Count - 1
                        With CType(elt(i), TreeNode)
                            .BackColor = Color.Transparent
                        End With
                    Next
                    Me.Greyone.Clear() '' enthält Index aller selektierten
                End If
                '' noch nicht bekannt
                If Not Me.Greyone.Contains(selNode) Then
                    Me.Greyone.Add(selNode) '' enthält Index aller selektierten
                    selNode.BackColor = Color.LightBlue
                End If
            End If
        End If
        FillListviewProperties(selNode)
    End Sub
    ''' <summary>
    ''' Rebuilds the property rows for one tree node. The list is cleared and both menu items are
    ''' hidden first, so a null node, a non-entity node or a failure all leave an empty panel.
    ''' </summary>
    Private Sub FillListviewProperties(Node As TreeNode)
        Me.ListViewProperties.Items.Clear()
        Me.ToolStripMenuItemAttrib.Visible = False
        Me.ToolStripMenuItemIdent.Visible = False
        If Node Is Nothing Then Exit Sub
        Dim tt As String = Node.Tag
        ' Only nodes with an image index above 2 are looked up as drawing objects. Nodes with
        ' index 0 to 2 get an empty list.
        If Node.ImageIndex > 2 Then
            Try
                Dim MySelObj As AcadEntity = Nothing
                ' Looks the object up by the same hex handle string that the edit handler parses,
                ' here through the COM document.
                MySelObj = MyDoc.HandleToObject(tt)
                If Not MySelObj Is Nothing Then
                    'Bricscad Objekt-ID
                    Dim lvi As New ListViewItem
                    lvi.Text = txObjectId
                    lvi.SubItems.Add(tt)
                    ' Icon 0 marks rows that double-clicking does not change (id, block name,
                    ' closed state, position data). Icon 1 marks the visible, layer, color,
                    ' linetype and attribute rows that the edit handler acts on.
                    lvi.ImageIndex = 0
                    Me.ListViewProperties.Items.Add(lvi)
                    If MySelObj.ObjectName = "AcDbBlockReference" Then
                        Dim bref As AcadBlockReference = MySelObj
                        Dim lviBlock As New ListViewItem
                        lviBlock.ImageIndex = 0
                        lviBlock.Text = txBlkName
                        lviBlock.SubItems.Add(bref.Name)
                        Me.ListViewProperties.Items.Add(lviBlock)
                    ElseIf MySelObj.ObjectName = "AcDbPolyline" Or _
                            MySelObj.ObjectName = "AcDbLWPolyline" Then
                        Dim lviClosed As New ListViewItem
                        lviClosed.ImageIndex = 0
                        lviClosed.Text = txClosed
                        Dim lwPoly As AcadLWPolyline = MySelObj
                        If lwPoly.Closed Then
                            lviClosed.SubItems.Add(txYes)
                        Else
                            lviClosed.SubItems.Add(txNo)
                        End If
                        Me.ListViewProperties.Items.Add(lviClosed)
                    ElseIf MySelObj.ObjectName = "AcDb2dPolyline" Then
                        Dim lviClosed As New ListViewItem
                        lviClosed.ImageIndex = 0
                        lviClosed.Text = txClosed
                        Dim pline As AcadPolyline = MySelObj
                        If pline.Closed Then
                            lviClosed.SubItems.Add(txYes)
                        Else
                            lviClosed.SubItems.Add(txNo)
                        End If
                        Me.ListViewProperties.Items.Add(lviClosed)
                    End If
                    'Bricscad Visible
                    Dim lviVisible As New ListViewItem
                    ' The Yes/No text written here is what the edit handler later reads to decide
                    ' which way to toggle visibility.
                    lviVisible.Text = txVisible
                    If MySelObj.Visible = True Then
                        lviVisible.SubItems.Add(txYes)
                    Else
                        lviVisible.SubItems.Add(txNo)
                    End If
                    lviVisible.ImageIndex = 1
                    Me.ListViewProperties.Items.Add(lviVisible)
                    'Bricscad Layer
                    Dim lviLayer As New ListViewItem
                    lviLayer.ImageIndex = 1
                    lviLayer.Text = txLayer
                    lviLayer.SubItems.Add(MySelObj.Layer.ToString)
                    Me.ListViewProperties.Items.Add(lviLayer)
                    'Bricscad Color
                    Dim lviColor As New ListViewItem
                    lviColor.ImageIndex = 1
                    lviColor.Text = txColor
                    lviColor.SubItems.Add(MySelObj.Color.ToString)
                    Me.ListViewProperties.Items.Add(lviColor)
                    'Bricscad Linetype
                    Dim lviLinetype As New ListViewItem
                    lviLinetype.ImageIndex = 1
                    lviLinetype.Text = txLinetype
                    lviLinetype.SubItems.Add(MySelObj.Linetype.ToString)
                    Me.ListViewProperties.Items.Add(lviLinetype)
                    'Property Positionsnummer
                    If clsObjName.ReadPosXml(tt, True) Then
                        Dim lvitemColor = System.Drawing.Color.AliceBlue
                        If Not Me.clsObjName.xmlPositionsNummer = "" Then
                            Dim lviPosNo As New ListViewItem
                            lviPosNo.ImageIndex = 0
                            lviPosNo.BackColor = lvitemColor
                            lviPosNo.Text = Me.clsObjName.txPosition
                            lviPosNo.SubItems.Add(Me.clsObjName.xmlPositionsNummer)
                            Me.ListViewProperties.Items.Add(lviPosNo)
                        End If
                        If Not Me.clsObjName.xmlBezeichnung = "" Then
                            Dim lviBezeichnung As New ListViewItem
                            lviBezeichnung.ImageIndex = 0
                            lviBezeichnung.BackColor = lvitemColor
                            lviBezeichnung.Text = Me.clsObjName.txDescription
                            lviBezeichnung.SubItems.Add(Me.clsObjName.xmlBezeichnung)
                            Me.ListViewProperties.Items.Add(lviBezeichnung)
                        End If
                        If Not Me.clsObjName.xmlBezLang = "" Then
                            Dim lviBezLang As New ListViewItem
                            lviBezLang.ImageIndex = 0
                            lviBezLang.BackColor = lvitemColor
                            lviBezLang.Text = Me.clsObjName.txDescrLong
                            lviBezLang.SubItems.Add(Me.clsObjName.xmlBezLang)
                            Me.ListViewProperties.Items.Add(lviBezLang)
                        End If
                        If Not Me.clsObjName.xmlMaterial = "" Then
                            Dim lviMaterial As New ListViewItem
                            lviMaterial.ImageIndex = 0
                            lviMaterial.BackColor = lvitemColor
                            lviMaterial.Text = txMaterial
                            lviMaterial.SubItems.Add(Me.clsObjName.xmlMaterial)
                            Me.ListViewProperties.Items.Add(lviMaterial)
                        End If
                        If Not Me.clsObjName.xmlStück = "" Then
                            Dim lviStück As New ListViewItem
                            lviStück.ImageIndex = 0
                            lviStück.BackColor = lvitemColor
                            lviStück.Text = txNumber
                            lviStück.SubItems.Add(Me.clsObjName.xmlStück)
                            Me.ListViewProperties.Items.Add(lviStück)
                        End If
                        If Not Me.clsObjName.xmlLänge = "" Then
                            Dim lviLänge As New ListViewItem
                            lviLänge.ImageIndex = 0
                            lviLänge.BackColor = lvitemColor
                            lviLänge.Text = txLength
                            lviLänge.SubItems.Add(Me.clsObjName.xmlLänge)
                            Me.ListViewProperties.Items.Add(lviLänge)
                        End If
                        If Not Me.clsObjName.xmlWinkelLinks = "" Then
                            Dim lviWinkelL As New ListViewItem
                            lviWinkelL.ImageIndex = 0
                            lviWinkelL.BackColor = lvitemColor
                            lviWinkelL.Text = txAngL
                            lviWinkelL.SubItems.Add(Me.clsObjName.xmlWinkelLinks)
                            Me.ListViewProperties.Items.Add(lviWinkelL)
                        End If
                        If Not Me.clsObjName.xmlWinkelRechts = "" Then
                            Dim lviWinkelR As New ListViewItem
                            lviWinkelR.ImageIndex = 0
                            lviWinkelR.BackColor = lvitemColor
                            lviWinkelR.Text = txAngR
                            lviWinkelR.SubItems.Add(Me.clsObjName.xmlWinkelRechts)
                            Me.ListViewProperties.Items.Add(lviWinkelR)
                        End If
                        If Not Me.clsObjName.xmlGewicht = "" Then
                            Dim lviGewicht As New ListViewItem
                            lviGewicht.ImageIndex = 0
                            lviGewicht.BackColor = lvitemColor
                            lviGewicht.Text = txWeight
                            lviGewicht.SubItems.Add(Me.clsObjName.xmlGewicht)
                            Me.ListViewProperties.Items.Add(lviGewicht)
                        End If
                        If Not Me.clsObjName.xmlOberfläche = "" Then
                            Dim lviOberfläche As New ListViewItem
                            lviOberfläche.ImageIndex = 0
                            lviOberfläche.BackColor = lvitemColor
                            lviOberfläche.Text = txSurface
                            lviOberfläche.SubItems.Add(Me.clsObjName.xmlOberfläche)
                            Me.ListViewProperties.Items.Add(lviOberfläche)
                        End If
                        If Not Me.clsObjName.xmlBemerkung = "" Then
                            Dim lviBemerkung As New ListViewItem
                            lviBemerkung.ImageIndex = 0
                            lviBemerkung.BackColor = lvitemColor
                            lviBemerkung.Text = txRemark
                            lviBemerkung.SubItems.Add(Me.clsObjName.xmlBemerkung)
                            Me.ListViewProperties.Items.Add(lviBemerkung)
                        End If
                        If Not Me.clsObjName.xmlHauptposition = "" Then
                            Dim lviHauptpos As New ListViewItem
                            lviHauptpos.ImageIndex = 0
                            lviHauptpos.BackColor = lvitemColor
                            lviHauptpos.Text = txMain
                            lviHauptpos.SubItems.Add(Me.clsObjName.xmlHauptposition)
                            Me.ListViewProperties.Items.Add(lviHauptpos)
                        End If
                        If Not Me.clsObjName.xmlBreite = "" Then
                            Dim lviBreite As New ListViewItem
                            lviBreite.ImageIndex = 0
                            lviBreite.BackColor = lvitemColor
                            lviBreite.Text = txWidth
                            lviBreite.SubItems.Add(Me.clsObjName.xmlBreite)
                            Me.ListViewProperties.Items.Add(lviBreite)
                        End If
                        If Not Me.clsObjName.xmlHöhe = "" Then
                            Dim lviHöhe As New ListViewItem
                            lviHöhe.ImageIndex = 0
                            lviHöhe.BackColor = lvitemColor
                            lviHöhe.Text = txHeight
                            lviHöhe.SubItems.Add(Me.clsObjName.xmlHöhe)
                            Me.ListViewProperties.Items.Add(lviHöhe)
                        End If
                        If Not Me.clsObjName.xmlTiefe = "" Then
                            Dim lviTiefe As New ListViewItem
                            lviTiefe.ImageIndex = 0
                            lviTiefe.BackColor = lvitemColor
                            lviTiefe.Text = txDepth
                            lviTiefe.SubItems.Add(Me.clsObjName.xmlTiefe)
                            Me.ListViewProperties.Items.Add(lviTiefe)
                        End If
                        If Not Me.clsObjName.XmlImportInStückliste = "" Then
                            Dim lviImport As New ListViewItem
                            lviImport.ImageIndex = 0
                            lviImport.BackColor = lvitemColor
                            lviImport.Text = txImport
                            lviImport.SubItems.Add(Me.clsObjName.XmlImportInStückliste)
                            Me.ListViewProperties.Items.Add(lviImport)
                        End If
                    End If
                    ' Block references also get their attributes listed. The identify and
                    ' attribute menu items are shown only when the node sits directly under a
                    ' parent tagged "Model".
                    If MySelObj.ObjectName = "AcDbBlockReference" Then
                        If Node.Parent.Tag = "Model" Then
                            Me.ToolStripMenuItemIdent.Visible = True
                        End If
                        Dim lvitemColor = System.Drawing.Color.LavenderBlush
                        Dim MyBlock As AcadBlockReference = MySelObj
                        If MyBlock.HasAttributes Then
                            If Node.Parent.Tag = "Model" Then
                                Me.ToolStripMenuItemAttrib.Visible = True
                            End If
                            ' Each attribute becomes a LavenderBlush row with the tag as label and
                            ' the value in the second column. The edit handler matches on that
                            ' label, ignoring case, to write a new value.
                            Dim Attributes = MyBlock.GetAttributes
                            For i As Integer = 0 To Attributes.Length - 1
                                Dim lviAttrib As New ListViewItem
                                lviAttrib.ImageIndex = 1
                                lviAttrib.BackColor = lvitemColor
                                lviAttrib.Text = Attributes(i).Tagstring
                                lviAttrib.SubItems.Add(Attributes(i).Textstring)
                                Me.ListViewProperties.Items.Add(lviAttrib)
                            Next
                        End If
                    End If
                End If
            Catch ex As System.Exception
                Me.ListViewProperties.Items.Clear()
                Me.ToolStripMenuItemAttrib.Visible = False
                Me.ToolStripMenuItemIdent.Visible = False
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Expansion requests that arrive while ThreadWorking is set are ignored. Otherwise the
    ''' expanding node is handed to TreeViewObjectsExpand.
    ''' </summary>
    Private Sub TreeViewObjects_BeforeExpand(ByVal sender As Object,
    ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeViewObjects.BeforeExpand
        If ThreadWorking Then Exit Sub
        Dim Node As TreeNode = e.Node
        If Not Node Is Nothing Then
            Me.TreeViewObjectsExpand(e.Node)
        End If
    End Sub
End Class
