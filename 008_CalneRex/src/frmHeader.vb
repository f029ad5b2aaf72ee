' Edits one header-drawing entry of the Layoutmanager settings kept in the shared plugin data
' table, and maps the drawing's block attribute tags to numbered entries of an attribute
' dictionary. The caller sets ModeNew and, when editing, ActiveItem (whose Tag is the entry's row
' ID) before the form loads. Loading fills the dictionary combo and, when editing, the text boxes
' and the attribute list. Tags come from the drawing through a temporary block insert in the
' running ZWCAD session, or from an exported XML file. Each tag's mapping is edited in a combo box
' laid over the list's second column. OK saves a parent row with Allocation 'PK' plus one child
' row per mapped tag, whose IDF points to the parent, and Export writes the same shape to XML.
Imports ZWCAD
Public Class frmHeader
    ''' <summary>
    ''' Row last clicked in the attribute list; the combo handlers write the chosen mapping back
    ''' into its second column, so they depend on MouseUp having set it.
    ''' </summary>
    Private lvItem As ListViewItem

    ''' <summary>
    ''' True adds a new header entry; False edits the entry whose row ID is in ActiveItem.Tag. Both
    ''' must be set before the form is shown.
    ''' </summary>
    Public ModeNew As Boolean = True
    Public ActiveItem As ListViewItem = Nothing
    ''' <summary>
    ''' Table 0 holds all plugin settings rows, shared with the rest of the program, and is
    ''' committed through clsDbTools.UpdateDbChanges.
    ''' </summary>
    Private dsOptions As DataSet
    Private basLayouts As basLayouts
    Private txImport As String = "Import Headerdata"
    Private txExport As String = "Export Headerdata"
    Private txImported As String = "Imported"
    Private txFileNotExist As String = "File do not exist"
    Private txFileAlreadyUsed As String = "This file is already configured"
    Private frmlanguage As ANT_Trans.transLang
    Private TTx As ToolTip

    Private Sub frmHeader_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.basLayouts = New basLayouts()
        frmlanguage = New ANT_Trans.transLang()
        ' A stored language number overrides basInit.Lang; an empty registry value keeps the
        ' current language.
        Dim reg As String = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\Language")
        If reg <> "" Then
            basInit.Lang = Convert.ToInt16(reg)
        End If
        frmlanguage.Init(basInit.Lang, Me, basInit.xmlpath)
        TTx = New ToolTip
        TTx.SetToolTip(ButtonExport, txExport)
        TTx.SetToolTip(ButtonImport, txImport)


        ' The data set must be in place before the combo and values are loaded, since both query
        ' its first table.
        dsOptions = clsLayouts.clsDbTools.dsPluginData
        Call ResetForm()
        Call LoadComboAttr()
        ' In edit mode the text boxes and attribute list come from the stored rows; in new mode
        ' they stay empty after ResetForm.
        If ModeNew = False Then
            Call LoadValues()
        Else

        End If
        BringToFront()
    End Sub

    Private Sub ResetForm()
        ListViewPKAttributes.Items.Clear()
        TextBoxDwgFile.Text = ""
        TextBoxDescription.Text = ""
        TextBoxRemark.Text = ""
    End Sub

    ''' <summary>
    ''' The dialog stays open when saving fails, including when the parent row cannot be found.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If SaveSettings() = True Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Picks a drawing for the entry, but refuses a path that any PK row of the Layoutmanager
    ''' already holds.
    ''' </summary>
    Private Sub ButtonHeaderSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonHeaderSelect.Click
        Dim filter As DataRow()
        Dim NewFI As System.IO.FileInfo
        Dim selectedFile As String = Common.OpenFile("", ".dwg")
        If selectedFile <> "" Then
            ' Apostrophes in the path are doubled so the path stays inside the quoted filter
            ' literal; with no wildcard characters, "like" here acts as an exact match.
            filter = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'PK' and ValChar like '" & Replace(selectedFile, "'", "''") & "'")
            If filter.Count > 0 Then
                MsgBox(txFileAlreadyUsed)
            Else
                TextBoxDwgFile.Text = selectedFile
                NewFI = New System.IO.FileInfo(selectedFile)
                ' The description defaults to the file name with its extension, for example
                ' "Header.dwg".
                TextBoxDescription.Text = NewFI.Name

            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the form from the stored entry: the PK row found by ID gives path, description and
    ''' remark, and each child row gives one tag with its mapping. Nothing is filled if the
    ''' dictionary row (Allocation 'ATTRIB') or the entry row is missing.
    ''' </summary>
    Private Sub LoadValues()
        Dim PK_ID As Integer = 0
        Dim AtrrID As Integer
        Dim filter As DataRow()
        Dim FilterSpecific As DataRow()
        Dim OriginalFileName As String
        Dim itm As ListViewItem
        If Not IsNothing(ActiveItem) Then

            ListViewPKAttributes.Items.Clear()
            'Get values from dictionary
            FilterSpecific = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'ATTRIB'")
            If FilterSpecific.Count > 0 Then
                PK_ID = CInt(FilterSpecific(0)("ID"))
            Else
                Exit Sub
            End If
            ' ActiveItem.Tag holds the ID of the entry's PK row, not a file name.
            AtrrID = ActiveItem.Tag
            filter = dsOptions.Tables(0).Select("ID=" & AtrrID) 'Get values of setting
            If filter.Count > 0 Then
                OriginalFileName = filter(0)("ValChar")
                ' Stored paths may carry folder tokens, which are expanded here so the text box
                ' shows a real path.
                OriginalFileName = Replace(OriginalFileName, "%programdata%", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData))
                OriginalFileName = Replace(OriginalFileName, "%templates%", Environment.GetFolderPath(Environment.SpecialFolder.CommonTemplates))
                TextBoxDwgFile.Text = OriginalFileName
                TextBoxDescription.Text = filter(0)("Item")
                If Not IsDBNull(filter(0)("ValMemo")) Then
                    TextBoxRemark.Text = filter(0)("ValMemo")
                Else
                    TextBoxRemark.Text = ""
                End If
                'Get relating attribute values
                FilterSpecific = dsOptions.Tables(0).Select("IDF=" & AtrrID)
                If FilterSpecific.Count > 0 Then
                    For i As Integer = 0 To FilterSpecific.Count - 1
                        Try
                            itm = New ListViewItem
                            itm.Tag = FilterSpecific(i)("ValChar")
                            itm.Text = FilterSpecific(i)("ValChar")
                            ' The mapping text is looked up among the dictionary's children by
                            ' number. For ValNumber 2 and a dictionary entry "Title" the cell
                            ' shows "2' Title", the same "number' name" form the combo offers and
                            ' SaveSettings parses.
                            Dim specfs As DataRow() = dsOptions.Tables(0).Select("IDF=" & PK_ID & " and ValNumber=" & FilterSpecific(i)("ValNumber"))
                            If specfs.Count > 0 Then
                                itm.SubItems.Add(FilterSpecific(i)("ValNumber") & "' " & specfs(0)("ValChar"))
                            Else
                                itm.SubItems.Add("")
                            End If

                            ListViewPKAttributes.Items.Add(itm)
                        Catch ex As Exception
                            ' A failing row is reported and skipped; the rest of the rows are
                            ' still loaded.
                            MsgBox("ReadAttributValues: " & Err.Description, MsgBoxStyle.SystemModal)
                        End Try
                    Next
                End If
            Else
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the attribute tags of the chosen drawing by inserting it as a block at the origin of
    ''' the active document's first layout, then deletes that reference again. In edit mode the
    ''' existing rows and their mappings are kept, and only tags not yet listed are appended.
    ''' </summary>
    Private Sub ButtonReadAtt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReadAtt.Click
        Dim OtherFI As System.IO.FileInfo
        Dim ent As ZcadBlockReference
        Dim lay As ZcadLayout
        Dim oAtt As ZcadAttributeReference
        Dim pts(2) As Double
        Dim oDoc As ZcadDocument
        Dim arrAttributes As Array
        Dim newItem As ListViewItem
        If TextBoxDwgFile.Text = "" Then Exit Sub
        If ModeNew Then
            ListViewPKAttributes.Items.Clear()
        End If
        OtherFI = New System.IO.FileInfo(TextBoxDwgFile.Text)
        If OtherFI.Exists Then
            ' The pause comes before attaching to the running ZWCAD application with GetObject,
            ' which needs a running instance.
            Threading.Thread.Sleep(1000)
            Common.Acad = GetObject(, "ZWCAD+.Application")
            Try
                oDoc = Common.Acad.ActiveDocument
                lay = oDoc.Layouts(0)
                oDoc.ActiveLayout = lay
                pts(0) = 0
                pts(1) = 0
                pts(2) = 0
                ' Insertion uses scale 1 on all axes and rotation 0; the block name of the
                ' reference is then used to read its attribute definitions.
                ent = oDoc.Layouts.Item(lay.Name).Block.InsertBlock(pts, OtherFI.FullName, 1, 1, 1, 0)
                arrAttributes = basLayouts.ReadPkAttributes(ent.Name)
                For Each oAtt In arrAttributes
                    ' A tag already listed is skipped, so rows that carry mappings are not
                    ' duplicated.
                    For Each itm As ListViewItem In ListViewPKAttributes.Items
                        If itm.Text = oAtt.TagString Then
                            GoTo NextAttribute
                        End If
                    Next
                    newItem = New ListViewItem()
                    newItem.Tag = oAtt.TagString
                    newItem.Text = oAtt.TagString
                    newItem.SubItems.Add("")
                    newItem.SubItems.Add("")
                    ListViewPKAttributes.Items.Add(newItem)
