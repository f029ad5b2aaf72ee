' Runs, drags and edits the macros listed in ListView, driving a running CAD application reached
' through COM as "GCAD.Application". Each action reads the MacroID from the selected item, finds
' its row in dsMacro's tbMacro table, and branches on the row's Type and file extension. Type 1
' macros are built by CreateMacro into File1 and run as scripts. Other .scr files run through
' SCRIPT, and any other file goes through an AutoLISP load. When no CAD instance is running,
' ExecuteMacro swaps btnExecute for btnDrag, and btnDrag_MouseMove/ExecuteDrag hand the file over
' by drag-and-drop instead. Splitter and folder-panel layout is kept under
' HKCU\Software\CALDATEC\Macros, and tree renames are written back to the category tables and
' saved with SaveXML.
Imports System.Math
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Data
Imports System.IO

Partial Public Class clsMacros
    Inherits System.Windows.Forms.UserControl

#Region "Form-layout"


    ''' <summary>
    ''' Runs the selected macro in the running CAD instance, or prepares a drag when none is
    ''' running. File1 and DwgFiles are shared with ExecuteDrag, which relies on what the fallback
    ''' branch leaves in them.
    ''' </summary>
    Private Sub ExecuteMacro()

        Dim i, MacroID, MacroType As Integer
        Dim MacroName, MacType As String
        Dim MainRow() As DataRow
        Dim lDwgs As Integer
        Dim Para(2)
        Dim Picture1 As Boolean


        ' Picture1 serves only as a scratch Boolean, reassigned for each test in this method.
        Picture1 = ListView.SelectedItems.Count > 0

        If Picture1 Then
            ' Column 2 of the item holds the MacroID as text. Convert.ToInt16 throws for IDs above
            ' 32767, and MainRow(0) throws if no tbMacro row matches.
            MacroID = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)
            MainRow = dsMacro.Tables("tbMacro").Select("MacroID=" & MacroID)
            MacroType = MainRow(0).Item("Type")
            MacType = "0"
            lDwgs = 0

            ' Both are cleared before each run. DwgFiles is left with one element, so the cleanup
            ' loops, which stop at Length - 2, visit nothing unless CreateMacro enlarges the
            ' array.
            File1 = ""
            ReDim DwgFiles(0)

            Try
                ' GetObject with an empty path attaches to an already running instance and throws
                ' if there is none. That failure is the only route into the drag fallback below.
                AutoCAD = GetObject(, "GCAD.Application")
            Catch ex1 As System.Exception
                Me.Cursor = Cursors.WaitCursor
                ' Without CAD, a type 1 macro is still generated, with Nothing in place of the
                ' application, so ExecuteDrag has a file in File1 to drag. For other types File1
                ' stays empty and ExecuteDrag drags the macro file itself.
                If MacroType = 1 Then
                    File1 = CreateMacro(Nothing, MacroID)
                    ' An empty path from CreateMacro means generation failed. The buttons are left
                    ' unchanged, so no drag is offered.
                    If File1 = "" Then Me.Cursor = Cursors.Default : Exit Sub
                End If

                ' From here on, executing means dragging. btnDrag_MouseMove restores btnExecute
                ' once the drag ends.
                btnExecute.Visible = False
                btnDrag.Visible = True
                Me.Cursor = Cursors.Default
                Exit Sub

            End Try

            MacroName = FileMacPath & MainRow(0).Item("Filename")

            ' Mid is 1-based, so starting at Length - 2 yields the last three characters. For
            ' "C:\m\a.scr" (length 10), it reads characters 8 to 10, which is "scr". Only the
            ' spellings "scr" and "SCR" are tested, so "Scr" falls through to the load branch.
            Dim MacroExtension As String = Mid(MacroName, MacroName.Length - 2, MacroName.Length)
            Picture1 = MacroType = 1
            If Picture1 Then
                Dim errCreate As GrxCAD.Runtime.Exception

                Try
                    ' With CAD available, the generated file is built against the live application
                    ' object.
                    File1 = CreateMacro(AutoCAD, MacroID)
                Catch ex As GrxCAD.Runtime.Exception
                    errCreate = ex
                    MsgBox(txMacroError, MsgBoxStyle.SystemModal, txMacroManager)
                End Try

                ' An empty File1 ends the run quietly; any exception was already reported just
                ' above.
                Picture1 = File1 = ""
                If Picture1 Then Exit Sub

                Dim err1 As GrxCAD.Runtime.Exception

                Try
                    ' FILEDIA 0 makes SCRIPT read the file name from the command line rather than
                    ' open a file dialog, and it is set back to 1 afterwards. The quotes keep
                    ' paths containing spaces intact.
                    AutoCAD.ActiveDocument.SetVariable("FILEDIA", 0)
                    AutoCAD.ActiveDocument.SendCommand("SCRIPT" & vbCr & """" & File1 & """" & vbCr)
                    AutoCAD.ActiveDocument.SetVariable("FILEDIA", 1)

                    ' Removes the drawing files that CreateMacro listed in DwgFiles, skipping any
                    ' that no longer exist.
                    For i = 0 To DwgFiles.Length - 2
                        Picture1 = System.IO.File.Exists(DwgFiles(i))
                        If Picture1 Then System.IO.File.Delete(DwgFiles(i))
                    Next

                Catch ex As GrxCAD.Runtime.Exception
                    err1 = ex
                    MsgBox(txMacroError, MsgBoxStyle.SystemModal, txMacroManager)
                End Try

                ReDim DwgFiles(0)
            Else
                Picture1 = MacroExtension = "scr" Or MacroExtension = "SCR"
                If Picture1 Then
                    Dim err2 As GrxCAD.Runtime.Exception

                    Try
                        AutoCAD.ActiveDocument.SetVariable("FILEDIA", 0)
                        AutoCAD.ActiveDocument.SendCommand("SCRIPT" & vbCr & """" & MacroName & """" & vbCr)
                        AutoCAD.ActiveDocument.SetVariable("FILEDIA", 1)
                    Catch ex As GrxCAD.Runtime.Exception
                        err2 = ex
                        MsgBox(txScriptExecuteError, MsgBoxStyle.SystemModal, txMacroManager)
                    End Try
                Else
                    ' Backslashes are doubled because AutoLISP treats a backslash inside a string
                    ' literal as an escape character.
                    Dim MacroNamelist As String = MacroName.Replace("\", "\\")
                    Dim err3 As GrxCAD.Runtime.Exception

                    Try
                        ' Any extension other than scr, such as a LISP or FAS file, is loaded by
                        ' sending a (load "...") expression to the command line.
                        AutoCAD.ActiveDocument.SendCommand("(load """ & MacroNamelist & """)" & vbCr)
                    Catch ex As GrxCAD.Runtime.Exception
                        err3 = ex
                        MsgBox(txListExecuteError, MsgBoxStyle.SystemModal, txMacroManager)
                    End Try
                End If
            End If

        Else
            MsgBox(txSelectMacro, MsgBoxStyle.Critical, txMacroManager)
        End If
    End Sub

    ''' <summary>
    ''' Starts the drag only while the left button is held as the pointer moves over btnDrag.
    ''' DoDragDrop inside ExecuteDrag blocks until the drop or cancel. After that the Execute button
    ''' returns and File1 is cleared, so the next drag cannot reuse a stale generated file.
    ''' </summary>
    Private Sub btnDrag_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)

        If Control.MouseButtons = MouseButtons.Left Then
            ExecuteDrag()
            btnExecute.Visible = True
            btnDrag.Visible = False
            File1 = ""
        End If

    End Sub

    ''' <summary>
    ''' Drag counterpart of ExecuteMacro. It offers either the generated type 1 file from File1 or a
    ''' .scr macro file as a file drop, for the user to drop onto the CAD window.
    ''' </summary>
    Private Sub ExecuteDrag()

        Dim i, MacroID, MacroType As Integer
        Dim MacroName As String
        Dim MainRow() As DataRow

        If ListView.SelectedItems.Count = 0 Then Return
        MacroID = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)
        MainRow = dsMacro.Tables("tbMacro").Select("MacroID=" & MacroID)
        MacroType = MainRow(0).Item("Type")

        MacroName = FileMacPath & MainRow(0).Item("Filename")

        Dim MacroExtension As String = Mid(MacroName, MacroName.Length - 2, MacroName.Length)

        ' File1 is only filled by ExecuteMacro's fallback when no CAD instance is running. Without
        ' it a type 1 macro has nothing to drag.
        If MacroType = 1 And File1 = "" Then Exit Sub

        If MacroType = 1 Then
            ' DataFormats.FileDrop expects an array of full paths, here holding a single file.
            Dim droppedFiles As String() = New String() {File1}

            Dim dataObj As New Windows.Forms.DataObject()

            FocusToAcad()

            'Describing that we want to export in DataObject as file(s)
            dataObj.SetData(System.Windows.Forms.DataFormats.FileDrop, droppedFiles)

            ' The DwgFiles cleanup runs only after DoDragDrop returns, meaning after the target
            ' has accepted the drop or the drag was cancelled.
            DoDragDrop(dataObj, DragDropEffects.Move)
            For i = 0 To DwgFiles.Length - 2
                If System.IO.File.Exists(DwgFiles(i)) Then System.IO.File.Delete(DwgFiles(i))
            Next i
            ReDim DwgFiles(0)
        Else
            If MacroExtension = "scr" Or MacroExtension = "SCR" Then
                Dim droppedFiles As String() = New String() {MacroName}

                Dim dataObj As New Windows.Forms.DataObject()

                FocusToAcad()

                'Describing that we want to export in DataObject as file(s)
                dataObj.SetData(System.Windows.Forms.DataFormats.FileDrop, droppedFiles)

                DoDragDrop(dataObj, DragDropEffects.Move)

            Else
                ' Only scripts can be dropped, so non-type-1 macros with other extensions are
                ' refused.
                MsgBox(txFiletypeAcad, MsgBoxStyle.Critical, txMacroManager)

            End If
        End If


    End Sub



    ''' <summary>
    ''' Writes a renamed tree node back to the dataset. Tags holding "|" belong to subcategories,
    ''' and the part after the bar is the SubcategoryID; for Tag "3|17", InStr returns 2 and Mid
    ''' from 3 gives 17. Any other tag is a CategoryID. Callers pass the new name because, during
    ''' AfterLabelEdit, the node's Text still holds the old label.
    ''' </summary>
    Private Sub dbUpdateTreeview(Optional ByVal Name As String = "")

        Dim SubCatID, CatID As Integer

        If Name = "" Then Name = TreeView.SelectedNode.Text

        If InStr(TreeView.SelectedNode.Tag, "|") > 0 Then
            SubCatID = CLng(Mid(TreeView.SelectedNode.Tag, InStr(TreeView.SelectedNode.Tag, "|") + 1))
            Dim SubCatRow() As DataRow = dsMacro.Tables("tbSubCategory").Select("SubcategoryID=" & SubCatID)
            SubCatRow(0).Item("SubcategoryName") = Name
            SaveXML()
        Else
            CatID = Convert.ToInt16(TreeView.SelectedNode.Tag)
            Dim CatRow() As DataRow = dsMacro.Tables("tbCategory").Select("CategoryID=" & CatID)
            CatRow(0).Item("CategoryName") = Name
            SaveXML()
        End If

    End Sub

    ''' <summary>
    ''' Restores layout from the registry. A Folders value of "1" shows the tree panel and restores
    ''' its width. Any other value, including a missing one, collapses it.
    ''' </summary>
    Public Sub ReloadWinSettings()


        Dim err As GrxCAD.Runtime.Exception

        Dim Value As String

        Value = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\Folders")
        If Value = "1" Then
            SplitContainer1.Panel1Collapsed = False
            FoldersToolStripButton.Checked = True
            SplitContainer1.SplitterDistance = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\TreeviewSize")
        Else
            SplitContainer1.Panel1Collapsed = True
            FoldersToolStripButton.Checked = False

        End If
        Try
            ' A missing ListviewSize falls back to 200. A value that fails to convert, or that the
            ' splitter rejects, is caught by the System.Exception handler and ignored, leaving the
            ' current distance.
            Value = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\ListviewSize")
            Dim lvs As Integer = 200
            If Not Value = "" Then lvs = Convert.ToInt32(Value)
            SplitContainer2.SplitterDistance = lvs
        Catch ex As GrxCAD.Runtime.Exception
            err = ex
        Catch ex As System.Exception
        End Try

        ' Fixed widths for eleven columns. DataGridView1 must already have at least eleven
        ' columns, or the indexer throws.
        With DataGridView1
            .Columns(0).Width = 50
            .Columns(1).Width = 50
            .Columns(2).Width = 50
            .Columns(3).Width = 120
            .Columns(4).Width = 50
            .Columns(5).Width = 50
            .Columns(6).Width = 50
            .Columns(7).Width = 50
            .Columns(8).Width = 50
            .Columns(9).Width = 100
            .Columns(10).Width = 50
        End With

    End Sub

    ''' <summary>
    ''' Saves the layout that ReloadWinSettings reads back: the selected node's Tag, the folder
    ''' panel state as "0" or "1", and both splitter distances as strings.
    ''' </summary>
    Private Sub SaveWinSettings()

        Dim macrosKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Macros")
        ' Creates the key when it is missing so the value writes below have a parent. When it
        ' exists, the handle opened only for this check is closed.
        If IsNothing(macrosKey) Then create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros") Else macrosKey.Close()
        If Not TreeView.SelectedNode Is Nothing Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\Node", TreeView.SelectedNode.Tag)
        If FoldersToolStripButton.Checked = False Then
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\Folders", "0")
        Else
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\Folders", "1")
        End If

        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\TreeviewSize", SplitContainer1.SplitterDistance.ToString)
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\ListviewSize", SplitContainer2.SplitterDistance.ToString)

    End Sub

    ''' <summary>
    ''' CheckBoxFolder holds the state. The toolbar button mirrors it, and the tree panel is
    ''' collapsed whenever it is unchecked.
    ''' </summary>
    Private Sub ToggleFoldersVisible()

        CheckBoxFolder.Checked = Not CheckBoxFolder.Checked
        FoldersToolStripButton.Checked = CheckBoxFolder.Checked

        SplitContainer1.Panel1Collapsed = Not CheckBoxFolder.Checked

    End Sub
