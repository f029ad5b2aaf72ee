Imports Microsoft.Win32
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwcadStandin
Imports P = CalneRex.Tests.DesignerPalettes

''' <summary>
''' The macro manager (MBA_Macromanager / MACROMANAGER, MBA_MACROUPDATE) on a temporary Macros.xml (HKCU
''' Macros\xmlpath, macro files in Macros\FileMacPath) and the library database the build makes.
''' </summary>
Public Class MacrosTests

    ''' <summary>
    ''' Path of the macro data set the tests write and read back. It lies under Home, and Installed
    ''' points the registry's xmlpath value at it, so the palette and the tests use the same file.
    ''' </summary>
    Private Shared ReadOnly Property XmlFile As String
        Get
            Return IO.Path.Combine(Home, "Macros.xml")
        End Get
    End Property

    Private Shared ReadOnly Property MacroFolder As String
        Get
            ' The trailing slash is needed because callers build file paths by plain concatenation
            ' (MacroFolder & "1Layer.scr"). The registry's FileMacPath value receives the same
            ' string, so the palette's own paths line up with the ones the tests check.
            Return IO.Path.Combine(Home, "Makros") & "/"
        End Get
    End Property

    ''' <summary>The registry of an installation: the macro data set and folder, the library and its category.</summary>
    Private Shared Sub Installed()
        ' Creates the macro folder first, since the scripts, LISP files and copied macro files of
        ' the later tests are written into it.
        Directory.CreateDirectory(MacroFolder)
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\Macros", "xmlpath", XmlFile)
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\Macros", "FileMacPath", MacroFolder)
        ' Category "3" and SubCategory "30" choose the library shown in ComboBox1/ComboBox2. The
        ' first test reads them back as "Aluminiumprofile" and "Fassade", and profile rows taken
        ' from that library carry Supplier 3.
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\Frame", "Category", "3")
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\Frame", "SubCategory", "30")
        P.Library()
    End Sub

    ''' <summary>The shipped Macros.xml (empty tables), as a data set.</summary>
    Private Shared Function Shipped() As DataSet
        Dim ds As New DataSet()
        ' The shipped file's tables are empty, so only its schema comes along. Every test builds
        ' its rows on this data set, and the rows then get the column types and keys that file
        ' defines.
        ds.ReadXml(IO.Path.Combine(InstallDir, "Database", "Macros.xml"))
        Return ds
    End Function

    ''' <summary>Adds a row of column/value pairs (unlocked, dated today, with a key, unless given).</summary>
    Private Shared Function Add(ds As DataSet, table As String, ParamArray values As Object()) As DataRow
        ' Defaults are set before the pairs are applied, so a pair such as "Locked", True or
        ' "UKey", "K1" overrides them.
        Dim r As DataRow = ds.Tables(table).NewRow()
        r("Locked") = False
        r("SaveDate") = Today
        ' The default key is the table name plus the row count before the insert: the first
        ' tbCategory row gets "tbCategory0", the second "tbCategory1". Keys stay distinct within a
        ' table as long as no caller supplies a clashing one.
        r("UKey") = table & ds.Tables(table).Rows.Count
        ' Values come as column/value pairs, stepping by two. An odd count makes values(i + 1) run
        ' past the end and throw.
        For i As Integer = 0 To values.Length - 1 Step 2
            r(CStr(values(i))) = values(i + 1)
        Next
        ds.Tables(table).Rows.Add(r)
        Return r
    End Function

    ''' <summary>The macro data set as the palette left it on disk.</summary>
    Private Shared Function Saved() As DataSet
        Dim ds As New DataSet()
        ' Read back without a schema argument, so column types come only from a schema written
        ' into the file. The casts of Picture to Byte() and of Locked to Boolean further down
        ' depend on that.
        ds.ReadXml(XmlFile)
        Return ds
    End Function

    Private Shared Function Node(parent As TreeNode, text As String) As TreeNode
        ' Matches only direct children by exact text. First throws InvalidOperationException when
        ' none matches, which fails the test at the lookup.
        Return parent.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = text)
    End Function

    Private Shared Function Item(m As Object, text As String) As ListViewItem
        ' Looks up the palette's ListView by member name and throws when no item has exactly that
        ' text.
        Return CType(Member(m, "ListView"), ListView).Items.Cast(Of ListViewItem)().First(Function(i) i.Text = text)
    End Function

    ''' <summary>Selects one list item as a click does.</summary>
    Private Shared Sub SelectItem(m As Object, text As String)
        Dim lv As ListView = Member(m, "ListView")
        ' Clearing first leaves exactly one selected item, so the palette's selection handling
        ' sees a single macro, as a user click would give.
        lv.SelectedItems.Clear()
        Item(m, text).Selected = True
    End Sub

    ''' <summary>Renames a tree node through its label editor, as typing a name and Enter do.</summary>
    Private Shared Sub TypeLabel(tv As TreeView, node As TreeNode, text As String)
        ' The label editor only exists while the node is editing. The second call in the rename
        ' test therefore also checks that a refused name reopened the editor.
        Assert.True(node.IsEditing)
        ' Mono's tree view keeps its label editor in a field.
        Dim box As TextBox = GetType(TreeView).GetField("edit_text_box", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(tv)
        box.Text = text
        ' EndEdit(False) commits rather than cancels, so the palette's after-label-edit handling
        ' runs with the typed text and can accept or refuse it.
        node.EndEdit(False)
    End Sub

    ''' <summary>A folder "Fassade / Pfosten" holding the macro (profile combination) "Riegel"; the palette opened on it.</summary>
    Private Shared Function WithMacro() As Object
        Dim ds As DataSet = Shipped()
        Add(ds, "tbCategory", "CategoryName", "Fassade")
        ' CategoryID 1 and SubCategoryID 1 below are the IDs of the first rows added.
        ' SubCategoryIDF 0 puts the folder directly under its category.
        Add(ds, "tbSubCategory", "CategoryID", 1, "SubCategoryIDF", 0, "SubCategoryName", "Pfosten")
        Add(ds, "tbMacro", "Name", "Riegel", "Description", "Riegel 60", "SubCategoryID", 1, "Type", 1, "Filename", "")
        ds.WriteXml(XmlFile, XmlWriteMode.WriteSchema)
        ' Node "1|1" names category 1 and folder 1, so the palette opens on Pfosten. The first
        ' test shows the same "category|folder" form in a tree node's Tag.
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\Macros", "Node", "1|1")
        Dim m As Object = P.Macros()
        ' Riegel is selected up front, so the callers' buttons act on this macro. Each caller
        ' closes the palette again in its Finally.
        SelectItem(m, "Riegel")
        Return m
    End Function

    ''' <summary>Chooses a drawing in the library dialog (frmLib): its folder, then the drawing, then OK.</summary>
    Shared Sub ChooseInLibrary(f As Form, folder As String, drawing As String, ParamArray toggles As String())
        ' BeginInvoke queues the clicks on the dialog's own message loop, so they run once the
        ' modal dialog is up, not before it is shown.
        f.BeginInvoke(New Action(
            Sub()
                Dim tv As TreeView = Find(f, "TreeView1")
                Dim dir As TreeNode = tv.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = folder)
                ' The folder is selected before the drawing, which is looked up among that
                ' folder's child nodes.
                tv.SelectedNode = dir
                tv.SelectedNode = dir.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = drawing)
                For Each t As String In toggles
                    Dim c As CheckBox = Find(f, t)
                    ' Each named check box is flipped, not set, so the result depends on its state
                    ' when the dialog opens. The library test flips CheckBox1 and CheckBox2 from
                    ' unchecked to get a rotated and mirrored row.
                    c.Checked = Not c.Checked
                Next
                CType(Find(f, "OK_Button"), Button).PerformClick()
            End Sub))
    End Sub

    <Fact>
    Public Sub Tree_ShowsCategoriesFoldersAndMacrosOfMacrosXml_TheStoredFolderOpen()
        ' The body runs only when RanInChild returns False, with Installed handed over as the
        ' setup for that run.
        If RanInChild(GetType(MacrosTests), AddressOf Installed) Then Return
        Dim ds As DataSet = Shipped()
        Add(ds, "tbCategory", "CategoryName", "Fassade")
        ' Werksnormen and its folder Stahl are locked. The assertions below check that locked
        ' entries get the "…Locked" image keys.
        Add(ds, "tbCategory", "CategoryName", "Werksnormen", "Locked", True)
        Add(ds, "tbSubCategory", "CategoryID", 1, "SubCategoryIDF", 0, "SubCategoryName", "Pfosten")
        Add(ds, "tbSubCategory", "CategoryID", 1, "SubCategoryIDF", 1, "SubCategoryName", "Riegel")
        Add(ds, "tbSubCategory", "CategoryID", 2, "SubCategoryIDF", 0, "SubCategoryName", "Stahl", "Locked", True)
        ' Both macros belong to SubCategoryID 2 (Riegel), Anderes to 1 (Pfosten). With Node "1|2"
        ' only the first two may appear in the list.
        Add(ds, "tbMacro", "Name", "Achsen.scr", "Description", "Achsen zeichnen", "SubCategoryID", 2, "Type", 2, "Filename", "1Achsen.scr")
        Add(ds, "tbMacro", "Name", "Riegel 60", "Description", "Riegel mit Deckel", "SubCategoryID", 2, "Type", 1, "Filename", "", "Locked", True)
        Add(ds, "tbMacro", "Name", "Anderes", "Description", "", "SubCategoryID", 1, "Type", 1, "Filename", "")
        ds.WriteXml(XmlFile, XmlWriteMode.WriteSchema)
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\Macros", "Node", "1|2")

        Dim m As Object = P.Macros()
        Try
            Dim tv As TreeView = Member(m, "TreeView")
            Dim root As TreeNode = tv.Nodes(0)
            Assert.Equal("CALDATEC-MBA Makro-Manager", root.Text)
            Dim riegel As TreeNode = Node(Node(Node(root, "Fassade"), "Pfosten"), "Riegel")
            ' The Tag holds category and folder ID as "1|2", the same form as the stored Node
            ' value, which is how the stored folder is found again.
            Assert.Equal("1|2", CStr(riegel.Tag))
            ' The stored folder is opened and selected.
            Assert.Same(riegel, tv.SelectedNode)
            Assert.True(riegel.Parent.IsExpanded)
            Assert.Equal("hard driveLocked", Node(root, "Werksnormen").ImageKey)
            Assert.Equal("ClosedFolderLocked", Node(Node(root, "Werksnormen"), "Stahl").ImageKey)
            ' The list: the selected folder's macros only, with their headers and type icons.
            Dim lv As ListView = Member(m, "ListView")
            Assert.Equal({"Name", "Beschreibung", "ID", "Datum"}, lv.Columns.Cast(Of ColumnHeader)().Select(Function(c) c.Text).ToArray())
            ' Sorted before comparing, so only the set of items is checked, not the list's order.
            Assert.Equal({"Achsen.scr", "Riegel 60"}, lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray())
            Assert.Equal("Ico_Scr", Item(m, "Achsen.scr").ImageKey)
            ' Type 1 with Locked gives "Lim2Locked", and type 2 (script) gives "Ico_Scr".
            Assert.Equal("Lim2Locked", Item(m, "Riegel 60").ImageKey)
            ' The third column is the macro ID. Achsen.scr was added first and shows "1".
            Assert.Equal({"Achsen zeichnen", "1"}, {Item(m, "Achsen.scr").SubItems(1).Text, Item(m, "Achsen.scr").SubItems(2).Text})
            ' The library's category and system from the registry (dbLIM).
            Assert.Equal("Aluminiumprofile", CType(Member(m, "ComboBox1"), ComboBox).Text)
            Assert.Equal("Fassade", CType(Member(m, "ComboBox2"), ComboBox).Text)
            ' Selecting a macro shows it; a locked one cannot be edited, a script has no profile rows to copy.
            SelectItem(m, "Riegel 60")
            Assert.Equal("Riegel mit Deckel", CType(Member(m, "txtBBezeichnung"), TextBox).Text)
            ' For a locked macro the file box and the profile grid are disabled, so it cannot be
            ' edited.
            Assert.False(CType(Member(m, "txtBDatei"), TextBox).Enabled)
            Assert.False(CType(Member(m, "DataGridView1"), DataGridView).Enabled)
            SelectItem(m, "Achsen.scr")
            Assert.True(CType(Member(m, "txtBDatei"), TextBox).Enabled)
            ' A script has no profile rows, so copying is disabled while it is selected.
            Assert.False(CType(Member(m, "btnCopyMacro"), ToolStripButton).Enabled)
            ' Opening the palette leaves the registry's xmlpath as it was.
            Assert.Equal(XmlFile, Registry.GetValue("HKEY_CURRENT_USER\Software\CALDATEC\Macros", "xmlpath", Nothing))
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub Execute_RunsAScript_InsertsTheMacrosDrawings_LoadsALispFile()
        If RanInChild(GetType(MacrosTests), AddressOf Installed) Then Return
        Dim tuer As String = IO.Path.Combine(Home, "TUER.dwg")
        ' A drawing file holding one 900-unit line. It is later inserted as block TUER.
        File.WriteAllText(tuer, "ZWCAD-STANDIN-DRAWING 1" & vbLf & "Line" & vbTab & "start=0,0,0" & vbTab & "end=900,0,0" & vbLf)
        ' The script creates layer MAKRO1. The assertions below check that layer and the current
        ' layer after the run.
        File.WriteAllLines(MacroFolder & "1Layer.scr", {";Layer anlegen", "-Layer M MAKRO1 ", "x_lay"})
        File.WriteAllText(MacroFolder & "1Hilfe.lsp", "(princ)")
        Dim ds As DataSet = Shipped()
        Add(ds, "tbCategory", "CategoryName", "Fassade")
        Add(ds, "tbSubCategory", "CategoryID", 1, "SubCategoryIDF", 0, "SubCategoryName", "Pfosten")
        Add(ds, "tbMacro", "Name", "Layer.scr", "Description", "", "SubCategoryID", 1, "Type", 2, "Filename", "1Layer.scr")
        Add(ds, "tbMacro", "Name", "Riegel", "Description", "", "SubCategoryID", 1, "Type", 1, "Filename", "")
        Add(ds, "tbMacro", "Name", "Hilfe.lsp", "Description", "", "SubCategoryID", 1, "Type", 3, "Filename", "1Hilfe.lsp")
        ' The profile combination: a library drawing (category 3) and a drawing file, each with its offset,
        ' mirroring, rotation and layer.
        Add(ds, "tbProfile", "MacroID", 2, "Supplier", 3, "Dwg", "RR60x40.dwg", "DiffX", 10, "DiffY", 20, "MirrX", -1, "MirrY", 1, "Rotate", 90, "Layer", "AL_EDGE")
        Add(ds, "tbProfile", "MacroID", 2, "Supplier", 0, "Dwg", tuer, "DiffX", 200, "DiffY", 0, "MirrX", 1, "MirrY", 1, "Rotate", 0, "Layer", "0")
        ds.WriteXml(XmlFile, XmlWriteMode.WriteSchema)
        ' Opens on Pfosten, folder 1, which holds all three macros.
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\Macros", "Node", "1|1")
        Dim m As Object = P.Macros()
        Try
            Dim said As New List(Of String)
            ' A script runs in the drawing (SCRIPT).
            SelectItem(m, "Layer.scr")
            ' After each run said must stay empty; the final assertion checks that none of the
            ' three runs left a message.
            said.AddRange(P.Answering(Sub() Member(m, "btnExecute").PerformClick(), Sub(f) P.Press(f, "OK")))
            Assert.NotNull(Layer("MAKRO1"))
            Assert.Equal("XREF", CurrentLayer(), StringComparer.OrdinalIgnoreCase)
            ' A profile combination: its script inserts the drawings at the picked point.
            SelectItem(m, "Riegel")
            ' The picked insertion point for the profile combination, read from the host's input.
            Host.Input = New StringReader("100,50" & vbLf)
            said.AddRange(P.Answering(Sub() Member(m, "btnExecute").PerformClick(), Sub(f) P.Press(f, "OK")))
            ' The profile combination is written as a script in the temp folder, one _-Insert line
            ' per profile row, two here.
            Dim script As String() = File.ReadAllLines(IO.Path.Combine(IO.Path.GetTempPath(), "AntMacro.scr"))
            Assert.Equal(2, script.Count(Function(l) l.StartsWith("_-Insert ")))
            Dim inserts As New List(Of BlockReference)
            Using tr As Transaction = Db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = CType(tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
                For Each id As ObjectId In CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                    Dim br As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                    If br IsNot Nothing Then inserts.Add(br)
                Next
            End Using
            Dim rr As BlockReference = inserts.Single(Function(b) b.Name = "RR60x40")
            ' Position is the picked point plus the row's offsets: (100 + 10, 50 + 20) = (110,
            ' 70). MirrX -1 and MirrY 1 become the X and Y scale factors, and the rotation, kept
            ' in radians, converts back to 90 degrees.
            Assert.Equal({110.0, 70.0, -1.0, 1.0, 90.0}, {rr.Position.X, rr.Position.Y, rr.ScaleFactors.X, rr.ScaleFactors.Y, Math.Round(rr.Rotation * 180 / Math.PI, 6)})
            Assert.Equal("AL_EDGE", rr.Layer)
            Dim door As BlockReference = inserts.Single(Function(b) b.Name = "TUER")
            ' The door row's offsets are 200 and 0, so (100 + 200, 50 + 0) = (300, 50), with no
            ' rotation.
            Assert.Equal({300.0, 50.0, 0.0}, {door.Position.X, door.Position.Y, door.Rotation})
            Assert.Equal("0", door.Layer)
            ' The library drawing was written from the library database for the insert.
            Assert.True(File.Exists(IO.Path.Combine(IO.Path.GetTempPath(), "RR60x40.dwg")))
            ' A LISP file is loaded ((load ...): the stand-in has no LISP interpreter and reports it).
            SelectItem(m, "Hilfe.lsp")
            said.AddRange(P.Answering(Sub() Member(m, "btnExecute").PerformClick(), Sub(f) P.Press(f, "OK")))
            ' The load call is built from the macro folder plus the stored Filename, quoted.
            Assert.Contains("(load """ & MacroFolder & "1Hilfe.lsp"")", Host.NotAvailable)
            Assert.Empty(said)
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub NewCategoryFolderMacroAndScript_Rename_Copy_Delete_SavedInMacrosXml()
        If RanInChild(GetType(MacrosTests), AddressOf Installed) Then Return
        ' Starts from the empty shipped tables, so every row saved below comes from the palette's
        ' own buttons.
        Shipped().WriteXml(XmlFile, XmlWriteMode.WriteSchema)
        Dim m As Object = P.Macros()
        Try
            Dim tv As TreeView = Member(m, "TreeView")
            Dim lv As ListView = Member(m, "ListView")
            ' All creating steps run inside one answering block, so the rename refusal, the
            ' new-file dialog and the delete confirmation are answered in order.
            Dim said As List(Of String) = P.Answering(
                Sub()
                    tv.SelectedNode = tv.Nodes(0)
                    Member(m, "btnNewCategory").PerformClick()
                    Dim cat As TreeNode = tv.SelectedNode
                    ' New categories start with this default name in edit mode, ready for
                    ' TypeLabel.
                    Assert.Equal("Neuer Ordner", cat.Text)
                    ' A name with "." is refused and the label opens again.
                    TypeLabel(tv, cat, "Fassade.1")
                    TypeLabel(tv, cat, "Fassade")
                    Assert.Equal("Fassade", cat.Text)
                    Member(m, "btnNewFolder").PerformClick()
                    Dim folder As TreeNode = tv.SelectedNode
                    ' A new folder is created under the selected node, here the category just
                    ' made.
                    Assert.Same(cat, folder.Parent)
                    TypeLabel(tv, folder, "Pfosten")
                    Member(m, "btnNewMacro").PerformClick()
                    Member(m, "btnCreateDoc").PerformClick()
                    SelectItem(m, "Profilkombination")
                    ' Copying Profilkombination adds "Kopie von Profilkombination", giving three
                    ' items with the script. The copy is then deleted again.
                    Member(m, "btnCopyMacro").PerformClick()
                    Assert.Equal(3, lv.Items.Count)
                    SelectItem(m, "Kopie von Profilkombination")
                    Member(m, "btnDelete").PerformClick()
                End Sub,
                Sub(f)
                    ' frmNewFile asks for the new script's name. Every other window is answered by
                    ' pressing Yes or OK.
                    If f.GetType().Name = "frmNewFile" Then
                        CType(Find(f, "TextBox1"), TextBox).Text = "Achsen"
                        P.Press(f, "OK")
                    Else
                        P.Press(f, "Yes", "OK")
                    End If
                End Sub)
            ' The three messages in the order the steps caused them. The middle one belongs to the
            ' new-file dialog.
            Assert.Equal({"Ungültiger Name. " & vbCr & "Ungültige Zeichen: '@','.', ',', '!'", "Neue Datei", "Sollen die markierten Makros gelöscht werden?"}, said.ToArray())

            Dim ds As DataSet = Saved()
            Assert.Equal("Fassade", ds.Tables("tbCategory").Rows(0)("CategoryName"))
            Dim sub1 As DataRow = ds.Tables("tbSubCategory").Rows(0)
            Assert.Equal({"Pfosten", "1", "0"}, {CStr(sub1("SubCategoryName")), CStr(sub1("CategoryID")), CStr(sub1("SubCategoryIDF"))})
            ' Sorted by MacroID, so the order matches creation. The deleted copy must be gone,
            ' leaving the profile combination (type 1) and the script (type 2).
            Dim macros As DataRow() = ds.Tables("tbMacro").Select("", "MacroID")
            Assert.Equal({"Profilkombination", "Achsen.scr"}, macros.Select(Function(r) CStr(r("Name"))).ToArray())
            Assert.Equal({1, 2}, macros.Select(Function(r) CInt(r("Type"))).ToArray())
            ' The new script: a file in the macro folder under a time stamp, from the script template.
            Dim script As String = MacroFolder & CStr(macros(1)("Filename"))
            Assert.EndsWith("Achsen.scr", script)
            Dim lines As String() = File.ReadAllLines(script)
            Assert.StartsWith(";File created by CALDATEC-TELVOVAN Macromanager", lines(0))
            Assert.Equal(";Hinweise zum Bearbeiten:", lines(1))
            ' The template's last line sets the current layer; the first two lines are its header.
            Assert.Equal("-Layer se ST_CONT ", lines.Last())

            ' Deleting the category takes its folders, their macros and the macro files.
            Dim said2 As List(Of String) = P.Answering(
                Sub()
                    tv.SelectedNode = Node(tv.Nodes(0), "Fassade")
                    ' Deleting a category through the context menu asks once and then removes
                    ' everything below it.
                    CType(Member(m, "mnuDelete"), ToolStripMenuItem).PerformClick()
                End Sub,
                Sub(f) P.Press(f, "Yes"))
            Assert.Equal({"Soll der Ordner mit allen Unterordnern und Makros gelöscht werden?"}, said2.ToArray())
            ds = Saved()
            ' The sum is zero only if all three tables are empty: the category, its folder and its
            ' macros.
            Assert.Equal(0, ds.Tables("tbCategory").Rows.Count + ds.Tables("tbSubCategory").Rows.Count + ds.Tables("tbMacro").Rows.Count)
            ' The script's file in the macro folder is deleted along with its row.
            Assert.False(File.Exists(script))
            Assert.Empty(tv.Nodes(0).Nodes)
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub LibraryLookup_AddsTheChosenDrawingAsAProfileRowOfTheMacro_AFileToo()
        If RanInChild(GetType(MacrosTests), AddressOf Installed) Then Return
        Dim m As Object = WithMacro()
        Try
            ' The library of the registry's category and system; rotated (CheckBox1) and mirrored (CheckBox2).
            Dim said As List(Of String) = P.Answering(Sub() Member(m, "btnGridviewAdd").PerformClick(),
                                                      Sub(f) ChooseInLibrary(f, "Pfosten", "RR60x40", "CheckBox1", "CheckBox2"))
            ' Only the library dialog appeared. Its choice is made by ChooseInLibrary.
            Assert.Equal({"Bibliothek"}, said.ToArray())
            Dim prf As DataRow = Assert.Single(Saved().Tables("tbProfile").Rows.Cast(Of DataRow)())
            ' The row gets MacroID 1 (Riegel) and Supplier 3, the registry's category. Offsets are
            ' 0, and the flipped check boxes give MirrX -1 and Rotate 90; the layer is AL_EDGE.
            Assert.Equal({"1", "3", "RR60x40.dwg", "0", "0", "-1", "1", "90", "AL_EDGE"},
                         {"MacroID", "Supplier", "Dwg", "DiffX", "DiffY", "MirrX", "MirrY", "Rotate", "Layer"}.Select(Function(c) CStr(prf(c))).ToArray())
            ' A drawing file as a row (the CAD's file dialog; FILEDIA 0: the name at the command line).
            Application.SetSystemVariable("FILEDIA", 0)
            ' Only the file name is taken from the command line. The file is not created in this
            ' test, and the row keeps the path as typed.
            Host.Input = New StringReader(IO.Path.Combine(Home, "TUER.dwg") & vbLf)
            Member(m, "ToolStripButtonAddFile").PerformClick()
            ' Supplier 0 marks the row for a drawing file, as opposed to a library drawing.
            Dim file As DataRow = Saved().Tables("tbProfile").Select("Supplier = 0").Single()
            Assert.Equal({IO.Path.Combine(Home, "TUER.dwg"), "1", "0"}, {CStr(file("Dwg")), CStr(file("MirrX")), CStr(file("Rotate"))})
            ' The grid shows the macro's rows.
            Assert.Equal(2, CType(Member(m, "DataGridView1"), DataGridView).Rows.Count)
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub ReadFromDrawing_TakesLibraryBlocksWithTheirCategory_AndAsksForTheFilesOfTheOthers()
        If RanInChild(GetType(MacrosTests), AddressOf Installed) Then Return
        ' The drawing: the library's RR60x40 and a door block the library does not hold, both inserted from files.
        Dim tuer As String = IO.Path.Combine(Home, "TUER.dwg")
        File.WriteAllText(tuer, "ZWCAD-STANDIN-DRAWING 1" & vbLf & "Line" & vbTab & "start=0,0,0" & vbTab & "end=900,0,0" & vbLf)
        ' A 60-unit line saved under the library drawing's name. It is inserted from the file, so
        ' the palette must still recognise RR60x40 as a library block.
        File.WriteAllText(IO.Path.Combine(Home, "RR60x40.dwg"), "ZWCAD-STANDIN-DRAWING 1" & vbLf & "Line" & vbTab & "start=0,0,0" & vbTab & "end=60,0,0" & vbLf)
        Dim ms As ZWCAD.ZcadModelSpace = CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument).ModelSpace
        ' Inserted at (150, 40) with scale 1 and rotation π/2 radians.
        ms.InsertBlock(New Double() {150, 40, 0}, IO.Path.Combine(Home, "RR60x40.dwg"), 1, 1, 1, Math.PI / 2)
        ' X scale -1 mirrors the door, which is inserted at (300, 20) unrotated.
        ms.InsertBlock(New Double() {300, 20, 0}, tuer, -1, 1, 1, 0)
        Dim m As Object = WithMacro()
        Try
            ' First the base point (100, 20), then the selection: ALL takes both inserts.
            Host.Input = New StringReader("100,20" & vbLf & "ALL" & vbLf)
            Dim said As List(Of String) = P.Answering(
                Sub() Member(m, "ToolStripButtonReadFromDwg").PerformClick(),
                Sub(f)
                    ' The blocks not found in the library: the user names the drawing file of each.
                    Dim lv As ListView = Find(f, "ListViewBlocks")
                    ' Only TUER.dwg is listed. RR60x40 is found in the library and needs no file.
                    Assert.Equal({"TUER.dwg"}, lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
                    ' The second column takes the file path for the unknown block, and that path
                    ' ends up as the row's Dwg.
                    lv.Items(0).SubItems(1).Text = tuer
                    P.Press(f, "OK")
                End Sub)
            Assert.Equal({"Blöcke zuordnen"}, said.ToArray())
            Dim rows As DataRow() = Saved().Tables("tbProfile").Select("", "PrfID")
            Assert.Equal(2, rows.Length)
            ' Offsets from the base point, scales, rotation in degrees and layer as the blocks have them.
            Assert.Equal({"1", "3", "RR60x40.dwg", "50", "20", "1", "1", "90", "0"},
                         {"MacroID", "Supplier", "Dwg", "DiffX", "DiffY", "MirrX", "MirrY", "Rotate", "Layer"}.Select(Function(c) CStr(rows(0)(c))).ToArray())
            ' (300 − 100, 20 − 20) = (200, 0). The X scale -1 becomes MirrX -1, and Supplier 0
            ' marks it as a file row.
            Assert.Equal({"0", tuer, "200", "0", "-1", "0"},
                         {"Supplier", "Dwg", "DiffX", "DiffY", "MirrX", "Rotate"}.Select(Function(c) CStr(rows(1)(c))).ToArray())
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub Pictures_OpenZoomScaleDelete_AndTakeFromTheScreen()
        If RanInChild(GetType(MacrosTests), AddressOf Installed) Then Return
        Dim png As String = IO.Path.Combine(Home, "bild.png")
        Using b As New Bitmap(80, 50)
            ' An 80×50 PNG, so the tests can tell the stored format and size apart from the
            ' source.
            b.Save(png, Imaging.ImageFormat.Png)
        End Using
        Dim m As Object = WithMacro()
        Try
            Dim pb As PictureBox = Member(m, "PictureBox1")
            ' Open: the file dialog of the CAD (FILEDIA 0: the file name at the command line).
            Application.SetSystemVariable("FILEDIA", 0)
            Host.Input = New StringReader(png & vbLf)
            Member(m, "ToolStripButtonOpenImage").PerformClick()
            ' The picture is stored as bytes in the macro's Picture column, re-encoded as JPEG at
            ' the same 80×50 size.
            Dim pic As Byte() = CType(Saved().Tables("tbMacro").Rows(0)("Picture"), Byte())
            Using ms As New MemoryStream(pic), img As Image = Image.FromStream(ms)
                Assert.Equal(New Size(80, 50), img.Size)
                Assert.Equal(Imaging.ImageFormat.Jpeg.Guid, img.RawFormat.Guid)
            End Using
            Assert.Equal(New Size(80, 50), pb.Image.Size)
            ' The two size buttons switch the picture box between Zoom and CenterImage. Neither
            ' changes the saved picture.
            Member(m, "ToolStripButtonZoom").PerformClick()
            Assert.Equal(PictureBoxSizeMode.Zoom, pb.SizeMode)
            Member(m, "ToolStripButtonScale1").PerformClick()
            Assert.Equal(PictureBoxSizeMode.CenterImage, pb.SizeMode)
            Member(m, "ToolStripButtonDeleteImage").PerformClick()
            ' Deleting writes DBNull to the column and clears the shown image.
            Assert.True(IsDBNull(Saved().Tables("tbMacro").Rows(0)("Picture")))
            Assert.Null(pb.Image)
            ' Add: a rectangle of the screen, dragged on the rubber band window and ended with Enter.
            Dim said As List(Of String) = P.Answering(
                Sub() Member(m, "ToolStripButtonAddImage").PerformClick(),
                Sub(f)
                    ' Sets the dragged rectangle directly: 60×40 at (10, 20). The captured picture
                    ' must end up at exactly that size.
                    SetMember(f, "_Rectangle", New Rectangle(10, 20, 60, 40))
                    ' Queued on the window's message loop, so the Enter key-up arrives once the
                    ' window is showing and ends the capture.
                    f.BeginInvoke(New Action(Sub() CallMember(f, "OnKeyUp", New KeyEventArgs(Keys.Enter))))
                End Sub)
            ' Exactly one window appeared, the rubber band window.
            Assert.Single(said)
            pic = CType(Saved().Tables("tbMacro").Rows(0)("Picture"), Byte())
            Using ms As New MemoryStream(pic), img As Image = Image.FromStream(ms)
                Assert.Equal(New Size(60, 40), img.Size)
            End Using
            Assert.Equal(New Size(60, 40), pb.Image.Size)
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub InputMode_SavesTheHandedScript_XmlSendMode_HandsItsFrameFileToTheFrameDesigner()
        If RanInChild(GetType(MacrosTests), AddressOf Installed) Then Return
        Dim ds As DataSet = Shipped()
        Add(ds, "tbCategory", "CategoryName", "Fassade")
        Add(ds, "tbSubCategory", "CategoryID", 1, "SubCategoryIDF", 0, "SubCategoryName", "Rahmen")
        ds.WriteXml(XmlFile, XmlWriteMode.WriteSchema)
        ' Opens on Rahmen, folder 1, where the handed-over script is saved.
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\Macros", "Node", "1|1")
        ' The frame designer's "save script" hands over its script (USERR1 1.1, USERS5 the file).
        Dim scr As String = IO.Path.Combine(Home, "AntFrame.scr")
        File.WriteAllText(scr, ";Rahmen" & vbLf)
        File.WriteAllText(IO.Path.Combine(Home, "AntFrame.xml"), "<RsXml />")
        ' USERR1 1.1 together with USERS5 holding the script's path opens the manager in input
        ' mode.
        Application.SetSystemVariable("USERR1", 1.1)
        Application.SetSystemVariable("USERS5", scr)
        Dim m As Object = P.Macros()
        Try
            Dim input As ToolStripTextBox = Member(m, "txtInput")
            Assert.True(input.Available)
            ' In input mode the box shows the handed-over path and Execute is hidden. USERR1 is
            ' reset to 0 as soon as it has been read.
            Assert.Equal(scr, input.Text)
            Assert.False(Member(m, "btnExecute").Available)
            Assert.Equal(0.0, CDbl(Application.GetSystemVariable("USERR1")))
            ' Saving leaves input mode again: the box hides and Execute comes back.
            Member(m, "btnInputSave").PerformClick()
            Assert.False(input.Available)
            Assert.True(Member(m, "btnExecute").Available)
            Dim row As DataRow = Assert.Single(Saved().Tables("tbMacro").Rows.Cast(Of DataRow)())
            ' The macro is named after the file, as type 2 (script) in folder 1.
            Assert.Equal({"AntFrame.scr", "2", "1"}, {CStr(row("Name")), CStr(row("Type")), CStr(row("SubCategoryID"))})
            Dim copied As String = MacroFolder & CStr(row("Filename"))
            Assert.Equal(";Rahmen" & vbLf, File.ReadAllText(copied))
            ' The frame file sits beside the copy with ".xml" in place of the last four characters
            ' ".scr": "…AntFrame.scr" becomes "…AntFrame.xml".
            Dim xml As String = copied.Substring(0, copied.Length - 4) & ".xml"
            Assert.True(File.Exists(xml))

            ' "Get script" opens the manager in XML-send mode; sending hands the script's frame file to the
            ' frame designer (TELVOVAN_Frame, which refuses here: no licence).
            Application.SetSystemVariable("USERR1", 1.2)
            ' Called again on the open palette. The assertions still use m, so the same instance
            ' switches to XML-send mode.
            P.Macros()
            Assert.True(Member(m, "btnXmlSend").Available)
            SelectItem(m, "AntFrame.scr")
            ' Sending runs the frame command, which refuses without a licence. USERS5 then holds
            ' the frame file's path and USERR1 stays 1.2.
            Assert.True(P.Refused(Sub() Member(m, "btnXmlSend").PerformClick()))
            Assert.Contains("TELVOVAN_FRAME", Host.CommandLog.Select(Function(c) c.ToUpperInvariant()))
            Assert.Equal(xml, Application.GetSystemVariable("USERS5"))
            Assert.Equal(1.2, CDbl(Application.GetSystemVariable("USERR1")))
            ' After sending, the palette is back in normal mode.
            Assert.False(Member(m, "btnXmlSend").Available)
            Assert.True(Member(m, "btnExecute").Available)

            ' A script without a frame file is not sent.
            File.Delete(xml)
            P.Macros()
            SelectItem(m, "AntFrame.scr")
            Dim said As List(Of String) = P.Answering(Sub() Member(m, "btnXmlSend").PerformClick(), Sub(f) P.Press(f, "OK"))
            Assert.Equal({"Zu diesem Skript gibt es keine Rahmendaten (XML-Datei)"}, said.ToArray())
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub Commands_WithoutLicence_RefuseBeforeTheirPalettes()
        If RanInChild(GetType(MacrosTests), AddressOf Installed) Then Return
        ' Each command must be refused before it builds its palette, so the palette fields below
        ' stay Nothing and no update window opens.
        For Each c As String In {"MACROMANAGER", "MBA_MACROUPDATE", "FRAME", "GLAZING"}
            Assert.True(P.Refused(Sub() Run(c)), c)
        Next
        Assert.Null(ModuleField("basInit", "psMacro"))
        Assert.Null(ModuleField("basInit", "psFrame"))
        Assert.Null(ModuleField("basInit", "psGlaze"))
        Assert.Empty(System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "frmMacroUpdate"))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub MacroUpdate_MergesTheLockedEntriesOfMacrosUpdateXml_TheUsersOwnStay()
        If RanInChild(GetType(MacrosTests), AddressOf Installed) Then Return
        Dim ds As DataSet = Shipped()
        ' K1 and K2 are locked vendor entries and K3 is the user's own. Only K1 also appears in
        ' the update.
        Add(ds, "tbCategory", "CategoryName", "Hersteller", "Locked", True, "UKey", "K1")
        Add(ds, "tbCategory", "CategoryName", "Veraltet", "Locked", True, "UKey", "K2")
        Add(ds, "tbCategory", "CategoryName", "Meine", "UKey", "K3")
        Add(ds, "tbSubCategory", "CategoryID", 1, "SubCategoryIDF", 0, "SubCategoryName", "Fenster", "Locked", True, "UKey", "S1")
        ' Alt is locked and absent from the update, so the merge removes it along with its profile
        ' P50x50. Eigenes is unlocked and must stay.
        Add(ds, "tbMacro", "Name", "Alt", "SubCategoryID", 1, "Type", 1, "Filename", "", "Locked", True, "UKey", "M1")
        Add(ds, "tbMacro", "Name", "Eigenes", "SubCategoryID", 1, "Type", 1, "Filename", "", "UKey", "M2")
        Add(ds, "tbProfile", "MacroID", 1, "Supplier", 3, "Dwg", "P50x50.dwg", "DiffX", 0, "DiffY", 0, "MirrX", 1, "MirrY", 1, "Rotate", 0, "Layer", "0")
        ds.WriteXml(XmlFile, XmlWriteMode.WriteSchema)
        ' The vendor's update: the category renamed, a new folder, the locked macros replaced.
        Dim upd As DataSet = Shipped()
        ' The update uses its own IDs (7, 9, 10, 20, 21). Rows are matched by UKey, so K1 is
        ' renamed and S1 keeps its local ID.
        Add(upd, "tbCategory", "CategoryID", 7, "CategoryName", "Hersteller neu", "Locked", True, "UKey", "K1")
        Add(upd, "tbSubCategory", "SubCategoryID", 9, "CategoryID", 7, "SubCategoryIDF", 0, "SubCategoryName", "Fenster", "Locked", True, "UKey", "S1")
        Add(upd, "tbSubCategory", "SubCategoryID", 10, "CategoryID", 7, "SubCategoryIDF", 0, "SubCategoryName", "Türen", "Locked", True, "UKey", "S2")
        Add(upd, "tbMacro", "MacroID", 20, "Name", "Neu", "SubCategoryID", 9, "Type", 1, "Filename", "", "Locked", True, "UKey", "M3")
        Add(upd, "tbMacro", "MacroID", 21, "Name", "Tür", "SubCategoryID", 10, "Type", 1, "Filename", "", "Locked", True, "UKey", "M4")
        Add(upd, "tbProfile", "MacroID", 20, "Supplier", 3, "Dwg", "RR60x40.dwg", "DiffX", 10, "DiffY", 0, "MirrX", 1, "MirrY", 1, "Rotate", 90, "Layer", "AL_EDGE")
        ' The update file lies in the machine's CALDATEC folder; what was there is put back afterwards.
        Dim updFile As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CALDATEC", "MacrosUpdate.xml")
        ' A unique side name keeps any existing update file. The Finally moves it back even if an
        ' assertion fails.
        Dim aside As String = updFile & "." & Guid.NewGuid().ToString("N")
        If File.Exists(updFile) Then File.Move(updFile, aside)
        Try
            upd.WriteXml(updFile, XmlWriteMode.WriteSchema)
            ' Opening the manager offers the newer update (declined here).
            Dim offered As List(Of String) = P.Answering(Sub() P.Macros(), Sub(f) P.Press(f, "No"))
            Assert.Equal({"Eine neue Makro-Datenbank wurde gefunden. Jetzt aktualisieren?"}, offered.ToArray())
            Assert.Equal(3, Saved().Tables("tbCategory").Rows.Count)
            ' MBA_MACROUPDATE behind its licence check.
            Dim said As List(Of String) = P.Answering(
                Sub()
                    ' The update form is created by type name and shown directly. The handler
                    ' presses OK on every other window.
                    Dim frm As Form = Activator.CreateInstance(Plugin.GetType("CalneRex.frmMacroUpdate", True))
                    Translate(frm)
                    frm.Show()
                End Sub,
                Sub(f)
                    ' The update window itself is not pressed: it shows progress and closes
                    ' itself.
                    If f.GetType().Name <> "frmMacroUpdate" Then P.Press(f, "OK")
                End Sub)
            ' The progress window, then the result; the window closes itself.
            Assert.Equal({"Makromanager Update", "Update der Makromanager-Datenbank erfolgreich abgeschlossen"}, said.ToArray())
            Assert.All(System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "frmMacroUpdate"), Sub(f) Assert.True(f.IsDisposed))
        Finally
            File.Delete(updFile)
            If File.Exists(aside) Then File.Move(aside, updFile)
            P.CloseAll()
        End Try
        ' Read after CloseAll, so this is the data set as the update saved it.
        ds = Saved()
        ' Veraltet is gone: it was locked and not in the update. Meine stays as the user's own,
        ' and K1 carries the new name.
        Assert.Equal({"Hersteller neu", "Meine"}, ds.Tables("tbCategory").Select("", "CategoryName").Select(Function(r) CStr(r("CategoryName"))).ToArray())
        Dim cat As Integer = CInt(ds.Tables("tbCategory").Select("UKey = 'K1'")(0)("CategoryID"))
        Assert.Equal({"Fenster", "Türen"}, ds.Tables("tbSubCategory").Select("CategoryID = " & cat, "SubCategoryName").Select(Function(r) CStr(r("SubCategoryName"))).ToArray())
        Dim fenster As Integer = CInt(ds.Tables("tbSubCategory").Select("UKey = 'S1'")(0)("SubCategoryID"))
        ' S1 keeps the local SubCategoryID 1, not the update's 9. The macro Neu, which the update
        ' filed under 9, is remapped to 1.
        Assert.Equal(1, fenster)
        Assert.Equal({"Eigenes", "Neu"}, ds.Tables("tbMacro").Select("SubCategoryID = 1", "Name").Select(Function(r) CStr(r("Name"))).ToArray())
        Dim neu As DataRow = ds.Tables("tbMacro").Select("Name = 'Neu'")(0)
        Assert.True(CBool(neu("Locked")))
        ' Neu's profile row follows it to its new MacroID, so exactly one row with RR60x40.dwg
        ' must hang under it.
        Dim prf As DataRow() = ds.Tables("tbProfile").Select("MacroID = " & CStr(neu("MacroID")))
        Assert.Equal("RR60x40.dwg", CStr(Assert.Single(prf)("Dwg")))
        Assert.Empty(ds.Tables("tbProfile").Select("Dwg = 'P50x50.dwg'"))
        Assert.Single(ds.Tables("tbMacro").Select("Name = 'Tür'"))
        ' The update date is stored as day.month.year text, the form the offer check reads back.
        Assert.Equal(Today.ToString("dd.MM.yyyy"), Registry.GetValue("HKEY_CURRENT_USER\Software\CALDATEC\Macros", "LastDbUpdate", Nothing))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub ReadFromDrawing_TwoInsertsOfOneUnknownBlock_AskedOnce_OneRowEach()
        If RanInChild(GetType(MacrosTests), AddressOf Installed) Then Return
        Dim tuer As String = IO.Path.Combine(Home, "TUER.dwg")
        File.WriteAllText(tuer, "ZWCAD-STANDIN-DRAWING 1" & vbLf & "Line" & vbTab & "start=0,0,0" & vbTab & "end=900,0,0" & vbLf)
        Dim ms As ZWCAD.ZcadModelSpace = CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument).ModelSpace
        ' Two inserts of the same file: one at (300, 20) and one at (500, 20).
        ms.InsertBlock(New Double() {300, 20, 0}, tuer, 1, 1, 1, 0)
        ms.InsertBlock(New Double() {500, 20, 0}, tuer, 1, 1, 1, 0)
        Dim m As Object = WithMacro()
        Try
            Host.Input = New StringReader("100,20" & vbLf & "ALL" & vbLf)
            P.Answering(Sub() Member(m, "ToolStripButtonReadFromDwg").PerformClick(),
                Sub(f)
                    ' Every listed item gets the path. A block used twice is expected to be listed
                    ' once, and both inserts still get rows.
                    For Each i As ListViewItem In CType(Find(f, "ListViewBlocks"), ListView).Items
                        i.SubItems(1).Text = tuer
                    Next
                    P.Press(f, "OK")
                End Sub)
            ' One row per insert, with offsets from base point 100: 300 − 100 = 200 and 500 − 100
            ' = 400.
            Assert.Equal({"200", "400"}, Saved().Tables("tbProfile").Select("", "PrfID").Select(Function(r) CStr(r("DiffX"))).ToArray())
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub Copy_AfterTheSelectionWasCleared_AsksForAMacro()
        If RanInChild(GetType(MacrosTests), AddressOf Installed) Then Return
        Dim m As Object = WithMacro()
        Try
            ' The selection is cleared after WithMacro selected Riegel, so the copy has no macro
            ' to act on.
            CType(Member(m, "ListView"), ListView).SelectedItems.Clear()
            Dim said As List(Of String) = P.Answering(Sub() Member(m, "btnCopyMacro").PerformClick(), Sub(f) P.Press(f, "OK"))
            Assert.Equal({"Bitte zuerst ein Makro wählen"}, said.ToArray())
            ' Only the original macro is saved; nothing was copied.
            Assert.Single(Saved().Tables("tbMacro").Rows.Cast(Of DataRow)())
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub DropBelowTheLastFolder_ChangesNothing()
        If RanInChild(GetType(MacrosTests), AddressOf Installed) Then Return
        Dim m As Object = WithMacro()
        Try
            Dim tv As TreeView = Member(m, "TreeView")
            ' Two pixels above the bottom edge, below the last node. The next line checks that no
            ' node lies there.
            Dim below As New Point(2, tv.ClientSize.Height - 2)
            Assert.Null(tv.GetNodeAt(below))
            Dim selected As TreeNode = tv.SelectedNode
            ' DragEventArgs carries screen coordinates, so the client point is converted first.
            Dim at As Point = tv.PointToScreen(below)
            Raise(tv, "OnDragDrop", New DragEventArgs(New DataObject("Riegel"), 0, at.X, at.Y, DragDropEffects.Move, DragDropEffects.Move))
            ' A drop with no target node changes neither the selection nor the saved data.
            Assert.Same(selected, tv.SelectedNode)
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub MacroUpdate_AFileNewerThanTheLastUpdate_IsOfferedAlsoEarlyInAMonth()
        If RanInChild(GetType(MacrosTests), AddressOf Installed) Then Return
        Shipped().WriteXml(XmlFile, XmlWriteMode.WriteSchema)
        ' Stores a last-update date later in its month than the day on which the update file is
        ' dated below.
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\Macros", "LastDbUpdate", "20.11.2025")
        Dim updFile As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CALDATEC", "MacrosUpdate.xml")
        Dim aside As String = updFile & "." & Guid.NewGuid().ToString("N")
        If File.Exists(updFile) Then File.Move(updFile, aside)
        Try
            Shipped().WriteXml(updFile, XmlWriteMode.WriteSchema)
            ' The file's write time lies after the stored date but on a smaller day of the month.
            ' The offer must still appear, which a comparison of day numbers alone would miss.
            File.SetLastWriteTime(updFile, New Date(2025, 12, 3))
            Dim offered As List(Of String) = P.Answering(Sub() P.Macros(), Sub(f) P.Press(f, "No"))
            Assert.Equal({"Eine neue Makro-Datenbank wurde gefunden. Jetzt aktualisieren?"}, offered.ToArray())
            Assert.Empty(Host.Errors)
        Finally
            File.Delete(updFile)
            If File.Exists(aside) Then File.Move(aside, updFile)
            P.CloseAll()
        End Try
    End Sub

End Class
