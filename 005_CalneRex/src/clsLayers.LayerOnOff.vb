' Event handlers for the layer palette control that turn list, grid, combo and toolbar clicks into
' changes on the active drawing's layers. On a double-click, xMode and PickFirstSelected decide
' the action: raise SetLayername, move the selected objects to a layer, or make the layer current.
' The on/off, lock, freeze/thaw and plot buttons take their layer names from the pickfirst
' selection or from the selected list items or grid cells. They then call LayerOnOff once per
' name, and each call uses its own transaction. The switch buttons write a value into USERS3 or
' USERS4 and show both current values as checked buttons, while the combo filters the list by
' moving items into and out of RemoveList.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Colors
Imports Exception = ZwSoft.ZwCAD.Runtime.Exception
Imports ZwSoft.ZwCAD.Geometry

Partial Public Class clsLayers
    Inherits System.Windows.Forms.UserControl

#Region "ListViewLayers"

    ''' <summary>
    ''' Double-click on a list row: the focused item's Tag holds the layer name. In mode 1 the name
    ''' is only passed on through SetLayername; in mode 0 it is applied to the drawing; mode 3 and
    ''' any other value do nothing.
    ''' </summary>
    Private Sub ListViewLayers_DoubleClick(sender As Object, e As EventArgs) _
    Handles ListViewLayers.DoubleClick
        Try
            Dim myItem As ListViewItem = sender.FocusedItem
            If myItem Is Nothing Then Exit Sub
            Dim Layername As String = CStr(sender.FocusedItem.Tag)
            Select Case xMode
                Case 1
                    RaiseEvent SetLayername(Layername)
                Case 0
                    Try
                        ' BeginUpdate pairs with EndUpdate in Finally, so painting resumes even if
                        ' the layer change throws.
                        ListViewLayers.BeginUpdate()
                        ' With a pickfirst selection, the double-click moves those objects to the
                        ' layer instead of making it current.
                        If PickFirstSelected = True Then
                            ChangeObjectLayersCom(Layername)
                        Else
                            If basLayertools.SetCurrentLayer(Layername) = True Then
                                ' Once the layer becomes current, the row is reset to the normal
                                ' text colour and its state icon is reread from the database.
                                ListViewLayers.SelectedItems(0).ForeColor = System.Drawing.SystemColors.WindowText
                                CheckStateIcon(myItem)
                            End If
                            ' Runs whether or not SetCurrentLayer succeeded, so the highlight
                            ' always reflects the drawing's actual current layer.
                            HighlightCurrentLayerListview()
                        End If
                    Catch ex As Exception
                    Finally
                        ListViewLayers.EndUpdate()
                    End Try
                Case 3
            End Select

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ListViewLayers_KeyDown(sender As Object, e As KeyEventArgs) _
    Handles ListViewLayers.KeyDown

        ' F2, Delete, Insert and Enter are swallowed here, F5 reloads the palette, and Ctrl+A
        ' selects every row.
        If e.KeyValue = Keys.F2 Then Exit Sub ' escape from TextOverRibbonButton
        If e.KeyValue = Keys.F5 Then Call Loading() : Exit Sub
        If e.KeyValue = Keys.Delete Then Exit Sub
        If e.KeyValue = Keys.Insert Then Exit Sub
        If e.KeyValue = Keys.Enter Then Exit Sub
        ' VB binds "=" tighter than "And", so this reads as Control pressed And (KeyCode is A).
        If e.Control And e.KeyCode = Keys.A Then
            For Each MyItem As ListViewItem In ListViewLayers.Items
                MyItem.Selected = True
            Next
        End If

    End Sub

    Private Sub ListViewLayers_SelectedIndexChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles ListViewLayers.SelectedIndexChanged
    End Sub

#End Region

#Region "Switch"


    ''' <summary>
    ''' Only "Users3" (material group) and "Users4" (line type group) are accepted; any other name
    ''' returns before anything is written. The chosen value is kept in CurrentMatSwitch or
    ''' CurrentLTSwitch so both groups can be redrawn together.
    ''' </summary>
    Private Sub ChangeSwitch(ByVal Variable As String, ByVal Value As String)
        If Variable = "Users3" Then
            CurrentMatSwitch = Value
        ElseIf Variable = "Users4" Then
            CurrentLTSwitch = Value
        Else
            Exit Sub
        End If
        Dim turnOFF As String = "OFF"
        ' The group's off buttons store "MATOFF"/"LTOFF" in the field but write "OFF" to the
        ' variable; every other value is written unchanged. Example: "ST" writes "ST", "MATOFF"
        ' writes "OFF".
        If (Value <> "MATOFF") And (Value <> "LTOFF") Then turnOFF = Value
        If Not Value = "" Then SetVariable(Variable, turnOFF) ' set to OFF currently

        ' Both groups share ToolStripSwitch, so every button is re-evaluated against both current
        ' values. Example: with Mat="ST" and LT="CONT", the buttons tagged ST and CONT turn
        ' checked and bold, one tagged AL turns unchecked and regular, and items with no tag or an
        ' empty tag are left alone.
        For i = 0 To ToolStripSwitch.Items.Count - 1
            Dim tg As String = CStr(ToolStripSwitch.Items(i).Tag)
            If Not tg Is Nothing Then
                If (tg <> CurrentMatSwitch) And (tg <> CurrentLTSwitch) And _
                (tg <> "") Then
                    Dim tsbtn As ToolStripButton = CType(ToolStripSwitch.Items(i),  _
                     ToolStripButton)
                    tsbtn.Checked = False
                    tsbtn.Font = FontRegular
                ElseIf tg = CurrentMatSwitch Or tg = CurrentLTSwitch Then
                    Dim tsbtn As ToolStripButton = CType(ToolStripSwitch.Items(i), ToolStripButton)
                    tsbtn.Checked = True
                    tsbtn.Font = FontBold
                End If
            End If
        Next
    End Sub
    'SteelGroup
    Private Sub ToolStripButtonSteel_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonSteel.Click
        ' Material buttons each pass a fixed code to the Users3 switch; the button whose Tag
        ' equals that code ends up checked.
        Call ChangeSwitch("Users3", "ST")
    End Sub
    Private Sub ToolStripButtonMatOff_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonMatOff.Click
        Call ChangeSwitch("Users3", "MATOFF")
    End Sub
    Private Sub ToolStripButtonCns_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonCns.Click
        Call ChangeSwitch("Users3", "CN")
    End Sub
    Private Sub ToolStripButtonAlu_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonAlu.Click
        Call ChangeSwitch("Users3", "AL")
    End Sub
    Private Sub ToolStripButtonGm_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonGm.Click
        Call ChangeSwitch("Users3", "GM")
    End Sub
    Private Sub ToolStripButtonPl_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonPl.Click
        Call ChangeSwitch("Users3", "PL")
    End Sub
    Private Sub ToolStripButtonWo_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonWo.Click
        Call ChangeSwitch("Users3", "WO")
    End Sub
    Private Sub ToolStripButtonGl_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonGl.Click
        Call ChangeSwitch("Users3", "GL")
    End Sub
    Private Sub ToolStripButtonWa_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonWa.Click
        Call ChangeSwitch("Users3", "WA")
    End Sub
    Private Sub ToolStripButtonVi_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonVi.Click
        Call ChangeSwitch("Users3", "VI")
    End Sub
    'LineTypeGroup
    Private Sub ToolStripButtonLtOff_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonLtOff.Click
        ' Line type buttons pass their code to the Users4 switch in the same way.
        Call ChangeSwitch("Users4", "LTOFF")
    End Sub
    Private Sub ToolStripButtonCont_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonCont.Click
        Call ChangeSwitch("Users4", "CONT")
    End Sub
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonEdge.Click
        Call ChangeSwitch("Users4", "EDGE")
    End Sub
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonHidd.Click
        Call ChangeSwitch("Users4", "HIDD")
    End Sub
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonCent.Click
        Call ChangeSwitch("Users4", "CENT")
    End Sub
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonText.Click
        Call ChangeSwitch("Users4", "TEXT")
    End Sub
    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonHatch.Click
        Call ChangeSwitch("Users4", "HATCH")
    End Sub
