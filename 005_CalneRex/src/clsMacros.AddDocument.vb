' Manages a tree of macro categories and folders, and the list of script and Lisp macros in the
' selected folder. All of this data is held in the dsMacro DataSet and written back through
' SaveXML after each change. Tree node tags encode the target: a bare number is a category ID, and
' "CatID|SubCatID" is a folder. Adding a macro copies or creates its file in FileMacPath under a
' time-stamped name, then adds a tbMacro row and a list item whose third column carries the
' MacroID. Deleting reads that column back and removes the profile rows, the file, its companion
' .xml and the macro row, while Expert decides whether new rows start locked.
Imports System.IO
Imports Microsoft.Win32
Imports CALDATEC_TELVOVAN
Imports CALDATEC_TELVOVAN.clsWindows
Imports ZwSoft.ZwCAD.Runtime

Partial Public Class clsMacros
    Inherits System.Windows.Forms.UserControl

#Region " - Declarations "
    ''' <summary>
    ''' Holds the tables tbCategory, tbSubCategory, tbMacro and tbProfile that the methods here read
    ''' and change; SaveXML persists it after each change.
    ''' </summary>
    Private dsMacro As DataSet
    Private tvRoot As TreeNode
    ''' <summary>
    ''' Directory prefix joined to stored file names by plain concatenation, so it must end with a
    ''' path separator.
    ''' </summary>
    Private FileMacPath As String
    ''' <summary>
    ''' Reset to False at the start of AddDocument and CreateScript and set True only after the
    ''' file, row and list item all exist; any early exit leaves it False.
    ''' </summary>
    Private SaveOK As Boolean      'sichergestellt, dass nur gespeichert wenn Datensatz gespeichert
    ''' <summary>
    ''' When True, each category, folder and macro created here gets Locked = True.
    ''' </summary>
    Private Expert As Boolean

    Private AutoCAD As ZWCAD.ZcadApplication

    ''' <summary>
    ''' Window title and German user messages; the txScr entries are written into new script
    ''' templates as comment lines.
    ''' </summary>
    Private txMacroManager As String = "CALDATEC-MBA Makro-Manager"
    Private txAllDelete As String = "Sollen die markierten Makros gelöscht werden?"
    Private txAllDeleteNode As String = "Soll der Ordner mit allen Unterordnern und Makros gelöscht werden?"
    Private txNewFolder As String = "Neuer Ordner"
    Private txDestinationFolder As String = "Bitte zuerst eine Kategorie oder einen Ordner wählen"
    Private txDestinationFOlder2 As String = "Bitte einen Ordner wählen: Dateien und Skripte werden nur in Ordnern abgelegt"
    Private txNewScript As String = "Neues Skript"
    Private txSelectScript As String = "Skript- oder Lisp-Datei wählen"
    Private txAcadScr As String = "AutoCAD Skript"
    Private txFastLisp As String = "Fast Lisp"
    Private txError As String = "Fehler beim Lesen der Datei"
    Private txNewDescription As String = "Neue Beschreibung"
    Private txScrUserHelp As String = "Hinweise zum Bearbeiten:"
    Private txScr01 As String = "Zeilen, die mit einem Semikolon beginnen, sind Kommentare"
    Private txScr02 As String = "Jede Zeile wird wie in der Befehlszeile eingegeben"
    Private txScr03 As String = "Ein Leerzeichen oder das Zeilenende wirkt wie die Eingabetaste"
    Private txScr04 As String = "Befehle mit _ und - schreiben (z.B. _-Layer), damit kein Dialogfenster erscheint"
    Private txScr05 As String = "Punkte als x,y,z mit Punkt als Dezimalzeichen eingeben"
    Private txScr06 As String = "Beispiel: Layer ST_CONT wird aktuell gesetzt"
    Private txScr07 As String = "Die Funktion mylisp wird beim Laden der Datei ausgeführt"
    Private txScr08 As String = "Befehle werden mit (command ...) aufgerufen"
    Private txScr09 As String = "Eigene Zeilen zwischen (defun mylisp () und (princ) einfügen"
    Private txScr10 As String = "Beispiel: Layer ST_CONT wird aktuell gesetzt"
    Private txScr11 As String = "Hier eigene Befehle einfügen"
    Private txSelectDestinationfolder As String = "Bitte einen Zielordner wählen"
    Friend WithEvents ListView As System.Windows.Forms.ListView
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox

#End Region


    ''' <summary>
    ''' Profile rows referencing the macro go first, one by one through DeleteRecord, then the
    ''' macro's file and companion .xml on disk, then the tbMacro row itself.
    ''' </summary>
    Private Sub DeleteMacro(ByVal MacroID As Integer)
        Dim myFilePathdel As String
        Dim myFilePath As DataRow()
        Dim rowsPrf As DataRow()
        rowsPrf = dsMacro.Tables("tbProfile").Select("MacroID=" & MacroID)
        If rowsPrf.Count > 0 Then
            For x As Integer = 0 To rowsPrf.Count - 1
                DeleteRecord(rowsPrf(x).Item("PrfID"))
            Next
        End If
        myFilePath = dsMacro.Tables("tbMacro").Select("MacroID=" & MacroID)
        ' Filename holds the time-stamped name given by AddDocument or CreateScript, so the full
        ' path is the folder prefix plus that name.
        myFilePathdel = FileMacPath & myFilePath(0).Item("Filename")
        If myFilePathdel <> "" Then
            Dim Ext As String = Mid(myFilePathdel, myFilePathdel.Length - 2, myFilePathdel.Length)
            ' The companion path swaps the last four characters for .xml, e.g. 123456789012a.scr
            ' becomes 123456789012a.xml; this assumes a dot and a three-letter extension.
            Dim XmlPfad As String = Mid(myFilePathdel, 1, myFilePathdel.Length - 4) & ".xml"
            ' The File.Exists checks let the row deletion below go ahead when a file is already
            ' gone.
            If File.Exists(myFilePathdel) Then File.Delete(myFilePathdel)
            If File.Exists(XmlPfad) Then File.Delete(XmlPfad)
        End If
        ' After Delete the row no longer appears in Select results such as those above.
        If myFilePath.Count > 0 Then myFilePath(0).Delete()

    End Sub

    ''' <summary>
    ''' Removes the first profile row with the given PrfID; an unknown ID does nothing.
    ''' </summary>
    Private Sub DeleteRecord(ByVal PrfID As Integer)
        Dim rowsPrf As DataRow()
        rowsPrf = dsMacro.Tables("tbProfile").Select("PrfID=" & PrfID)
        If rowsPrf.Count > 0 Then rowsPrf(0).Delete()
    End Sub

    ''' <summary>
    ''' Deletes the selected list items after one confirmation, skipping any that CheckLocked
    ''' reports as locked, and saves once after all removals.
    ''' </summary>
    Private Sub DeleteMacroFile()
        If ListView.SelectedItems.Count > 0 Then
            Dim ListItem As Integer = 0
            If MsgBox(txAllDelete, MsgBoxStyle.YesNo, txMacroManager) = MsgBoxResult.No Then Exit Sub
            Dim lastitem As Integer
            ' Starts with one slot and grows by ReDim Preserve, so its first removecount entries
            ' are the indices of the unlocked items.
            Dim listremoveitem(0) As Integer
            Dim removecount As Integer = 0
            For lastitem = 0 To ListView.SelectedItems.Count - 1
                If CheckLocked(Nothing, ListView.SelectedItems(lastitem), False) = False Then
                    ReDim Preserve listremoveitem(removecount)
                    listremoveitem(removecount) = ListView.SelectedItems(lastitem).Index
                    removecount += 1
                End If
            Next
            Dim remitem As Integer
            ' Items are removed from the last collected index back to the first: SelectedItems
            ' lists items in ascending index order, so removing a later item never shifts the
            ' index of one still waiting.
            For remitem = 0 To removecount - 1
                Dim listvar As Integer = removecount - remitem - 1
                ListItem = listremoveitem(listvar)
                ' Column 2 is the MacroID, because SubItems(0) is the item text and the
                ' description sits at 1, both in LoadListView and after adding a macro; the ID
                ' must fit an Int16.
                Dim MacroID As Int16 = Convert.ToInt16(ListView.Items(ListItem).SubItems(2).Text)
                DeleteMacro(MacroID)
                ListView.Items(ListItem).Remove()
            Next
            SaveXML()

            ' After the loop ListItem is the lowest removed index, so if index 3 was the lowest,
            ' item 2 gets selection; with index 0, or nothing removed, nothing is selected.
            If ListItem > 0 Then
                ListView.Items(ListItem - 1).Selected = True
                ListView.Items(ListItem - 1).Focused = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the list with the macros of one folder, matched on SubcategoryID only; Tag and column
    ''' 2 both carry the MacroID, and the icon follows Type, with a locked variant when CheckLocked
    ''' returns True.
    ''' </summary>
    Private Sub LoadListView(ByVal CategoryID As Long, ByRef tvNode As TreeNode, ByVal SubCategoryID As Long)
        ListView.AllowDrop = True
        ListView.Items.Clear()
        Dim tst As ListViewItem
        Dim rowsmacro As DataRow()
        rowsmacro = dsMacro.Tables("tbMacro").Select("SubcategoryID=" & SubCategoryID)
        If rowsmacro.Length > 0 Then
            For i = 0 To rowsmacro.Length - 1
                tst = ListView.Items.Add(rowsmacro(i).Item("Name"))
                tst.Tag = rowsmacro(i).Item("MacroID")
                If IsDBNull(rowsmacro(i).Item("MacroID")) = False Then
                    ' The column order Description, MacroID, SaveDate is what DeleteMacroFile
                    ' relies on when it reads SubItems(2).
                    tst.SubItems.AddRange(New String() {rowsmacro(i).Item("Description"), rowsmacro(i).Item("MacroID"), rowsmacro(i).Item("SaveDate")})
                    ' Type 1, 2 and 3 pick the Lim2, script and Lisp icons; any other Type leaves
                    ' the item without an image.
                    If rowsmacro(i).Item("Type") = "1" Then
                        If CheckLocked(Nothing, tst, True) = True Then
                            tst.ImageKey = "Lim2Locked"
                        Else
                            tst.ImageKey = "Lim2"
                        End If
                    ElseIf rowsmacro(i).Item("Type") = "2" Then
                        If CheckLocked(Nothing, tst, True) = True Then
                            tst.ImageKey = "Ico_ScrLocked"
                        Else
                            tst.ImageKey = "Ico_Scr"
                        End If
                    ElseIf rowsmacro(i).Item("Type") = "3" Then
                        If CheckLocked(Nothing, tst, True) = True Then
                            tst.ImageKey = "Ico_LspLocked"
                        Else
                            tst.ImageKey = "Ico_Lsp"
                        End If
                    End If
                End If
            Next
            ' The first item gets focus and selection so later actions have a current item; with
            ' no rows the list stays empty.
            ListView.Items(0).Focused = True
            ListView.Items(0).Selected = True
        End If
    End Sub

    Private Sub TreeNode_Delete()
        ' The lock check comes before the confirmation, so a locked node is left alone without
        ' asking.
        If CheckLocked(TreeView.SelectedNode, Nothing, False) = True Then Exit Sub
        If MsgBox(txAllDeleteNode, MsgBoxStyle.YesNo, txMacroManager) = MsgBoxResult.No Then Exit Sub


        ' A tag with a bar is a folder: for "3|12" the text after the bar, 12, is the folder ID.
        ' Without a bar the whole tag is the category ID.
        If InStr(TreeView.SelectedNode.Tag, "|") > 0 Then
            Dim SubcatID As Integer = CLng(Mid(TreeView.SelectedNode.Tag, InStr(TreeView.SelectedNode.Tag, "|") + 1))
            DeleteSubCategory(SubcatID)
        Else
            Dim CatID As Integer = CLng(TreeView.SelectedNode.Tag)
            DeleteCategory(CatID)
        End If

        ' Data is saved before the tree node goes, and the node's children are cleared before it
        ' is removed from its parent.
        SaveXML()
        TreeView.SelectedNode.Nodes.Clear()
        TreeView.SelectedNode.Remove()

    End Sub

    ''' <summary>
    ''' Appends a category row, saves, then adds a matching root-level node and opens it for
    ''' renaming.
    ''' </summary>
    Private Sub AddCategory()
        Dim txNewLocation As String = txNewFolder
        Dim drNewLocation As DataRow = dsMacro.Tables("tbCategory").NewRow
        drNewLocation.Item("CategoryName") = txNewLocation
        drNewLocation.Item("SaveDate") = Today
        ' UKey is the yyMMddHHmmss time stamp read as a number and written in hexadecimal, so two
        ' rows made in the same second get the same key.
        drNewLocation.Item("UKey") = Hex(Format(Now(), "yyMMddHHmmss"))
        If Expert = True Then
            drNewLocation.Item("Locked") = True
        Else
            drNewLocation.Item("Locked") = False
        End If
        dsMacro.Tables("tbCategory").Rows.Add(drNewLocation)
        SaveXML()
        Dim drLastRowCat As DataRow
        Dim LastRowCat As Integer
        ' The row just added is the last in Rows, and its CategoryID is read back after SaveXML to
        ' build the new node's tag.
        LastRowCat = dsMacro.Tables("tbCategory").Rows.Count - 1
        drLastRowCat = dsMacro.Tables("tbCategory").Rows(LastRowCat)
        Dim LastCatID As Integer = drLastRowCat.Item("CategoryID")

        Dim tvnode As New TreeNode
        tvnode.Text = txNewLocation
        ' A bare number tag marks a category for TreeNode_Delete, AddFolder and AddDocument.
        tvnode.Tag = LastCatID.ToString
        tvRoot.Nodes.Add(tvnode)
        tvnode.EnsureVisible()
        tvnode.ImageKey = "hard drive"
        tvnode.SelectedImageKey = "hard drive"
        TreeView.SelectedNode = tvnode
        ' LabelEdit must be on before BeginEdit, which otherwise throws; the user can then rename
        ' the default folder text at once.
        TreeView.LabelEdit = True
        tvnode.BeginEdit()
    End Sub

    ''' <summary>
    ''' Adds a folder row under the selected category or folder and a matching tree node opened for
    ''' renaming.
    ''' </summary>
    Private Sub AddFolder()
        Dim CatID As Long
        Dim subCatID As Long
        Dim txNewLocation As String = txNewFolder
        ' The root node, tagged "Root", and untagged nodes cannot take a folder; they get a
        ' message instead.
        If TreeView.SelectedNode.Tag IsNot Nothing And Not TreeView.SelectedNode.Tag = "Root" Then
            If InStr(TreeView.SelectedNode.Tag, "|") > 0 Then    'SubCategory           CatId|SubCatID
                CatID = Mid(TreeView.SelectedNode.Tag, 1, InStr(TreeView.SelectedNode.Tag, "|") - 1)
                subCatID = Mid(TreeView.SelectedNode.Tag, InStr(TreeView.SelectedNode.Tag, "|") + 1)
            Else                                                 'Category CatID
                ' With a category selected the folder is top level, shown by parent 0 in
                ' SubCategoryIDF; with a folder selected, the new one inherits its CatID and takes
                ' that folder's ID as parent.
                CatID = Convert.ToInt16(TreeView.SelectedNode.Tag)
                subCatID = 0
            End If

            Dim drNewLocation As DataRow = dsMacro.Tables("tbSubCategory").NewRow
            drNewLocation.Item("SubCategoryName") = txNewLocation
            drNewLocation.Item("CategoryID") = CatID
            drNewLocation.Item("SubCategoryIDF") = subCatID
            drNewLocation.Item("SaveDate") = Today
            drNewLocation.Item("UKey") = Hex(Format(Now(), "yyMMddHHmmss"))
            If Expert = True Then
                drNewLocation.Item("Locked") = True
            Else
                drNewLocation.Item("Locked") = False
            End If
            dsMacro.Tables("tbSubCategory").Rows.Add(drNewLocation)
            SaveXML()
            Dim drLastRowCat As DataRow
            Dim LastRowCat As Integer
            LastRowCat = dsMacro.Tables("tbSubCategory").Rows.Count - 1
            drLastRowCat = dsMacro.Tables("tbSubCategory").Rows(LastRowCat)
            Dim LastCatID As Integer = drLastRowCat.Item("SubCategoryID")

            Dim tvnode As New TreeNode
            tvnode.Text = txNewLocation
            ' The new tag keeps the category ID before the bar, so a folder nested at any depth
            ' still names its category.
            tvnode.Tag = CatID.ToString & "|" & LastCatID.ToString
            TreeView.SelectedNode.Nodes.Add(tvnode)
            tvnode.Expand()
            tvnode.EnsureVisible()
            TreeView.SelectedNode = tvnode
            TreeView.LabelEdit = True
            tvnode.BeginEdit()
        Else
            MsgBox(txDestinationFolder, MsgBoxStyle.Information, txMacroManager)
        End If

    End Sub

    ''' <summary>
    ''' Adds an existing script, Lisp or Fast Lisp file to the selected folder, either chosen in a
    ''' dialog or passed in as InputFile.
    ''' </summary>
    Private Sub AddDocument(Optional ByVal InputFile As String = "")
        Dim tvnode As ListViewItem
        Dim CatID As Long
        Dim subCatID As Long
        Dim txNewScriptName As String = txNewScript
        Dim txPath As String = ""
        Dim txfile As String = ""
        Dim txFileMacro As String = ""
        Dim txNewFileName As String = ""
        Dim sExtension As String = ""
        SaveOK = False
        If TreeView.SelectedNode.Tag IsNot Nothing And Not TreeView.SelectedNode.Tag = "Root" Then
            If InStr(TreeView.SelectedNode.Tag, "|") > 0 Then    'SubCategory           CatId|SubCatID
                CatID = Mid(TreeView.SelectedNode.Tag, 1, InStr(TreeView.SelectedNode.Tag, "|") - 1)
                subCatID = Mid(TreeView.SelectedNode.Tag, InStr(TreeView.SelectedNode.Tag, "|") + 1)
            Else                                                 'Category CatID
                ' Macros live only in folders, so a category node, whose tag has no bar, is
                ' refused.
                MsgBox(txDestinationFOlder2, MsgBoxStyle.Information, txMacroManager)
                Exit Sub
            End If

            ' An empty InputFile opens a file dialog for .scr, .lsp or .fas; cancelling ends the
            ' method with nothing changed.
            If InputFile = "" Then
                Dim opnfiledialog As New OpenFileDialog
                opnfiledialog.Filter = txAcadScr & " (*.scr)|*.scr|AutoCAD Lisp (*.lsp)|*.lsp|" & txFastLisp & " (*.fas)|*.fas"      '*.fas (Fast Lisp)
                opnfiledialog.RestoreDirectory = True
                opnfiledialog.Title = txSelectScript
                opnfiledialog.Multiselect = False
                If opnfiledialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Try
                        txPath = opnfiledialog.FileName
                        txfile = opnfiledialog.SafeFileName
                    Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                        MsgBox(txError, MsgBoxStyle.Critical, txMacroManager)
                        Exit Sub
                    End Try
                Else
                    Exit Sub
                End If
            Else
                txPath = InputFile
                ' The name after the last backslash or slash is used; with neither, InStrRev gives 0
                ' and the whole path is the name.
                txfile = Mid(txPath, InStrRev(Replace(txPath, "/", "\"), "\") + 1, txPath.Length)
            End If

            ' A 12-digit time stamp prefix keeps copies apart by the second, so a.lsp is stored as
            ' twelve digits followed by a.lsp; File.Copy does not overwrite, so the same name
            ' added twice in one second throws.
            txNewFileName = Format(Now(), "yyMMddHHmmss").ToString & txfile
            ' The last three characters, lowercased, form the extension: "Test.SCR" has 8
            ' characters, so Mid starts at 6 and yields "scr".
            sExtension = LCase(Mid(txfile, txfile.Length - 2, txfile.Length))
            txFileMacro = FileMacPath & txNewFileName
            File.Copy(txPath, txFileMacro)

            ' A .xml file beside the source with the same base name is copied along, matching the
            ' companion that DeleteMacro removes.
            Dim Srcxml As String = Mid(txPath, 1, txPath.Length - 4) & ".xml"
            Dim Destxml As String = Mid(txFileMacro, 1, txFileMacro.Length - 4) & ".xml"
            If File.Exists(Srcxml) Then File.Copy(Srcxml, Destxml)

            Dim txDescription As String = txNewDescription
            Dim drNewScript As DataRow = dsMacro.Tables("tbMacro").NewRow
            drNewScript.Item("Name") = txfile
            drNewScript.Item("Description") = txDescription
            ' Only the folder ID is stored in the row; CatID serves just to parse the tag.
            drNewScript.Item("SubCategoryID") = subCatID
            ' "scr" in any letter case counts as a script (Type 2). Every other extension,
            ' including .lsp and .fas, becomes Type 3.
            If sExtension = "scr" Or sExtension = "SCR" Then
                drNewScript.Item("Type") = 2
            Else
                drNewScript.Item("Type") = 3
            End If
            drNewScript.Item("Filename") = txNewFileName
            drNewScript.Item("SaveDate") = Today
            drNewScript.Item("UKey") = Hex(Format(Now(), "yyMMddHHmmss"))
            If Expert = True Then
                drNewScript.Item("Locked") = True
            Else
                drNewScript.Item("Locked") = False
            End If
            dsMacro.Tables("tbMacro").Rows.Add(drNewScript)
            SaveXML()
            Dim drLastRowCat As DataRow
            Dim LastRowCat As Integer
            LastRowCat = dsMacro.Tables("tbMacro").Rows.Count - 1
            drLastRowCat = dsMacro.Tables("tbMacro").Rows(LastRowCat)
            ' The MacroID of the appended row is read back for the list item's column 2.
            Dim LastCatID As Integer = drLastRowCat.Item("MacroID")

            tvnode = ListView.Items.Add(txfile)
            ' The description at column 1 and the MacroID at column 2 are what DeleteMacroFile
            ' reads.
            tvnode.SubItems.AddRange(New String() {txDescription, LastCatID})
            If sExtension = "scr" Or sExtension = "SCR" Then
                tvnode.ImageKey = "Ico_Scr"
            Else
                tvnode.ImageKey = "Ico_Lsp"
            End If
            ' After sorting, the new item is selected and the click handler runs as if the user
            ' had clicked it.
            ListView.Sort()
            tvnode.Selected = True
            ListView_Click(Nothing, Nothing)
            SaveOK = True
        Else
            MsgBox(txDestinationFOlder2, MsgBoxStyle.Information, txMacroManager)
        End If
    End Sub


    ''' <summary>
    ''' Creates a new .scr or .lsp file from a template in FileMacPath, then registers it in the
    ''' selected folder the same way AddDocument does.
    ''' </summary>
    Private Sub CreateScript()
        Dim CatID As Long
        Dim subCatID As Long
        Dim txPath As String = ""
        Dim txfile As String = ""
        Dim txFileMacro As String = ""

        Dim sFiletyp As String

        Dim txNewFileName As String = ""
        Dim txNewScriptName As String = txNewScript
        Dim sExtension As String = ""
        Dim sDScrMacro As String = ""
        Dim sDescr As String = ""

        SaveOK = False
        If TreeView.SelectedNode.Tag IsNot Nothing And Not TreeView.SelectedNode.Tag = "Root" Then
            If InStr(TreeView.SelectedNode.Tag, "|") > 0 Then    'SubCategory           CatId|SubCatID
                CatID = Mid(TreeView.SelectedNode.Tag, 1, InStr(TreeView.SelectedNode.Tag, "|") - 1)
                subCatID = Mid(TreeView.SelectedNode.Tag, InStr(TreeView.SelectedNode.Tag, "|") + 1)
            Else                                                 'Category CatID
                MsgBox(txDestinationFOlder2, MsgBoxStyle.Information, txMacroManager)
                Exit Sub
            End If

            FocusToAcad()

            Dim itemFile As New frmNewFile
            itemFile.TopMost = True
            itemFile.ComboBox1.Items.Add(txAcadScr & " (*.scr)")
            itemFile.ComboBox1.Items.Add("AutoCAD Lisp (*.lsp)")
            itemFile.ComboBox1.SelectedIndex = 0
            ' frmNewFile supplies the name in TextBox1; index 0 of its combo box means .scr and
            ' index 1 means .lsp, and the extension is appended to the typed name.
            If itemFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                Try
                    If itemFile.ComboBox1.SelectedIndex = 0 Then
                        sExtension = ".scr"
                    End If
                    If itemFile.ComboBox1.SelectedIndex = 1 Then
                        sExtension = ".lsp"
                    End If
                    txfile = itemFile.TextBox1.Text & sExtension
                Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                    MsgBox(txError, MsgBoxStyle.Critical, txMacroManager)
                    Exit Sub
                End Try
            Else
                Exit Sub
            End If

            txNewFileName = Format(Now(), "yyMMddHHmmss").ToString & txfile
            ' Here the extension comes from the code and is always lowercase, so ".scr" yields
            ' "scr", which matches without LCase.
            sExtension = Mid(txfile, txfile.Length - 2, txfile.Length)
            txFileMacro = FileMacPath & txNewFileName

            ' The template starts with a header line, followed by help lines commented with a
            ' semicolon.
            Dim sw As StreamWriter = New StreamWriter(txFileMacro)
            sw.Write(";File created by CALDATEC-TELVOVAN Macromanager - Copyright 2009 CALDATEC AG CH-1234 Musterstadt")
            sw.WriteLine()
            If sExtension = "scr" Or sExtension = "SCR" Then
                sw.WriteLine(";" & txScrUserHelp)
                sw.WriteLine(";- " & txScr01)
                sw.WriteLine(";- " & txScr02)
                sw.WriteLine(";- " & txScr03)
                sw.WriteLine(";- " & txScr04)
                sw.WriteLine(";- " & txScr05)
                sw.WriteLine(";- " & txScr06)
                ' The trailing space works as Enter and ends the layer command after the name, as
                ' the help lines describe.
                sw.WriteLine("-Layer se ST_CONT ")
            Else
                sw.WriteLine(";" & txScrUserHelp)
                sw.WriteLine(";- " & txScr01)
                sw.WriteLine(";- " & txScr07)
                sw.WriteLine(";- " & txScr08)
                sw.WriteLine(";- " & txScr09)
                sw.WriteLine(";- " & txScr10)
                sw.WriteLine()
                sw.WriteLine("(defun mylisp ()")
                ' VB doubles quotes, so the file gets (command "_-layer" "_s" "ST_CONT" ""), where
                ' the final empty string ends the command.
                sw.WriteLine("   (command ""_-layer"" ""_s"" ""ST_CONT"" """")")
                sw.WriteLine("   ;" & txScr11)
                sw.WriteLine("   (princ)")
                sw.WriteLine(")")
                ' Calling (mylisp) at the end makes the function run when the file is loaded.
                sw.WriteLine("(mylisp)")
            End If

            ' The writer is closed before the row is added, so the file is complete on disk when
            ' it is listed.
            sw.Close()

            Dim txDescription As String = txNewDescription
            Dim drNewScript As DataRow = dsMacro.Tables("tbMacro").NewRow
            drNewScript.Item("Name") = txfile
            drNewScript.Item("Description") = txDescription
            drNewScript.Item("SubCategoryID") = subCatID
            If sExtension = "scr" Or sExtension = "SCR" Then
                drNewScript.Item("Type") = 2
            Else
                drNewScript.Item("Type") = 3
            End If
            drNewScript.Item("Filename") = txNewFileName
            drNewScript.Item("SaveDate") = Today
            drNewScript.Item("UKey") = Hex(Format(Now(), "yyMMddHHmmss"))
            If Expert = True Then
                drNewScript.Item("Locked") = True
            Else
                drNewScript.Item("Locked") = False
            End If
            dsMacro.Tables("tbMacro").Rows.Add(drNewScript)
            SaveXML()
            Dim drLastRowCat As DataRow
            Dim LastRowCat As Integer
            LastRowCat = dsMacro.Tables("tbMacro").Rows.Count - 1
            drLastRowCat = dsMacro.Tables("tbMacro").Rows(LastRowCat)
            Dim LastCatID As Integer = drLastRowCat.Item("MacroID")

            Dim tvnode As ListViewItem = ListView.Items.Add(txfile)
            tvnode.SubItems.AddRange(New String() {txDescription, LastCatID})
            If sExtension = "scr" Or sExtension = "SCR" Then
                tvnode.ImageKey = "Ico_Scr"
            Else
                tvnode.ImageKey = "Ico_Lsp"
            End If
            ListView.Sort()
            tvnode.Selected = True
            ListView_Click(Nothing, Nothing)
            SaveOK = True
        Else
            MsgBox(txSelectDestinationfolder, MsgBoxStyle.Information, txMacroManager)
        End If

    End Sub

End Class
