' Handles the user's actions in a layer panel. Double-clicks, keys and toolbar clicks on a layer
' list view and a layer grid become changes to the active drawing: setting the current layer,
' moving objects through ChangeObjectLayers, or switching a layer on/off, locked, frozen or
' plottable. Those state changes all go through LayerOnOff, which opens one named layer record for
' write inside a locked document and its own transaction. OnOffObjectLayers and the two toolstrip
' handlers feed LayerOnOff with names taken from the implied selection, the grid cells or the list
' view items. A combo box filters the list view by parking items in RemoveList and restoring them
' on the next choice. Switch buttons store material and linetype values in Users3/Users4 through
' ChangeSwitch and mark the matching buttons bold.
Imports GrxCAD.DatabaseServices
Imports GrxCAD.Runtime
Imports GrxCAD.EditorInput
Imports GrxCAD.Colors
Imports GrxCAD.ApplicationServices
Imports GrxCAD.Geometry
Imports System.IO
Imports System.Collections
Imports Common

Partial Public Class clsLayers
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The focused item's Tag is used as the layer name. In xMode 1 the name is only passed on
    ''' through the SetLayername event. In xMode 0, PickFirstSelected sends the name to
    ''' ChangeObjectLayers; otherwise SetCurrentLayer is tried, and on success the item's colour and
    ''' state icon are refreshed. Any other xMode does nothing, and CAD runtime exceptions are
    ''' swallowed.
    ''' </summary>
    Private Sub ListViewLayers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewLayers.DoubleClick

        Try
            Dim itm As ListViewItem = sender.FocusedItem
            If itm Is Nothing Then Exit Sub

            Dim Layname As String
            Layname = sender.FocusedItem.Tag

            If xMode = 1 Then
                RaiseEvent SetLayername(Layname)
            Else
                If xMode = 0 Then 'Layerbefehl
                    Try
                        ' BeginUpdate is paired with EndUpdate in the Finally block, so the list
                        ' is released for repainting even when a CAD exception is thrown in
                        ' between.
                        ListViewLayers.BeginUpdate()
                        If PickFirstSelected Then
                            ChangeObjectLayers(Layname)
                        Else
                            If SetCurrentLayer(Layname) Then
                                ListViewLayers.SelectedItems(0).ForeColor = SystemColors.WindowText
                                CheckStateIcon(itm)
                            End If
                            ' Runs whether or not SetCurrentLayer succeeded, so the highlight
                            ' always follows the drawing's actual current layer.
                            HighlightCurrentLayerListview()
                        End If

                    Catch ex As GrxCAD.Runtime.Exception
                    Finally
                        ListViewLayers.EndUpdate()
                    End Try
                Else
                End If
            End If

        Catch ex As GrxCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' F5 reloads the panel through Loading. F2, Delete, Insert and Enter are caught and ignored,
    ''' and Ctrl+A selects every item in the list.
    ''' </summary>
    Private Sub ListViewLayers_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListViewLayers.KeyDown
        Dim itm As ListViewItem
        If e.KeyValue = Keys.F2 Then
            Exit Sub
        ElseIf e.KeyValue = Keys.F5 Then
            Loading()
        ElseIf e.KeyValue = Keys.Delete Then
            Exit Sub
        ElseIf e.KeyValue = Keys.Insert Then
            Exit Sub
        ElseIf e.KeyValue = Keys.Enter Then
            Exit Sub
        ElseIf e.Control And e.KeyCode = Keys.A Then
            For Each itm In ListViewLayers.Items
                itm.Selected = True
            Next
        End If
    End Sub

    Private Sub ListViewLayers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewLayers.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Only Users3 (stored in CurrentMatSwitch) and Users4 (stored in CurrentLTSwitch) are
    ''' accepted; any other variable name returns before anything changes. After the field and the
    ''' system variable are set, every tagged button is restyled so that the buttons matching either
    ''' current switch are checked and bold. For example, Steel sets CurrentMatSwitch to "ST" and
    ''' writes ST to Users3; the ST button turns bold, the other material buttons turn regular, and
    ''' the current linetype button stays bold.
    ''' </summary>
    Private Sub ChangeSwitch(ByVal Variable As String, ByVal Value As String)
        Dim xVal As String
        Dim i As Integer
        Dim CurVal As String

        If Variable = "Users3" Then
            CurrentMatSwitch = Value
        Else
            If Variable = "Users4" Then
                CurrentLTSwitch = Value
            Else
                Exit Sub
            End If
        End If

        ' MATOFF and LTOFF are written to the variable as "OFF" but keep their own names in the
        ' current-switch fields, so their buttons can still be matched by tag. For example,
        ' "MATOFF" gives xVal "OFF", while "CN" passes through as "CN".
        xVal = "OFF"
        If Value <> "MATOFF" And Value <> "LTOFF" Then xVal = Value

        ' An empty value still updates the current-switch field but writes nothing to the
        ' variable.
        If Value <> "" Then SetVariable(Variable, xVal)

        For i = 0 To ToolStripSwitch.Items.Count - 1
            CurVal = ToolStripSwitch.Items(i).Tag
            ' Items whose Tag is Nothing or empty are never restyled.
            If CurVal Is Nothing Then
            Else
                If CurVal <> CurrentMatSwitch And CurVal <> CurrentLTSwitch And CurVal <> "" Then
                    ' DirectCast throws for any item with a non-empty tag that is not a
                    ' ToolStripButton, so every tagged item on this strip must be a button.
                    With DirectCast(ToolStripSwitch.Items(i), ToolStripButton)
                        .Checked = False
                        .Font = New Drawing.Font(Me.Font, System.Drawing.FontStyle.Regular)
                    End With
                Else
                    If CurVal = CurrentMatSwitch Or CurVal = CurrentLTSwitch Then
                        With DirectCast(ToolStripSwitch.Items(i), ToolStripButton)
                            .Checked = True
                            .Font = New Drawing.Font(Me.Font, Drawing.FontStyle.Bold)
                        End With
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Material buttons in this group each pass their own code for Users3; MatOff passes MATOFF.
    ''' </summary>
    Private Sub ToolStripButtonSteel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonSteel.Click
        ChangeSwitch("Users3", "ST")
    End Sub

    Private Sub ToolStripButtonMatOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonMatOff.Click
        ChangeSwitch("Users3", "MATOFF")
    End Sub

    Private Sub ToolStripButtonCns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonCns.Click
        ChangeSwitch("Users3", "CN")
    End Sub

    Private Sub ToolStripButtonAlu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonAlu.Click
        ChangeSwitch("Users3", "AL")
    End Sub

    Private Sub ToolStripButtonGm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonGm.Click
        ChangeSwitch("Users3", "GM")
    End Sub

    Private Sub ToolStripButtonPl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonPl.Click
        ChangeSwitch("Users3", "PL")
    End Sub

    Private Sub ToolStripButtonWo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonWo.Click
        ChangeSwitch("Users3", "WO")
    End Sub

    Private Sub ToolStripButtonGl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonGl.Click
        ChangeSwitch("Users3", "GL")
    End Sub

    Private Sub ToolStripButtonWa_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonWa.Click
        ChangeSwitch("Users3", "WA")
    End Sub

    Private Sub ToolStripButtonVi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonVi.Click
        ChangeSwitch("Users3", "VI")
    End Sub

    ''' <summary>
    ''' Linetype buttons from here on pass their own codes for Users4; LtOff passes LTOFF.
    ''' </summary>
    Private Sub ToolStripButtonLtOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonLtOff.Click
        ChangeSwitch("Users4", "LTOFF")
    End Sub

    Private Sub ToolStripButtonCont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonCont.Click
        ChangeSwitch("Users4", "CONT")
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonEdge.Click
        ChangeSwitch("Users4", "EDGE")
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonHidd.Click
        ChangeSwitch("Users4", "HIDD")
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonCent.Click
        ChangeSwitch("Users4", "CENT")
    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonText.Click
        ChangeSwitch("Users4", "TEXT")
    End Sub

    Private Sub ToolStripButton5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonHatch.Click
        ChangeSwitch("Users4", "HATCH")
    End Sub

    Private Sub MyCombo_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyCombo.DropDown
        ' KeepFocus is set only while the panel is not floating; DropDownClosed clears it under
        ' the same test, so the two stay paired.
        If Not psLayers.Dock.Equals(Ppos.floating) Then psLayers.KeepFocus = True
    End Sub

    Private Sub MyCombo_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyCombo.DropDownClosed
        If Not psLayers.Dock.Equals(Ppos.floating) Then psLayers.KeepFocus = False
    End Sub


    ''' <summary>
    ''' Each choice first puts back the items removed by the previous filter and re-sorts, so
    ''' filtering always starts from the full list. A tag that starts with "/" removes layers whose
    ''' name contains the rest of the tag. "*" keeps every layer, and any other tag keeps only names
    ''' that contain it. For example, "/TEMP" removes A-TEMP and TEMP1, while "WALL" keeps only
    ''' names containing WALL. String.Contains compares case-sensitively.
    ''' </summary>
    Private Sub MyCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyCombo.SelectedIndexChanged
        Dim MyItem As ComboBoxIconItem = DirectCast(MyCombo.SelectedItem, ComboBoxIconItem)
        Dim ix As Integer
        Dim sName As String
        Dim lv As ListViewItem
        If RemoveList.Count > 0 Then
            For ix = 0 To RemoveList.Count - 1
                lv = RemoveList(ix)
                ListViewLayers.Items.Add(lv)
            Next
            ListViewLayers.Sort()
            RemoveList.Clear()
        End If


        Dim Tag As String = MyItem.Tag
        Dim Rm As ListViewItem

        ' Substring(0, 1) throws on an empty string, so every combo item needs a non-empty tag.
        If Tag.Substring(0, 1) = "/" Then
            sName = Tag.Substring(1)
            For ix = 0 To ListViewLayers.Items.Count - 1
                Rm = ListViewLayers.Items(ix)
                If Rm.Tag.ToString.Contains(sName) Then
                    RemoveList.Add(Rm)
                End If
            Next
        ElseIf Tag <> "*" Then
            sName = Tag
            For ix = 0 To ListViewLayers.Items.Count - 1
                Rm = ListViewLayers.Items(ix)
                If Not Rm.Tag.ToString.Contains(sName) Then
                    RemoveList.Add(Rm)
                End If
            Next
        End If

        ' Items are collected first and removed afterwards, because removing inside the index
        ' loops above would shift the indices and skip items. Removed items stay in RemoveList so
        ' the next selection can add them back.
        If RemoveList.Count > 0 Then
            Dim i As Integer
            For i = 0 To RemoveList.Count - 1
                Rm = RemoveList(i)
                Rm.Remove()
            Next
        End If
        HighlightCurrentLayerListview()
    End Sub

    ''' <summary>
    ''' Any ToolStripButton on the three command strips sends its Tag, with every "$" stripped, as a
    ''' command followed by a carriage return. Nothing happens when there is no active document,
    ''' when the clicked item is not a button, or when the tag is empty.
    ''' </summary>
    Private Sub ToolStripCmd1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripCmd1.ItemClicked, ToolStripCmd2.ItemClicked, ToolStripCmd3.ItemClicked

        Try
            Dim MyDocument As Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If MyDocument Is Nothing Then
                Exit Sub
            End If
            ' GetType.Name must be exactly ToolStripButton, so items of a derived type are also
            ' skipped.
            If Not e.ClickedItem.GetType.Name = "ToolStripButton" Then Exit Sub
            Dim TB As ToolStripButton = e.ClickedItem
            Dim Tag As String = TB.Tag
            If Not Tag = "" Then
                Tag = Replace(Tag, "$", "")
                SendCommand(Tag & vbCr)
            End If
        Catch ex As GrxCAD.Runtime.Exception
        End Try
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Each tab change reloads the layer data.
        LoadLayers()

    End Sub

    ''' <summary>
    ''' This is wired to CellContentDoubleClick. It uses the Tag of the first selected cell as the
    ''' layer name and makes the same three-way choice as the list view double-click. Unlike that
    ''' handler, it neither checks SetCurrentLayer's result nor refreshes icons. The cell is
    ''' deselected afterwards.
    ''' </summary>
    Private Sub DataGridViewLayertable_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewLayertable.CellContentDoubleClick
        'Double Click
        Dim cell As DataGridViewCell = DataGridViewLayertable.SelectedCells(0)
        Dim tag As String = cell.Tag
        If xMode = 1 Then
            RaiseEvent SetLayername(tag)
        Else
            If PickFirstSelected Then
                ChangeObjectLayers(tag)
            Else
                SetCurrentLayer(tag)
            End If
        End If
        cell.Selected = False
    End Sub

    ''' <summary>
    ''' Tag chooses the change: LayOn/LayOff, LayLock/LayUnlock, LayThaw/LayFreeze or
    ''' LayPrintable/LayUnprintable. Any other tag changes nothing, and a name that is missing from
    ''' the layer table leaves everything untouched, although the transaction is still committed.
    ''' CAD runtime errors are shown in a message box instead of being passed on.
    ''' </summary>
    Private Sub LayerOnOff(ByVal Tag As String, ByVal Layname As String)
        Try
            Dim MyDocument As Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If MyDocument Is Nothing Then
                Exit Sub
            End If
            Dim MyDataBase As Database = MyDocument.Database

            ' TILEMODE 1 is model space. There, thaw and freeze change the layer record's global
            ' flag; otherwise VPThawLayer is called with False for thaw and True for freeze.
            Dim TileModeRes As Integer = GrxCAD.ApplicationServices.Application.GetSystemVariable("TILEMODE")

            ' The change is made from a panel event rather than inside a command, so the document
            ' is locked before its database is written.
            Using thisDrawing As DocumentLock = MyDocument.LockDocument()

                Using tx As Transaction = MyDataBase.TransactionManager.StartTransaction()
                    Dim LayerTable As LayerTable
                    LayerTable = tx.GetObject(MyDataBase.LayerTableId, OpenMode.ForRead)

                    If LayerTable.Has(Layname) Then
                        Dim myId As ObjectId = LayerTable.Item(Layname)
                        Dim Layerrecord As LayerTableRecord = tx.GetObject(myId, OpenMode.ForWrite)
                        If Tag = "LayOn" Then
                            Layerrecord.IsOff = False
                        ElseIf Tag = "LayOff" Then
                            Layerrecord.IsOff = True
                        ElseIf Tag = "LayLock" Then
                            Layerrecord.IsLocked = True
                        ElseIf Tag = "LayUnlock" Then
                            Layerrecord.IsLocked = False
                        ElseIf Tag = "LayThaw" Then
                            If TileModeRes = 1 Then
                                If Layerrecord.IsFrozen Then Layerrecord.IsFrozen = False
                            Else
                                VPThawLayer(Layname, False)
                            End If
                        ElseIf Tag = "LayFreeze" Then
                            If TileModeRes = 1 Then
                                ' The name is compared with Clayer case-insensitively, so freezing
                                ' the current layer shows a message instead of changing the
                                ' record.
                                If Clayer.ToLower = Layname.ToLower Then
                                    MsgBox(txFreezeCurrent, MsgBoxStyle.SystemModal)
                                Else
                                    If Not Layerrecord.IsFrozen Then Layerrecord.IsFrozen = True
                                End If
                            Else
                                VPThawLayer(Layname, True)
                            End If
                        ElseIf Tag = "LayPrintable" Then
                            Layerrecord.IsPlottable = True
                        ElseIf Tag = "LayUnprintable" Then
                            Layerrecord.IsPlottable = False
                        End If
                    End If
                    tx.Commit()
                    tx.Dispose()
                End Using
            End Using
        Catch ex As GrxCAD.Runtime.Exception
            MsgBox("LayerOnOff: " & Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the implied selection and returns if it is not OK. The distinct layer names of the
    ''' selected entities are gathered in a read-only transaction, and then each layer goes to
    ''' LayerOnOff, which uses its own lock and transaction.
    ''' </summary>
    Private Sub OnOffObjectLayers(ByVal Tag As String)
        Dim Lnames As New List(Of String)
        Try
            Dim MyDocument As Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            Dim ThisDrawing As Editor = MyDocument.Editor
            Dim MyDataBase As Database = MyDocument.Database

            Dim PromptSelRes As PromptSelectionResult = ThisDrawing.SelectImplied()
            Dim MyPickSet As SelectionSet = Nothing
            Dim i As Integer

            If PromptSelRes.Status = PromptStatus.OK Then
                MyPickSet = PromptSelRes.Value
            Else
                Exit Sub
            End If

            If MyPickSet.Count > 0 Then

                Try
                    Using Tx As Transaction = MyDataBase.TransactionManager.StartTransaction
                        ' Each layer is passed on once, however many of the objects lie on it.
                        For i = 0 To MyPickSet.Count - 1
                            Dim Entry As GrxCAD.DatabaseServices.Entity = Tx.GetObject(MyPickSet(i).ObjectId, OpenMode.ForRead)
                            If Not Lnames.Contains(Entry.Layer) Then Lnames.Add(Entry.Layer)
                        Next
                        ' Disposing without Commit ends this transaction; only reads were made, so
                        ' nothing is lost. It is closed before LayerOnOff starts its own
                        ' transactions.
                        Tx.Dispose()
                    End Using
                    For Each Lname As String In Lnames
                        LayerOnOff(Tag, Lname)
                    Next

                Catch ex As GrxCAD.Runtime.Exception
                End Try
            End If

        Catch ex As GrxCAD.Runtime.Exception
            Exit Sub
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' With PickFirstSelected set, the layers of the selected objects are changed. Otherwise the
    ''' Tag of each selected grid cell is taken as a layer name.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        If e.ClickedItem.GetType.Name = "ToolStripButton" Then
            Dim Tag As String = e.ClickedItem.Tag
            Try
                If PickFirstSelected Then
                    OnOffObjectLayers(Tag)
                Else
                    ' With no selected cells, ax is -1 and cellarr(-1) is a zero-length array, so
                    ' both loops are skipped.
                    Dim ax As Integer = DataGridViewLayertable.SelectedCells.Count - 1
                    Dim cellarr(ax) As String
                    Dim i As Integer
                    Dim mLayer As String
                    For i = 0 To ax
                        mLayer = DataGridViewLayertable.SelectedCells(i).Tag
                        cellarr(i) = mLayer
                    Next
                    Dim arx As String
                    For i = 0 To ax
                        arx = cellarr(i)
                        LayerOnOff(Tag, arx)
                    Next
                    ' A REGEN is sent after a thaw on the grid path only; the pickfirst path never
                    ' sends one.
                    If Tag = "LayThaw" Then
                        SendCommand("_REGEN" & vbCr)
                    End If

                End If
            Catch ex As GrxCAD.Runtime.Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The list view version of the grid handler above: each selected item's Tag is taken as a
    ''' layer name, and a REGEN follows a thaw unless PickFirstSelected was used.
    ''' </summary>
    Private Sub ToolStrip2_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip2.ItemClicked
        If e.ClickedItem.GetType.Name = "ToolStripButton" Then
            Dim Tag As String = e.ClickedItem.Tag

            Try
                If PickFirstSelected Then
                    OnOffObjectLayers(Tag)
                Else
                    Dim i As Integer
                    Dim LNname As String
                    For i = 0 To ListViewLayers.SelectedItems.Count - 1
                        LNname = ListViewLayers.SelectedItems(i).Tag
                        LayerOnOff(Tag, LNname)
                    Next
                    If Tag = "LayThaw" Then
                        SendCommand("_REGEN" & vbCr)
                    End If

                End If
            Catch ex As GrxCAD.Runtime.Exception
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Clicking a header selects that whole column. Without Ctrl the existing selection is cleared
    ''' first, so Ctrl+click adds columns; for example, clicking header 2 and then Ctrl+clicking
    ''' header 4 leaves both columns selected.
    ''' </summary>
    Private Sub DataGridViewLayertable_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridViewLayertable.ColumnHeaderMouseClick
        Dim i As Integer
        Dim index As Integer = e.ColumnIndex
        If Not My.Computer.Keyboard.CtrlKeyDown Then

            Dim cell As DataGridViewCell
            For Each cell In DataGridViewLayertable.SelectedCells
                cell.Selected = False
            Next
        End If
        For i = 0 To DataGridViewLayertable.Rows.Count - 1
            DataGridViewLayertable.Rows(i).Cells(index).Selected = True
        Next

    End Sub

    ''' <summary>
    ''' InputBox returns an empty string on Cancel, and an empty result keeps the old Filterlist, so
    ''' the filter can't be emptied from here. The layers are reloaded in either case.
    ''' </summary>
    Private Sub ToolStripButtonFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonFilter.Click
        Dim FilterTempList As String = Filterlist

        FilterTempList = InputBox(txFilter, txModulName, FilterTempList)
        If Not FilterTempList = "" Then
            Filterlist = FilterTempList
        End If

        LoadLayers()
    End Sub

    Private Sub clsLayers_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
    End Sub

    ''' <summary>
    ''' Same key handling as the list view, except there is no Ctrl+A and Enter falls through
    ''' without doing anything.
    ''' </summary>
    Private Sub DataGridViewLayertable_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridViewLayertable.KeyDown
        If e.KeyValue = Keys.F2 Then
            Exit Sub
        ElseIf e.KeyValue = Keys.F5 Then
            Loading()
        ElseIf e.KeyValue = Keys.Delete Then
            Exit Sub
        ElseIf e.KeyValue = Keys.Insert Then
            Exit Sub
        ElseIf e.KeyValue = Keys.Enter Then


        End If
    End Sub

    ''' <summary>
    ''' The two leader buttons call MLeaderOnOff with True and False respectively.
    ''' </summary>
    Private Sub ToolStripButton22_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton22.Click
        MLeaderOnOff(True)
    End Sub

    Private Sub ToolStripButton31_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton31.Click
        MLeaderOnOff(False)
    End Sub

    ''' <summary>
    ''' An empty path from OpenFile returns at once. An existing file's path is stored in the
    ''' current user's registry before the layers are reloaded, and a path that does not exist is
    ''' ignored.
    ''' </summary>
    Private Sub ToolStripButtonOpenXml_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonOpenXml.Click
        Dim XmlLayerfile As String = ""
        Try
            XmlLayerfile = OpenFile(AppPath, ".xml")
            If XmlLayerfile = "" Then Return
            If File.Exists(XmlLayerfile) Then
                basRegistry.Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\clsLayers\XmlFile") = XmlLayerfile
                LoadLayers()
            End If
        Catch ex As GrxCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Works on a record the caller already holds, so no transaction is started here. Icon 5 means
    ''' thawed, on and locked; 0 means thawed, on and unlocked; 1 means thawed and off, whatever the
    ''' lock state; and 3 means frozen, whatever the on and lock flags. For example, a frozen,
    ''' locked layer gets icon 3.
    ''' </summary>
    Public Sub CheckStateIconTr(ByVal Lvi As ListViewItem, ByVal La As LayerTableRecord)
        If Not Lvi Is Nothing Then
            If La.IsFrozen = False And La.IsOff = False And La.IsLocked Then
                ChangeStateIconLvi(Lvi, 5)
            ElseIf La.IsFrozen = False And La.IsOff = False Then
                ChangeStateIconLvi(Lvi, 0)
            ElseIf La.IsFrozen = False And La.IsOff Then
                ChangeStateIconLvi(Lvi, 1)
            ElseIf La.IsFrozen Then
                ChangeStateIconLvi(Lvi, 3)
            Else
                ChangeStateIconLvi(Lvi, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens its own read transaction and looks up the layer by the item's Tag, then picks the same
    ''' icons as CheckStateIconTr. There is no Has check before LayerTable.Item, so the Tag must
    ''' name an existing layer.
    ''' </summary>
    Public Sub CheckStateIcon(ByVal Lvi As ListViewItem)
        Dim La As LayerTableRecord
        If Not Lvi Is Nothing Then
            Dim MyDocument As Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If MyDocument Is Nothing Then Return

            Dim MyDataBase As Database = MyDocument.Database
            Dim Layname As String = Lvi.Tag
            Using Tx As Transaction = MyDataBase.TransactionManager.StartTransaction
                Dim LayerTable As LayerTable = Tx.GetObject(MyDataBase.LayerTableId, OpenMode.ForRead)
                Dim ObjID As ObjectId = LayerTable.Item(Layname)
                La = Tx.GetObject(ObjID, OpenMode.ForRead)
                If La.IsFrozen = False And La.IsOff = False And La.IsLocked Then
                    ChangeStateIconLvi(Lvi, 5)
                ElseIf La.IsFrozen = False And La.IsOff = False Then
                    ChangeStateIconLvi(Lvi, 0)
                ElseIf La.IsFrozen = False And La.IsOff Then
                    ChangeStateIconLvi(Lvi, 1)
                ElseIf La.IsFrozen Then
                    ChangeStateIconLvi(Lvi, 3)
                Else
                    ChangeStateIconLvi(Lvi, 0)
                End If

                Tx.Dispose()
            End Using
        End If
    End Sub

End Class
