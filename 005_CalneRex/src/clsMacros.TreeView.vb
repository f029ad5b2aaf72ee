' Drives the macro manager panel's interactive parts: a category tree whose node Tag holds
' "category|subcategory", a macro list, a data grid, two combo boxes and an image preview.
' Selecting a tree node reloads the list, and dropping a list item on a node moves that macro to
' the node's subcategory in the tbMacro table of dsMacro. Grid, text box and drag edits change
' dsMacro in memory, and SaveXML then writes the whole DataSet with its schema to dbMacPath. The
' flags OnWorking, isDragging and AllLoaded stop handlers from saving or dragging at the wrong
' moment. Combo choices are stored as IDs under the current-user registry key.
Imports System.IO
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Math
Imports System.Data.OleDb

Partial Public Class clsMacros
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Takes no arguments, matching cev_DrawingChanged below, which raises DwgChanged without
    ''' passing on the ZWCAD event data.
    ''' </summary>
    Public Delegate Sub DwgChangedEventHandler()

    ''' <summary>
    ''' Category lookup table. ComboBox1_SelectedIndexChanged reads column 1 of its first table as
    ''' the display text and column 0 as the ID.
    ''' </summary>
    Private m_dts_Category As DataSet

    Dim Node As String
    Dim File1 As String

    ''' <summary>
    ''' Target file for SaveXML, which overwrites it with all of dsMacro after each edit.
    ''' </summary>
    Private dbMacPath As String

    ''' <summary>
    ''' Node painted light gray so the current selection stays visible. AfterSelect clears the
    ''' previous node before marking the new one, so only one node is gray.
    ''' </summary>
    Private GreyNode As TreeNode

    ''' <summary>
    ''' The splitter handlers save window settings only while this is True, so splitter moves before
    ''' it is set are not stored.
    ''' </summary>
    Public AllLoaded As Boolean
    ''' <summary>
    ''' True while the grid delete runs. DataGridView1_LostFocus skips its save then, so the delete
    ''' saves once at its end.
    ''' </summary>
    Dim OnWorking As Boolean

    ''' <summary>
    ''' Stops PictureBox1_MouseMove from starting a second drag while one is running. It is reset in
    ''' the Finally block.
    ''' </summary>
    Dim isDragging As Boolean

    ''' <summary>
    ''' Title for the file dialog. ToolStripButtonAddFile_Click also passes it as OpenFile's second
    ''' argument.
    ''' </summary>
    Dim txNewTitle As String = "Datei wählen"
    ''' <summary>
    ''' Shown when both grid save attempts fail.
    ''' </summary>
    Dim txDatabaseSlow As String = "Die Makro-Datenbank reagiert nicht schnell genug. Bitte nochmals versuchen."
    Friend WithEvents btnDrag As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnExecute As System.Windows.Forms.ToolStripButton
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' For a Tag like "12|3", Mid before the bar gives Category 12 and Mid after it gives
    ''' SubCategory 3, so LoadListView(12, node, 3) runs.
    ''' </summary>
    Private Sub TreeView_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterSelect

        ListView_Dataclear()

        If TreeView.SelectedNode.Tag IsNot Nothing And InStr(TreeView.SelectedNode.Tag, "|") > 0 Then
            Dim Category As Long
            Dim SubCategory As Long
            Category = CLng(Mid(TreeView.SelectedNode.Tag, 1, InStr(TreeView.SelectedNode.Tag, "|") - 1))
            SubCategory = CLng(Mid(TreeView.SelectedNode.Tag, InStr(TreeView.SelectedNode.Tag, "|") + 1))
            LoadListView(Category, TreeView.SelectedNode, SubCategory)
        Else

        End If
        ' A node whose Tag has no bar loads the list with category and subcategory 0.
        If InStr(TreeView.SelectedNode.Tag, "|") = 0 Then
            LoadListView(0, TreeView.SelectedNode, 0)
        End If

        ' Resets the previous highlight before e.Node takes the gray color.
        If GreyNode IsNot Nothing Then
            Try
                GreyNode.BackColor = Color.Transparent
            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            End Try
        End If

        GreyNode = e.Node
        GreyNode.BackColor = Color.LightGray
    End Sub

    ''' <summary>
    ''' Maps the drop point from screen to client coordinates to find the target node. Only a
    ''' ListViewItem dropped on a node whose Tag holds a bar moves a macro. The row is found by the
    ''' item's Tag as MacroID, and the subcategory comes from SelectedNode, which DragOver sets to
    ''' the node under the pointer.
    ''' </summary>
    Private Sub TreeView_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles TreeView.DragDrop
        Dim DragListViewItem As ListViewItem = Nothing
        Dim treeView_par As TreeView
        treeView_par = DirectCast(sender, TreeView)
        Dim loc As Point = treeView_par.PointToClient(New Point(e.X, e.Y))
        Dim dest As TreeNode = (DirectCast(sender, TreeView)).GetNodeAt(loc)
        If dest Is Nothing Then Exit Sub
        If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem", False) Then
            DragListViewItem = e.Data.GetData("System.Windows.Forms.ListViewItem")
            If InStr(dest.Tag, "|") > 0 Then
                Dim SubCategory As Integer
                SubCategory = CLng(Mid(TreeView.SelectedNode.Tag, InStr(TreeView.SelectedNode.Tag, "|") + 1))

                Dim dataRows As DataRow()
                dataRows = dsMacro.Tables("tbMacro").Select("MacroID=" & DragListViewItem.Tag)
                dataRows(0).Item("SubcategoryID") = SubCategory
                SaveXML()
            End If

        End If
        TreeView.Refresh()
        ListView.Refresh()
        ' Clearing the selection before assigning dest makes AfterSelect fire even when DragOver
        ' has already selected dest, so the list reloads after the move.
        TreeView.SelectedNode = Nothing
        TreeView.SelectedNode = dest

        dest.EnsureVisible()
    End Sub

    Private Sub TreeView_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles TreeView.DragEnter
        ' Accepts a move anywhere over the tree. DragDrop decides whether anything changes.
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' While hovering, expands the node so its children can be reached and selects it. Each
    ''' selection runs AfterSelect and reloads the list.
    ''' </summary>
    Private Sub TreeView_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles TreeView.DragOver
        e.Effect = DragDropEffects.Move
        ' check that there's a node at the mouse location
        Dim target As Point = (DirectCast(sender, TreeView)).PointToClient(New Point(e.X, e.Y))
        Dim dest As TreeNode = (DirectCast(sender, TreeView)).GetNodeAt(target)
        If dest IsNot Nothing Then
            ' make sure we expand a collapsed node so we can drag to its children if necessary
            dest.Expand()
            TreeView.SelectedNode = dest
        End If
    End Sub

    ''' <summary>
    ''' F2 turns on label editing and starts editing the selected node. Delete hands over to
    ''' TreeNode_Delete.
    ''' </summary>
    Private Sub TreeView_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TreeView.KeyUp
        Dim oNode As TreeNode = TreeView.SelectedNode

        '--- Rename Node
        If e.KeyValue = Keys.F2 Then
            TreeView.LabelEdit = True
            oNode.BeginEdit()
        End If

        '--- Delete Node
        If e.KeyValue = Keys.Delete Then
            TreeNode_Delete()
        End If

    End Sub

    ''' <summary>
    ''' Marks the selected node gray again when focus moves to another control, so the user still
    ''' sees which category is shown.
    ''' </summary>
    Private Sub TreeView_LostFocus(sender As Object, e As System.EventArgs) Handles TreeView.LostFocus
        If TreeView.SelectedNode IsNot Nothing Then
            GreyNode = TreeView.SelectedNode
            GreyNode.BackColor = Color.LightGray
        End If

    End Sub


    Private Sub TreeView_MouseClick(sender As Object, e As MouseEventArgs) Handles TreeView.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' MousePosition is in screen coordinates, which is what ContextMenuStrip.Show expects
            ' here.
            ContextMenuStrip1.Show(MousePosition)
        End If
    End Sub
    ''' <summary>
    ''' Ending a cell edit goes through the LostFocus handler, so each committed cell is written to
    ''' the file.
    ''' </summary>
    Private Sub DataGridView1_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
        DataGridView1_LostFocus(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Leaving a cell saves too, covering moves between cells without the grid losing focus.
    ''' </summary>
    Private Sub DataGridView1_CellLeave(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellLeave
        DataGridView1_LostFocus(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Commits and saves grid changes unless a delete is running. If the first save throws it
    ''' retries once, and only a second failure shows txDatabaseSlow.
    ''' </summary>
    Private Sub DataGridView1_LostFocus(sender As Object, e As EventArgs) Handles DataGridView1.LostFocus
        If OnWorking = False Then
            Try
                DataGridView1.Update()
                SaveXML()
            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                Try
                    DataGridView1.Update()
                    SaveXML()
                Catch ex1 As ZwSoft.ZwCAD.Runtime.Exception
                    MsgBox(txDatabaseSlow, MsgBoxStyle.SystemModal, txMacroManager)
                End Try
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Attaches to the running ZWCAD instance by its ProgID and activates the active drawing, so
    ''' keyboard focus returns to the CAD window.
    ''' </summary>
    Private Sub FocusToAcad()
        Dim xAKAD As ZWCAD.ZcadApplication = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
        xAKAD.ActiveDocument.Activate()
    End Sub

    Private Sub btnGridviewAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnGridviewAdd.Click
        AddRecord()
    End Sub

    ''' <summary>
    ''' Reads the ID from the first cell of each selected row into a list before any DeleteRecord
    ''' call. The reading loop is done before records are removed, and one save follows all
    ''' deletions.
    ''' </summary>
    Private Sub btnGridViewDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnGridViewDelete.Click
        If DataGridView1.SelectedRows.Count > 0 Then
            Try
                OnWorking = True
                Dim index As Integer
                Dim DeleteRowID As Integer
                Dim arrlist As ArrayList
                arrlist = New ArrayList
                For index = 0 To DataGridView1.SelectedRows.Count - 1 Step 1
                    DeleteRowID = CInt(DataGridView1.SelectedRows.Item(index).Cells.Item(0).Value)
                    arrlist.Add(DeleteRowID)
                Next

                For i = 0 To arrlist.Count() - 1 Step 1
                    DeleteRecord(arrlist(i))
                Next

                DataGridView1.Update()
                SaveXML()
            Catch ex As ZwSoft.ZwCAD.Runtime.Exception

            Finally
                OnWorking = False
            End Try
        End If
    End Sub

    Private Sub SaveXML()
        Try
            ' Writes the whole DataSet with its schema so the file can be read back with the same
            ' column types.
            dsMacro.WriteXml(dbMacPath, XmlWriteMode.WriteSchema)
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        End Try

    End Sub

    ''' <summary>
    ''' A docked palette keeps focus while the drop-down list is open. The flag is not touched when
    ''' the palette floats (DockSides.None).
    ''' </summary>
    Private Sub ComboBox1_DropDown(sender As Object, e As System.EventArgs) Handles ComboBox1.DropDown
        If Not basInit.psMacro.Dock.Equals(ZwSoft.ZwCAD.Windows.DockSides.None) Then
            basInit.psMacro.KeepFocus = True
        End If
    End Sub

    ''' <summary>
    ''' Gives focus handling back to the palette once the list closes.
    ''' </summary>
    Private Sub ComboBox1_DropDownClosed(sender As Object, e As System.EventArgs) Handles ComboBox1.DropDownClosed
        If Not basInit.psMacro.Dock.Equals(ZwSoft.ZwCAD.Windows.DockSides.None) Then
            basInit.psMacro.KeepFocus = False
        End If
    End Sub

    ''' <summary>
    ''' Finds the row whose column 1 equals the selected text. Its column 0 becomes Category, which
    ''' is stored in the registry. Fill_SubCategory then refills the subcategories, and SubCategory
    ''' is stored as well. Example: row (7, "Doors") with "Doors" selected stores Category "7". The
    ''' loop checks every row, so with duplicate names the last match is what remains stored.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If m_dts_Category Is Nothing = False Then


            If (m_dts_Category.Tables(0).Rows.Count > 0) Then
                For i As Long = 0 To m_dts_Category.Tables(0).Rows.Count - 1 Step 1
                    Debug.Print(CStr(m_dts_Category.Tables(0).Rows(i).Item(1)))
                    If m_dts_Category.Tables(0).Rows(i).Item(1) = ComboBox1.SelectedItem Then
                        Category = m_dts_Category.Tables(0).Rows(i).Item(0).ToString
                        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category", Category)
                        Fill_SubCategory(Category, SubCategory)
                        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory", SubCategory)
                    End If
                Next
            End If
        End If
    End Sub
    Private Sub ComboBox2_DropDown(sender As Object, e As System.EventArgs) Handles ComboBox2.DropDown
        If Not basInit.psMacro.Dock.Equals(ZwSoft.ZwCAD.Windows.DockSides.None) Then
            basInit.psMacro.KeepFocus = True
        End If
    End Sub

    Private Sub ComboBox2_DropDownClosed(sender As Object, e As System.EventArgs) Handles ComboBox2.DropDownClosed
        If Not basInit.psMacro.Dock.Equals(ZwSoft.ZwCAD.Windows.DockSides.None) Then
            basInit.psMacro.KeepFocus = False
        End If
    End Sub
    ''' <summary>
    ''' Same lookup against the subcategory table, but only the SubCategory registry value is
    ''' written.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        If m_dts_SubCategory Is Nothing = False Then


            If (m_dts_SubCategory.Tables(0).Rows.Count > 0) Then
                For i As Long = 0 To m_dts_SubCategory.Tables(0).Rows.Count - 1 Step 1
                    If m_dts_SubCategory.Tables(0).Rows(i).Item(1) = ComboBox2.SelectedItem Then
                        SubCategory = m_dts_SubCategory.Tables(0).Rows(i).Item(0).ToString
                        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory", SubCategory)

                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the ZWCAD open-file dialog with Dwg as the file type. It returns the chosen path, or
    ''' "" when no file is chosen, and callers test for "".
    ''' </summary>
    Private Function OpenFile(Dwg As String, Txt As String) As String

        Dim mFileDlg As New ZwSoft.ZwCAD.Windows.OpenFileDialog(txNewTitle, "", Dwg, Txt, 256)
        mFileDlg.ShowDialog()
        If mFileDlg.Filename <> "" Then
            Return mFileDlg.Filename
        Else
            Return ""
        End If
    End Function


    Private Sub ToolStripButtonAddFile_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonAddFile.Click
        ' A cancelled dialog gives "", so AddFile is called only for a chosen drawing.
        Dim ImagePfad As String = OpenFile("dwg", txNewTitle)
        If Not ImagePfad = "" Then
            AddFile(ImagePfad)
        End If
    End Sub

    ''' <summary>
    ''' Shows frmRubberRectangle modally and turns the picked rectangle's edges into a size.
    ''' Example: Left 100, Top 50, Right 400, Bottom 250 gives a 300 by 200 capture at (100, 50).
    ''' The result is Nothing when no rectangle was picked or the capture failed.
    ''' </summary>
    Private Function GetImageFromScreen() As Bitmap

        Dim mReturnBitmap As Bitmap = Nothing

        Try
            Using imageSelect As New frmRubberRectangle
                imageSelect.ShowDialog()
                If IsNothing(imageSelect._Rectangle) Then
                    imageSelect.Dispose()
                Else
                    Dim mRectangle As Rectangle = imageSelect._Rectangle
                    imageSelect.Dispose()

                    mReturnBitmap = CreateScreenshot(mRectangle.Left, mRectangle.Top, mRectangle.Right - mRectangle.Left, mRectangle.Bottom - mRectangle.Top)

                    mRectangle = Nothing
                End If

            End Using

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox("ErrorCreatingScreenshot: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
        End Try

        Return mReturnBitmap

    End Function


    ''' <summary>
    ''' Math.Abs keeps the bitmap size positive even if the width or height comes in negative. The
    ''' screen area starting at (left, top) is copied to the bitmap's origin, and the caller owns
    ''' the returned bitmap.
    ''' </summary>
    Private Function CreateScreenshot(ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer) As Bitmap
        Try
            Dim screenshot As New Bitmap(Math.Abs(width), Math.Abs(height))

            Using g As Graphics = Graphics.FromImage(screenshot)
                g.CopyFromScreen(left, top, 0, 0, screenshot.Size)
                g.Dispose()
            End Using

            Return screenshot
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' The captured bitmap is disposed once AddPicture and RefreshList have returned.
    ''' </summary>
    Private Sub ToolStripButtonAddImage_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonAddImage.Click

        Dim mCachedBitmap As Bitmap = GetImageFromScreen()

        If Not IsNothing(mCachedBitmap) Then
            AddPicture(mCachedBitmap)
            RefreshList()
            mCachedBitmap.Dispose()
        End If
    End Sub

    Private Sub ToolStripButtonOpenImage_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonOpenImage.Click
        Dim ImagePfad As String = OpenFile("bmp; jpg; png", "")
        Dim mCachedBitmap As Bitmap
        ' A cancelled dialog returns "", which File.Exists rejects, so nothing is loaded.
        If File.Exists(ImagePfad) Then
            mCachedBitmap = New Bitmap(ImagePfad)
            AddPicture(mCachedBitmap)
            RefreshList()
            mCachedBitmap.Dispose()
        End If
    End Sub

    Private Sub ToolStripButtonDeleteImage_Click(sender As Object, e As System.EventArgs) Handles ToolStripButtonDeleteImage.Click
        DeletePicture()
        RefreshList()
    End Sub
    ''' <summary>
    ''' Reselects the current list item and runs ListView_Click so its details and picture are shown
    ''' again after an image change. A selected item must exist, because SelectedItems(0) is read
    ''' first.
    ''' </summary>
    Private Sub RefreshList()
        Dim ListItem As ListViewItem = ListView.SelectedItems(0)
        ListView.SelectedItems.Clear()
        ListItem.Selected = True
        ListView_Click(Nothing, Nothing)
    End Sub
    Private Sub ToolStripButtonScale1_Click(sender As Object, e As EventArgs) Handles ToolStripButtonScale1.Click
        ' Shows the image at its own size, centered, without scaling.
        PictureBox1.SizeMode = PictureBoxSizeMode.CenterImage
    End Sub

    Private Sub ToolStripButtonZoom_Click(sender As Object, e As EventArgs) Handles ToolStripButtonZoom.Click
        ' Scales the image to fit the box while keeping its aspect ratio.
        PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
    End Sub

    ''' <summary>
    ''' Saves the splitter position only after loading has finished.
    ''' </summary>
    Private Sub SplitContainer1_SplitterMoved(sender As Object, e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        If AllLoaded = True Then
            SaveWinSettings()
        End If
    End Sub

    Private Sub SplitContainer2_SplitterMoved(sender As Object, e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer2.SplitterMoved
        If AllLoaded = True Then
            SaveWinSettings()
        End If
    End Sub

    Private Sub ToolStripButtonReadFromDwg_Click(sender As Object, e As System.EventArgs) Handles ToolStripButtonReadFromDwg.Click
        AddMacroFromDwg()
    End Sub

    ''' <summary>
    ''' An empty argument keeps the list's current text, and a non-empty one overwrites the list
    ''' cell. Both values are then written to the tbMacro row with the MacroID from sub-item 2, and
    ''' the file is saved. Example: the description box loses focus with "Door", so Name keeps
    ''' sub-item 0's text and Description becomes "Door".
    ''' </summary>
    Private Sub ListView_dbUpdate(Optional Filename As String = "", Optional Description As String = "")
        If ListView.SelectedItems.Count > 0 Then
            If Filename = "" Then
                Filename = ListView.SelectedItems(0).SubItems(0).Text
            Else
                ListView.SelectedItems(0).SubItems(0).Text = Filename
            End If
            If Description = "" Then
                Description = ListView.SelectedItems(0).SubItems(1).Text
            Else
                ListView.SelectedItems(0).SubItems(1).Text = Description
            End If
            ' Convert.ToInt16 limits IDs to 32767; a larger ID throws OverflowException.
            Dim MacroID As Integer = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)

            Dim dataRows As DataRow()
            dataRows = dsMacro.Tables("tbMacro").Select("MacroID=" & MacroID)
            dataRows(0).Item("Name") = Filename
            dataRows(0).Item("Description") = Description
            SaveXML()
        End If
    End Sub

    Private Sub txtBBezeichnung_LostFocus(sender As Object, e As System.EventArgs) Handles txtBBezeichnung.LostFocus
        ListView_dbUpdate(, txtBBezeichnung.Text)
    End Sub

    Private Sub txtBDatei_LostFocus(sender As Object, e As System.EventArgs) Handles txtBDatei.LostFocus
        ListView_dbUpdate(txtBDatei.Text)
    End Sub

    Private Sub txtBDatei_TextChanged(sender As Object, e As System.EventArgs) Handles txtBDatei.TextChanged
        ' Cuts the text to 50 characters and warns. Setting Text raises TextChanged again, but the
        ' length is then 50, so it does not repeat.
        If txtBDatei.Text.Length > 50 Then
            Dim restr As String = Mid(txtBDatei.Text, 1, 50)
            txtBDatei.Text = restr
            MsgBox(txTooLong, vbOKOnly + vbSystemModal, txMacroManager)
            txtBDatei.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Starts one drag per left-button press when a macro is selected. For a macro of Type 1,
    ''' CreateMacro builds the macro first into File1, and an empty result ends the drag. The
    ''' Finally block restores the buttons, File1, the cursor and isDragging on every path,
    ''' including Exit Sub and exceptions.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove

        If Control.MouseButtons = MouseButtons.Left Then
            If (ListView.SelectedItems.Count > 0) And (isDragging = False) Then
                Try
                    isDragging = True

                    Cursor = Cursors.Hand

                    Try
                        ' Attaches to the running ZWCAD instance before the macro is built or
                        ' dragged.
                        AutoCAD = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
                    Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                    End Try

                    Dim MacroID As Integer = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)

                    Dim dataRows As DataRow()
                    dataRows = dsMacro.Tables("tbMacro").Select("MacroID=" & MacroID)
                    Dim iType As Integer = dataRows(0)("Type")

                    '-----look wether is dynamic macro---------------
                    If iType = 1 Then
                        File1 = CreateMacro(AutoCAD, MacroID)
                        If File1 = "" Then
                            Exit Sub
                        End If
                    End If
                    '----------------------------------------

                    btnExecute.Visible = False
                    ' Shows the drag button in place of the execute button while ExecuteDrag runs.
                    btnDrag.Visible = True
                    ExecuteDrag()

                Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                Finally
                    btnExecute.Visible = True
                    btnDrag.Visible = False

                    File1 = ""
                    Cursor = Cursors.Default

                    isDragging = False
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the ZWCAD DrawingChanged notification on as this control's DwgChanged event.
    ''' </summary>
    Private Sub cev_DrawingChanged(sender As Object, e As ZwSoft.ZwCAD.ApplicationServices.DocumentCollectionEventArgs) Handles cev.DrawingChanged
        RaiseEvent DwgChanged()
    End Sub
End Class