#End Region

#Region "Combo"
    ''' <summary>
    ''' While the combo list is open and the palette set is docked, KeepFocus is held true;
    ''' DropDownClosed releases it again.
    ''' </summary>
    Private Sub MyCombo_DropDown(sender As Object, e As EventArgs) Handles MyCombo.DropDown
        If Not psLayers.Dock.Equals(DockStyle.None) Then psLayers.KeepFocus = True
    End Sub

    Private Sub MyCombo_DropDownClosed(sender As Object, e As EventArgs) Handles MyCombo.DropDownClosed
        If Not psLayers.Dock.Equals(DockStyle.None) Then psLayers.KeepFocus = False
    End Sub

    ''' <summary>
    ''' Applies a layer-name filter from the chosen item's Tag. Items hidden by the previous filter
    ''' are first put back from RemoveList and the list is re-sorted, so each filter starts from the
    ''' full list.
    ''' </summary>
    Private Sub MyCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyCombo.SelectedIndexChanged

        Dim choice As ComboBoxIconItem = CType(MyCombo.SelectedItem, ComboBoxIconItem)
        If RemoveList.Count > 0 Then
            For i = 0 To RemoveList.Count - 1
                Dim MyListViewItem As ListViewItem = RemoveList(i)
                ListViewLayers.Items.Add(MyListViewItem)
            Next
            ListViewLayers.Sort()
            RemoveList.Clear()
        End If

        Dim LayerFilter As String = choice.Tag
        ' A Tag starting with "/" is an exclusion. Example: "/XREF" hides every layer whose name
        ' contains "XREF", and "*" keeps everything. Any other text keeps only the names that
        ' contain it. Matching is case-sensitive.
        If LayerFilter.Substring(0, 1) = "/" Then

            Dim LayerFilterSub As String = LayerFilter.Substring(1)
            For i = 0 To ListViewLayers.Items.Count - 1
                Dim MyListViewItem As System.Windows.Forms.ListViewItem = _
                ListViewLayers.Items.Item(i)
                If MyListViewItem.Tag.ToString.Contains(LayerFilterSub) Then
                    RemoveList.Add(MyListViewItem)
                End If
            Next
        Else
            If LayerFilter = "*" Then
            Else
                Dim LString As String = LayerFilter
                For i = 0 To ListViewLayers.Items.Count - 1
                    Dim MyListViewItem As System.Windows.Forms.ListViewItem = _
                    ListViewLayers.Items.Item(i)
                    If Not MyListViewItem.Tag.ToString.Contains(LString) Then
                        RemoveList.Add(MyListViewItem)
                    End If
                Next
            End If
        End If

        ' Items are removed only after the scan, because removing them inside the index loop would
        ' shift the indices being walked. RemoveList keeps them for the next filter change.
        If RemoveList.Count > 0 Then
            For i = 0 To RemoveList.Count - 1
                Dim MyListViewItem As ListViewItem = RemoveList(i)
                MyListViewItem.Remove()
            Next
        End If
        HighlightCurrentLayerListview()
    End Sub

#End Region

#Region "ToolStripSetLayerfalse"

    ''' <summary>
    ''' One handler for three command toolbars: each button's Tag is a command line that is sent to
    ''' the active document.
    ''' </summary>
    Private Sub ToolStripCmd1_ItemClicked(ByVal sender As System.Object,  _
    ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)  _
    Handles ToolStripCmd1.ItemClicked, ToolStripCmd2.ItemClicked,  _
    ToolStripCmd3.ItemClicked
        Try
            Dim actDoc As Document = Application.DocumentManager.MdiActiveDocument
            If actDoc Is Nothing Then Exit Sub
            Dim ts1 As ToolStripButton = CType(e.ClickedItem, ToolStripButton)
            Dim cmd As String = ts1.Tag
            If cmd <> "" Then
                ' "$" is stripped and each space becomes a carriage return, so each word is
                ' entered as a separate response. Example: "-LAYER S 0" is sent as "-LAYER", "S",
                ' "0", each followed by Enter.
                cmd = Replace(cmd, "$", "")
                cmd = Replace(cmd, " ", vbCr) ' must return
                actDoc.SendStringToExecute(cmd & vbCr, True, False, True)
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "DataGridView"

    ''' <summary>
    ''' Changing tabs rebuilds the layer views from the drawing.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged( _
                                             ByVal sender As System.Object, _
                                             ByVal e As System.EventArgs) _
    Handles TabControl1.SelectedIndexChanged
        Call LoadLayers()
    End Sub

    ''' <summary>
    ''' Same decision as the list double-click, applied to the first selected grid cell, whose Tag
    ''' is the layer name; the cell is then deselected.
    ''' </summary>
    Private Sub DataGridViewLayertable_CellContentClick( _
                                                ByVal sender As System.Object, _
                                                ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                            Handles DataGridViewLayertable.CellContentDoubleClick

        Dim GridViewCell As DataGridViewCell = Me.DataGridViewLayertable.SelectedCells(0)
        Dim Layername As String = CStr(GridViewCell.Tag)
        If xMode = 1 Then
            RaiseEvent SetLayername(Layername)
        ElseIf PickFirstSelected = True Then
            Call ChangeObjectLayers(Layername)
        Else
            basLayertools.SetCurrentLayer(Layername)
        End If
        GridViewCell.Selected = False

    End Sub

    ''' <summary>
    ''' Applies one state change, named by Tag, to one layer. Unknown tags and layer names that do
    ''' not exist commit an unchanged transaction.
    ''' </summary>
    Private Sub LayerOnOff(ByVal Tag As String, ByVal Layname As String)
        Try

            Dim actDoc As Document = Application.DocumentManager.MdiActiveDocument
            If actDoc Is Nothing Then Exit Sub
            Dim actDb As Database = actDoc.Database
            Dim TileModeState As Integer
            ' TILEMODE 1 means model space, where freeze/thaw set the layer's global flag;
            ' otherwise the change goes through VPThawLayer for the viewport.
            TileModeState = Application.GetSystemVariable("TILEMODE")

            Using tx As Transaction = actDb.TransactionManager.StartTransaction()
                ' A modeless palette must lock the document before writing to its database; the
                ' lock is released when the Using block ends.
                Using lock As DocumentLock = actDoc.LockDocument

                    Dim lt As LayerTable = tx.GetObject(actDb.LayerTableId, _
                                                    OpenMode.ForRead)
                    If lt.Has(Layname) = True Then
                        Dim LayerId As ObjectId = lt(Layname)
                        Dim pLayer As LayerTableRecord = tx.GetObject(LayerId, _
                                                                  OpenMode.ForWrite)
                        If Tag = "LayOn" Then
                            pLayer.IsOff = False
                        ElseIf Tag = "LayOff" Then
                            pLayer.IsOff = True
                        ElseIf Tag = "LayLock" Then
                            pLayer.IsLocked = True
                        ElseIf Tag = "LayUnlock" Then
                            pLayer.IsLocked = False
                        ElseIf Tag = "LayThaw" Then
                            If TileModeState = 1 Then
                                If pLayer.IsFrozen = True Then
                                    pLayer.IsFrozen = False
                                End If
                            Else 'Layoutmode
                                VPThawLayer(Layname, False)
                            End If
                        ElseIf Tag = "LayFreeze" Then
                            If TileModeState = 1 Then
                                ' The current layer (Clayer, compared case-insensitively) cannot
                                ' be frozen, so the user gets a message and the layer stays as it
                                ' is.
                                If Clayer.ToLower() = Layname.ToLower() Then
                                    MsgBox(txFreezeCurrent, MsgBoxStyle.SystemModal)
                                ElseIf pLayer.IsFrozen = False Then
                                    pLayer.IsFrozen = True
                                End If
                            Else 'Layoutmode
                                VPThawLayer(Layname, True)
                            End If
                        ElseIf Tag = "LayPrintable" Then
                            pLayer.IsPlottable = True
                        ElseIf Tag = "LayUnprintable" Then
                            pLayer.IsPlottable = False
                        End If
                    End If

                    tx.Commit()
                End Using
                tx.Dispose()
            End Using

        Catch ex As Exception
            MsgBox("LayerOnOff: " & Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the toolbar actions when there is a pickfirst selection: collects the distinct
    ''' layers of the implied selection and then applies Tag to each one.
    ''' </summary>
    Private Sub OnOffObjectLayers(ByVal Tag As String)
        Try
            Dim actDoc As ZwSoft.ZwCAD.ApplicationServices.Document = _
            ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            Dim ed As ZwSoft.ZwCAD.EditorInput.Editor = actDoc.Editor
            Dim actDb As ZwSoft.ZwCAD.DatabaseServices.Database = actDoc.Database

            Dim PSR As PromptSelectionResult = ed.SelectImplied()
            Dim S1 As SelectionSet = Nothing
            If PSR.Status = PromptStatus.OK Then
                S1 = PSR.Value
            End If

            If S1.Count > 0 Then
                Try

                    Dim LayerNames As New List(Of String)

                    ' This transaction only reads entities, so it is disposed without a commit;
                    ' LayerOnOff then opens its own transaction for each layer.
                    Using mytransaction As ZwSoft.ZwCAD.DatabaseServices.Transaction = _
                           actDb.TransactionManager.StartTransaction()

                        For ii As Integer = 0 To S1.Count - 1
                            Dim tEntId As ZwSoft.ZwCAD.DatabaseServices.ObjectId = S1(ii).ObjectId
                            Dim tEnt As ZwSoft.ZwCAD.DatabaseServices.Entity = _
                            mytransaction.GetObject(tEntId, _
                            ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForRead)
                            ' Each layer is switched once, however many of the objects lie on it.
                            If Not LayerNames.Contains(tEnt.Layer) Then LayerNames.Add(tEnt.Layer)
                        Next
                        mytransaction.Dispose()
                    End Using

                    For Each LayerName As String In LayerNames
                        LayerOnOff(Tag, LayerName)


                    Next


                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Grid toolbar: without a pickfirst selection, the action goes to every selected cell's layer.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, _
                                       ByVal e As  _
                                        System.Windows.Forms.ToolStripItemClickedEventArgs _
                                       ) Handles ToolStrip1.ItemClicked
        Dim tag As String = e.ClickedItem.Tag
        Try
            If PickFirstSelected Then
                OnOffObjectLayers(tag)
            Else
                ' iAnz is the upper bound, so with three selected cells it is 2 and myArray holds
                ' three names.
                Dim iAnz As Integer = Me.DataGridViewLayertable.SelectedCells.Count - 1
                Dim myArray(iAnz) As String
                ' All tags are read before any layer changes, so the second loop works on a fixed
                ' list of names.
                For i As Integer = 0 To iAnz
                    Dim laytag As String = Me.DataGridViewLayertable.SelectedCells(i).Tag
                    myArray(i) = laytag
                Next
                For i As Integer = 0 To iAnz
                    Dim laytag As String = myArray(i)
                    Call LayerOnOff(tag, laytag)
                Next

                ' After thawing, a REGEN is sent so that the objects on the thawed layers are
                ' regenerated in the display.
                If tag = "LayThaw" Then
                    SendCommand("_REGEN" & vbCr)
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same as the grid toolbar, but the layer names come from the selected list rows.
    ''' </summary>
    Private Sub ToolStrip2_ItemClicked(ByVal sender As Object, _
                                       ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs _
                                       ) Handles ToolStrip2.ItemClicked
        Dim tag As String = e.ClickedItem.Tag
        Try
            If PickFirstSelected Then
                OnOffObjectLayers(tag)
            Else
                For i As Integer = 0 To Me.ListViewLayers.SelectedItems.Count - 1
                    Dim laytag As String = Me.ListViewLayers.SelectedItems(i).Tag
                    Call LayerOnOff(tag, laytag)
                Next

                If tag = "LayThaw" Then
                    SendCommand("_REGEN" & vbCr)
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clicking a column header selects that whole column; with Ctrl held, the column is added to
    ''' the existing cell selection instead of replacing it.
    ''' </summary>
    Private Sub DataGridViewLayertable_ColumnHeaderMouseClick(ByVal sender As Object,  _
    ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) _
    Handles DataGridViewLayertable.ColumnHeaderMouseClick
        Dim col As Integer = e.ColumnIndex

        If Not My.Computer.Keyboard.CtrlKeyDown Then
            ' Deselect all cells.
            For Each c As DataGridViewCell In Me.DataGridViewLayertable.SelectedCells
                c.Selected = False
            Next
        End If

        For i As Integer = 0 To Me.DataGridViewLayertable.Rows.Count - 1
            Me.DataGridViewLayertable.Rows(i).Cells(col).Selected = True
        Next
    End Sub