#End Region


#Region "Toolstrip"
    Private Sub FoldersToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ToggleFoldersVisible()

    End Sub

    Private Sub ListToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        SetView(System.Windows.Forms.View.List)

    End Sub

    Private Sub DetailsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        SetView(System.Windows.Forms.View.Details)

    End Sub

    Private Sub LargeIconsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        SetView(System.Windows.Forms.View.LargeIcon)

    End Sub

    Private Sub SmallIconsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        SetView(System.Windows.Forms.View.SmallIcon)

    End Sub

    Private Sub TileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        SetView(System.Windows.Forms.View.Tile)

    End Sub

#End Region

#Region "Buttons"

    Private Sub btnNewCategory_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        AddCategory()

    End Sub


    Private Sub btnNewFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        AddFolder()

    End Sub

    Private Sub btnNewDoc_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        AddDocument("")

    End Sub

    Private Sub btnCreateDoc_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        CreateScript()

    End Sub

    Private Sub btnNewMacro_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        AddMacro()

    End Sub

    Private Sub btnCopyMacro_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        CopyMacro()

    End Sub

    ''' <summary>
    ''' The selected macro is deleted only when CheckLocked reports it as not locked.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If ListView.SelectedItems.Count > 0 Then
            If CheckLocked(Nothing, ListView.SelectedItems(0), False) = True Then Return
            DeleteMacroFile()
        Else
            MsgBox(txNoMacroToDelete, MsgBoxStyle.Critical, txMacroManager)
        End If

    End Sub

    Private Sub btnExecute_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ExecuteMacro()

    End Sub
    Private Sub btnXmlCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        btnXmlCancel.Visible = False
        btnXmlSend.Visible = False
        btnExecute.Visible = True

    End Sub

    Private Sub btnInputCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        txtInput.Text = ""
        txtInput.Visible = False
        btnInputSave.Visible = False
        btnInputCancel.Visible = False
        btnExecute.Visible = True

    End Sub

    ''' <summary>
    ''' The inline input closes only when AddDocument sets SaveOK. On failure the text stays so the
    ''' user can correct it.
    ''' </summary>
    Private Sub btnInputSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If Not txtInput.Text = "" Then
            AddDocument(txtInput.Text)
            If SaveOK Then
                txtInput.Text = ""
                txtInput.Visible = False
                btnInputSave.Visible = False
                btnInputCancel.Visible = False
                btnExecute.Visible = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sends frame data for a script macro. The XML file beside the script must exist, and it is
    ''' found by replacing the four-character extension; "C:\m\a.scr" becomes "C:\m\a.xml".
    ''' </summary>
    Private Sub btnXmlSend_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim MacroID As Integer
        Dim Extension, xmlName, MacName As String
        Dim MainRow() As DataRow

        If ListView.SelectedItems.Count > 0 Then
            MacroID = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)
            MainRow = dsMacro.Tables("tbMacro").Select("MacroID=" & MacroID)

            MacName = FileMacPath & MainRow(0).Item("Filename")

            Extension = Mid(MacName, MacName.Length - 2, MacName.Length)
            xmlName = Mid(MacName, 1, MacName.Length - 4) & ".xml"


            If Extension = "scr" Or Extension = "SCR" Then
                If System.IO.File.Exists(xmlName) Then
                    Try
                        Acad = GetObject(, "GCAD.Application")
                        AcDoc = Acad.ActiveDocument
                    Catch ex As System.Exception
                        MsgBox(txMacroError, MsgBoxStyle.SystemModal, txMacroManager)
                        Exit Sub
                    End Try
                    ' The XML path and the number 1.2 are passed through the user variables USERS5
                    ' and USERR1 before the command starts. The trailing space ends the command
                    ' name as Enter would.
                    AcDoc.SetVariable("USERS5", xmlName)
                    AcDoc.SetVariable("USERR1", 1.2)
                    AcDoc.SendCommand("telvovan_frame ")
                    btnXmlCancel.Visible = False
                    btnXmlSend.Visible = False
                    btnExecute.Visible = True
                Else
                    MsgBox(txNoFrameInfo, MsgBoxStyle.Critical, txMacroManager)
                End If
            Else
                MsgBox(txNoFrameInfo, MsgBoxStyle.Critical, txMacroManager)
            End If
        Else
            MsgBox(txNoMacroSelected, MsgBoxStyle.Critical, txMacroManager)
        End If

    End Sub

