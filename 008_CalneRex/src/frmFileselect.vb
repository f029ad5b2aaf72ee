''' <summary>
''' Dialog that creates or edits either a template record or a file record, and for new files opens
''' a CAD document from the chosen template and saves it under the new name. The caller sets Mode,
''' DocId, Folder and clsDbTools before showing the form. Load fetches the template dataset, fills
''' the template combo for the current extension, then calls one of four setup methods by Mode to
''' prefill the controls. OK runs SaveItems, which reads the extension from its combo and, by Mode,
''' calls UpdateDbTemplates or UpdateDbFiles; in EditFile mode it first renames the file on disk.
''' FileExt is state shared by these methods: the setup and save steps set it, and the lookups and
''' writers read it.
''' </summary>
Public Class frmFileselect

    ' Draft
    ' 13.2.13
    'the following variables have to be set befor loading this form:
    'DocId		docId of the file
    'MODE		What shall I do here
    '           NewTemplate - create a new Template record
    '           EditTemplate - Edit a template record
    '           NewFile - You get a new file created with the selected template
    '           EditFile - load the file from harddisk and save it on db
    'Plug       plugin to use for edit
    'Folder     Foldername

    Public DocId As Integer = 0
    ''' <summary>
    ''' Load and SaveItems each branch on this value; any other value closes the form during Load.
    ''' </summary>
    Public Mode As String = "NewFile"
    Public Plug As String = ""
    ''' <summary>
    ''' In NewFile mode this is the target directory; in EditFile mode it is the full path of the
    ''' existing file, and SaveItems replaces it with the new path after a rename.
    ''' </summary>
    Public Folder As String = ""

    Dim tt1 As ToolTip
    ''' <summary>
    ''' Late bound, and it must be assigned before Load, because Load calls GetDataset on it at
    ''' once; dsFiles, SearchParentNo and UpdateDbChanges are also reached through it.
    ''' </summary>
    Public clsDbTools As Object = Nothing

    Dim dsTemplates As DataSet = Nothing

    'translateable strings
    Dim txTemplate As String = "Template"
    Dim txProfile As String = "Profile"
    Dim txForbiddenChars As String = "This chars are not allowed: "
    Dim txGetNewTemplate As String = "Get new template file"
    Dim txEditTemplate As String = "Edit template"
    Dim txCreateNewFile As String = "Create new file"
    Dim txEditFile As String = "Change file"
    Dim txCannotSave As String = "Can not save record, incomplete values"
    Dim txCannotSaveDb As String = "Can not save database record"
    Dim txUseSystemTemplate As String = "Use system predefined template"
    Dim txSearchTemplate As String = "Search templatefile"
    Dim txPath As String = "Path"
    Dim txNoTemplate As String = "Templatefile was not found"
    Dim txAlreadyExist As String = "File already exist, please use other name"
    Dim txChangedExtension As String = "You changed fileextension, continue?"
    Dim txFile As String = "File"

    Dim GetFileTitle As String = ""
    Dim SelectFile As String = ""

    Dim TemplateExt As String = ""
    Dim InitialPath As String = ""

    ''' <summary>
    ''' Extension with its leading dot. Load lists templates for ".dwg"; EditTemplate replaces it
    ''' from the record, and SaveItems replaces it from the extension combo before anything is
    ''' written.
    ''' </summary>
    Dim FileExt As String = ".dwg"

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The dialog stays open when saving fails, so the user can correct the input and press OK
        ' again.
        If SaveItems() = True Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmFileselect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        tt1 = New ToolTip

        ' OK starts disabled; TextBoxName_TextChanged enables it once a name without forbidden
        ' characters is present, and EditTemplate enables it directly.
        OK_Button.Enabled = False

        ButtonSysTemplate.Enabled = True
        LabelTemplate.Text = txTemplate
        ButtonSelectFile.Enabled = False
        TextBoxUser.ReadOnly = True  'forbid user changes
        TextBoxUser.Text = Environment.UserName
        DateTimePicker1.Value = Now
        DateTimePicker1.Enabled = False

        TextBoxName.Text = ""
        TextBoxFilePath.Text = ""

        tt1.SetToolTip(ButtonSysTemplate, txUseSystemTemplate)
        tt1.SetToolTip(ButtonSelectFile, txSearchTemplate)

        ComboBoxExtension.Enabled = True
        ComboBoxProfile.Enabled = True
        TextBoxName.Enabled = True
        TextBoxFilePath.Enabled = True

        ' The template table is loaded and the combo filled before the mode methods run, because
        ' EditTemplate and EditFile select entries in ComboBoxProfile.
        clsDbTools.GetDataset("tbTemplates", clsDbTools.dsTemplates)
        dsTemplates = clsDbTools.dsTemplates

        FillComboTemplates()

        If Mode = "NewTemplate" Then 'Fill fields according to selected record
            GroupBox1.Text = txGetNewTemplate
            NewTemplate()
        ElseIf Mode = "EditTemplate" Then
            GroupBox1.Text = txEditTemplate
            EditTemplate()
        ElseIf Mode = "NewFile" Then
            GroupBox1.Text = txCreateNewFile
            NewFile()
        ElseIf Mode = "EditFile" Then
            GroupBox1.Text = txEditFile
            LabelTemplate.Text = txPath
            EditFile()
        Else
            ' A Mode outside the four known values shows nothing and closes.
            Me.Close()
        End If

        TextBoxName.Focus()
        TextBoxName.Select()

    End Sub

    ''' <summary>
    ''' Lists the Descr of each template whose FileExt matches FileExt, after one blank entry. A
    ''' failing query is swallowed and leaves only the blank entry.
    ''' </summary>
    Private Sub FillComboTemplates()
        LabelProfile.Text = txTemplate
        ButtonSelectFile.Enabled = False

        Dim tst As String = ""
        Dim criteria As String = "Drawing"  'any

        ComboBoxProfile.Items.Clear()
        ComboBoxProfile.Items.Add("")
        Try

            If criteria = "" Then
                Exit Try
            Else
                ' The pattern holds no wildcard, so ".dwg" only matches rows whose FileExt is
                ' ".dwg".
                Dim tRows As DataRow() = dsTemplates.Tables(0).Select("FileExt like '" & FileExt & "'")
                If tRows.Count > 0 Then
                    'store the profilename - find in reorganised list for first occurance of Templates
                    For i = 0 To tRows.Count - 1
                        ComboBoxProfile.Items.Add(tRows(i).Item("Descr"))
                    Next
                End If
            End If

        Catch ex As Exception

        End Try

        If ComboBoxProfile.Items.Count > 1 Then
            ComboBoxProfile.SelectedIndex = 1  'first item is blank
        End If

    End Sub

    ''' <summary>
    ''' Trailing blanks are removed when focus leaves the box, before SaveItems builds a filename
    ''' from it.
    ''' </summary>
    Private Sub TextBoxName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxName.Leave
        Dim txt As String = TextBoxName.Text
        TextBoxName.Text = TextBoxName_RemoveBlank(txt)
        Debug.Print(TextBoxName.Text)
    End Sub

    ''' <summary>
    ''' Strips trailing spaces one per recursive call; leading and inner spaces stay. For example,
    ''' "plan  " becomes "plan " and then "plan". Nothing and "" come back unchanged.
    ''' </summary>
    Private Function TextBoxName_RemoveBlank(ByVal tName As String) As String
        If (Not IsNothing(tName)) And (Not tName = "") Then
            If Mid(tName, tName.Length, 1) = " " Then
                tName = Mid(tName, 1, tName.Length - 1)
                Return TextBoxName_RemoveBlank(tName)
            Else
                Return tName
            End If
        Else
            Return tName
        End If
    End Function

    ''' <summary>
    ''' Runs on every change, including the names set by EditTemplate and EditFile, so the OK state
    ''' follows prefilled text as well as typing.
    ''' </summary>
    Private Sub TextBoxName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxName.TextChanged
        'check for invalid characters
        If Not TextBoxName.Text = "" Then
            If CharSet(TextBoxName.Text) = True Then
                OK_Button.Enabled = False
            Else
                OK_Button.Enabled = True
            End If
        Else
            OK_Button.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Returns True at the first of eleven forbidden characters and shows the message; "a:b" stops
    ''' at position 2. An empty string returns False.
    ''' </summary>
    Private Function CharSet(ByVal txt As String) As Boolean
        'test if txt contains any Invalid Chars
        ' \ / : * ? < > " | ^'
        Dim l As Integer = 1
        Dim n As Integer
        Dim tst As String
        n = Len(txt)
        For l = 1 To n
            tst = Mid(txt, l, 1)
            If tst = "\" Or tst = "/" Or tst = ":" Or tst = "*" Or tst = "?" Or tst = "<" Or tst = ">" Or tst = "'" Or tst = """" Or tst = "^" Or tst = "|" Then
                MsgBox(txForbiddenChars & vbCrLf & "\ / : * "" ? ^ ' < > |", vbCritical + vbSystemModal)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Only browsing is enabled; the user supplies the name, extension and path.
    ''' </summary>
    Private Sub NewTemplate()
        ButtonSelectFile.Enabled = True
        TextBoxFilePath.Text = ""
    End Sub

    ''' <summary>
    ''' Copies template record DocId into the controls; if no row has that ID, the form closes.
    ''' </summary>
    Private Sub EditTemplate()
        OK_Button.Enabled = True
        ButtonSelectFile.Enabled = True

        Dim tRows As DataRow() = dsTemplates.Tables(0).Select("ID=" & DocId)
        If tRows.Count > 0 Then 'Message if more than one row returned

            TextBoxName.Text = tRows(0)("Descr")
            FileExt = tRows(0)("FileExt")
            Dim tExtIdx As Integer = -1
            For c As Integer = 0 To ComboBoxExtension.Items.Count - 1
                Dim cts As String = ComboBoxExtension.Items(c).ToString
                ' Items have the form "<ext> | <text>". For ".dwg | .dwg-File", IndexOf("|") is 5,
                ' so Mid takes 4 characters, ".dwg", for the comparison.
                If cts.IndexOf("|") > 0 AndAlso Mid(cts, 1, cts.IndexOf("|") - 1) = FileExt Then tExtIdx = c
            Next
            ' An extension missing from the list is added in the same form; Items.Add returns the
            ' new index to select.
            If tExtIdx = -1 Then tExtIdx = ComboBoxExtension.Items.Add(FileExt & " | " & FileExt & "-" & txFile)
            ComboBoxExtension.SelectedIndex = tExtIdx
            TextBoxFilePath.Text = tRows(0)("FilePath")
            ' Setting Text selects a matching entry, or else shows the stored profile as plain
            ' text.
            ComboBoxProfile.Text = tRows(0)("AppProfile")
            If Not IsDBNull(tRows(0)("Usr")) Then TextBoxUser.Text = tRows(0)("Usr")
            If Not IsDBNull(tRows(0)("ChangeDate")) Then DateTimePicker1.Value = tRows(0)("ChangeDate")
        Else
            Me.Close()
        End If
    End Sub

    Private Sub NewFile()
        TextBoxFilePath.Text = Folder 'set to actual Folder
        ButtonSysTemplate.Enabled = False
        LabelTemplate.Text = txPath

    End Sub

    ''' <summary>
    ''' Treats Folder as a full file path. The directory is shown read-only with a trailing
    ''' backslash, and the name without its extension goes to TextBoxName.
    ''' </summary>
    Private Sub EditFile()
        Dim ctsp As IO.FileInfo = New IO.FileInfo(Folder)
        TextBoxFilePath.Text = ctsp.DirectoryName & "\"
        TextBoxFilePath.Enabled = False
        ButtonSysTemplate.Enabled = False

        'Read profile from db
        Dim tProfile As String = ""

        ' Single quotes are doubled so that a path containing an apostrophe stays a valid filter
        ' literal.
        Dim tFileRows As DataRow() = clsDbTools.dsFiles.Tables(0).Select("Location = '" & Replace(Folder, "'", "''") & "'")
        If tFileRows.Count = 0 Then
            ComboBoxProfile.Enabled = False
            Debug.Print("Rowcount=0")
        Else
            System.Threading.Thread.Sleep(100)
            If Not IsDBNull(tFileRows(0)("aProfile")) Then
                tProfile = tFileRows(0)("aProfile")
            Else
                tProfile = ""
            End If
            ' A null or empty stored profile selects the blank entry. A profile missing from the
            ' list keeps the selection made by FillComboTemplates.
            If tProfile <> "" Then
                For c = 0 To ComboBoxProfile.Items.Count - 1
                    If ComboBoxProfile.Items(c).ToString = tProfile Then
                        ComboBoxProfile.SelectedIndex = c
                    End If
                Next
            Else
                ComboBoxProfile.SelectedIndex = 0
            End If
        End If

        Dim fileExtension As String = ctsp.Extension
        ' For "plan.dwg" with extension ".dwg", IndexOf gives 4, so Mid keeps "plan".
        TextBoxName.Text = Mid(ctsp.Name, 1, ctsp.Name.IndexOf(fileExtension))

        TextBoxName.Focus()
        TextBoxName.Select()

        Dim found As Boolean = False
        Dim k As Integer = 0
        ' The first pass searches the combo for the extension. If it is absent, an entry is added
        ' and the next pass finds and selects it; k caps this at two additions.
        Do
            For c = 0 To ComboBoxExtension.Items.Count - 1
                Dim cts As String = ComboBoxExtension.Items(c).ToString
                If Not cts = "" Then
                    If Mid(cts, 1, cts.IndexOf("|") - 1) = fileExtension Then
                        ComboBoxExtension.SelectedIndex = c
                        found = True
                    End If
                End If
            Next

            If k < 2 And Not found = True Then
                ComboBoxExtension.Items.Add(fileExtension & " | " & fileExtension & "-" & txFile)
            Else
                Exit Do
            End If

            k = k + 1
        Loop

        ButtonSelectFile.Enabled = False

    End Sub

    Private Sub ButtonSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelectFile.Click
        ' A cancelled dialog returns "" and so clears the path.
        TextBoxFilePath.Text = OpenFile(InitialPath, TemplateExt)
    End Sub

    Private Function SaveItems() As Boolean
        'Saves items to DB
        Dim tExt As String = ComboBoxExtension.Text
        ' ".dxf | .dxf-File" gives ".dxf"; text without a bar falls back to ".dwg".
        If tExt.IndexOf("|") > -1 Then
            FileExt = Mid(tExt, 1, tExt.IndexOf("|") - 1) 'Extension should be shown, remove for first view
        Else
            FileExt = ".dwg"
        End If

        If Mode = "NewTemplate" Then
            Dim NewRow As DataRow = dsTemplates.Tables(0).NewRow

            If UpdateDbTemplates(NewRow) = True Then
                Return True
            Else
                Return False
            End If

        ElseIf Mode = "EditTemplate" Then
            ' When no row matches, this branch falls through to the final Return False.
            Dim tRows As DataRow() = dsTemplates.Tables(0).Select("ID=" & DocId)
            If tRows.Count > 0 Then
                If UpdateDbTemplates(tRows(0)) = True Then
                    Return True
                Else
                    Return False
                End If
            End If
        ElseIf Mode = "NewFile" Then
            Dim tProfile As String = ""
            ' The template is found by extension plus the description shown in ComboBoxProfile.
            ' Its AppProfile becomes the file's profile; with no match the profile stays empty.
            Dim tRowsT As DataRow() = dsTemplates.Tables(0).Select("FileExt like '" & FileExt & "' and Descr like '" & Replace(ComboBoxProfile.Text, "'", "''") & "'")
            If tRowsT.Count > 0 Then
                tProfile = tRowsT(0).Item("AppProfile").ToString
            End If

            Dim NewRow As DataRow = clsDbTools.dsFiles.Tables(0).NewRow
            If UpdateDbFiles(NewRow, tProfile) = True Then
                Return True
            Else
                Return False
            End If
        ElseIf Mode = "EditFile" Then
            Dim tProfile As String = ComboBoxProfile.Text
            ' The row is found by the old path before any rename, so UpdateDbFiles can still reach
            ' it and write the new Location.
            Dim tFileRows As DataRow() = clsDbTools.dsFiles.Tables(0).Select("Location = '" & Replace(Folder, "'", "''") & "'")
            'Check for new filename to update Location
            Try
                Dim fInfoOld As IO.FileInfo = New IO.FileInfo(Folder)
                Dim tExt1 As String = ComboBoxExtension.Text
                Dim [nExt] As String = ""
                If tExt1.IndexOf("|") > -1 Then
                    [nExt] = Mid(tExt1, 1, tExt1.IndexOf("|") - 1) 'Extension should be shown, remove for first view
                Else
                    [nExt] = tExt1
                End If
                ' Builds the new path from the old directory, the name box and the chosen
                ' extension. For example, "C:\P\plan.dwg" with name "site" gives "C:\P\site.dwg".
                Dim nFolder As String = fInfoOld.DirectoryName & "\" & TextBoxName.Text & [nExt]
                If Not Folder = nFolder Then
                    Dim fInfoNew As IO.FileInfo = New IO.FileInfo(nFolder)
                    ' An existing target file is never overwritten; the save stops here.
                    If fInfoNew.Exists = True Then
                        MsgBox(txAlreadyExist, vbSystemModal)
                        Return False
                    End If

                    ' A changed extension needs the user's confirmation; answering No aborts
                    ' without renaming.
                    If fInfoOld.Extension <> fInfoNew.Extension Then
                        If MsgBox(txChangedExtension, vbSystemModal + vbYesNo) = vbYes Then
                            fInfoOld.MoveTo(fInfoNew.FullName)
                            Folder = fInfoNew.FullName
                        Else
                            Return False
                        End If
                    Else
                        fInfoOld.MoveTo(fInfoNew.FullName)
                        Folder = fInfoNew.FullName
                    End If
                End If
            Catch ex As Exception
                ' Any IO error, such as a locked file, aborts before the database is touched.
                MsgBox(ex.Message, vbSystemModal)
                Return False
            End Try

            If tFileRows.Count > 0 Then
                If UpdateDbFiles(tFileRows(0), tProfile) = True Then
                    Return True
                Else
                    Return False
                End If
            Else
                ' With no database row for the file, the rename alone counts as success.
                Return True
            End If
        Else
            Me.Close()
        End If

        Return False

    End Function

    ''' <summary>
    ''' Fills a template row from the controls. Only NewTemplate rows are appended, because an
    ''' edited row already belongs to the table; the row is complete before UpdateDbChanges is
    ''' called. Missing values or an exception show a message and return False.
    ''' </summary>
    Function UpdateDbTemplates(ByVal NewRow As DataRow) As Boolean
        Try
            If FileExt = "" Or TextBoxName.Text = "" Or TextBoxFilePath.Text = "" Then
                MsgBox(txCannotSave, vbSystemModal)
                Return False
            End If

            NewRow("FileExt") = FileExt
            NewRow("Descr") = TextBoxName.Text
            NewRow("FilePath") = TextBoxFilePath.Text
            NewRow("AppProfile") = ComboBoxProfile.Text
            NewRow("Usr") = TextBoxUser.Text
            NewRow("ChangeDate") = DateTimePicker1.Value

            If Mode = "NewTemplate" Then
                dsTemplates.Tables(0).Rows.Add(NewRow) 'to be sure
            End If

            clsDbTools.UpdateDbChanges()

            Return True
        Catch ex As Exception
            MsgBox(txCannotSaveDb, vbSystemModal)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fills a file row from the controls and, in NewFile mode, first resolves the template, then
    ''' creates the document after the row is written. It returns False on missing values, a missing
    ''' template or any exception.
    ''' </summary>
    Function UpdateDbFiles(ByVal Newrow As DataRow, ByVal Profile As String) As Boolean
        'Update database files
        Try
            If FileExt = "" Or TextBoxName.Text = "" Or TextBoxFilePath.Text = "" Then
                MsgBox(txCannotSave, vbSystemModal)
                Return False
            End If

            Dim tPath As String = TextBoxFilePath.Text
            Dim tName As String = TextBoxName.Text

            ' TextBoxFilePath must end with a separator: "C:\P\" & "plan" & ".dwg" gives
            ' "C:\P\plan.dwg". EditFile supplies the trailing backslash itself.
            Dim ctsp As String = tPath & tName & FileExt
            Dim iParent As Integer = clsDbTools.SearchParentNo(ctsp)

            ' The template is looked up before the database row is saved, so a missing template
            ' leaves no record.
            Dim tTemplateFile As String = ""
            If Mode = "NewFile" Then 'Template to be loaded
                tTemplateFile = GetTemplateFile()
                If tTemplateFile = "" Then
                    MsgBox(txNoTemplate, vbSystemModal)
                    Return False
                End If
            End If

            ' When SearchParentNo returns 0, no row is written, yet in NewFile mode the document
            ' is still created below.
            If Not iParent = 0 Then
                Newrow("Location") = ctsp
                Newrow("Item") = tName & FileExt
                Newrow("MemberOf") = iParent
                Newrow("aProfile") = Profile
                Newrow("Usr") = TextBoxUser.Text
                Newrow("ChangeDate") = DateTimePicker1.Value
                ' CreateDate is only set for a new file.
                If Mode = "NewFile" Then Newrow("CreateDate") = DateTimePicker1.Value
                ' Only new rows are appended; EditFile passes a row that is already in dsFiles.
                If Mode = "NewFile" Then
                    clsDbTools.dsFiles.Tables(0).Rows.Add(Newrow) 'to be sure
                End If
                clsDbTools.UpdateDbChanges()
            End If

            ' The document is created after the row is saved, so an error in StartNewFile is
            ' reported by the Catch below while the record remains.
            If Mode = "NewFile" Then
                StartNewFile(ctsp, Profile, tTemplateFile)
            End If

            Return True
        Catch ex As Exception
            MsgBox(Err.Description, vbSystemModal)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Shows an open-file dialog and returns the chosen path, or "" on cancel. Ext is a filter of
    ''' description|pattern pairs, and all files are shown when it is empty.
    ''' </summary>
    Function OpenFile(Optional ByVal Path As String = "", Optional ByVal Ext As String = "") As String
        If Ext = "" Then
            Ext = "(*.*)|*.*"
        End If
        Dim OpenFileDialog1 As New OpenFileDialog()
        OpenFileDialog1.Title = GetFileTitle
        If Not Path = "" Then
            OpenFileDialog1.InitialDirectory = Path
        End If

        OpenFileDialog1.Filter = Ext
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.AddExtension = True
        OpenFileDialog1.RestoreDirectory = True
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If Not OpenFileDialog1.FileName = "" Then
                Debug.Print(OpenFileDialog1.FileName)
                Return OpenFileDialog1.FileName
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function

    Private Sub ComboBoxExtension_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExtension.TextChanged
        ' Browsing needs an extension and is never enabled in EditFile mode.
        If ComboBoxExtension.Text = "" Then
            ButtonSelectFile.Enabled = False
        ElseIf Not (Mode = "EditFile") Then
            ButtonSelectFile.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns the template path for FileExt and the description selected in ComboBoxProfile, or ""
    ''' when no row matches or its FilePath is null.
    ''' </summary>
    Private Function GetTemplateFile() As String
        'get template filename when required
        Dim tTemplatefile As String = ""
        Dim tRows As DataRow() = dsTemplates.Tables(0).Select("FileExt like '" & FileExt & "' and Descr like '" & Replace(ComboBoxProfile.Text, "'", "''") & "'")

        If tRows.Count = 0 OrElse IsDBNull(tRows(0)("FilePath")) Then
            Return ""
        End If

        If tRows.Count > 0 Then
            tTemplatefile = tRows(0)("FilePath")
        Else
            Return ""
        End If

        ' "[System]" is the marker set by ButtonSysTemplate. The registry value under
        ' HKCR\<ext>\ShellNew is tried first. Then the ShellNew folder beside the system directory
        ' is searched, e.g. "C:\Windows\System32" gives "C:\Windows\ShellNew\", with a
        ' case-sensitive extension match. If neither finds a file, an empty string is
        ' returned.
        If tTemplatefile = "[System]" Then
            'Get dedicated template file
            Dim stm As String = basRegistry.read_value(basRegistry.RegistryRoot.ClassesRoot, FileExt & "\ShellNew\Filename")
            If Not stm = "" Then
                Return stm
            Else
                'Search in systemfolder
                Dim dir As String = System.IO.Path.GetDirectoryName(System.Environment.SystemDirectory) & "\ShellNew\"
                Dim filePaths As String() = System.IO.Directory.GetFiles(dir)
                For i As Integer = 0 To filePaths.Length - 1
                    Dim tpath As String = filePaths(i)
                    Dim tSetting As System.IO.FileInfo = New System.IO.FileInfo(tpath)
                    If tSetting.Extension = FileExt Then Return tSetting.FullName
                Next
            End If
            Return ""

        ElseIf Not tTemplatefile = "" Then
            'replace variables 
            tTemplatefile = Replace(tTemplatefile, "%programdata%", System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData))
            tTemplatefile = Replace(tTemplatefile, "%templates%", System.Environment.GetFolderPath(Environment.SpecialFolder.CommonTemplates))
        End If

        Return tTemplatefile

    End Function

    ''' <summary>
    ''' GetObject with an empty path and a class name attaches to a running CAD instance and raises
    ''' an error if none is found; UpdateDbFiles catches it.
    ''' </summary>
    Private Sub StartNewFile(ByVal fPath As String, ByVal Profile As String, ByVal Template As String)
        Dim Gap As ZWCAD.ZcadApplication = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)

        If Not Profile = "" Then
            Try

                Dim sProf As Array = Nothing
                ' GetAllProfileNames fills sProf through its argument.
                Gap.Preferences.Profiles.GetAllProfileNames(sProf)
                Dim p As Array
                p = sProf
                For c = 0 To p.Length - 1
                    ' Like treats Profile as a pattern. The active profile is switched only when
                    ' it differs ignoring case, and profile errors are swallowed so the document
                    ' is still created.
                    If p(c) Like Profile Then
                        If Not Gap.Preferences.Profiles.ActiveProfile.ToLower = Profile.ToLower Then
                            Gap.Preferences.Profiles.ActiveProfile = Profile
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
        End If

        ' A template path starts the document from that file, otherwise a default document is
        ' added; the active document is then saved under fPath.
        If Not Template = "" Then
            Gap.Application.Documents.Add(Template)
        Else
            Gap.Application.Documents.Add()
        End If

        'save the file
        Gap.ActiveDocument.SaveAs(fPath)

    End Sub

    Private Sub ButtonSysTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSysTemplate.Click
        ' The marker is stored as the template's FilePath and is only resolved by GetTemplateFile
        ' when a file is created.
        TextBoxFilePath.Text = "[System]"
    End Sub

End Class
