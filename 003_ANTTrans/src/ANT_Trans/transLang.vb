' Keeps a table of interface texts in an XML file, one row per text of a form, control, menu item
' or string field and one column per language, and uses it to translate a caller's form or object.
' Start builds a registry key from the caller, finds the XML path stored for it, reads the user's
' language column and shows this dialog. Init loads the file through GetXmlRecordset into the
' shared DataSet RsXml and, when it gets a caller, walks that caller with SearchControl,
' SearchSubItems and SearchVariants. Each text is looked up by module and component key in
' EditRow_Text, EditRow_Tooltiptext or EditRow_Variants, which return the text in column L, or the
' original when that cell is empty, and append a row for any text not yet listed; Init then writes
' those rows back. The grid lets the user edit, add, copy, delete and filter language columns, and
' Save writes the file and translates the caller again.
Namespace ANT_Trans
Public Class transLang

    ''' <summary>
    ''' Table layout used by index throughout: column 0 ID, 1 Module, 2 Component, 3 Original, and
    ''' from 4 on one column per language; row 0 is a header row whose cells from column 3 on hold
    ''' the language names.
    ''' </summary>
    Private RsXml As DataSet            'DataSet for data from RESX-file
    Dim xmlPath As String = ""          'XML-Path doesn't change during one run
    ''' <summary>
    ''' Path to own XML-file in appdata.
    ''' </summary>
    Dim MyXmlPath As String = ""
    Private dgSource As BindingSource
    ''' <summary>
    ''' Column index read by the EditRow functions; 3 is the Original column, so lookups then give
    ''' back the source text. Init sets it to the language it is called with.
    ''' </summary>
    Dim L As Integer = 3        'By default use language COMMAND
    ''' <summary>
    ''' Column of the user's own language; btLangUpdate_Click stores it under the Language registry
    ''' value as the combo index plus 3, and Start reads it back.
    ''' </summary>
    Dim myLang As Integer = 3       'App language is saved in registry
    ''' <summary>
    ''' Object being translated; Init overwrites it with its sender argument on every call, so it is
    ''' Nothing after any Init that has no sender.
    ''' </summary>
    Dim Prog As Object          'for calling rform for relisting after save
    Private Found1() As Integer 'Array from records we searched for
    ''' <summary>
    ''' ValidateRecords reads only Found1 entries 0 to Idx - 1.
    ''' </summary>
    Private Idx As Integer = 0  'Filled records in Fund1
    ''' <summary>
    ''' Set only when an EditRow function appends a row. Init and Save write the file only when it
    ''' is set, so edits made in the grid need btnSave_Click, which sets it first.
    ''' </summary>
    Dim ChangedSomething As Boolean = False 'Records are changed - write back to database on exit
    ''' <summary>
    ''' Instance String fields whose names start with tx are translated by SearchVariants when this
    ''' form passes itself to Init, under the component VA_ plus the field name; renaming one gives
    ''' it a new key and a new row.
    ''' </summary>
    Dim txNotAlowed As String = "Not allowed for this column"
    Dim txSelOneCol As String = "Please select one field in a column"
    Dim txSave As String = "Save changed records?"
    Dim txProblems As String = "Problems with loading dialoges from xml-file. "
    Dim txTotal As String = "Total Records"
    Dim txVisible As String = "Records visible"

    ''' <summary>
    ''' Restores the window position and size saved by SaveSettings.
    ''' </summary>
    Private Sub frmLanguage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        GetSettings()

    End Sub


    Public Sub Start(ByVal sender)
        RsXml = New DataSet("RsXml")        'Define new DataSet even if ich has no records
        dgSource = New BindingSource        'Definedatasource for datagridview
        Dim hGrid As IntPtr = DataGridView1.Handle  'Mono makes the columns anew when the grid's handle is made
        ' An L below 3 would point at ID, Module or Component, so it is raised to the Original
        ' column.
        If L < 3 Then L = 3

        'xmlPath Bestimmen   - did we call with a specific user function? 
        Dim senderstr As String     'sender without trailing parameters
        Try
            'If called by Add-In, we get a string with current library name and userfunction
            If InStr(sender.ToString, ",") > 0 Then
                ' Example: a sender text of Lib.Func, param gives Lib.Func here and Lib_Func after
                ' the Replace, which becomes the registry value name under Translations.
                senderstr = Mid(sender.ToString, 1, InStr(sender.ToString, ",") - 1)
            Else
                'in english program version we only get the function name
                senderstr = Mid(sender.ToString, 1)
            End If
            senderstr = Replace(senderstr, ".", "_")
            ' Init stores a path under this same key when it is called with a caller and a path,
            ' so a caller seen before finds its own XML file here.
            xmlPath = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\" & senderstr)
        Catch ex As Exception
            ' If the key cannot be built or read, the dialog is not shown.
            MsgBox("Initializing Error: " & Err.Description, MsgBoxStyle.SystemModal)
            Exit Sub
        End Try

        Try
            ' A missing, empty or non-numeric value leaves myLang at its previous value, 3 by
            ' default.
            Dim s = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\Language")
            If Not s Is Nothing And s <> "" Then
                myLang = Convert.ToInt32(s)
            End If
        Catch ex As Exception

        End Try
        MyLanguage()
        ' MyLanguage ends with an Init without a sender, which sets Prog to Nothing, so the caller
        ' can only be stored after it.
        Prog = sender                       'Save translates the caller anew
        ' Blocks until the dialog closes; the Load handler restores the geometry and FormClosed
        ' offers to save.
        Me.ShowDialog()

    End Sub

    ''' <summary>
    ''' Translates this form, or the form given in C1, into the user's language and fills the
    ''' language combo, then reloads the grid's file with the column index L had before. The first
    ''' Init runs with xmlPath cleared and the second with it restored, so the grid ends up showing
    ''' the file named in xmlPath.
    ''' </summary>
    Private Sub MyLanguage(Optional ByVal C1 = Nothing)
        'Set Datagrid for language selection
        Dim xS As String = xmlPath

        Dim xLang As Integer = L
        If C1 Is Nothing Then C1 = Me
        ' An empty xmlPath makes Init fall back to the registry's default path, so this form's own
        ' texts always come from that file, whatever file the grid shows.
        xmlPath = ""
        RsXml = Nothing
        RsXml = New DataSet("RsXml")        'Define new DataSet even if it has no records
        ' With C1 as sender, Init translates that form and may append and write rows for texts it
        ' has not seen before.
        Init(myLang, C1)                    'Set new language

        ComboLanguage.Items.Clear()
        'Fill combo with list of languages from column names
        ' A file that cannot be read leaves no table (Init has shown its errors); the combo then stays empty.
        If RsXml.Tables.Count > 0 Then
            ' Row 0 is the header row; its cells from column 3 on become the combo items in column
            ' order.
            Dim row As DataRow = RsXml.Tables(0).Rows(0)
            For i As Integer = 3 To RsXml.Tables(0).Columns.Count - 1
                ComboLanguage.Items.Add(row(i).ToString)
            Next
            ' Example: myLang 5 selects combo item 2, which is the name stored in column 5.
            ComboLanguage.SelectedIndex = myLang - 3    'First col is Module, second Comp, 3rd is en_us (COMMAND)
        End If
        xmlPath = xS

        RsXml = Nothing
        RsXml = New DataSet("RsXml")        'Define new DataSet even if ich has no records
        ' Reloading with the saved L and no sender shows the table without translating anything
        ' and leaves Prog as Nothing.
        L = xLang                           'Reset table display to not translate
        Init(L)                             'Load original Langugage
    End Sub

    ''' <summary>
    ''' Loads the XML file into a fresh RsXml and, when sender is given, translates it with column
    ''' Lang. The path is xmlpath2 if given, else the current xmlPath, else the registry's xmlPath
    ''' value, else Language.xml under CommonApplicationData; in the last two cases the chosen path
    ''' is written back as the registry default. Rows appended during translation are written to
    ''' that path before returning.
    ''' </summary>
    Sub Init(ByVal Lang As Integer, Optional ByVal sender As Object = Nothing, Optional ByVal xmlpath2 As String = "")
        L = Lang
        ' FromArgb with an alpha replaces only the alpha of the existing colour, so repeated calls
        ' keep it at 100 rather than fading further.
        ToolStrip1.BackColor = Color.FromArgb(100, ToolStrip1.BackColor)
        ToolStrip2.BackColor = Color.FromArgb(100, ToolStrip2.BackColor)
        ' Any previous table is thrown away here, so unsaved grid edits are lost unless written
        ' before this call; Save writes first for that reason.
        RsXml = Nothing                     'Declare new dataset
        RsXml = New DataSet("RsXml")        'Define new DataSet even if ich has no records
        Prog = sender
        ' Creates the Translations key on first use so that the set_Key_Value calls below have a
        ' parent key.
        Using transKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Translations")
            If transKey Is Nothing Then
                basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations")
            End If
        End Using

        'xmlPath Bestimmen
        If Not xmlpath2 = "" Then
            xmlPath = xmlpath2
        End If
        If xmlPath = "" Then
            Try
                xmlPath = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\xmlPath")
            Catch ex As Exception
                xmlPath = ""
            End Try
            ' Default location when the registry holds no path.
            If xmlPath = "" Then xmlPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Translations\Language.xml"

            If System.IO.File.Exists(xmlPath) Then
                MyXmlPath = xmlPath
            Else
                ' For a missing file only the folder is made here; GetXmlRecordset then builds a
                ' default table, and a later WriteXml can create the file in that folder.
                Dim di As New System.IO.DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Translations")
                If di.Exists = True Then
                Else
                    di.Create()
                End If
            End If
            ' Stores the resolved path as the default that mnuOwnTranslation_Click and later
            ' fallbacks read.
            basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\xmlPath", xmlPath)
        Else
            'Aufruf aus Add-In (Name der Funktion wurde übergeben
            If Not sender Is Nothing Then
                ' Same key rule as in Start (text before the first comma, dots turned into
                ' underscores), so Start finds this path for the same caller next time.
                Dim dg As String
                If InStr(sender.ToString, ",") > 0 Then
                    dg = Mid(sender.ToString, 1, InStr(sender.ToString, ",") - 1)
                Else
                    dg = Mid(sender.ToString, 1)
                End If
                dg = Replace(dg, ".", "_")
                basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\" & dg, xmlPath)
            End If
        End If

        Try
            ' Read errors are dropped here; RsXml may then have no table, which MyLanguage checks
            ' for.
            GetXmlRecordset(xmlPath)
        Catch ex As Exception
        End Try

        ' Controls are walked recursively, and any other object only has its tx string fields
        ' translated. If the control walk throws, the field pass is tried on its own.
        If Not Prog Is Nothing Then
            Try
                If TypeOf (Prog) Is Control Then
                    SearchControl(Prog)
                Else
                    SearchVariants(Prog)
                End If
            Catch ex As Exception
                Debug.Print("Prog= " & Prog.ToString)
                MsgBox("Init Error1 " & Prog.ToString & " - " & Err.Description, + MsgBoxStyle.SystemModal)
                Try
                    SearchVariants(Prog)
                Catch exx As Exception
                    MsgBox("Init Error2 " & Prog.ToString & " - " & Err.Description, + MsgBoxStyle.SystemModal)
                End Try
            End Try
        End If

        Try
            If ChangedSomething Then
                ' Writes the rows appended by the EditRow functions; WriteSchema keeps column
                ' types and settings such as the auto-increment ID for the next ReadXml.
                RsXml.WriteXml(xmlPath, XmlWriteMode.WriteSchema)
            End If
            ChangedSomething = False
        Catch ex As Exception
            MsgBox("Init Error3 " & Prog.ToString & " - " & Err.Description, + MsgBoxStyle.SystemModal)
        End Try

    End Sub

    ''' <summary>
    ''' Fills RsXml from XmlFile, or builds a default Dialog table when the name is empty or the
    ''' file is missing, then binds the table to the grid if Start has created dgSource.
    ''' </summary>
    Private Sub GetXmlRecordset(Optional ByRef XmlFile As String = "")

        Dim newRow As DataRow

        'Recordset (Dataset) füllen
        If RsXml.Tables.Count > 0 Then
            If RsXml.Tables("Dialog").Rows.Count > 0 Then
                RsXml.Tables("Dialog").Rows(0).Delete()
            End If
            RsXml.Tables("Dialog").Clear()
        End If
        Dim ready As Boolean = False
        ' The loop body runs at most twice: a missing file sets ready and restarts the loop so
        ' that the Else branch builds the default table, and every other path leaves through Exit
        ' Do.
        Do While True
            Try
                If XmlFile <> "" And Not ready Then
                    If System.IO.File.Exists(XmlFile) Then
                        ' A ReadXml failure is swallowed below and leaves RsXml without tables.
                        RsXml.ReadXml(XmlFile)
                    Else
                        ready = True
                        Continue Do
                    End If
                Else
                    If RsXml.Tables.Count = 0 Then
                        RsXml.Tables.Add(New DataTable("Dialog"))
                    End If
                    ' The lookups read languages by column index, so this column order matters;
                    ' German becomes column 4.
                    RsXml.Tables("Dialog").Columns.Add(New DataColumn("ID", GetType(Integer)))
                    RsXml.Tables("Dialog").Columns.Add(New DataColumn("Module", GetType(String)))
                    RsXml.Tables("Dialog").Columns.Add(New DataColumn("Component", GetType(String)))
                    RsXml.Tables("Dialog").Columns.Add(New DataColumn("Original", GetType(String)))
                    RsXml.Tables("Dialog").Columns.Add(New DataColumn("German", GetType(String)))

                    RsXml.Tables("Dialog").Columns("ID").AutoIncrement = True
                    RsXml.Tables("Dialog").Columns("ID").AutoIncrementSeed = 1

                    ' Header row with Module Language and Original byCode; MyLanguage takes the
                    ' combo names from this row and ValidateRecords skips it.
                    newRow = RsXml.Tables("Dialog").NewRow
                    newRow(1) = "Language"
                    newRow(2) = ""
                    newRow(3) = "byCode"
                    RsXml.Tables("Dialog").Rows.Add(newRow)
                End If


            Catch ex As Exception
            End Try
            Exit Do
        Loop


        ' dgSource exists only after Start has run, so without it the data loads without touching
        ' the grid.
        If Not dgSource Is Nothing Then
            Try
                dgSource.DataSource = RsXml.Tables("Dialog")
                DataGridView1.DataSource = Nothing      'Mono binds the new table's columns only on a new DataSource
                DataGridView1.DataSource = dgSource
                ' Each load creates a new table, so the handler is attached once for each table.
                AddHandler RsXml.Tables("Dialog").Columns.CollectionChanged, AddressOf TableColumnsChanged

                ' ID gets 30 pixels and every other column 160.
                If DataGridView1.Columns.Count > 0 Then
                    DataGridView1.Columns(0).Width = 30
                    WriteStatus()
                    For i As Integer = 1 To DataGridView1.Columns.Count - 1
                        DataGridView1.Columns(i).Width = 160
                    Next
                End If

            Catch ex As Exception
                Debug.Print(Err.Description)
            End Try

            Try
                ' The four key columns are read-only, and DeleteColumn_Click relies on that flag
                ' to refuse deleting them.
                If DataGridView1.Columns.Count > 0 Then
                    DataGridView1.Columns(0).ReadOnly = True    '"ID"
                    DataGridView1.Columns(1).ReadOnly = True    '"Module"
                    DataGridView1.Columns(2).ReadOnly = True   '"Component"
                    DataGridView1.Columns(3).ReadOnly = True   '"Original"
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Mono's grid keeps its old columns (whose cells read by position) when the shown table gains or loses a
    ''' column: bind it anew, with ID, Module, Component and Original read-only as when the table was loaded.
    ''' </summary>
    Private Sub TableColumnsChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        DataGridView1.DataSource = Nothing
        DataGridView1.DataSource = dgSource
        ' Math.Min stops the loop at the columns that exist: with two columns only 0 and 1 are
        ' marked, and with none the loop does not run.
        For i As Integer = 0 To Math.Min(3, DataGridView1.Columns.Count - 1)
            DataGridView1.Columns(i).ReadOnly = True
        Next
    End Sub

    Private Sub ReadDialog()
        Dim Idx As Integer = 0

        Dim row As DataRow = RsXml.Tables(0).Rows(0)
    End Sub

    ''' <summary>
    ''' Untersuch alle Variablen im Formular ob sie Strings sind. 
    ''' Dann nach Strings abfragen, zurückgeben und den Variablen zuweisen.
    ''' </summary>
    Private Sub SearchVariants(ByVal myform As Object)

        Dim name As String = ""
        Dim val As String = ""
        Dim t As Type = Nothing
        Dim C1 As String = ""

        If TypeOf myform Is Form Then
            t = DirectCast(myform, Form).GetType
            ' Form.ToString gives the type's full name, a comma and the caption, so this takes the
            ' text between the first dot and the first comma; for ANT.frmMain, Text: Main that is
            ' frmMain.
            C1 = Mid(myform.ToString, InStr(myform.ToString, ".") + 1, InStr(myform.ToString, ",") - InStr(myform.ToString, ".") - 1)
        ElseIf TypeOf myform Is UserControl Then
            t = DirectCast(myform, UserControl).GetType
            C1 = Mid(myform.ToString, InStr(myform.ToString, ".") + 1)
        Else
            Try
                t = myform.GetType
                C1 = Mid(myform.ToString, InStr(myform.ToString, ".") + 1)
            Catch ex As Exception
            End Try
        End If
        ' Module key is the caller's type name, a dot and the name above, for example
        ' frmMain.frmMain when a form is translated as itself.
        C1 = Prog.GetType.Name & "." & C1
        ' Only instance fields are read, so static strings are left unchanged.
        Dim fs() As System.Reflection.FieldInfo = t.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or _
                                    Reflection.BindingFlags.NonPublic)
        For i As Integer = 0 To fs.Length - 1
            If fs(i).FieldType.FullName = "System.String" Then
                name = fs(i).Name
                val = fs(i).GetValue(myform)
                Dim str2 As String = EditRow_Variants(C1, name, val)
                ' An empty result means the text was just added or was skipped, so the field keeps
                ' its value.
                If str2 <> "" Then fs(i).SetValue(myform, str2)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Looks up a string field's text under the component VA_ plus the field name. Fields whose
    ''' names do not start with tx (in any case) and fields with empty values are skipped and return
    ''' empty.
    ''' </summary>
    Private Function EditRow_Variants(ByVal Mod1 As String, ByVal Comp1 As String, ByVal Txt As String) As String
        Dim C1 As String
        Dim rows() As DataRow
        Dim StrTrans As String
        Dim newRow As DataRow

        ' A negative L falls back to the Original column.
        If L < 0 Then
            L = 3
        End If

        If Txt = "" OrElse Mid(Comp1, 1, 2).ToLower <> "tx" Then Return ""
        C1 = "VA_" & Comp1

        'Get translated text from xml-table
        rows = RsXml.Tables(0).Select("Module = '" & Replace(Mod1, "'", "''") & "' AND Component = '" & Replace(C1, "'", "''") & "'")
        If rows.Length > 0 Then
            ' Example: with L 4, a row whose German cell is filled returns that text, and an empty
            ' German cell returns column 3, the original text.
            StrTrans = rows(0)(L).ToString
            If StrTrans = "" Then
                Return rows(0)(3).ToString 'Original ist
            Else
                Return StrTrans
            End If
        Else
            ' Unknown text is appended with its current value as Original, and the table is
            ' flagged for writing; returning empty tells the caller to keep its text. The ID comes
            ' from the column's auto-increment.
            newRow = RsXml.Tables(0).NewRow
            newRow(1) = Mod1
            newRow(2) = C1
            newRow(3) = Txt
            RsXml.Tables(0).Rows.Add(newRow)
            ChangedSomething = True
            Return ""
        End If
    End Function

    'Given a text, either return row or create new entry in xmltable
    Private Function EditRow_Text(ByVal Mod1 As String, ByVal Comp1 As String, ByVal Txt As String) As String
        If L < 0 Then
            L = 3
        End If

        ' Component key is TX_ plus the control name; unlike EditRow_Variants there is no name
        ' filter, and empty text is still recorded.
        Dim C1 As String = "TX_" & Comp1

        Dim rows() As DataRow
        'Get translated text from xml-table
        rows = RsXml.Tables(0).Select("Module = '" & Replace(Mod1, "'", "''") & "' AND Component = '" & Replace(C1, "'", "''") & "'")
        If rows.Length > 0 Then
            Dim StrTrans = rows(0)(L).ToString
            If StrTrans = "" Then
                Return rows(0)(3).ToString 'Original ist
            Else
                Return StrTrans
            End If
        Else
            'Else add as new record
            Dim newRow As DataRow
            newRow = RsXml.Tables(0).NewRow
            newRow(1) = Mod1
            newRow(2) = C1
            newRow(3) = Txt
            RsXml.Tables(0).Rows.Add(newRow)
            ChangedSomething = True
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Same lookup as EditRow_Text but with the TT_ prefix, so a control's text and tooltip live in
    ''' separate rows under the same Module. No return type is declared, so the result is an Object
    ''' that callers assign to String.
    ''' </summary>
    Private Function EditRow_Tooltiptext(ByVal Mod1 As String, ByVal Comp1 As String, ByVal Ttt As String)
        If L < 0 Then
            L = 3
        End If

        Dim C1 As String = "TT_" & Comp1

        Dim rows() As DataRow
        'Get translated Tooltip text from xml-table
        rows = RsXml.Tables(0).Select("Module = '" & Replace(Mod1, "'", "''") & "' AND Component = '" & Replace(C1, "'", "''") & "'")
        If rows.Length > 0 Then
            Dim StrTrans = rows(0)(L).ToString
            If StrTrans = "" Then
                Return rows(0)(3).ToString   'Original ist
            Else
                Return StrTrans
            End If
        Else
            'Else add as new record
            Dim newRow As DataRow
            newRow = RsXml.Tables(0).NewRow
            newRow(1) = Mod1
            newRow(2) = C1
            newRow(3) = Ttt
            RsXml.Tables(0).Rows.Add(newRow)
            ChangedSomething = True
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Walks a menu item's drop-down items depth first, late-bound on mi. Each named menu item is
    ''' looked up under the caller type, a dot and its parent item's name; only ToolStripMenuItems
    ''' are entered, so other item kinds are skipped together with any children.
    ''' </summary>
    Private Sub SearchSubItems(ByVal mi As Object)


        For Each tsi As Object In mi.DropDownItems
            If TypeOf tsi Is ToolStripMenuItem Then
                Dim lmi As ToolStripMenuItem = tsi
                If Not lmi.Name = "" And mi.Name <> "" Then
                    Dim str2 As String = EditRow_Text(Prog.GetType.Name & "." & mi.Name, lmi.Name, lmi.Text)
                    If str2 <> "" Then lmi.Text = str2
                    Dim ttt As String = EditRow_Tooltiptext(Prog.GetType.Name & "." & mi.Name, lmi.Name, lmi.ToolTipText)
                    If ttt <> "" Then lmi.ToolTipText = ttt
                End If
                ' The recursion also runs for unnamed items, so their named children are still
                ' translated.
                SearchSubItems(tsi)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Search all controls on form for text property and translate. Recursive.
    ''' </summary>
    ''' <param name="Ctrl">Parameter can be form, control or element</param>
    Private Sub SearchControl(ByVal Ctrl As Control)
        Dim C1 As String = ""
        Try
            ' A form's caption uses the fixed module MainForm and the component TX_ plus the form
            ' name, whatever the caller is.
            If TypeOf Ctrl Is System.Windows.Forms.Form Then
                Dim frm As Form = CType(Ctrl, Form)
                SearchVariants(Ctrl)
                If Not frm.Name = "" Then
                    Dim str2 As String = EditRow_Text("MainForm", frm.Name, frm.Text)
                    If str2 <> "" Then frm.Text = str2
                End If
            End If

            Try
                If TypeOf Ctrl Is UserControl Then
                    Dim str1 As UserControl = CType(Ctrl, UserControl)
                    SearchVariants(Ctrl)
                End If
            Catch ex As Exception
                MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            End Try

            For Each oCtrl As Control In Ctrl.Controls
                Debug.Print("Control= " & oCtrl.Name)
                ' Children are walked before the current child's own text, so a TabPage's contents
                ' are handled before its caption.
                SearchControl(oCtrl)
                ' MenuStrip and StatusStrip derive from ToolStrip and take this branch; items of
                ' kinds not listed below are left unchanged.
                If TypeOf oCtrl Is ToolStrip Then
                    Dim ts As ToolStrip = oCtrl
                    Try
                        For Each tsi As Object In ts.Items
                            If TypeOf tsi Is ToolStripButton Then
                                Dim tsb As ToolStripButton = tsi
                                If Not tsb.Name = "" And Not ts.Name = "" Then
                                    Dim str2 As String

                                    Try
                                        ' Module key is the caller type, the grandparent's name
                                        ' and the strip name when the strip has a grandparent, for
                                        ' example frmMain.frmMain.ToolStrip1 for a strip in a
                                        ' panel on frmMain. Moving the strip elsewhere changes the
                                        ' key and creates new rows.
                                        str2 = Prog.GetType.Name & "." & ts.Name
                                        If Not ts.Parent Is Nothing Then
                                            If Not ts.Parent.Parent Is Nothing Then
                                                str2 = Prog.GetType.Name & "." & ts.Parent.Parent.Name & "." & ts.Name
                                            End If
                                        End If
                                    Catch ex As Exception
                                        str2 = Prog.GetType.Name & "." & ts.Name
                                    End Try

                                    Dim str1 As String = EditRow_Text(str2, tsb.Name, tsb.Text)
                                    If str1 <> "" Then tsb.Text = str1
                                    Dim ttt As String = EditRow_Tooltiptext(str2, tsb.Name, tsb.ToolTipText)
                                    If ttt <> "" Then tsb.ToolTipText = ttt
                                End If
                            ElseIf TypeOf tsi Is ToolStripComboBox Then
                                Dim tsb As ToolStripComboBox = tsi
                                If Not tsb.Name = "" And Not ts.Name = "" Then
                                    Dim str2 As String
                                    Try
                                        str2 = Prog.GetType.Name & "." & ts.Name
                                        If Not ts.Parent Is Nothing Then
                                            If Not ts.Parent.Parent Is Nothing Then
                                                str2 = Prog.GetType.Name & "." & ts.Parent.Parent.Name & "." & ts.Name
                                            End If
                                        End If
                                    Catch ex As Exception
                                        str2 = Prog.GetType.Name & "." & ts.Name
                                    End Try
                                    Dim str1 As String = EditRow_Text(str2, tsb.Name, tsb.Text)
                                    If str1 <> "" Then tsb.Text = str1
                                    Dim ttt As String = EditRow_Tooltiptext(str2, tsb.Name, tsb.ToolTipText)
                                    If ttt <> "" Then tsb.ToolTipText = ttt
                                End If
                            ElseIf TypeOf tsi Is ToolStripMenuItem Then
                                Dim tsb As ToolStripMenuItem = tsi
                                If Not tsb.Name = "" And Not ts.Name = "" Then
                                    Dim str2 As String
                                    Try
                                        str2 = Prog.GetType.Name & "." & ts.Name
                                        If Not ts.Parent Is Nothing Then
                                            If Not ts.Parent.Parent Is Nothing Then
                                                str2 = Prog.GetType.Name & "." & ts.Parent.Parent.Name & "." & ts.Name
                                            End If
                                        End If
                                    Catch ex As Exception
                                        str2 = Prog.GetType.Name & "." & ts.Name
                                    End Try
                                    Dim str1 As String = EditRow_Text(str2, tsb.Name, tsb.Text)
                                    If str1 <> "" Then tsb.Text = str1
                                    Dim ttt As String = EditRow_Tooltiptext(str2, tsb.Name, tsb.ToolTipText)
                                    If ttt <> "" Then tsb.ToolTipText = ttt
                                End If
                                ' Submenus of a top-level menu item are keyed by that item's name.
                                SearchSubItems(tsb)
                            ElseIf TypeOf tsi Is ToolStripSplitButton Then
                                Dim tsb As ToolStripSplitButton = tsi
                                If Not tsb.Name = "" And Not ts.Name = "" Then
                                    Dim str2 As String
                                    Try
                                        ' Here a missing parent throws, and the Catch gives the
                                        ' short key, the same result the other branches reach
                                        ' through their Nothing checks.
                                        str2 = Prog.GetType.Name & "." & ts.Parent.Parent.Name & "." & ts.Name
                                    Catch ex As Exception
                                        str2 = Prog.GetType.Name & "." & ts.Name
                                    End Try
                                    Dim str1 As String = EditRow_Text(str2, tsb.Name, tsb.Text)
                                    If str1 <> "" Then tsb.Text = str1
                                    Dim ttt As String = EditRow_Tooltiptext(str2, tsb.Name, tsb.ToolTipText)
                                    If ttt <> "" Then tsb.ToolTipText = ttt
                                End If
                                SearchSubItems(tsb)
                            End If
                        Next
                    Catch ex As Exception
                        MsgBox(Err.Description, MsgBoxStyle.SystemModal)
                    End Try

                ElseIf TypeOf oCtrl Is Button Then
                    ' Buttons, labels, radio buttons, check boxes, group boxes and tab pages use
                    ' the caller type, the parent name and their own name (or the caller type and
                    ' their own name when the parent is unnamed), for example
                    ' frmMain.GroupBox1.btnOK with component TX_btnOK. Only Text is translated for
                    ' these, not tooltips.
                    Try
                        Dim tsb As Button = oCtrl
                        If Not tsb.Name = "" And Not oCtrl.Name = "" Then
                            If Not oCtrl.Parent.Name = "" Then
                                C1 = Prog.GetType.Name & "." & oCtrl.Parent.Name & "." & oCtrl.Name
                            Else
                                C1 = Prog.GetType.Name & "." & oCtrl.Name
                            End If

                            Dim str1 As String = EditRow_Text(C1, tsb.Name, tsb.Text)
                            If str1 <> "" Then tsb.Text = str1
                        End If
                    Catch ex As Exception
                        ' Errors are reported for each control, and the loop goes on with the next
                        ' child.
                        MsgBox(Err.Description, MsgBoxStyle.SystemModal)
                    End Try


                ElseIf TypeOf oCtrl Is Label Then
                    Try
                        Dim tsb As Label = oCtrl
                        If Not tsb.Name = "" And Not oCtrl.Name = "" Then
                            If Not oCtrl.Parent.Name = "" Then
                                C1 = Prog.GetType.Name & "." & oCtrl.Parent.Name & "." & oCtrl.Name
                            Else
                                C1 = Prog.GetType.Name & "." & oCtrl.Name
                            End If

                            Dim str1 As String = EditRow_Text(C1, tsb.Name, tsb.Text)
                            If str1 <> "" Then tsb.Text = str1
                        End If
                    Catch ex As Exception
                        MsgBox(Err.Description, MsgBoxStyle.SystemModal)
                    End Try

                ElseIf TypeOf oCtrl Is RadioButton Then
                    Try
                        Dim tsb As RadioButton = oCtrl
                        If Not tsb.Name = "" And Not oCtrl.Name = "" Then
                            If Not oCtrl.Parent.Name = "" Then
                                C1 = Prog.GetType.Name & "." & oCtrl.Parent.Name & "." & oCtrl.Name
                            Else
                                C1 = Prog.GetType.Name & "." & oCtrl.Name
                            End If

                            Dim str1 As String = EditRow_Text(C1, tsb.Name, tsb.Text)
                            If str1 <> "" Then tsb.Text = str1
                        End If
                    Catch ex As Exception
                        MsgBox(Err.Description, MsgBoxStyle.SystemModal)
                    End Try

                ElseIf TypeOf oCtrl Is CheckBox Then
                    Try
                        Dim tsb As CheckBox = oCtrl
                        If Not tsb.Name = "" And Not oCtrl.Name = "" Then
                            If Not oCtrl.Parent.Name = "" Then
                                C1 = Prog.GetType.Name & "." & oCtrl.Parent.Name & "." & oCtrl.Name
                            Else
                                C1 = Prog.GetType.Name & "." & oCtrl.Name
                            End If

                            Dim str1 As String = EditRow_Text(C1, tsb.Name, tsb.Text)
                            If str1 <> "" Then tsb.Text = str1
                        End If
                    Catch ex As Exception
                        MsgBox(Err.Description, MsgBoxStyle.SystemModal)
                    End Try

                ElseIf TypeOf oCtrl Is GroupBox Then
                    Try
                        Dim tsb As GroupBox = oCtrl
                        If Not tsb.Name = "" And Not oCtrl.Name = "" Then
                            If Not oCtrl.Parent.Name = "" Then
                                C1 = Prog.GetType.Name & "." & oCtrl.Parent.Name & "." & oCtrl.Name
                            Else
                                C1 = Prog.GetType.Name & "." & oCtrl.Name
                            End If

                            Dim str1 As String = EditRow_Text(C1, tsb.Name, tsb.Text)
                            If str1 <> "" Then tsb.Text = str1
                        End If
                    Catch ex As Exception
                        MsgBox(Err.Description, MsgBoxStyle.SystemModal)
                    End Try

                ElseIf TypeOf oCtrl Is TabPage Then
                    Try
                        Dim tsb As TabPage = oCtrl
                        If Not tsb.Name = "" And Not oCtrl.Name = "" Then
                            If Not oCtrl.Parent.Name = "" Then
                                C1 = Prog.GetType.Name & "." & oCtrl.Parent.Name & "." & oCtrl.Name
                            Else
                                C1 = Prog.GetType.Name & "." & oCtrl.Name
                            End If

                            Dim str1 As String = EditRow_Text(C1, tsb.Name, tsb.Text)
                            If str1 <> "" Then tsb.Text = str1
                        End If
                    Catch ex As Exception
                        MsgBox(Err.Description, MsgBoxStyle.SystemModal)
                    End Try
                End If
            Next
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try


    End Sub


    ''' <summary>
    ''' Marks each data row whose ID is not among the first Idx entries of Found1 by setting its
    ''' Module to #Not found#. Starting at 1 skips the header row, and any error ends the pass
    ''' silently.
    ''' </summary>
    Private Sub ValidateRecords()
        Dim row As DataRow
        Dim found As Boolean
        Try
            Dim rowNr As Integer = 0
            Dim noteid As Integer
            found = False
            For rowNr = 1 To RsXml.Tables(0).Rows.Count - 1
                row = RsXml.Tables(0).Rows(rowNr)
                noteid = row(0)
                found = False
                For rE = 0 To Idx - 1
                    If noteid = Found1(rE) Then
                        found = True
                        Exit For
                    End If
                Next
                If Not found Then row(1) = "#Not found#"
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stores the window position and size under the Translations key, creating the key first if it
    ''' is missing.
    ''' </summary>
    Private Sub SaveSettings()
        Using transKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Translations")
            If transKey Is Nothing Then
                basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations")
            End If
        End Using
        basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\" & "PosH", Left)
        basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\" & "PosV", Top)
        basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\" & "Width", Width)
        basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\" & "Height", Height)
    End Sub
    ''' <summary>
    ''' The first missing or unreadable value ends the sequence; values already assigned stay, and
    ''' the rest keep their current size and position.
    ''' </summary>
    Private Sub GetSettings()
        Try
            Left = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\" & "PosH")
            Top = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\" & "PosV")
            Width = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\" & "Width")
            Height = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\" & "Height")
        Catch ex As Exception

        End Try

    End Sub

    'If program was called from main program, save and refresh translations 
    Private Sub Save(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        SaveSettings()
        ' The write has to come before Init, which replaces RsXml with a fresh copy read from the
        ' file.
        If ChangedSomething Then
            RsXml.WriteXml(xmlPath, XmlWriteMode.WriteSchema)
        End If
        ChangedSomething = False
        If Not Prog Is Nothing Then Init(myLang, Prog, xmlPath)  'in the user's language; Init tells controls from other objects

    End Sub

    'Read language from selected xml-file
    Private Sub mnuOwnTranslation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOwnTrans.Click
        Dim dg As String = "dummy"
        ' Loads the default file recorded in the registry. Passing no sender sets Prog to Nothing,
        ' so a later Save only writes the file.
        xmlPath = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\xmlPath")
        RsXml = Nothing
        RsXml = New DataSet("RsXml")        'Define new DataSet even if ich has no records
        Init(myLang, Nothing, xmlPath)      'Default is own language to begin with
        DataGridView1.Refresh()
    End Sub

    Private Sub NewColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim sSpr As String = InputBox("Enter column name", "New Column")
        Dim newcol As DataColumn = New DataColumn(sSpr)
        newcol.DataType = System.Type.GetType("System.String")
        ' Adding the column fires CollectionChanged, and TableColumnsChanged rebinds the grid so
        ' the new column shows up last.
        RsXml.Tables(0).Columns.Add(newcol)
        DataGridView1.Refresh()
    End Sub

    Private Sub DeleteColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim delCol1 As Integer
        Dim nr As Integer = 0
        ' Requires exactly one selected cell and no whole selected rows; the cell's grid column is
        ' then matched to a table column by name.
        nr = DataGridView1.SelectedRows.Count
        If nr > 0 Then
            MsgBox(txSelOneCol, + MsgBoxStyle.SystemModal)
        Else
            nr = DataGridView1.SelectedCells.Count
            If nr <> 1 Then
                MsgBox(txSelOneCol, + MsgBoxStyle.SystemModal)
            Else
                nr = DataGridView1.SelectedCells(0).ColumnIndex
                Dim cname As String = DataGridView1.Columns(nr).Name
                For i As Integer = 0 To RsXml.Tables(0).Columns.Count - 1
                    If RsXml.Tables(0).Columns(i).ColumnName = cname Then delCol1 = i 'cname is column name from datagederview
                Next
                Dim ro As Boolean = DataGridView1.Columns(nr).ReadOnly
                ' The key columns are read-only in the grid, so only language columns can be
                ' removed.
                If ro Then
                    MsgBox(txNotAlowed, +MsgBoxStyle.SystemModal)
                Else
                    RsXml.Tables(0).Columns.Remove(RsXml.Tables(0).Columns(delCol1).ColumnName)
                    DataGridView1.Refresh()
                End If
            End If
        End If
    End Sub

    'Copy a Column
    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Dim colidx As Integer = 0           'Current column (selected)
        Dim copyCol1 As String              'col name to be copied
        Dim newcol As Integer               'Column of new language (name from copy column)
        Dim rowidx As Integer = 0           'current row

        Dim nr As Integer = 0
        nr = DataGridView1.SelectedCells.Count
        If nr = 1 Then

            'which column was selected
            colidx = DataGridView1.SelectedCells(0).ColumnIndex
            copyCol1 = DataGridView1.Columns(colidx).Name

            ' Prompts for the new column's name and appends it; the rebind in TableColumnsChanged
            ' makes it the grid's last column, whose index matches the table's. Example: a table
            ' with columns 0 to 5 gets column 6, and the grid count of 7 gives newcol 6.
            NewColumn_Click(Nothing, Nothing)

            newcol = DataGridView1.Columns.Count - 1

            Dim copyCol As Integer
            For i As Integer = 0 To RsXml.Tables(0).Columns.Count - 1
                If RsXml.Tables(0).Columns(i).ColumnName = copyCol1 Then copyCol = i 'copyCol1 is column name from datagederview
            Next
            Dim row As DataRow

            For Each row In RsXml.Tables(0).Rows
                Try
                    ' Cells that cannot be copied are skipped one at a time.
                    row(newcol) = row(copyCol)
                Catch ex As Exception
                End Try

            Next
            DataGridView1.Refresh()
        Else
            MsgBox(txSelOneCol, MsgBoxStyle.SystemModal)
        End If

    End Sub

    Private Sub mnuMyLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMyLanguage.Click

        ToolStrip2.Visible = True

    End Sub

    Private Sub btLangUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLangUpdate.Click

        ' Combo index plus 3 gives the column, so item 1 becomes column 4. The value is stored as
        ' text, which Start converts back with Convert.ToInt32.
        myLang = ComboLanguage.SelectedIndex + 3
        basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\" & "Language", myLang.ToString)
        ' Translates this form into the new language and reloads the grid.
        MyLanguage()
    End Sub


    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Grid edits do not set ChangedSomething, so it is forced on to make Save write the file.
        ChangedSomething = True
        Save(Nothing, Nothing)
        ChangedSomething = False    'Reset changed flag when data is saved
    End Sub

    Private Sub ToolStripButtonOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonOpen.Click

        Dim str As String
        Try
            str = BribeRel.Common.OpenFile("", ".xml")
            ' An empty result is treated as cancel.
            If str <> "" Then
                xmlPath = str
                ' MyLanguage still takes this form's own texts from the registry default. Only the
                ' grid shows the chosen file, and that path is not stored in the registry.
                MyLanguage()
            End If

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try

    End Sub

    Private Sub ToolStripButtonImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonImport.Click

        Dim str As String
        Try
            Cursor = Cursors.WaitCursor
            str = BribeRel.Common.OpenFile("", ".xml")
            If str <> "" Then
                ' The chosen file goes into a separate DataSet, so this read does not touch RsXml.
                Dim xml2 As New DataSet
                xml2.ReadXml(str)
                Dim F2 As New frmImport
                ' MyLanguage translates F2 and replaces RsXml, so xmlMain must be assigned after
                ' it in order to hand over the table the grid shows.
                MyLanguage(F2)
                F2.xmlMain = RsXml
                F2.xmlSource = xml2
                F2.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds a RowFilter that keeps the rows where any String column contains the typed text; the
    ''' integer ID column is left out, and an empty box clears the filter.
    ''' </summary>
    Private Sub SetFilter()
        If ToolStripTextBoxFilter.Text <> "" Then
            ' Single quotes are doubled so the text stays inside the quoted pattern. Example: Save
            ' gives [Module] like '%Save%' or [Component] like '%Save%' and so on for each string
            ' column.
            Dim criteria1 As String = "%" & Replace(ToolStripTextBoxFilter.Text, "'", "''") & "%"
            Dim strFilter As String = ""
            Dim i As Integer = 0
            For Each col As DataColumn In RsXml.Tables(0).Columns
                Dim str As String = col.ColumnName
                If col.DataType Is GetType(String) Then
                    If i > 0 Then strFilter &= " or "
                    ' A backslash and a closing bracket in a column name are escaped so the
                    ' bracketed name stays intact.
                    strFilter &= "[" & str.Replace("\", "\\").Replace("]", "\]") & "] like '" & criteria1 & "'"
                    i += 1
                End If
            Next
            dgSource.Filter = strFilter
        Else
            dgSource.Filter = ""
        End If
        ' Updates the visible count after the filter changes.
        WriteStatus()
    End Sub

    Private Sub ToolStripButtonFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonFilter.Click
        'Scan all columns if one contains the wanted string. 
        SetFilter()

    End Sub

    Private Sub ToolStripButtonReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonReset.Click
        ' Clears the filter but leaves the text box as it is, so pressing Enter applies the same
        ' search again.
        dgSource.Filter = ""
        WriteStatus()

    End Sub
    Private Sub ToolStripTextBoxFilter_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBoxFilter.KeyDown
        If e.KeyCode = Keys.Enter Then
            SetFilter()
        End If
    End Sub

    'Events
    Private Sub Ende() Handles MyBase.FormClosed
        'Ask for saving
        If RsXml.GetChanges IsNot Nothing Then
            ' Forcing the flag makes Save write the file; Save also translates the caller again
            ' when Prog is set.
            If MsgBox(txSave, + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ChangedSomething = True
                Save(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub WriteStatus()
        ' The total counts every table row, the header row included, while the visible count is
        ' taken from the grid's rows after the filter.
        ToolStripStatusLabel1.Text = txTotal & ": " & RsXml.Tables(0).Rows.Count.ToString & " - " & txVisible & ": " & DataGridView1.Rows.Count.ToString
    End Sub
End Class
End Namespace