#End Region

#Region "Treenodes"
    ''' <summary>
    ''' Label editing is switched on only for this explicit rename. TreeView_AfterLabelEdit switches
    ''' it off again.
    ''' </summary>
    Private Sub mnuRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRename.Click

        Dim myNode As TreeNode
        myNode = TreeView.SelectedNode
        TreeView.LabelEdit = True
        myNode.BeginEdit()

    End Sub

    Private Sub mnuDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelete.Click

        TreeNode_Delete()

    End Sub

    Private Sub mnuNewCat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNewCat.Click

        AddCategory()

    End Sub


    Private Sub mnuNewFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNewFolder.Click

        AddFolder()

    End Sub


    Private Sub mnuScript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuScript.Click

        AddDocument("")

    End Sub
    Private Sub mnuMacro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMacro.Click

        AddMacro()

    End Sub
    ''' <summary>
    ''' Context-menu entries reuse the button handlers, which ignore their sender and event
    ''' arguments.
    ''' </summary>
    Private Sub mnuMDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMDelete.Click

        btnDelete_Click(Nothing, Nothing)

    End Sub

    Private Sub mnuCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCopy.Click

        btnCopyMacro_Click(Nothing, Nothing)

    End Sub

#End Region


#Region "Listview"
    ''' <summary>
    ''' Filtering on MacroID 0 empties the detail grid unless some row carries that ID.
    ''' </summary>
    Private Sub ListView_Dataclear()

        PictureBox1.Image = Nothing

        dgDataBindingSource.Filter = String.Format("MacroID = 0")

    End Sub

    Private Sub ListView_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Refreshes the detail area for the first selected item. This covers the preview picture, the
    ''' grid filter, and which editing controls are enabled, based on whether the macro is type 1
    ''' and whether CheckLocked reports a lock.
    ''' </summary>
    Private Sub Listview_ActiveItem()

        If ListView.SelectedItems.Count = 0 Then
            ListView_Dataclear()
        Else

            Dim MacroID As Integer = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)
            Dim MainRow() As DataRow = dsMacro.Tables("tbMacro").Select("MacroID=" & MacroID)
            Dim MacroType As Integer = MainRow(0).Item("Type")

            Try
                If Not IsDBNull(MainRow(0).Item("Picture")) Then

                    Dim bytes() As Byte = CType(MainRow(0).Item("Picture"), Byte())
                    Dim ms As MemoryStream = New MemoryStream(bytes)
                    Dim drawImg As Bitmap
                    ' The image is copied into a new Bitmap because GDI+ requires the source
                    ' stream to stay open for the life of a Bitmap built from it. The copy stays
                    ' valid after the stream is closed.
                    Using streamImg As Bitmap = New Bitmap(ms)
                        drawImg = New Bitmap(streamImg)
                    End Using
                    ms.Close()

                    PictureBox1.Image = drawImg

                Else

                    PictureBox1.Image = Nothing

                End If
            Catch ex As Exception
                MsgBox("ErrorLoadingPicture: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
            End Try

            ' The detail grid shows only the rows of the selected macro.
            dgDataBindingSource.Filter = String.Format("MacroID = '" & MacroID & "'")


            ' Grid and file editing is offered only for unlocked type 1 macros. Other unlocked
            ' macros still get the image buttons in the Else branch.
            If MacroType = 1 And CheckLocked(Nothing, ListView.SelectedItems(0), True) = False Then

                ComboBox1.Enabled = True
                ComboBox2.Enabled = True
                DataGridView1.Enabled = True

                txtBDatei.Text = ListView.SelectedItems(0).SubItems(0).Text
                txtBBezeichnung.Text = ListView.SelectedItems(0).SubItems(1).Text

                btnGridviewAdd.Enabled = True
                ToolStripButtonAddFile.Enabled = True
                btnGridViewDelete.Enabled = True
                ToolStripButtonReadFromDwg.Enabled = True

                ToolStripButtonAddImage.Enabled = True
                ToolStripButtonDeleteImage.Enabled = True
                ToolStripButtonOpenImage.Enabled = True

            Else

                ComboBox1.Enabled = False
                ComboBox2.Enabled = False
                DataGridView1.Enabled = False

                txtBDatei.Text = ListView.SelectedItems(0).SubItems(0).Text
                txtBBezeichnung.Text = ListView.SelectedItems(0).SubItems(1).Text

                btnGridviewAdd.Enabled = False
                ToolStripButtonAddFile.Enabled = False
                btnGridViewDelete.Enabled = False
                ToolStripButtonReadFromDwg.Enabled = False

                If CheckLocked(Nothing, ListView.SelectedItems(0), True) = True Then
                    ToolStripButtonAddImage.Enabled = False
                    ToolStripButtonDeleteImage.Enabled = False
                    ToolStripButtonOpenImage.Enabled = False
                Else
                    ToolStripButtonAddImage.Enabled = True
                    ToolStripButtonDeleteImage.Enabled = True
                    ToolStripButtonOpenImage.Enabled = True

                End If

            End If


            ' Name and description fields follow the lock state alone, whatever the macro type.
            If CheckLocked(Nothing, ListView.SelectedItems(0), True) = True Then
                txtBBezeichnung.Enabled = False
                txtBDatei.Enabled = False
            Else
                txtBBezeichnung.Enabled = True
                txtBDatei.Enabled = True
            End If

            If MacroType = 1 Then

                btnCopyMacro.Enabled = True

            Else

                btnCopyMacro.Enabled = False

            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens the macro file in Notepad for types above 1. Type 1 does nothing here, locked macros
    ''' are skipped, and compiled FAS files are refused. A selected item is assumed to exist.
    ''' </summary>
    Private Sub ListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim MacroID As Integer = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)
        Dim MainRow() As DataRow = dsMacro.Tables("tbMacro").Select("MacroID=" & MacroID)
        Dim MacroType As Integer = MainRow(0).Item("Type")

        If CheckLocked(Nothing, ListView.SelectedItems(0), False) = True Then
            Exit Sub
        End If

        Dim MacroName As String = FileMacPath & MainRow(0).Item("Filename")
        Dim MacroExtension As String = Mid(MacroName, MacroName.Length - 2, MacroName.Length)

        If MacroExtension = "fas" Or MacroExtension = "FAS" Then
            MsgBox(txTypeCannotEdit, MsgBoxStyle.Critical, txMacroManager)
            Exit Sub
        End If

        If MacroType > 1 Then

            System.Diagnostics.Process.Start("notepad", """" & MacroName & """")

        End If


    End Sub

    ''' <summary>
    ''' Drags the ListViewItem object itself, not a file, for targets within the application.
    ''' </summary>
    Private Sub ListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)

        Me.DoDragDrop(e.Item, DragDropEffects.Move)

    End Sub

    Private Sub ListView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Dim node As TreeNode
        node = TreeView.SelectedNode

        If e.KeyValue = Keys.F2 Then

        End If

        ' The Delete key calls DeleteMacroFile directly, without the selection and lock checks
        ' made in btnDelete_Click.
        If e.KeyValue = Keys.Delete Then

            DeleteMacroFile()

        End If

        If e.KeyValue = Keys.Up Or e.KeyValue = Keys.Down Then

        End If

    End Sub

    Private Sub ListView_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Shows the macro context menu at the screen position of the cursor.
            ContextMenuStrip2.Show(Control.MousePosition)
        End If

    End Sub

    ''' <summary>
    ''' GreyItem remembers which items were painted LightGray, so their background can be reset
    ''' before the new selection is marked. The detail area is refreshed afterwards.
    ''' </summary>
    Private Sub ListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If Not GreyItem Is Nothing Then
            Try
                For i As Integer = 0 To GreyItem.Count - 1
                    GreyItem(i).BackColor = Color.Transparent
                Next
            Catch ex As GrxCAD.Runtime.Exception

            End Try
        End If

        If ListView.SelectedItems.Count > 0 Then

            ReDim GreyItem(ListView.SelectedItems.Count - 1)

            For i As Integer = 0 To ListView.SelectedItems.Count - 1
                GreyItem(i) = ListView.SelectedItems(i)
                GreyItem(i).BackColor = Color.LightGray
            Next
        End If


        Listview_ActiveItem()


    End Sub

#End Region


#Region "TreeviewTasks"


    ''' <summary>
    ''' e.Label is Nothing when the user cancels or leaves the text unchanged, so nothing is saved
    ''' in that case. Names that are empty or contain @ . , or ! are refused; for example,
    ''' "Plans.old" is rejected and the node is put back into edit mode.
    ''' </summary>
    Private Sub TreeView_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView.AfterLabelEdit

        If Not CStr(e.Label) Is Nothing Then
            If e.Label.Length > 0 Then
                If e.Label.IndexOfAny(New Char() {"@"c, "."c, ","c, "!"c}) = -1 Then
                    ' Stop editing without canceling the label change.
                    e.Node.EndEdit(False)
                    dbUpdateTreeview(e.Label)
                Else

                    ' Cancel the label edit action, inform the user, and 
                    ' place the node in edit mode again. 
                    e.CancelEdit = True

                    MessageBox.Show(txInvalidName & ". " & vbCr & txInvalidChars & ": '@','.', ',', '!'", txRenameFolder)

                    e.Node.BeginEdit()
                End If
            Else

                ' Cancel the label edit action.
                e.CancelEdit = True
            End If

            ' Editing is turned off once the edit ends, so labels can only be changed again
            ' through mnuRename.
            TreeView.LabelEdit = False
        End If


    End Sub
#End Region

End Class
