' Manages a macro library kept in the dataset dsMacro, with tables for categories, subcategories,
' macros and profiles, together with the macro files stored in the folder FileMacPath. The library
' is shown in a TreeView of folders and a ListView of macros. Tree node tags carry the keys: a
' plain CategoryID for a category node, or "CategoryID|SubCategoryID" for a subcategory node. List
' items carry the MacroID in their third column. Every add or delete changes the dataset rows
' first, then calls SaveXML, then updates the tree or list; after an insert, the new ID is read
' back from the table's last row. AddDocument copies an existing file into the macro folder under
' a timestamp-prefixed name, while CreateScript writes a new template file there.
Partial Public Class clsMacros
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Joined to stored file names with no separator added, so it is expected to end with one.
    ''' </summary>
    Private FileMacPath As String    'Location of all macro files
    ''' <summary>
    ''' AddDocument and CreateScript set this False on entry and True once the file, the tbMacro row
    ''' and the list item all exist; any early exit leaves it False.
    ''' </summary>
    Private SaveOK As Boolean        'Returns true if all save routines ended ok.

    'Translation: Mod. 17.11.08
    Dim txAllDelete As String
    ''' <summary>
    ''' These texts fill message boxes, dialog titles, file-type filters and the help lines written
    ''' into new templates.
    ''' </summary>
    Dim txAllDeleteNode As String
    Dim txNewFolder As String
    Dim txDestinationFolder As String
    Dim txDestinationFOlder2 As String
    Dim txNewScript As String
    Dim txSelectScript As String
    Dim txAcadScr As String
    Dim txFastLisp As String
    Dim txError As String
    Dim txNewDescription As String
    Dim txScrUserHelp As String
    ''' <summary>
    ''' CreateScript writes txScr01 to txScr06 into .scr templates, and txScr01 with txScr07 to
    ''' txScr11 into .lsp templates, each after a ";" so they stay comments.
    ''' </summary>
    Dim txScr01 As String
    Dim txScr02 As String
    Dim txScr03 As String
    Dim txScr04 As String
    Dim txScr05 As String
    Dim txScr06 As String
    Dim txScr07 As String
    Dim txScr08 As String
    Dim txScr09 As String
    Dim txScr10 As String
    Dim txScr11 As String
    Dim txSelectDestinationfolder As String

    ''' <summary>
    ''' Removes a macro in this order: every tbProfile row with this MacroID (each through
    ''' DeleteRecord), then the macro file and its .xml side file, then the tbMacro row. Rows are
    ''' only marked deleted here; the caller persists them with SaveXML.
    ''' </summary>
    Private Sub DeleteMacro(ByVal MacroID As Integer)
        Dim File As String
        Dim FileLsc As String

        Dim drProfileS() As DataRow, i As Integer
        'Delete Profiles

        drProfileS = dsMacro.Tables("tbProfile").Select("MacroID=" & MacroID)

        If drProfileS.Count > 0 Then
            For i = 0 To drProfileS.Count - 1
                DeleteRecord(drProfileS(i).Item("PrfID"))
            Next
        End If


        Dim drMacroS() As DataRow
        'Delete Macro
        drMacroS = dsMacro.Tables("tbMacro").Select("MacroID=" & MacroID)


        ' Filename holds only the stored name, relative to the macro folder.
        File = FileMacPath & drMacroS(0).Item("Filename")
        If File <> "" Then
            Dim ext As String = Mid(File, File.Length - 2, File.Length)
            ' The side file name drops the last four characters (a dot and a three-letter ending)
            ' and appends .xml, e.g. C:\Mac\abc.lsp becomes C:\Mac\abc.xml, the same rule
            ' AddDocument uses when copying it in.
            FileLsc = Mid(File, 1, File.Length - 4) & ".xml"

            If System.IO.File.Exists(File) Then
                System.IO.File.Delete(File)
            End If
            If System.IO.File.Exists(FileLsc) Then
                System.IO.File.Delete(FileLsc)
            End If

        End If


        If drMacroS.Count > 0 Then
            drMacroS(0).Delete()
        End If


    End Sub
    ''' <summary>
    ''' Marks the first tbProfile row with this PrfID as deleted; if no row matches, nothing
    ''' happens.
    ''' </summary>
    Private Sub DeleteRecord(ByVal PrfID As Integer)
        Dim drS() As DataRow, dr As DataRow
        drS = dsMacro.Tables("tbProfile").Select("PrfID=" & PrfID)

        If drS.Count > 0 Then
            drS(0).Delete()
        End If

    End Sub
    ''' <summary>
    ''' Deletes the selected list macros after a Yes/No confirmation, skipping those CheckLocked
    ''' reports as locked, then saves once and moves the selection to the item above the last index
    ''' removed.
    ''' </summary>
    Private Sub DeleteMacroFile()
        Dim ColMac() As Integer, Macs As Integer, j As Integer, k As Integer, PrfID As Integer, i As Integer

        If ListView.SelectedItems.Count > 0 Then
            Macs = 0

            'Confirmation
            If MsgBox(txAllDelete, MsgBoxStyle.YesNo, txMacroManager) = MsgBoxResult.No Then
                Exit Sub
            End If

            ' ReDim to -1 gives an empty array, so the grow-by-one step below starts filling at
            ' index 0.
            ReDim ColMac(-1)
            For j = 0 To ListView.SelectedItems.Count - 1 Step 1
                'Check Locked Status from XML or Access
                If CheckLocked(Nothing, ListView.SelectedItems.Item(j), False) = False Then
                    ' Grows the array by one slot, e.g. from length 2 to 3, and the new list index
                    ' goes into slot 2.
                    ReDim Preserve ColMac(ColMac.Length)
                    ColMac(ColMac.Length - 1) = ListView.SelectedItems.Item(j).Index
                End If
            Next


            ' Walking ColMac backwards removes later-collected items first, so when indexes were
            ' collected in ascending order, the ones still pending are not shifted by earlier
            ' removals.
            For i = 0 To ColMac.Count - 1 Step 1

                k = ColMac.Count - i - 1
                Macs = ColMac(k)
                ' Column 2 holds the MacroID (see LoadListView); despite the variable name, it is
                ' passed to DeleteMacro as a MacroID.
                PrfID = System.Convert.ToInt16(ListView.Items(Macs).SubItems(2).Text)
                DeleteMacro(PrfID)
                ListView.Items(Macs).Remove()

            Next

            SaveXML()

            ' Macs still holds the last index handled; the item just above it gets the selection,
            ' and nothing is selected when that index was 0.
            If Macs > 0 Then
                ListView.Items(Macs - 1).Selected = True
                ListView.Items(Macs - 1).Focused = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the list from the tbMacro rows whose SubcategoryID matches. Each item's Tag and
    ''' third column hold the MacroID, the icon comes from Type plus CheckLocked's result, and the
    ''' first item ends up focused and selected.
    ''' </summary>
    Private Sub LoadListView(ByVal CategoryID As Long, ByRef tvNode As TreeNode, ByVal SubCategoryID As Long)
        'Puts a table containing files from Macro file into the listView
        Dim i As Integer
        Dim itmX As ListViewItem
        Dim drS() As DataRow

        ListView.AllowDrop = True
        ListView.Items.Clear()

        'Build Macro tables into ListView
        drS = dsMacro.Tables("tbMacro").Select("SubcategoryID=" & SubCategoryID)
        If drS.Length > 0 Then
            For i = 0 To drS.Length - 1 Step 1
                itmX = ListView.Items.Add(drS(i).Item("Name"))
                itmX.Tag = drS(i).Item("MacroID")

                If Not IsDBNull(drS(i).Item("MacroID")) Then
                    ' Column order is name, Description, MacroID, SaveDate; DeleteMacroFile reads
                    ' the MacroID from SubItems(2), so this order must be kept.
                    itmX.SubItems.AddRange(New String() {drS(i).Item("Description"), drS(i).Item("MacroID"), drS(i).Item("SaveDate")})
                    ' AddDocument and CreateScript store 2 for scripts and 3 for other files; a
                    ' Type matching no branch leaves the item without an icon.
                    If drS(i).Item("Type") = "1" Then
                        If CheckLocked(Nothing, itmX, True) = True Then
                            itmX.ImageKey = "Lim2Locked"
                        Else
                            itmX.ImageKey = "Lim2"
                        End If
                    ElseIf drS(i).Item("Type") = "2" Then
                        If CheckLocked(Nothing, itmX, True) = True Then
                            itmX.ImageKey = "Ico_ScrLocked"
                        Else
                            itmX.ImageKey = "Ico_Scr"
                        End If
                    ElseIf drS(i).Item("Type") = "3" Then
                        If CheckLocked(Nothing, itmX, True) = True Then
                            itmX.ImageKey = "Ico_LspLocked"
                        Else
                            itmX.ImageKey = "Ico_Lsp"
                        End If
                    End If

                End If
            Next


            ' Reached only when at least one row matched, so item 0 exists.
            ListView.Items.Item(0).Focused = True
            ListView.Items.Item(0).Selected = True

            'End of CreatingList Files into ListView
        End If

    End Sub
    ''' <summary>
    ''' Deletes the selected tree node unless CheckLocked reports it locked, after a Yes/No
    ''' confirmation. A tag containing "|" marks a subcategory, identified by the part after the
    ''' bar; otherwise the whole tag is the CategoryID.
    ''' </summary>
    Private Sub TreeNode_Delete()
        Dim i As Integer

        'does it exist in the database
        If Not CheckLocked(Me.TreeView.SelectedNode, Nothing, False) = True Then
            'Confirmation
            If MsgBox(txAllDeleteNode, MsgBoxStyle.YesNo, txMacroManager) = MsgBoxResult.No Then
                Exit Sub
            End If

            If InStr(Me.TreeView.SelectedNode.Tag, "|") > 0 Then

                ' For a tag "4|17", InStr returns 2 and Mid from position 3 yields "17".
                i = CLng(Mid(Me.TreeView.SelectedNode.Tag, InStr(Me.TreeView.SelectedNode.Tag, "|") + 1))

                DeleteSubCategory(CStr(i))

            Else
                i = CLng(Me.TreeView.SelectedNode.Tag)

                DeleteCategory(CStr(i))
            End If

            ' The dataset is saved before the node and its children leave the tree.
            SaveXML()

            Me.TreeView.SelectedNode.Nodes.Clear()
            'Remove from Treeview
            Me.TreeView.SelectedNode.Remove()


        End If
    End Sub
    ''' <summary>
    ''' Adds a tbCategory row named with the default folder text, saves, reads the new CategoryID
    ''' from the table's last row, adds a node under tvRoot tagged with that ID, and opens its label
    ''' for renaming.
    ''' </summary>
    Private Sub AddCategory()
        Dim nodX As TreeNode
        Dim NewText As String = txNewFolder

        'Insert in DB 
        Dim drC As DataRow = dsMacro.Tables("tbCategory").NewRow
        Dim LastI As Integer

        drC("CategoryName") = NewText
        drC("SaveDate") = Today

        ' The timestamp digits are read as a number and written in hexadecimal, so rows created
        ' within the same second receive the same UKey.
        drC("UKey") = Hex(Format(Now(), "yyMMddHHmmss"))

        ' Rows created while Expert is True are stored as locked.
        If Expert = True Then
            drC("Locked") = True
        Else
            drC("Locked") = False

        End If
        dsMacro.Tables("tbCategory").Rows.Add(drC)
        ' The new CategoryID is taken from the last row of the table, which relies on the added
        ' row being last.
        SaveXML()

        'Get LAST created ID
        Dim i As Integer = dsMacro.Tables("tbCategory").Rows.Count - 1
        Dim dr As DataRow = dsMacro.Tables("tbCategory").Rows(i)
        LastI = dr("CategoryID")
        'Add in tree "root"
        nodX = New TreeNode
        nodX.Text = NewText
        nodX.Tag = LastI.ToString
        tvRoot.Nodes.Add(nodX)

        'Ajust Icons 
        nodX.EnsureVisible()
        nodX.ImageKey = "hard drive"
        nodX.SelectedImageKey = "hard drive"

        'Option
        Me.TreeView.SelectedNode = nodX

        'Textedit to newchild
        Me.TreeView.LabelEdit = True
        ' BeginEdit needs LabelEdit to be True, which is why it is switched on just before.
        nodX.BeginEdit()

    End Sub
    ''' <summary>
    ''' Adds a subcategory below the selected node. Under a category node, the new row gets that
    ''' CategoryID and SubCategoryIDF 0. Under a subcategory node "C|S", it gets CategoryID C and
    ''' SubCategoryIDF S, which nests it. The root or an untagged node only produces a message.
    ''' </summary>
    Private Sub AddFolder() 'Add subfolder menu in treeview
        'Translation: Mod. 17.11.08
        Dim NewText As String = txNewFolder

        If Not Me.TreeView.SelectedNode.Tag Is Nothing And Not Me.TreeView.SelectedNode.Tag = "Root" Then
            Dim nodX As TreeNode
            Dim drS() As DataRow
            Dim CategoryID As Long, MainCategoryID As Long, SubCategoryID As Long

            If InStr(Me.TreeView.SelectedNode.Tag, "|") > 0 Then
                ' For a tag "4|17", CategoryID becomes 4 and MainCategoryID, the parent
                ' subcategory, becomes 17.
                CategoryID = CLng(Mid(Me.TreeView.SelectedNode.Tag, 1, InStr(Me.TreeView.SelectedNode.Tag, "|") - 1))
                MainCategoryID = CLng(Mid(Me.TreeView.SelectedNode.Tag, InStr(Me.TreeView.SelectedNode.Tag, "|") + 1))
            Else
                CategoryID = System.Convert.ToInt16(Me.TreeView.SelectedNode.Tag)
                MainCategoryID = 0
            End If

            'Insert in DB 
            Dim drSub As DataRow = dsMacro.Tables("tbSubCategory").NewRow
            Dim LastI As Integer

            drSub("SubCategoryName") = NewText
            drSub("CategoryID") = CategoryID
            drSub("SubCategoryIDF") = MainCategoryID
            drSub("SaveDate") = Today()
            drSub("UKey") = Hex(Format(Now(), "yyMMddHHmmss"))
            If Expert = True Then
                drSub("Locked") = True
            Else
                drSub("Locked") = False
            End If
            dsMacro.Tables("tbSubCategory").Rows.Add(drSub)
            SaveXML()

            'Get LAST created ID
            Dim i As Integer = dsMacro.Tables("tbSubCategory").Rows.Count - 1
            Dim dr As DataRow = dsMacro.Tables("tbSubCategory").Rows(i)
            LastI = dr("SubCategoryID")

            'Add in tree
            nodX = New TreeNode
            nodX.Text = NewText
            ' At any depth the tag keeps the category in front and the node's own ID after the
            ' bar, so the other methods can split it the same way.
            nodX.Tag = CategoryID.ToString & "|" & LastI.ToString

            Me.TreeView.SelectedNode.Nodes.Add(nodX)

            'Ajust Icons 
            nodX.Expand()
            nodX.EnsureVisible()


            'Option
            Me.TreeView.SelectedNode = nodX

            'Textedit to newchild
            Me.TreeView.LabelEdit = True
            nodX.BeginEdit()

        Else
            MsgBox(txDestinationFolder, MsgBoxStyle.Information, txMacroManager)
        End If
    End Sub
    ''' <summary>
    ''' Imports a file into the selected subcategory, taken from InputFile when given or else from
    ''' an open dialog. The file is copied into the macro folder under a new name, along with a .xml
    ''' side file if one sits beside the source. Then a tbMacro row is added and saved, and the new
    ''' list item is sorted in, selected and passed through ListView_Click.
    ''' </summary>
    Private Sub AddDocument(Optional ByVal InputFile As String = "")
        'Translation: Mod. 17.11.08
        Dim NewText As String = txNewScript
        Dim File As String = "", FileShort As String = "", FileLsc As String = "", NewFileLsc As String = "", fext As String = ""

        SaveOK = False
        ' The root or an untagged node reaches the message at the end; a category node without "|"
        ' is refused just below, so macros can only go into subcategories.
        If Not Me.TreeView.SelectedNode.Tag Is Nothing And Not Me.TreeView.SelectedNode.Tag = "Root" Then
            Dim CategoryID As Long, SubCategoryID As Long

            If InStr(Me.TreeView.SelectedNode.Tag, "|") > 0 Then
                CategoryID = CLng(Mid(Me.TreeView.SelectedNode.Tag, 1, InStr(Me.TreeView.SelectedNode.Tag, "|") - 1))
                SubCategoryID = CLng(Mid(Me.TreeView.SelectedNode.Tag, InStr(Me.TreeView.SelectedNode.Tag, "|") + 1))
            Else
                MsgBox(txDestinationFOlder2, MsgBoxStyle.Information, txMacroManager)
                Exit Sub
            End If

            If InputFile = "" Then

                Dim FileDial As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
                FileDial.Filter = txAcadScr & " (*.scr)|*.scr|" & _
                                  "AutoCAD Lisp (*.lsp)|*.lsp|" & _
                                  txFastLisp & " (*.fas)|*.fas"

                FileDial.RestoreDirectory = True
                FileDial.Title = txSelectScript
                FileDial.Multiselect = False

                If FileDial.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Try
                        File = FileDial.FileName
                        FileShort = FileDial.SafeFileName
                    Catch Err As GrxCAD.Runtime.Exception
                        MsgBox(txError, MsgBoxStyle.Critical, txMacroManager)

                        Exit Sub

                    End Try
                Else
                    Exit Sub
                End If
            Else
                File = InputFile
                ' Without the dialog the short name is the text after the last backslash, e.g.
                ' C:\Lisp\tool.lsp gives tool.lsp.
                FileShort = Mid(File, InStrRev(File, "\") + 1, File.Length)
            End If

            ' The stored name is the twelve time digits followed by the short name, which keeps
            ' imports of files with equal names apart unless they happen within the same second.
            NewFileLsc = Format(Now(), "yyMMddHHmmss").ToString & FileShort
            ' For "tool.lsp" (length 8), Mid from position 6 gives "lsp"; the ending is lowered so
            ' the type test below sees one case.
            fext = LCase(Mid(FileShort, FileShort.Length - 2, FileShort.Length))
            'Copy File
            FileLsc = FileMacPath & NewFileLsc

            ' File.Copy does not overwrite, so it raises an exception if the target name already
            ' exists.
            System.IO.File.Copy(File, FileLsc)


            'If lsc file exists (lsp), copy !! Fast Lisp (fas) does not support co-annotation
            Dim XMLf As String = Mid(File, 1, File.Length - 4) & ".xml"
            Dim XMLFLSC As String = Mid(FileLsc, 1, FileLsc.Length - 4) & ".xml"


            If System.IO.File.Exists(XMLf) Then
                System.IO.File.Copy(XMLf, XMLFLSC)
            End If

            Dim NewDescription As String = txNewDescription
            Dim drSub As DataRow = dsMacro.Tables("tbMacro").NewRow
            Dim LastI As Integer

            ' Name keeps the original short name for display, while Filename below holds the
            ' prefixed name on disk.
            drSub("Name") = FileShort
            drSub("Description") = NewDescription
            drSub("SubCategoryID") = SubCategoryID

            ' The ending is held in lower case, so "scr" in any letter case counts as a script;
            ' every other ending, including "fas", is stored as type 3.
            If fext = "scr" Or fext = "SCR" Then
                drSub("Type") = 2
            Else
                drSub("Type") = 3
            End If

            drSub("Filename") = NewFileLsc
            drSub("SaveDate") = Today()
            drSub("UKey") = Hex(Format(Now(), "yyMMddHHmmss"))
            If Expert = True Then
                drSub("Locked") = True
            Else
                drSub("Locked") = False
            End If
            dsMacro.Tables("tbMacro").Rows.Add(drSub)
            SaveXML()

            'Get LAST created ID
            Dim i As Integer = dsMacro.Tables("tbMacro").Rows.Count - 1
            Dim dr As DataRow = dsMacro.Tables("tbMacro").Rows(i)
            ' The MacroID is read from the last row after the save, the same way as in
            ' AddCategory.
            LastI = dr("MacroID")

            Dim itmX As ListViewItem
            itmX = ListView.Items.Add(FileShort)
            ' Only Description and MacroID are added, so the MacroID sits at SubItems(2) as in
            ' LoadListView.
            itmX.SubItems.AddRange(New String() {NewDescription, CStr(LastI)})

            If fext = "scr" Or fext = "SCR" Then
                itmX.ImageKey = "Ico_Scr"
            Else
                itmX.ImageKey = "Ico_Lsp"
            End If

            ' Sorting comes before selecting, and ListView_Click is called with Nothing arguments
            ' so its handling runs for the new selection.
            ListView.Sort()
            itmX.Selected = True
            ListView_Click(Nothing, Nothing)
            SaveOK = True
        Else
            MsgBox(txDestinationFOlder2, MsgBoxStyle.Information, txMacroManager)

        End If
    End Sub
    ''' <summary>
    ''' Works like AddDocument, but instead of copying a file it asks in frmNewFile for a name and a
    ''' type (script or Lisp). It then writes a template file: a header line, help lines as
    ''' comments, and a sample command setting layer ST_CONT. For Lisp, that command sits inside a
    ''' function that the file calls at load.
    ''' </summary>
    Private Sub CreateScript()
        'Translation: Mod. 17.11.08
        Dim NewText As String = txNewScript
        Dim File As String = "", FileShort As String = "", FileLsc As String = "", NewFileLsc As String = "", fext As String = "", PathFile As String = "", ext As String = ""
        Dim CategoryID As Long, SubCategoryID As Long

        Dim NewDescription As String
        Dim LastI As Integer
        SaveOK = False

        If Not Me.TreeView.SelectedNode.Tag Is Nothing And Not Me.TreeView.SelectedNode.Tag = "Root" Then
            If InStr(Me.TreeView.SelectedNode.Tag, "|") > 0 Then
                CategoryID = CLng(Mid(Me.TreeView.SelectedNode.Tag, 1, InStr(Me.TreeView.SelectedNode.Tag, "|") - 1))
                SubCategoryID = CLng(Mid(Me.TreeView.SelectedNode.Tag, InStr(Me.TreeView.SelectedNode.Tag, "|") + 1))
            Else
                MsgBox(txDestinationFOlder2, MsgBoxStyle.Information, txMacroManager)
                Exit Sub
            End If

            FocusToAcad()
            Dim ftypef As New frmNewFile
            ftypef.TopMost = True
            ftypef.ComboBox1.Items.Add(txAcadScr & " (*.scr)")
            ftypef.ComboBox1.Items.Add("AutoCAD Lisp (*.lsp)")
            ftypef.ComboBox1.SelectedIndex = 0
            If ftypef.ShowDialog = Windows.Forms.DialogResult.OK Then
                Try
                    If ftypef.ComboBox1.SelectedIndex = 0 Then
                        ext = ".scr"
                    End If
                    If ftypef.ComboBox1.SelectedIndex = 1 Then
                        ext = ".lsp"
                    End If
                    ' The typed name plus the chosen ending forms the short name, e.g. "draw" with
                    ' index 1 gives draw.lsp.
                    FileShort = ftypef.TextBox1.Text & ext
                Catch Err As GrxCAD.Runtime.Exception
                    MsgBox(txError, MsgBoxStyle.Critical, txMacroManager)
                    Exit Sub
                End Try
            Else
                Exit Sub
            End If

            NewFileLsc = Format(Now(), "yyMMddHHmmss").ToString & FileShort
            ' Unlike AddDocument, the ending is not lowered here; it comes from ext, which this
            ' method sets in lower case.
            fext = Mid(FileShort, FileShort.Length - 2, FileShort.Length)
            FileLsc = FileMacPath & NewFileLsc

            'Create File
            Dim oFile As System.IO.StreamWriter

            ' This StreamWriter constructor creates the file, or overwrites one already at
            ' FileLsc.
            oFile = New System.IO.StreamWriter(FileLsc)
            oFile.Write(";File created by Example-MBA Macromanager - Copyright 2009 Example Software Ltd 0000 Sampletown")
            oFile.WriteLine()

            If fext = "scr" Or fext = "SCR" Then
                oFile.WriteLine(";" & txScrUserHelp)
                oFile.WriteLine(";- " & txScr01)
                oFile.WriteLine(";- " & txScr02)
                oFile.WriteLine(";- " & txScr03)
                oFile.WriteLine(";- " & txScr04)
                oFile.WriteLine(";- " & txScr05)
                oFile.WriteLine(";- " & txScr06)
                oFile.WriteLine("-Layer se ST_CONT ")

            Else 'fext
                oFile.WriteLine(";" & txScrUserHelp)
                oFile.WriteLine(";- " & txScr01)
                oFile.WriteLine(";- " & txScr07)
                oFile.WriteLine(";- " & txScr08)
                oFile.WriteLine(";- " & txScr09)
                oFile.WriteLine(";- " & txScr10)
                oFile.WriteLine()
                ' The template defines the function, and the final (mylisp) line runs it when the
                ' file is loaded; (princ) keeps the function's return value from being echoed.
                oFile.WriteLine("(defun mylisp ()")
                oFile.WriteLine("   (command ""_-layer"" ""_s"" ""ST_CONT"" """")")
                oFile.WriteLine("   ;" & txScr11)
                oFile.WriteLine("   (princ)")
                oFile.WriteLine(")")
                oFile.WriteLine("(mylisp)")
            End If
            ' Closing flushes and releases the file before its row is added and saved.
            oFile.Close()

            NewDescription = txNewDescription
            Dim drSub As DataRow = dsMacro.Tables("tbMacro").NewRow

            drSub("Name") = FileShort
            drSub("Description") = NewDescription
            drSub("SubCategoryID") = SubCategoryID
            If fext = "scr" Or fext = "SCR" Then
                drSub("Type") = 2
            Else
                drSub("Type") = 3
            End If

            drSub("Filename") = NewFileLsc
            drSub("SaveDate") = Today()
            drSub("UKey") = Hex(Format(Now(), "yyMMddHHmmss"))
            If Expert = True Then
                drSub("Locked") = True
            Else
                drSub("Locked") = False
            End If
            dsMacro.Tables("tbMacro").Rows.Add(drSub)
            SaveXML()

            'Get LAST created ID
            Dim i As Integer = dsMacro.Tables("tbMacro").Rows.Count - 1
            Dim dr As DataRow = dsMacro.Tables("tbMacro").Rows(i)
            LastI = dr("MacroID")


            Dim itmX As ListViewItem
            itmX = ListView.Items.Add(FileShort)
            itmX.SubItems.AddRange(New String() {NewDescription, CStr(LastI)})

            If fext = "scr" Or fext = "SCR" Then
                itmX.ImageKey = "Ico_Scr"
            Else
                itmX.ImageKey = "Ico_Lsp"
            End If

            ListView.Sort()
            itmX.Selected = True
            ListView_Click(Nothing, Nothing)
            SaveOK = True

        Else
            ' The root or an untagged node gets this prompt to pick a destination folder, while a
            ' category node got the message above.
            MsgBox(txSelectDestinationfolder, MsgBoxStyle.Information, txMacroManager)
        End If
    End Sub

End Class