NextAttribute:
                Next
                ' Runs only when reading succeeded; if an exception occurs after the insert, the
                ' reference is left in the drawing.
                ent.Delete()
            Catch ex As Exception
                MsgBox("Error reading attributes: " & Err.Description)
            End Try
        Else
            MsgBox(txFileNotExist)
        End If

    End Sub

    ''' <summary>
    ''' Fills the mapping combo from the children of the dictionary row. Entries are numbered by
    ''' their position in the query result, for example "0' Title", "1' Date". If no dictionary row
    ''' exists, the combo stays empty and is not hidden.
    ''' </summary>
    Private Sub LoadComboAttr()
        cbListViewCombo.Items.Clear()
        Dim foundFilter() As DataRow
        Dim foundFilterSpecific() As DataRow
        Dim counter As Integer
        Dim PK_ID As Integer
        'Get values from dictionary
        foundFilter = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'ATTRIB'")
        If foundFilter.Count > 0 Then
            PK_ID = CInt(foundFilter(0)("ID"))
            foundFilterSpecific = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and IDF=" & PK_ID)
            If foundFilterSpecific.Count > 0 Then
                For counter = 0 To foundFilterSpecific.Count - 1
                    cbListViewCombo.Items.Add(counter.ToString & "' " & foundFilterSpecific(counter)("ValChar"))
                Next
            End If
            ' The blank entry lets a user clear a mapping, which SaveSettings then treats as "not
            ' mapped".
            cbListViewCombo.Items.Add("")
            ' DropDownList allows only the listed entries, so every non-empty value has the
            ' "number' name" form that is parsed on save.
            cbListViewCombo.DropDownStyle = ComboBoxStyle.DropDownList
            cbListViewCombo.Hide()
        Else

        End If

    End Sub

    ''' <summary>
    ''' Hides the editor whenever the list gains or loses mouse capture, for example when a header
    ''' is dragged or the list is scrolled.
    ''' </summary>
    Private Sub ListViewPKAttributes_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewPKAttributes.MouseCaptureChanged
        cbListViewCombo.Visible = False
    End Sub

    ''' <summary>
    ''' Lays the combo over the second column of the clicked row and loads it with that cell's text.
    ''' </summary>
    Private Sub ListViewPKAttributes_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListViewPKAttributes.MouseUp
        Dim r As Rectangle
        lvItem = ListViewPKAttributes.GetItemAt(e.X, e.Y)

        If Not lvItem Is Nothing Then

            r = lvItem.SubItems(1).Bounds

            ' If the cell is scrolled completely off the left edge, there is nothing to cover.
            If r.Left + ListViewPKAttributes.Columns(1).Width < 0 Then Exit Sub

            ' Cell partly scrolled off to the left: the combo covers only the visible part, or the
            ' full list width if the cell also runs past the right edge.
            If r.Left < 0 Then
                If r.Left + ListViewPKAttributes.Columns(1).Width > ListViewPKAttributes.Width Then
                    r.Width = ListViewPKAttributes.Width
                    r.X = 0
                Else
                    r.Width = ListViewPKAttributes.Columns(1).Width + r.Left
                    r.X = 2
                End If
            Else
                ' Cell starting on screen: the combo is cut to the list width if the column is
                ' wider than the list, otherwise it takes the column width.
                If ListViewPKAttributes.Columns(1).Width > ListViewPKAttributes.Width Then
                    r.Width = ListViewPKAttributes.Width
                Else
                    r.Width = ListViewPKAttributes.Columns(1).Width
                    r.X = 2
                End If
            End If

            ' Bounds are in list coordinates, so the list's position on the form is added.
            r.Y = r.Y + ListViewPKAttributes.Top
            ' X is placed right after the first column. For example, a first column 100 wide, a
            ' second column 150 wide and a list at Left 10 that is 300 wide give X = 2 + 10 + 100
            ' = 112 and width 150.
            r.X = r.X + ListViewPKAttributes.Left + ListViewPKAttributes.Columns(0).Width

            'shows the ComboBox and brings it to front
            cbListViewCombo.Bounds = r
            cbListViewCombo.Text = lvItem.SubItems(1).Text
            cbListViewCombo.Visible = True
            cbListViewCombo.BringToFront()
            cbListViewCombo.Focus()
            cbListViewCombo.Select()

        End If
    End Sub


    Private Sub cbListViewCombo_KeyPress(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles cbListViewCombo.KeyPress
        ' Escape puts the cell's current text back before hiding; Enter only hides and keeps the
        ' chosen value.
        Select Case e.KeyChar
            Case Chr(Keys.Escape)
                'if ESC was pressed reset to original value 
                'and hide the ComboBox
                Select Case True
                    Case True
                        cbListViewCombo.Text = lvItem.SubItems(1).Text
                        cbListViewCombo.Visible = False
                    Case Else

                End Select
            Case Chr(Keys.Enter)
                'if ENTER was pressed save the value
                'and hide the ComboBox
                Select Case True
                    Case True
                        cbListViewCombo.Visible = False
                    Case Else

                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Writes the combo's text into the clicked row when focus leaves the combo, so a typed or
    ''' chosen value is kept even without Enter.
    ''' </summary>
    Private Sub cbListViewCombo_Leave(ByVal sender As Object, _
     ByVal e As System.EventArgs) Handles cbListViewCombo.Leave
        'if the value of the ComboBox has changed 
        'change the value in the ListView subitem
        lvItem.SubItems(1).Text = cbListViewCombo.Text
        'hide the ComboBox
        cbListViewCombo.Visible = False
    End Sub

    ''' <summary>
    ''' Choosing an entry commits it to the cell at once and closes the editor.
    ''' </summary>
    Private Sub cbListViewCombo_SelectedIndexChanged(ByVal sender As Object, _
     ByVal e As System.EventArgs) Handles cbListViewCombo.SelectedIndexChanged
        'change the value in the ListView subitem
        lvItem.SubItems(1).Text = cbListViewCombo.Text

        'hide the ComboBox
        cbListViewCombo.Visible = False
    End Sub

    ''' <summary>
    ''' Builds an empty table with the same columns as the plugin settings table and writes it with
    ''' its schema. Errors are swallowed, and the data set is returned even if writing failed.
    ''' </summary>
    Private Function CreateXMLHeaderdata(ByVal Filename As String) As DataSet
        Dim dsdata As New DataSet
        Try

            dsdata.Tables.Add(New DataTable("Header"))
            dsdata.Tables(0).Columns.Add(New DataColumn("Id", GetType(Integer)))
            dsdata.Tables(0).Columns.Add(New DataColumn("IDF", GetType(Integer)))
            dsdata.Tables(0).Columns.Add(New DataColumn("Plugin", GetType(String)))
            dsdata.Tables(0).Columns.Add(New DataColumn("Item", GetType(String)))
            dsdata.Tables(0).Columns.Add(New DataColumn("Allocation", GetType(String)))
            dsdata.Tables(0).Columns.Add(New DataColumn("ValChar", GetType(String)))
            dsdata.Tables(0).Columns.Add(New DataColumn("ValNumber", GetType(Integer)))
            dsdata.Tables(0).Columns.Add(New DataColumn("ValBoolean", GetType(Boolean)))
            dsdata.Tables(0).Columns.Add(New DataColumn("ValDate", GetType(DateTime)))
            dsdata.Tables(0).Columns.Add(New DataColumn("ValMemo", GetType(Object)))
            dsdata.Tables(0).Columns.Add(New DataColumn("ValOLE", GetType(Object)))
            dsdata.Tables(0).Columns.Add(New DataColumn("ValHyperlink", GetType(String)))
            dsdata.Tables(0).Columns.Add(New DataColumn("ukey", GetType(String)))
            dsdata.WriteXml(Filename, XmlWriteMode.WriteSchema)
        Catch ex As Exception
        End Try

        Return dsdata
    End Function
    ''' <summary>
    ''' Writes the form back to the settings table and commits it. The PK row holds the path,
    ''' description and remark. Each mapped tag becomes a child row whose IDF is the PK row's ID,
    ''' whose ValChar is the tag and whose ValNumber is the dictionary number. Any exception is
    ''' shown and yields False.
    ''' </summary>
    Private Function SaveSettings() As Boolean
        Dim PK_ID As Integer = 0
        Dim numAttr As Integer = 0
        Dim filter As DataRow()
        Dim nRow As DataRow
        Dim attributevalue As String
        Dim itm As ListViewItem
        Dim attNumber As Integer
        Dim nRowAtt As DataRow
        Dim attribFilter As DataRow()
        Try
            ' A new PK row is committed first, so the ID assigned to it can be found by the query
            ' below.
            If ModeNew Then
                nRow = dsOptions.Tables(0).NewRow()
                nRow("Allocation") = "PK"
                nRow("ValChar") = TextBoxDwgFile.Text
                nRow("Item") = TextBoxDescription.Text
                nRow("Plugin") = "Layoutmanager"
                nRow("ValMemo") = TextBoxRemark.Text
                nRow("ukey") = Common.CreateUKey("x" + numAttr.ToString)
                dsOptions.Tables(0).Rows.Add(nRow)
                clsLayouts.clsDbTools.UpdateDbChanges()
            End If

            'read the parentID
            ' A new row is found by its path, an edited one by its ID (ActiveItem.Tag), as LoadValues
            ' reads it: the text box shows its path with the folder tokens expanded. Returning False
            ' keeps the dialog open, because OK closes only on True.
            If ModeNew Then
                filter = dsOptions.Tables(0).Select("Allocation like 'PK' and Plugin like 'Layoutmanager' and ValChar like '" & Replace(TextBoxDwgFile.Text, "'", "''") & "'")
            Else
                filter = dsOptions.Tables(0).Select("ID=" & ActiveItem.Tag)
            End If
            If filter.Count > 0 Then
                ' The parent's fields are written again in both modes, so an edit of the path,
                ' description or remark is kept.
                PK_ID = filter(0)("Id")
                filter(0)("Item") = TextBoxDescription.Text
                filter(0)("ValChar") = TextBoxDwgFile.Text
                filter(0)("ValMemo") = TextBoxRemark.Text
            Else
                Return False
            End If


            For i As Integer = 0 To ListViewPKAttributes.Items.Count - 1
                numAttr = numAttr + 1
                itm = ListViewPKAttributes.Items(i)
                attributevalue = itm.SubItems(1).Text
                ' A row of this tag under another number, or under any number once its mapping
                ' is cleared, is removed, so a changed or cleared mapping does not stay.
                For Each oldRow As DataRow In dsOptions.Tables(0).Select("IDF=" & PK_ID & " and ValChar='" & Replace(itm.Text, "'", "''") & "'")
                    If Not attributevalue.StartsWith(oldRow("ValNumber") & "'") Then oldRow.Delete()
                Next
                If attributevalue <> "" Then 'save only attributes which where selected
                    ' The number is the text before the first apostrophe, for example "3' Title"
                    ' gives Mid("3' Title", 1, 1) = "3", so ValNumber is 3.
                    attNumber = Convert.ToInt16(Mid(attributevalue, 1, attributevalue.IndexOf("'")))

                    ' An existing row with the same parent and number is reused, so saving again
                    ' updates it instead of adding a duplicate.
                    attribFilter = dsOptions.Tables(0).Select("IDF=" & PK_ID & " and ValNumber=" & attNumber) 'Add or modify the position
                    If attribFilter.Count > 0 Then
                        nRowAtt = attribFilter(0)
                    Else
                        nRowAtt = dsOptions.Tables(0).NewRow()
                        ' A new row is added before its fields are set, and gets its own key built
                        ' from the item's position.
                        dsOptions.Tables(0).Rows.Add(nRowAtt)
                        nRowAtt("ukey") = Common.CreateUKey("x" + numAttr.ToString)
                    End If

                    ' A reused row is overwritten with this tag, so two tags mapped to the same
                    ' number leave only the later one.
                    nRowAtt("IDF") = PK_ID
                    nRowAtt("ValNumber") = attNumber
                    nRowAtt("ValChar") = itm.Text
                    nRowAtt("Plugin") = "Layoutmanager"
                Else
                End If

            Next

            ' Deletions, updates and new child rows are committed together here.
            clsLayouts.clsDbTools.UpdateDbChanges()
            Return True

        Catch ex As Exception

            MsgBox(Err.Description)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the form's current state to an XML file, not the stored rows. The parent gets Id 1,
    ''' and each row with a mapping becomes a child with IDF 1, ValNumber and tag, the same shape
    ''' ButtonImport expects.
    ''' </summary>
    Private Sub ButtonExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExport.Click
        Dim numAttr As Integer = 0
        Dim filename As String
        Dim newHD As DataRow
        Dim PK_ID As Integer
        Dim dsdata As DataSet
        Dim attributevalue As String
        Dim itm As ListViewItem
        Dim attNumber As Integer
        Dim newHDAtt As DataRow
        Try

            filename = Common.SaveFile(TextBoxDescription.Text, ".xml")
            If filename <> "" Then
                ' The skeleton file written here is overwritten by the final WriteXml below.
                dsdata = CreateXMLHeaderdata(filename) 'Create a new xml file with the default structure
                newHD = dsdata.Tables(0).NewRow()
                PK_ID = 1
                newHD("Id") = PK_ID
                newHD("Allocation") = "PK"
                newHD("ValChar") = TextBoxDwgFile.Text
                newHD("Item") = TextBoxDescription.Text
                newHD("Plugin") = "Layoutmanager"
                newHD("ValMemo") = TextBoxRemark.Text
                newHD("ukey") = Common.CreateUKey("x" + numAttr.ToString)
                dsdata.Tables(0).Rows.Add(newHD)

                For i As Integer = 0 To ListViewPKAttributes.Items.Count - 1
                    numAttr = numAttr + 1
                    itm = ListViewPKAttributes.Items(i)
                    attributevalue = itm.SubItems(1).Text
                    If attributevalue <> "" Then 'save only attributes which where selected
                        newHDAtt = dsdata.Tables(0).NewRow()
                        ' The number is parsed as in SaveSettings, so "0' Title" is exported as
                        ' ValNumber 0.
                        attNumber = Convert.ToInt16(Mid(attributevalue, 1, attributevalue.IndexOf("'")))
                        dsdata.Tables(0).Rows.Add(newHDAtt)
                        newHDAtt("IDF") = PK_ID
                        newHDAtt("ValNumber") = attNumber
                        newHDAtt("ValChar") = itm.Text
                        newHDAtt("Plugin") = "Layoutmanager"
                        newHDAtt("ukey") = Common.CreateUKey("x" + numAttr.ToString)
                    Else
                    End If
                Next
                ' The schema is written with the data, so the column types are kept when the file
                ' is read back.
                dsdata.WriteXml(filename, XmlWriteMode.WriteSchema)
            End If


        Catch ex As Exception
            MsgBox("Export Header: " & Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Loads tags and mappings from an exported XML file into the list, but leaves the path and
    ''' description as they are. Nothing is stored until OK is pressed.
    ''' </summary>
    Private Sub ButtonImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImport.Click
        Dim filename As String
        Dim foundFilter As DataRow()
        Dim foundFilterSpecific As DataRow()
        Dim counter As Integer
        Dim PK_ID As Integer
        Dim dsdata As DataSet
        Dim itm As ListViewItem
        Dim filter As DataRow()
        Try
            PK_ID = 0
            filename = Common.OpenFile("", ".xml")
            If filename <> "" Then
                dsdata = New DataSet
                Dim readerSettings As New System.Xml.XmlReaderSettings()
                ' The reader refuses DTDs and resolves no external resources, so only the file's
                ' own content is read.
                readerSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                readerSettings.XmlResolver = Nothing
                Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(filename, readerSettings)
                    dsdata.ReadXml(reader)
                End Using
                'Get PK ID from dictionary
                foundFilterSpecific = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'ATTRIB'")
                ' Without a dictionary row the import stops silently, because the mappings cannot
                ' be shown.
                If foundFilterSpecific.Count > 0 Then
                    PK_ID = CInt(foundFilterSpecific(0)("ID")) 'DictionaryEntryID
                Else
                    Exit Sub
                End If

                'read the parentID
                foundFilter = dsdata.Tables(0).Select("Allocation like 'PK' and Plugin like 'Layoutmanager' and Id=" & 1)
                If foundFilter.Count > 0 Then
                    ListViewPKAttributes.Items.Clear()
                    If Not IsDBNull(foundFilter(0)("ValMemo")) Then
                        ' The remark is marked as imported, for example "Main sheet (Imported)",
                        ' or just "(Imported)" when the file has none.
                        TextBoxRemark.Text = foundFilter(0)("ValMemo") & " (" & txImported & ")"
                    Else
                        TextBoxRemark.Text = "(" & txImported & ")"
                    End If

                    'Get relating attribute values
                    foundFilterSpecific = dsdata.Tables(0).Select("Plugin like 'Layoutmanager' and IDF=" & 1)
                    If foundFilterSpecific.Count > 0 Then
                        For counter = 0 To foundFilterSpecific.Count - 1
                            itm = New ListViewItem
                            itm.Tag = foundFilterSpecific(counter)("ValChar")
                            itm.Text = foundFilterSpecific(counter)("ValChar")
                            ' Each imported number is shown with the name it has in the current
                            ' dictionary; a number with no match gets an empty mapping and is not
                            ' saved.
                            filter = dsOptions.Tables(0).Select("IDF=" & PK_ID & " and ValNumber=" & foundFilterSpecific(counter)("ValNumber"))
                            If filter.Count > 0 Then
                                itm.SubItems.Add(foundFilterSpecific(counter)("ValNumber") & "' " & filter(0)("ValChar"))
                            Else
                                itm.SubItems.Add("")
                            End If
                            ListViewPKAttributes.Items.Add(itm)
                        Next

                    End If

                End If
            End If
        Catch ex As Exception
            MsgBox("Import Header: " & Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub

End Class