#End Region


    ''' <summary>
    ''' The input box is pre-filled with the current filter. An empty answer, which is also what
    ''' Cancel returns, keeps the old filter, and the layers are reloaded either way.
    ''' </summary>
    Private Sub ToolStripButtonFilter_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButtonFilter.Click
        Dim LFilter As String
        LFilter = Filterlist
        LFilter = InputBox(txFilter, txModulName, LFilter)
        If LFilter <> "" Then
            Filterlist = LFilter
        End If
        Call LoadLayers()
    End Sub


#Region "Diverses"
    Private Sub clsLayers_Leave(sender As Object, e As EventArgs) Handles Me.Leave
    End Sub

    ''' <summary>
    ''' Same key handling as the list view, without Ctrl+A.
    ''' </summary>
    Private Sub DataGridViewLayertable_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridViewLayertable.KeyDown
        If e.KeyValue = Keys.F2 Then Exit Sub ' escape from TextOverRibbonButton
        If e.KeyValue = Keys.F5 Then Call Loading() : Exit Sub
        If e.KeyValue = Keys.Delete Then Exit Sub
        If e.KeyValue = Keys.Insert Then Exit Sub
        If e.KeyValue = Keys.Enter Then Exit Sub


    End Sub

#End Region

#Region "Multileader"

    ''' <summary>
    ''' The two multileader buttons call MLeaderOnOff with True and with False.
    ''' </summary>
    Private Sub ToolStripButton22_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButton22.Click
        Call MLeaderOnOff(True)
    End Sub
    Private Sub ToolStripButton31_Click(sender As Object, e As EventArgs) _
    Handles ToolStripButton31.Click
        Call MLeaderOnOff(False)
    End Sub

