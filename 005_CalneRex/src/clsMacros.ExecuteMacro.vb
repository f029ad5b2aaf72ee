' Runs, drags and edits macro entries for a running CAD application, and keeps the window layout
' in the registry. Each entry is found by the MacroID in the third column of the selected list
' item and looked up in dsMacro's tbMacro table for its Type and Filename. Type 1 entries are
' built into a script by CreateMacro, kept in File1. Other entries use their stored file, chosen
' by its extension. ExecuteMacro and ExecuteDrag share File1 and DwgFiles: when no CAD instance
' answers, ExecuteMacro prepares File1 and swaps the Execute button for a Drag button, and
' dragging that button drops File1 through ExecuteDrag and clears it. A selection change flows
' through ListView_SelectedIndexChanged into Listview_ActiveItem, which shows the entry's picture,
' filters the detail grid and enables controls by type and lock state.
Imports System.IO
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Interop
Imports TELVOVAN.Types
Imports TELVOVAN.Versioning

Partial Public Class clsMacros
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Runs the selected entry in the CAD instance that GetObject attaches to. Type 1 entries are
    ''' generated and run with SCRIPT. A stored file ending in scr is run with SCRIPT. Any other
    ''' stored file is loaded with an AutoLISP (load ...) call. With nothing selected, only a
    ''' message is shown.
    ''' </summary>
    Private Sub ExecuteMacro()

        Dim icounter As Integer
        Dim strDatei As String
        Dim nMacroID As Integer
        Dim nType As Integer
        Dim macro() As Object
        Dim linecount As String = "0"
        Dim i As Integer = 0

        If ListView.SelectedItems.Count > 0 Then
            ' The third column holds the MacroID as text, and Convert.ToInt16 parses it, so the ID
            ' must fit the Int16 range before it is widened to Integer.
            nMacroID = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)

            ' Only the first matching row is read below.
            Dim dr() As DataRow = dsMacro.Tables("tbMacro").Select("MacroID=" & nMacroID)

            nType = dr(0)("Type")
            icounter = 0

            ReDim macro(2)

            ' File1 and DwgFiles are reset before each run so the cleanup further down only sees
            ' files from this run.
            File1 = ""
            ' ReDim DwgFiles(0) leaves a single slot, and the cleanup loops stop at Length - 2, so
            ' with only this slot they delete nothing.
            ReDim DwgFiles(0)

            Try
                ' GetObject with an empty path attaches to an already running instance and throws
                ' when there is none; the Catch branch is the fallback that prepares a drag
                ' instead.
                AutoCAD = GetObject(, "ZWCAD+.Application")
            Catch ex As System.Exception
                Cursor = Cursors.WaitCursor
                If nType = 1 Then
                    ' Passing Nothing as the application builds the type 1 script without a live
                    ' CAD connection; an empty result leaves the Execute button in place.
                    File1 = CreateMacro(Nothing, nMacroID)
                    If File1 = "" Then
                        Cursor = Cursors.Default
                        Exit Sub
                    End If
                End If
                ' Swapping the buttons means the next left-button move over btnDrag calls
                ' ExecuteDrag with File1 already prepared.
                btnExecute.Visible = False
                btnDrag.Visible = True
                Cursor = Cursors.Default
                Exit Sub
            End Try

            strDatei = FileMacPath & dr(0)("Filename")
            ' Mid is 1-based, so starting at Length - 2 returns the last three characters. For
            ' example, "C:\m\a.scr" has length 10, and Mid from 8 gives "scr". The ending is held in
            ' lower case, so "scr" in any letter case matches below.
            Dim Dateityp As String = LCase(Mid(strDatei, strDatei.Length - 2, strDatei.Length))
            If nType = 1 Then
                Try
                    ' If CreateMacro throws, File1 keeps the empty value set above, so the check
                    ' below ends the run.
                    File1 = CreateMacro(AutoCAD, nMacroID)
                Catch ex As Exception
                    MsgBox(txMacroError, vbSystemModal, txMacroManager)
                End Try
                If File1 = "" Then
                    Exit Sub
                End If

                Try
                    ' FILEDIA 0 makes SCRIPT take the file name from the command line instead of a
                    ' dialog. The quotes keep a path with spaces in one piece, each vbCr answers
                    ' one prompt, and FILEDIA is set back to 1 afterwards.
                    AutoCAD.ActiveDocument.SetVariable("FILEDIA", 0)
                    AutoCAD.ActiveDocument.SendCommand("SCRIPT" & vbCr & """" & File1 & """" & vbCr)
                    AutoCAD.ActiveDocument.SetVariable("FILEDIA", 1)
                    ' Deletes the drawing files recorded during CreateMacro; with DwgFiles of
                    ' length 3, for example, indices 0 and 1 are checked.
                    For icounter = 0 To DwgFiles.Length - 2
                        If File.Exists(DwgFiles(icounter)) Then
                            File.Delete(DwgFiles(icounter))
                        End If
                    Next
                Catch ex As Exception
                    MsgBox(txMacroError, vbSystemModal, txMacroManager)
                End Try
                ' The list is emptied even when the Try above failed, so the next run starts
                ' clean.
                ReDim DwgFiles(0)

            ElseIf Dateityp = "scr" Or Dateityp = "SCR" Then
                Try
                    AutoCAD.ActiveDocument.SetVariable("FILEDIA", 0)
                    AutoCAD.ActiveDocument.SendCommand("SCRIPT" & vbCr & """" & strDatei & """" & vbCr)
                    AutoCAD.ActiveDocument.SetVariable("FILEDIA", 1)
                Catch ex As Exception
                    MsgBox(txScriptExecuteError, vbSystemModal, txMacroManager)
                End Try
            Else
                ' Inside an AutoLISP string a single backslash is an escape, so it is doubled:
                ' C:\m\a.lsp becomes C:\\m\\a.lsp.
                Dim Datei As String = strDatei.Replace("\", "\\")
                Try
                    ' Chr(34) wraps the path in double quotes for the load call, and vbCr submits
                    ' the expression.
                    AutoCAD.ActiveDocument.SendCommand("(load " & Chr(34) & Datei & Chr(34) & ")" & vbCr)
                Catch ex As Exception
                    MsgBox(txListExecuteError, vbSystemModal, txMacroManager)
                End Try
            End If
        Else
            MsgBox(txSelectMacro, vbCritical, txMacroManager)
        End If

    End Sub

    ''' <summary>
    ''' Only a move with the left button held starts the drag. Afterwards the buttons are swapped
    ''' back and File1 is cleared, so each prepared macro is dragged once and the next one needs a
    ''' new Execute.
    ''' </summary>
    Private Sub btnDrag_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDrag.MouseMove
        If Me.MouseButtons = Windows.Forms.MouseButtons.Left Then
            ExecuteDrag()
            btnExecute.Visible = True
            btnDrag.Visible = False
            File1 = ""
        End If
    End Sub

    ''' <summary>
    ''' Hands the selected entry to CAD as a dropped file instead of a command. Type 1 drops File1
    ''' from ExecuteMacro, a stored scr file is dropped as it is, and other types only show a
    ''' message. DoDragDrop blocks until the drag ends, so the temporary drawings are deleted only
    ''' after the drop is finished.
    ''' </summary>
    Private Sub ExecuteDrag()

        Dim strDatei As String
        Dim nMacroID As Integer
        Dim nType As Integer
        Dim icounter As Integer

        If ListView.SelectedItems.Count > 0 Then
            nMacroID = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)

            Dim dr() As DataRow = dsMacro.Tables("tbMacro").Select("MacroID=" & nMacroID)

            nType = dr(0)("Type")

            strDatei = FileMacPath & dr(0)("Filename")
            Dim Dateityp As String = LCase(Mid(strDatei, strDatei.Length - 2, strDatei.Length))

            ' Only type 1 entries need File1 to have been set by ExecuteMacro; a plain script
            ' drags its stored file. btnDrag_MouseMove clears File1 after every
            ' drag.
            If nType = 1 And File1 = "" Then
                Exit Sub
            End If

            If nType = 1 Then
                ' The FileDrop format expects an array of paths, so the single file is wrapped in
                ' a one-element array.
                Dim arr1(0) As String
                arr1(0) = File1

                Dim files As New DataObject
                Dim filestring As String() = arr1

                FocusToAcad()
                files.SetData(DataFormats.FileDrop, filestring)

                Me.DoDragDrop(files, DragDropEffects.Move)

                ' Same cleanup as in ExecuteMacro, limited to indices 0 through Length - 2.
                For icounter = 0 To DwgFiles.Length - 2
                    If File.Exists(DwgFiles(icounter)) Then
                        File.Delete(DwgFiles(icounter))
                    End If
                Next

                ReDim DwgFiles(0)
            ElseIf Dateityp = "scr" Or Dateityp = "SCR" Then
                Dim arr1(0) As String
                arr1(0) = strDatei
                Dim files As New DataObject
                Dim filestring As String() = arr1

                FocusToAcad()
                files.SetData(DataFormats.FileDrop, filestring)

                Me.DoDragDrop(files, DragDropEffects.Move)
            Else
                MsgBox(txFiletypeAcad, vbCritical, txMacroManager)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes a new name for the selected tree node into the dataset and saves it with SaveXML. A
    ''' Tag containing "|" marks a subcategory, and the text after the pipe is its SubcategoryID:
    ''' tag "3|17" gives ID 17 in tbSubCategory. A Tag without a pipe is the CategoryID in
    ''' tbCategory. An empty Name falls back to the node's current text.
    ''' </summary>
    Private Sub dbUpdateTreeview(Optional ByVal Name As String = "")
        Dim lID As Integer

        If Name = "" Then
            Name = TreeView.SelectedNode.Text
        End If


        If InStr(CType(TreeView.SelectedNode.Tag, String), "|") > 0 Then
            ' InStr is 1-based, so Mid from the pipe position + 1 returns everything after the
            ' pipe.
            lID = CLng(Mid(CType(TreeView.SelectedNode.Tag, String), InStr(CType(TreeView.SelectedNode.Tag, String), "|") + 1))
            Dim dr() As DataRow = dsMacro.Tables("tbSubCategory").Select("SubcategoryID=" & lID)
            dr(0)("SubcategoryName") = Name
            SaveXML()
        Else
            lID = Convert.ToInt16(TreeView.SelectedNode.Tag)
            Dim dr() As DataRow = dsMacro.Tables("tbCategory").Select("CategoryID=" & lID)
            dr(0)("CategoryName") = Name
            SaveXML()
        End If

    End Sub

    ''' <summary>
    ''' Restores the layout written by SaveWinSettings. Folders "1" shows the tree panel and
    ''' restores its splitter width, and any other value collapses the panel. The list splitter
    ''' falls back to 200 when nothing is stored. A bad value or an out-of-range distance there is
    ''' swallowed by the empty Catch, which keeps the current distance.
    ''' </summary>
    Public Sub ReloadWinSettings()

        Dim value As String
        Dim lValue As Integer

        If basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\Folders") = "1" Then
            SplitContainer1.Panel1Collapsed = False
            FoldersToolStripButton.Checked = True
            ' The stored text is converted implicitly to the integer splitter distance.
            SplitContainer1.SplitterDistance = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\TreeviewSize")
        Else
            SplitContainer1.Panel1Collapsed = True
            FoldersToolStripButton.Checked = False
        End If

        Try
            value = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\ListviewSize")
            ' An empty value keeps 200; a stored "350" gives 350.
            lValue = 200
            If value <> "" Then
                lValue = Convert.ToInt32(value)
            End If
            SplitContainer2.SplitterDistance = lValue
        Catch ex As Exception
        End Try

        ' Columns 0 through 10 are indexed, so the grid must have at least eleven columns when
        ' this runs.
        DataGridView1.Columns(0).Width = 50
        DataGridView1.Columns(1).Width = 50
        DataGridView1.Columns(2).Width = 50
        DataGridView1.Columns(3).Width = 120
        DataGridView1.Columns(4).Width = 50
        DataGridView1.Columns(5).Width = 50
        DataGridView1.Columns(6).Width = 50
        DataGridView1.Columns(7).Width = 50
        DataGridView1.Columns(8).Width = 50
        DataGridView1.Columns(9).Width = 100
        DataGridView1.Columns(10).Width = 50
    End Sub

    ''' <summary>
    ''' Writes the values ReloadWinSettings reads under the same key: the selected node's Tag, the
    ''' Folders flag as "1" or "0", and both splitter distances as text. OpenSubKey only tests
    ''' whether the key exists and is closed at once, because the writes go through basRegistry.
    ''' </summary>
    Private Sub SaveWinSettings()

        Dim macrosKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Macros")
        If IsNothing(macrosKey) Then
            basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Macros")
        Else
            macrosKey.Close()
        End If

        ' With no node selected, the value stored earlier for Node is left as it was.
        If Not TreeView.SelectedNode Is Nothing Then
            basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\Node", CType(TreeView.SelectedNode.Tag, String))
        End If

        If FoldersToolStripButton.Checked = False Then
            basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\Folders", "0")
        Else
            basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\Folders", "1")
        End If

        basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\TreeviewSize", SplitContainer1.SplitterDistance.ToString)
        basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\ListviewSize", SplitContainer2.SplitterDistance.ToString)

    End Sub

    ''' <summary>
    ''' CheckBoxFolder holds the state: it is flipped first, and then the toolbar button and the
    ''' panel collapse are copied from it so all three stay in step.
    ''' </summary>
    Private Sub ToggleFoldersVisible()
        CheckBoxFolder.Checked = Not CheckBoxFolder.Checked

        FoldersToolStripButton.Checked = CheckBoxFolder.Checked
        SplitContainer1.Panel1Collapsed = Not CheckBoxFolder.Checked
    End Sub

#Region "Toolbarevents"
    Private Sub FoldersToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FoldersToolStripButton.Click
        ToggleFoldersVisible()
    End Sub

    Private Sub ListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListToolStripMenuItem.Click
        SetView(System.Windows.Forms.View.List)
    End Sub

    Private Sub DetailsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailsToolStripMenuItem.Click
        SetView(System.Windows.Forms.View.Details)
    End Sub

    Private Sub LargeIconsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LargeIconsToolStripMenuItem.Click
        SetView(System.Windows.Forms.View.LargeIcon)
    End Sub

    Private Sub SmallIconsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SmallIconsToolStripMenuItem.Click
        SetView(System.Windows.Forms.View.SmallIcon)
    End Sub

    Private Sub TileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileToolStripMenuItem.Click
        SetView(System.Windows.Forms.View.Tile)
    End Sub

    Private Sub btnNewCategory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewCategory.Click
        AddCategory()
    End Sub

    Private Sub btnNewFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewFolder.Click
        AddFolder()
    End Sub

    Private Sub btnNewDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewDoc.Click
        AddDocument()
    End Sub

    Private Sub btnCreateDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateDoc.Click, mnuNewScript.Click
        CreateScript()
    End Sub

    Private Sub btnNewMacro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewMacro.Click
        AddMacro()
    End Sub

    Private Sub btnCopyMacro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyMacro.Click
        CopyMacro()
    End Sub

    ''' <summary>
    ''' CheckLocked returning True means the entry is locked, and nothing is deleted.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        If ListView.SelectedItems.Count > 0 Then
            If CheckLocked(, ListView.SelectedItems(0)) = True Then
                Exit Sub
            End If
            DeleteMacroFile()
        Else
            MsgBox(txNoMacroToDelete, vbCritical, txMacroManager)
        End If
    End Sub

    Private Sub btnExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecute.Click
        ExecuteMacro()
    End Sub

    ''' <summary>
    ''' Hides the XML send controls and brings back the Execute button.
    ''' </summary>
    Private Sub btnXmlCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXmlCancel.Click
        btnXmlCancel.Visible = False
        btnXmlSend.Visible = False
        btnExecute.Visible = True
    End Sub

    Private Sub btnInputCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInputCancel.Click
        txtInput.Text = ""
        txtInput.Visible = False
        btnInputSave.Visible = False
        btnInputCancel.Visible = False
        btnExecute.Visible = True
    End Sub

    ''' <summary>
    ''' AddDocument sets SaveOK, which is read right after the call. On failure the input box stays
    ''' open so the name can be corrected; an empty name does nothing.
    ''' </summary>
    Private Sub btnInputSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInputSave.Click
        If txtInput.Text <> "" Then
            AddDocument(txtInput.Text)
            If SaveOK = True Then
                txtInput.Text = ""
                txtInput.Visible = False
                btnInputSave.Visible = False
                btnInputCancel.Visible = False
                btnExecute.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends the frame data of a script entry to CAD. It needs an XML file next to the script with
    ''' the same base name. The XML path is passed in USERS5, and the telvovan_frame command is then
    ''' run. Non-script entries and scripts without that XML file get txNoFrameInfo.
    ''' </summary>
    Private Sub btnXmlSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXmlSend.Click
        Dim nMacroID As Integer
        Dim XmlFile As String

        If ListView.SelectedItems.Count > 0 Then
            nMacroID = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)

            Dim dr() As DataRow = dsMacro.Tables("tbMacro").Select("MacroID=" & nMacroID)

            Dim strDatei As String = FileMacPath & dr(0)("Filename")
            Dim Dateityp As String = LCase(Mid(strDatei, strDatei.Length - 2, strDatei.Length))
            ' Drops the four-character ending: "C:\m\frame.scr" has 14 characters, Mid(1, 10)
            ' gives "C:\m\frame", and the result is "C:\m\frame.xml".
            XmlFile = Mid(strDatei, 1, strDatei.Length - 4) & ".xml"

            If Dateityp = "scr" Or Dateityp = "SCR" Then
                If File.Exists(XmlFile) Then
                    Try
                        Common.Acad = GetObject(, "ZWCAD+.Application")
                    Catch ex As System.Exception
                        MsgBox(txScriptExecuteError, vbSystemModal, txMacroManager)
                        Exit Sub
                    End Try

                    Common.AcDoc = Common.Acad.ActiveDocument
                    ' USERS5 passes the XML path to the telvovan_frame command. The trailing space
                    ' in the command string acts as Enter.
                    Common.AcDoc.SetVariable("USERS5", XmlFile)
                    Common.AcDoc.SetVariable("USERR1", 1.2)
                    Common.AcDoc.SendCommand("telvovan_frame ")
                    btnXmlCancel.Visible = False
                    btnXmlSend.Visible = False
                    btnExecute.Visible = True
                Else
                    MsgBox(txNoFrameInfo, vbCritical, txMacroManager)
                End If
            Else
                MsgBox(txNoFrameInfo, vbCritical, txMacroManager)
            End If
        Else
            MsgBox(txNoMacroSelected, vbCritical, txMacroManager)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Label editing is switched on only for this edit; TreeView_AfterLabelEdit switches it off
    ''' again after a label is committed or rejected.
    ''' </summary>
    Private Sub mnuRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRename.Click
        Dim myNode As TreeNode = TreeView.SelectedNode

        TreeView.LabelEdit = True
        myNode.BeginEdit()
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        TreeNode_Delete()
    End Sub

    Private Sub mnuNewCat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewCat.Click
        AddCategory()
    End Sub

    Private Sub mnuNewFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewFolder.Click
        AddFolder()
    End Sub

    Private Sub mnuScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuScript.Click
        AddDocument()
    End Sub

    Private Sub mnuMacro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMacro.Click
        AddMacro()
    End Sub

    ''' <summary>
    ''' Reuses the toolbar handler; Nothing is passed because that handler does not read sender or
    ''' e.
    ''' </summary>
    Private Sub mnuMDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMDelete.Click
        btnDelete_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Same routing as the delete item, into btnCopyMacro_Click.
    ''' </summary>
    Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        btnCopyMacro_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Clears the detail view when nothing is selected: the picture is removed and the grid's
    ''' binding source shows only rows whose MacroID is 0.
    ''' </summary>
    Private Sub ListView_Dataclear()
        PictureBox1.Image = Nothing
        dgDataBindingSource.Filter = String.Format("MacroID = 0")
    End Sub

    Private Sub ListView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView.Click
    End Sub

    ''' <summary>
    ''' Fills the detail area for the selected entry: picture, filtered grid rows and control
    ''' states. The grid editing tools are enabled only for type 1 entries that are not locked. The
    ''' image tools depend only on the lock, as do the two name fields. Copy is enabled only for
    ''' type 1.
    ''' </summary>
    Private Sub Listview_ActiveItem()
        Dim id As Integer
        Dim tpMode As Integer

        If ListView.SelectedItems.Count = 0 Then
            ListView_Dataclear()
            Exit Sub
        Else
            id = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)
            Dim dr() As DataRow = dsMacro.Tables("tbMacro").Select("MacroID=" & id)
            tpMode = dr(0)("Type")

            Try
                If Not IsDBNull(dr(0)("Picture")) Then
                    Dim arrImage() As Byte
                    arrImage = dr(0)("Picture")
                    ' A Bitmap made from a stream needs that stream for its whole lifetime, so it
                    ' is copied into a second Bitmap; this lets the source bitmap and the stream
                    ' be closed.
                    Dim ms As New MemoryStream(arrImage)
                    Dim srcImage As New System.Drawing.Bitmap(ms)
                    Dim mImage As New System.Drawing.Bitmap(srcImage)
                    srcImage.Dispose()
                    ms.Close()
                    PictureBox1.Image = mImage
                Else
                    PictureBox1.Image = Nothing
                End If
            Catch ex As System.Exception
                MsgBox("ErrorLoadingPicture: " & Err.Description, vbSystemModal, txMacroManager)
            End Try

            ' The binding filter quotes the id as a string literal, so rows of the grid's table
            ' are matched against the text of the MacroID.
            dgDataBindingSource.Filter = String.Format("MacroID = '" & id & "'")

            If (tpMode = 1 And CheckLocked(, ListView.SelectedItems(0), True) = False) Then
                ComboBox1.Enabled = True
                ComboBox2.Enabled = True
                DataGridView1.Enabled = True
                txtBDatei.Text = Me.ListView.SelectedItems(0).SubItems(0).Text
                txtBBezeichnung.Text = Me.ListView.SelectedItems(0).SubItems(1).Text
                Me.btnGridviewAdd.Enabled = True
                Me.ToolStripButtonAddFile.Enabled = True
                Me.btnGridViewDelete.Enabled = True
                ToolStripButtonReadFromDwg.Enabled = True
                ToolStripButtonAddImage.Enabled = True
                ToolStripButtonDeleteImage.Enabled = True
                ToolStripButtonOpenImage.Enabled = True
            Else
                ComboBox1.Enabled = False
                ComboBox2.Enabled = False
                DataGridView1.Enabled = False
                txtBDatei.Text = Me.ListView.SelectedItems(0).SubItems(0).Text
                txtBBezeichnung.Text = Me.ListView.SelectedItems(0).SubItems(1).Text
                Me.btnGridviewAdd.Enabled = False
                Me.ToolStripButtonAddFile.Enabled = False
                Me.btnGridViewDelete.Enabled = False
                ToolStripButtonReadFromDwg.Enabled = False
                ' In this branch, the image tools follow only the lock state, even for entries
                ' whose grid stays disabled.
                If CheckLocked(, ListView.SelectedItems(0), True) = True Then
                    ToolStripButtonAddImage.Enabled = False
                    ToolStripButtonDeleteImage.Enabled = False
                    ToolStripButtonOpenImage.Enabled = False
                Else
                    ToolStripButtonAddImage.Enabled = True
                    ToolStripButtonDeleteImage.Enabled = True
                    ToolStripButtonOpenImage.Enabled = True
                End If
            End If

            If CheckLocked(, ListView.SelectedItems(0), True) = True Then
                txtBBezeichnung.Enabled = False
                txtBDatei.Enabled = False
            Else
                txtBBezeichnung.Enabled = True
                txtBDatei.Enabled = True
            End If

            If tpMode = 1 Then
                btnCopyMacro.Enabled = True
            Else
                btnCopyMacro.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the stored file of an entry whose type is above 1 in Notepad. Locked entries are
    ''' ignored, a fas ending gets a cannot-edit message, and type 1 entries do nothing.
    ''' </summary>
    Private Sub ListView_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView.DoubleClick
        Dim strDatei As String

        Dim nMacroID As Integer = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)
        Dim dr() As DataRow = dsMacro.Tables("tbMacro").Select("MacroID=" & nMacroID)
        Dim nType As Integer = dr(0)("Type")


        If CheckLocked(, ListView.SelectedItems(0)) = True Then
            Exit Sub
        Else
            strDatei = FileMacPath & dr(0)("Filename")
            Dim Dateityp As String = LCase(Mid(strDatei, strDatei.Length - 2, strDatei.Length))

            If Dateityp = "fas" Or Dateityp = "FAS" Then
                MsgBox(txTypeCannotEdit, vbCritical, txMacroManager)
            ElseIf nType > 1 Then
                System.Diagnostics.Process.Start("notepad", strDatei)
            Else
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drags the list item itself, not a file path, with the Move effect.
    ''' </summary>
    Private Sub ListView_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListView.ItemDrag
        DoDragDrop(e.Item, DragDropEffects.Move)

    End Sub

    ''' <summary>
    ''' Key code 46 is Delete; it removes the selected entry through DeleteMacroFile.
    ''' </summary>
    Private Sub ListView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView.KeyUp
        'Processing of Keysctroke to the Listviewitems
        Dim drNode As TreeNode = TreeView.SelectedNode

        If e.KeyValue = 113 Then 'F2
        End If
        If e.KeyValue = 46 Then 'Delete
            DeleteMacroFile()
        End If
        If e.KeyValue = 38 Or e.KeyValue = 40 Then
        End If
    End Sub

    Private Sub ListView_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView.MouseClick
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ' MousePosition is in screen coordinates, which is what Show expects here.
            ContextMenuStrip2.Show(MousePosition)
        End If
    End Sub

    ''' <summary>
    ''' GreyItem remembers the items painted LightGray last time so they can be reset to Transparent
    ''' first; errors while resetting are ignored. When the selection becomes empty, GreyItem keeps
    ''' the old array, so those items are reset again on the next change. Listview_ActiveItem then
    ''' refreshes the detail area.
    ''' </summary>
    Private Sub ListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView.SelectedIndexChanged
        Dim icounter As Integer

        If GreyItem Is Nothing = False Then
            Try
                For icounter = 0 To GreyItem.Count - 1
                    GreyItem(icounter).BackColor = Color.Transparent
                Next

            Catch ex As Exception
            End Try
        End If

        If ListView.SelectedItems.Count > 0 Then
            ReDim GreyItem(ListView.SelectedItems.Count - 1)

            For icounter = 0 To ListView.SelectedItems.Count - 1
                GreyItem(icounter) = ListView.SelectedItems(icounter)
                GreyItem(icounter).BackColor = Color.LightGray
            Next
        End If

        Call Listview_ActiveItem()
    End Sub

    ''' <summary>
    ''' A Nothing label means the edit ended with no change, and nothing is saved. An empty label is
    ''' cancelled. A label containing '@', '.', ',' or '!' is rejected and the node is reopened for
    ''' editing. Any other label is saved through dbUpdateTreeview.
    ''' </summary>
    Private Sub TreeView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView.AfterLabelEdit
        If Not (e.Label Is Nothing) Then
            If e.Label.Length > 0 Then
                If e.Label.IndexOfAny(New [Char]() {"@"c, "."c, ","c, "!"c}) = -1 Then
                    ' Stop editing without canceling the label change.
                    e.Node.EndEdit(False)
                    ' dbUpdateTreeview reads the Tag of TreeView.SelectedNode, so the edited node
                    ' must still be the selected one here.
                    Call dbUpdateTreeview(e.Label)
                Else
                    ' Cancel the label edit action, inform the user, and 
                    ' place the node in edit mode again. 
                    e.CancelEdit = True
                    MessageBox.Show(txInvalidName & ". " & vbCr & txInvalidChars & ": '@','.', ',', '!'", txRenameFolder)
                    e.Node.BeginEdit()
                End If
            Else
                'Cancel the label edit action.
                e.CancelEdit = True
            End If
            ' Switching LabelEdit off means the next rename has to start from mnuRename again.
            TreeView.LabelEdit = False
        End If

    End Sub


End Class