#End Region

    ''' <summary>
    ''' The chosen XML path is stored under a per-user registry key before the layers are reloaded.
    ''' A cancelled dialog or a file that does not exist changes nothing.
    ''' </summary>
    Private Sub ToolStripButtonOpenXml_Click(sender As Object, e As EventArgs) Handles ToolStripButtonOpenXml.Click
        Dim XmlFileName As String = ""
        Try
            XmlFileName = OpenFile(AppPath, ".xml")
            If XmlFileName <> "" Then
                If IO.File.Exists(XmlFileName) = True Then
                    create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\clsLayers")
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\clsLayers\XmlFile", XmlFileName)
                    Call LoadLayers()
                End If
            End If
        Catch ex As Exception
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets the row's state icon from a layer record that the caller has already opened in its own
    ''' transaction. Icon 5 means on, thawed and locked; 0 means on and thawed; 1 means off and
    ''' thawed; 3 means frozen.
    ''' </summary>
    Public Sub CheckStateIconTr(Lvi As ListViewItem, La As LayerTableRecord)
        If Not Lvi Is Nothing Then
            If La.IsFrozen = False And La.IsOff = False And La.IsLocked Then
                Call ChangeStateIconLvi(Lvi, 5)
            ElseIf La.IsFrozen = False And La.IsOff = False Then
                Call ChangeStateIconLvi(Lvi, 0)
            ElseIf La.IsFrozen = False And La.IsOff = True Then
                Call ChangeStateIconLvi(Lvi, 1)
            ElseIf La.IsFrozen = True Then
                Call ChangeStateIconLvi(Lvi, 3)
            Else
                Call ChangeStateIconLvi(Lvi, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same icon mapping as CheckStateIconTr, but it looks the layer up by the row's Tag in a
    ''' read-only transaction of its own.
    ''' </summary>
    Public Sub CheckStateIcon(Lvi As ListViewItem)
        If Not Lvi Is Nothing Then

            Dim actDoc As Document = Application.DocumentManager.MdiActiveDocument
            If actDoc Is Nothing Then Exit Sub
            Dim actDb As Database = actDoc.Database
            Dim sName As String = Lvi.Tag
            Using tr As Transaction = actDb.TransactionManager.StartTransaction()
                Dim lt As LayerTable = tr.GetObject(actDb.LayerTableId, OpenMode.ForRead)
                Dim ltrid As ObjectId = lt(sName)
                Dim La As LayerTableRecord = tr.GetObject(ltrid, OpenMode.ForRead)
                If La.IsFrozen = False And La.IsOff = False And La.IsLocked Then
                    Call ChangeStateIconLvi(Lvi, 5)
                ElseIf La.IsFrozen = False And La.IsOff = False Then
                    Call ChangeStateIconLvi(Lvi, 0)
                ElseIf La.IsFrozen = False And La.IsOff = True Then
                    Call ChangeStateIconLvi(Lvi, 1)
                ElseIf La.IsFrozen = True Then
                    Call ChangeStateIconLvi(Lvi, 3)
                Else
                    Call ChangeStateIconLvi(Lvi, 0)
                End If
                tr.Dispose()
            End Using

        End If
    End Sub

End Class
