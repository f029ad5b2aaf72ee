' Provides a dialog that creates or edits a note attached either to a document row or to one or
' more items picked in a caller's ListView, and can stamp a new index into a drawing. Load fills
' the contact and note-type lists and then calls NewNote or EditNote. The OK handler uses
' SaveNewData to write note rows and, in index mode, NewDocumentIndex to push the index, initials
' and date into block attributes of a CAD layout. The public fields ActiveI, IndexT, Lv,
' clsDbTools and dsOptions must be set by the caller before the form is shown, and the datasets
' they point to are shared with the caller.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Threading
Imports CalneRex.LimTypes
Imports GmxConst

Public Class frmAddNote
        Dim Ds As DataSet
        Dim DsNotes As DataSet
        Public ActiveI As String = ""
        Dim DocNo As Integer
        Dim ModeNew As Boolean = True
        Dim EditRowId As Integer = 0
        Dim Nid As Integer = 0
        Dim nType As String = ""
        Public IndexT As Integer = 0
        ''' <summary>
        ''' Typed as Object, so every call on it is late bound under Option Strict Off. It must
        ''' expose the documents, notes, files, folders, note-type and address-allocation datasets
        ''' before Load runs.
        ''' </summary>
        Public clsDbTools = Nothing
        Public Lv As ListView
        Public dsDocuments As DataSet = Nothing
        Public dsOptions As DataSet = Nothing
        ''' <summary>
        ''' Shown when a document path has no row in the documents table. NewNote then closes the
        ''' form.
        ''' </summary>
        Dim txNotinDB As String = "Please add object to database first"

        Private Sub frmAddNote_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
            ' Resets to plain note mode so the next Load on this instance offers every note type
            ' again, unless the caller sets IndexT again.
            IndexT = 0
        End Sub

        Private Sub frmAddNote_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim i As Integer
            Dim ic As Integer
            Dim txProject As String = ""
            Dim IndexType As Integer
            Dim FolderId As Integer
            Dim j As Integer

            Dim FileDocs As DataRow()
            Dim NoteType As String
            Dim bAutoIndex As Boolean = False
            Dim bModeNoteEdit As Boolean = False

            ' Clears the control before the lists are refilled, so values from an earlier use of
            ' the form do not carry over.
            Me.CtrlAddNote1.ResetForm()
            Me.OK_Button.Enabled = False
            Ds = clsDbTools.dsDocuments
            DsNotes = clsDbTools.dsDocumentsNotes

            txProject = clsDbTools.SearchParent(ActiveI)
            CtrlAddNote1.ComboBoxContactAdr.Items.Clear()
            ' The empty first entry lets the user save a note with no contact.
            CtrlAddNote1.ComboBoxContactAdr.Items.Add("")
            If txProject <> "" Then
                ' Get Adresses working on
                FolderId = GetFolderId(txProject)
                Dim DrContact As DataRow() = clsDbTools.dsFoldersAddrAllocation.Tables(0).Select("FolderIDF=" & FolderId)
                If DrContact.Count > 0 Then
                    For i = 0 To DrContact.Count - 1
                        ' Each entry reads "VisibleName, EmployeeName [AddrIDF]". EditNote sets
                        ' this same text back from the stored Contact column.
                        CtrlAddNote1.ComboBoxContactAdr.Items.Add(DrContact(i)("VisibleName") & ", " & DrContact(i)("EmployeeName") & " [" & DrContact(i)("AddrIDF") & "]")
                    Next
                End If
            End If
            ' Fill Indextype combobox
            ic = clsDbTools.dsNoteType.Tables(0).Rows.Count - 1
            CtrlAddNote1.ComboBoxNoteType.Items.Clear()
            j = 0
            For i = 0 To ic
                IndexType = clsDbTools.dsNoteType.Tables(0).Rows(i).Item(0)
                NoteType = clsDbTools.dsNoteType.Tables(0).Rows(i).Item(1)
                bAutoIndex = False
                If Not IsDBNull(clsDbTools.dsNoteType.Tables(0).Rows(i).Item("AutoIndex")) Then
                    bAutoIndex = clsDbTools.dsNoteType.Tables(0).Rows(i).Item("AutoIndex")
                End If

                ' In index mode only types flagged AutoIndex are listed, and IndexT chooses which
                ' one is preselected. For example, IndexT = 2 selects the second listed AutoIndex
                ' type. In normal mode every type is listed and j stays 0.
                If IndexT > 0 And bAutoIndex = True Then
                    ' Field call only admits automatic index insertion!
                    CtrlAddNote1.ComboBoxNoteType.Items.Add(IndexType & "-" & NoteType)
                    j = IndexT - 1
                ElseIf IndexT = 0 Then
                    ' Normal usage
                    CtrlAddNote1.ComboBoxNoteType.Items.Add(IndexType & "-" & NoteType)
                End If

            Next
            ' j must fall inside the filtered list. IndexT larger than the number of AutoIndex
            ' types would make this assignment throw.
            CtrlAddNote1.ComboBoxNoteType.SelectedIndex = j

            ' bModeNoteEdit is a local set to False above, so Load takes the NewNote branch.
            If bModeNoteEdit = True Then
                ModeNew = False
                Call EditNote()
            Else
                CtrlAddNote1.TextBoxTitle.Focus()
                CtrlAddNote1.TextBoxTitle.Select()
                ModeNew = True
                Call NewNote()
            End If

        End Sub

        ''' <summary>
        ''' Resolves a folder path to its folders-table Id. Quotes are doubled so the path can sit
        ''' inside the Select filter string.
        ''' </summary>
        Private Function GetFolderId(ByVal Folder As String) As Integer
            Dim DrFolder As DataRow()
            Dim InheritParent As String
            Dim NStr As String
            DrFolder = clsDbTools.dsFolders.Tables(0).Select("Location = '" & Folder.Replace("'", "''") & "'")
            If DrFolder.Count > 0 Then
                InheritParent = DrFolder(0)("InheritParent").ToString
                ' For an inheriting folder the last "\" segment is cut off, SearchParent resolves
                ' that parent, and the lookup recurses until it reaches a folder that does not
                ' inherit. For example, "P\A\B" becomes "P\A" before SearchParent is called.
                If InheritParent = "True" Then
                    NStr = Mid(Folder, 1, Folder.LastIndexOf("\"))
                    Folder = clsDbTools.SearchParent(NStr)
                    Return GetFolderId(Folder)
                Else
                    Return Convert.ToInt32(DrFolder(0)("Id"))
                End If
            Else
                ' Folder Not found ?????
            End If

        End Function

        ''' <summary>
        ''' Only refreshes Ds and DsNotes from clsDbTools, so EditNote reads the current tables.
        ''' </summary>
        Private Sub CheckNoteInherits()
            Dim lvItem As ListViewItem = Nothing
            Dim i As Integer

            Ds = clsDbTools.dsDocuments
            DsNotes = clsDbTools.dsDocumentsNotes

        End Sub

        Private Sub EditNote()
            Dim IdFile As Integer = 0
            Dim Rws As DataRow()
            Dim DocRws As DataRow()
            Dim IdDoc As Integer
            Dim DrProjects() As DataRow

            Call CheckNoteInherits()

            ' Nid names the note to edit; the selected row is then reused by SaveNewData through
            ' EditRowId.
            Rws = DsNotes.Tables(0).Select("ID=" & Nid.ToString)

            EditRowId = Nid
            If Rws.Count > 0 Then

                IdDoc = Rws(0)("IDF")
                DocRws = Ds.Tables(0).Select("ID=" & IdDoc.ToString)
                ' Type "C" marks a note on a drawing item. ActiveI is rebuilt as "Item@/Location
                ' of the owning file", the same "@/" form that NewNote tests for. Other types use
                ' the document's own Location.
                If nType = "C" Then
                    IdFile = DocRws(0)("MemberOf")
                    DrProjects = clsDbTools.dsFiles.Tables(0).Select("ID=" & IdFile)
                    ActiveI = DocRws(0)("Item") & "@/" & DrProjects(0)("Location")
                    TextBoxDocName.Text = DocRws(0)("Item")
                Else
                    ActiveI = DocRws(0)("Location")
                    TextBoxDocName.Text = ActiveI
                End If
                CtrlAddNote1.TextBox1.Text = Rws(0)("ID").ToString
                If Not IsDBNull(Rws(0)("CreateDate")) Then
                    CtrlAddNote1.DateTimePickerDate.Text = Format(Rws(0)("CreateDate"), "").ToString
                End If
                CtrlAddNote1.DateTimePickerChange.Checked = True
                ' Editing always proposes today and the current Windows user as the change stamp.
                CtrlAddNote1.DateTimePickerChange.Text = Format(Today, "").ToString
                If Not IsDBNull(Rws(0)("Deadline")) Then
                    CtrlAddNote1.DateTimePickerDeadline.Text = Format(Rws(0)("Deadline"), "").ToString
                    CtrlAddNote1.DateTimePickerDeadline.Checked = True
                Else
                    CtrlAddNote1.DateTimePickerDeadline.Checked = False
                End If

                If Not IsDBNull(Rws(0)("CreateUsr")) Then
                    CtrlAddNote1.TextBoxDateUser.Text = Rws(0)("CreateUsr")
                End If
                CtrlAddNote1.TextBoxChangeUser.Text = Environment.UserName
                If Not IsDBNull(Rws(0)("Title")) Then
                    CtrlAddNote1.TextBoxTitle.Text = Rws(0)("Title")
                End If
                If Not IsDBNull(Rws(0)("NoteMemo")) Then
                    ' NoteMemo holds RTF; if the stored text is not valid RTF, it is shown as
                    ' plain text.
                    Try
                        CtrlAddNote1.RichTextBox1.Rtf = Rws(0)("NoteMemo")
                    Catch ex As Exception
                        CtrlAddNote1.RichTextBox1.Text = Rws(0)("NoteMemo")
                    End Try
                End If

                If Not IsDBNull(Rws(0)("NoteType")) Then
                    ' The stored type id is turned into a list position by subtracting one, so
                    ' this relies on the combo list holding ids 1, 2, 3 and so on in that order.
                    CtrlAddNote1.ComboBoxNoteType.SelectedIndex = Rws(0)("NoteType") - 1
                Else
                    CtrlAddNote1.ComboBoxNoteType.SelectedIndex = 1
                End If
                If Not IsDBNull(Rws(0)("Contact")) Then
                    CtrlAddNote1.ComboBoxContactAdr.Text = Rws(0)("Contact")
                End If
                If Not IsDBNull(Rws(0)("Idx")) Then
                    CtrlAddNote1.TextBoxIndex.Text = Rws(0)("Idx")
                End If
            Else
                ' Close window, note not in Db !!!!
                Me.Close()
            End If

            ' OK is enabled only when a title exists; TextTitleLeaved keeps this state up to date
            ' afterwards.
            If CtrlAddNote1.TextBoxTitle.Text <> "" Then
                Me.OK_Button.Enabled = True
            End If

        End Sub

        ''' <summary>
        ''' Prepares a new note. It resolves the target and proposes the next note ID and a type.
        ''' </summary>
        Private Sub NewNote()

            Dim Rws As DataRow()
            Dim i As Integer
            Dim n As Integer = 1
            Dim CadIdx As String = ""
            Dim Lvi As ListViewItem

            Dim LastID As Integer = 0
            Dim nr As Integer

            ' An ActiveI without "@/" is a document path. With "@/" it is a drawing item, written
            ' "Item@/FileLocation".
            If Not ActiveI.IndexOf("@/") <> -1 Then
                ' Note for documents
                Rws = Ds.Tables(0).Select("Location = '" & ActiveI.Replace("'", "''") & "'")

                If Rws.Count > 0 Then
                    ' The first column of the document row is its ID, which SaveNewData later
                    ' stores as the note's IDF.
                    DocNo = Rws(0)(0)
                Else
                    MsgBox(txNotinDB, MsgBoxStyle.SystemModal)
                    Me.Close()
                End If
                TextBoxDocName.Text = ActiveI
            Else
                ' Index mode: all selected list items are named in the header, each followed by ",
                ' ".
                If IndexT > 0 Then
                    n = 0
                    CadIdx = ""
                    For Each Lvi In Lv.SelectedItems
                        CadIdx = CadIdx & Lvi.Text & ", "
                        n = n + 1
                    Next
                    TextBoxDocName.Text = CadIdx
                    ' For a single item, the next index is computed from its current index, and
                    ' any failure leaves the box empty. For several items, "+++" tells
                    ' OK_Button_Click to work out each item's index on its own.
                    If n = 1 Then
                        Try
                            CtrlAddNote1.TextBoxIndex.Text = GetNextIndex(Lv.SelectedItems(0))
                        Catch ex As Exception
                        End Try
                    Else
                        CtrlAddNote1.TextBoxIndex.Text = "+++"
                    End If
                Else
                    ' Shows only the item name, which is the part of ActiveI before "@/".
                    TextBoxDocName.Text = Mid(ActiveI, 1, ActiveI.IndexOf("@/"))
                End If

            End If

            LastID = 0
            ' Note for cad indexes
            Try
                nr = DsNotes.Tables(0).Rows.Count
                If nr > 0 Then
                    ' The proposed ID is the first column of the last row plus one. For example, a
                    ' last row with ID 41 shows 42. An empty or unreadable table gives 1.
                    LastID = DsNotes.Tables(0).Rows(nr - 1).Item(0)
                End If
            Catch ex As Exception

            End Try

            CtrlAddNote1.TextBox1.Text = (LastID + 1).ToString

            ' In normal mode the second note type is preselected when there is more than one type.
            If IndexT = 0 And CtrlAddNote1.ComboBoxNoteType.Items.Count > 1 Then
                CtrlAddNote1.ComboBoxNoteType.SelectedIndex = 1
            End If
        End Sub

        ''' <summary>
        ''' Proposes the index that follows the one in subitem 1 of the item. Empty or single-space
        ''' text gives "A". Text whose first character is not an ASCII digit (48–57), uppercase
        ''' letter (65–90) or lowercase letter (97–122) also gives "A".
        ''' </summary>
        Private Function GetNextIndex(ByVal Lvi As ListViewItem) As String
            ' Generate next index
            Dim Sidx As String
            Dim IdxN As String
            Dim dAsc As String

            Sidx = Lvi.SubItems(1).Text

            If Sidx = "" Or Sidx = " " Then Return "A"
            IdxN = Asc(Sidx)
            If (IdxN < 48 Or IdxN > 57) Then
                If IdxN < 65 Or IdxN > 90 Then
                    If IdxN < 97 Or IdxN > 122 Then
                        ' First digit non numeric not alphaacharacter, return A
                        Return "A"
                    End If
                End If
            End If
            dAsc = AutoNumChar(Sidx)
            If dAsc <> "" Then
                Return dAsc
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Increments a code by its last character, carrying to the left recursively. For example,
        ''' "A9" gives "B0", "AZ" gives "BA", "az" gives "ba" and "ab" gives "ac". When the carry
        ''' runs past the first character, the empty prefix becomes "A" and then steps to "B", so
        ''' "9" gives "B0" and "Z" gives "BA".
        ''' </summary>
        Private Function AutoNumChar(ByVal num As String) As String
            ' Rutina de incremento de codigo
            Dim sTemp As String
            Dim Pstr As String
            Dim dAux As String
            Dim cUlt1 As String
            Dim cCod As Integer
            Dim PstrZ As String
            Dim PstrLowZ As String

            If num.Length = 0 Then
                num = "A" & num
            End If

            Try
                Pstr = Mid(num, 1, num.Length - 1)
                If Mid(num, num.Length) = "9" Then
                    cUlt1 = AutoNumChar(Pstr)
                    sTemp = cUlt1 & "0"
                ElseIf Mid(num, num.Length) = "Z" Then
                    PstrZ = AutoNumChar(Pstr)
                    sTemp = PstrZ & "A"
                ElseIf Mid(num, num.Length) = "z" Then
                    PstrLowZ = AutoNumChar(Pstr)
                    sTemp = PstrLowZ & "a"
                Else
                    cCod = Asc(Mid(num, num.Length))
                    ' Any other last character moves to the next character code, so "3" gives "4"
                    ' and "c" gives "d".
                    sTemp = Pstr & Chr(cCod + 1)
                End If
            Catch ex As Exception
                ' Any error while building the code yields an empty string; GetNextIndex then also
                ' returns "".
                sTemp = ""
            End Try

            Return sTemp

        End Function

        ''' <summary>
        ''' Validation requires only a non-empty title. The box turns yellow to flag the missing
        ''' value.
        ''' </summary>
        Private Function CheckOK() As Boolean
            If CtrlAddNote1.TextBoxTitle.Text <> "" Then
                CtrlAddNote1.TextBoxTitle.BackColor = Color.White
                Return True
            Else
                CtrlAddNote1.TextBoxTitle.BackColor = Color.Yellow
                Return False
            End If
        End Function

        Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

            Dim DrFile() As DataRow
            Dim Indx As String
            Dim lvItem As ListViewItem
            Dim i As Integer
            Dim txName As String
            Dim txTemp As String
            Dim DrDoc() As DataRow
            Dim DrProject() As DataRow
            Dim DocNo As Integer
            Dim txLocation As String
            Dim ChDate As Date
            Dim LvlC As ListView.SelectedListViewItemCollection

            ' Index mode saves one note per selected item and writes the index into the matching
            ' drawing. Normal mode saves a single note for the document found by NewNote.
            Me.CtrlAddNote1.BtnOKPressed = True
            If Me.IndexT > 0 Then
                If Me.Lv.SelectedItems.Count > 0 Then
                    LvlC = Me.Lv.SelectedItems
                    For Each lvItem In LvlC
                        Indx = GetNextIndex(lvItem)
                        ' A hand-edited value replaces the computed index for every selected item.
                        ' "+++" or an empty box keeps each item's computed index.
                        If Me.CtrlAddNote1.TextBoxIndex.ReadOnly = False Then
                            ' Edited by hand!
                            txTemp = CtrlAddNote1.TextBoxIndex.Text
                            If txTemp = "+++" Then
                                CtrlAddNote1.TextBoxIndex.ReadOnly = True
                            ElseIf txTemp = "" Then
                                CtrlAddNote1.TextBoxIndex.ReadOnly = True '  Elements keep no index!!
                            Else
                                Indx = txTemp   ' Edited
                            End If
                        End If
                        ' Subitem 9 of each list row carries the document ID. This DocNo is a
                        ' local, separate from the form field used in the Else branch.
                        DocNo = lvItem.SubItems(9).Text
                        txName = lvItem.Text
                        DrDoc = clsDbTools.dsDocuments.Tables(0).Select("Id=" & DocNo)
                        If DrDoc.Count > 0 Then
                            DrDoc(0)("Idx") = Indx
                            ' Search file !
                            DrFile = clsDbTools.dsFiles.Tables(0).Select("Id=" & DrDoc(0)("MemberOf"))
                            If DrFile.Count > 0 Then
                                txLocation = DrFile(0)("Location")
                                Call SaveNewData(DocNo, Indx)
                                ' Update entities on file !!
                                ChDate = Me.CtrlAddNote1.DateTimePickerDate.Value
                                ' Writes the index with the note's create date into the item's
                                ' layout in the owning file, which is found through MemberOf.
                                Call NewDocumentIndex(txLocation, txName, Indx, ChDate)
                            End If
                        End If
                    Next
                End If
            Else

                Call SaveNewData(Me.DocNo)
            End If

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            ' Both the documents table, whose Idx values were changed above, and the notes table
            ' are pushed to the database before the form closes.
            clsDbTools.UpdateDbTable(clsDbTools.dsDocuments, Nothing)
            clsDbTools.UpdateDbTable(DsNotes, Nothing)
            clsDbTools.Updatedbchanges()
            Me.Close()

        End Sub

        ''' <summary>
        ''' Attaches to the running CAD application and looks for an open drawing whose full name
        ''' matches, ignoring case. It assigns the shared Acad and AcDoc variables and returns
        ''' Nothing when no drawing matches.
        ''' </summary>
        Private Function CheckGcadDocument(ByVal Drawing As String) As ZWCAD.ZcadDocument
            Dim Doc As ZWCAD.ZcadDocument
            Dim i As Integer
            Acad = GetObject(, "ZWCAD+.Application")
            For i = 0 To Acad.Documents.Count - 1
                AcDoc = Acad.Documents(i)
                If AcDoc.FullName.ToLower = Drawing.ToLower Then
                    Return AcDoc
                End If
            Next
            Return Nothing
        End Function

        Private Sub NewDocumentIndex(ByVal FullFilename As String, ByVal Document As String, _
                                     ByVal Idx As String, ChDate As Date)
            Dim lay As Object
            Dim StrName As String = ""
            Dim StrDate As String = ""
            Dim [cDate] As New Date(1800, 1, 1)
            Dim x As String
            Dim Attz As Array
            Dim Att As String
            Dim ActDoc As ZWCAD.ZcadDocument
            Dim AcLay As ZWCAD.ZcadLayout
            Dim IdNum As Integer
            Dim LayAttr As String
            Dim NameIni As String
            Dim clLayouts As basLayouts
            Dim i As Integer
            Dim j As Integer

            Try
                x = ""
                ' Initials come from a per-user registry value. When that value is empty, the
                ' upper-cased Windows user name is used instead.
                x = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\Plugins\Initials")
                If x <> "" Then
                    NameIni = x
                Else
                    NameIni = Environment.UserName.ToUpper
                End If
                ' A date before 1 January 1800 clears both the date and the name attributes;
                ' otherwise the date is written as dd.MM.yyyy together with the initials.
                If ChDate < [cDate] Then
                    StrDate = ""
                Else
                    StrDate = Format(ChDate, "dd.MM.yyyy")
                    StrName = NameIni
                End If

                If FullFilename <> "" Then
                    Acad = GetObject(, "ZWCAD+.Application")
                    AcDoc = CheckGcadDocument(FullFilename)
                    ' The drawing is opened if it is not already open and activated if it is, so
                    ' ActiveDocument below refers to it in both cases.
                    If AcDoc Is Nothing Then
                        Acad.Documents.Open(FullFilename)
                    Else
                        AcDoc.Activate()
                    End If
                    clLayouts = New basLayouts
                    ActDoc = Acad.ActiveDocument
                    ' The document name is used as the layout name inside the drawing.
                    AcLay = ActDoc.Layouts.Item(Document)
                    If Not IsNothing(AcLay) Then
                        IdNum = clLayouts.GetHeaderID(FullFilename, Document)
                        Dim DrOption As DataRow()
                        Dim BName As String
                        Dim LayName As String = ""
                        Dim BlkRef As ZWCAD.ZcadBlockReference = Nothing
                        Dim Tries As Integer
                        Dim AtRet As Object = Nothing

                        BName = ""
                        LayAttr = ""
                        ' The header ID selects an options row whose Item is the title-block file
                        ' name. Without that row the method returns before the drawing is saved.
                        DrOption = dsOptions.Tables(0).Select("ID=" & IdNum)
                        If DrOption.Count > 0 Then
                            BName = DrOption(0)("Item")
                            ' The allocation key is the block name, two spaces and the ID in
                            ' brackets.
                            LayAttr = BName & "  [" & IdNum.ToString & "]"
                        Else
                            Exit Sub
                        End If

                        Attz = clLayouts.ReadAttribAllocation(LayAttr)
                        ' Strips the file extension to get the block name inside the layout.
                        LayName = Mid(BName, 1, BName.LastIndexOf("."))
                        BlkRef = clLayouts.GetBlockByName(LayName, AcLay)
                        Tries = 0
                        ' Reading attributes can fail while the CAD application is busy, so it is
                        ' tried up to five times with a 200 ms pause between tries.
                        Do While True
                            Try
                                AtRet = BlkRef.GetAttributes
                                Exit Do
                            Catch ex As Exception
                                Call Threading.Thread.Sleep(200)
                                Tries = Tries + 1
                                If Tries >= 5 Then
                                    Exit Do
                                End If
                            End Try
                        Loop
                        For i = 0 To AtRet.Length - 1
                            Att = AtRet(i).TagString
                            ' The allocation array maps slot positions to tag names. Tags in slot
                            ' 11 receive the name, slot 14 the date and slot 27 the index.
                            For j = 0 To Attz.Length - 1
                                If Not IsNothing(Attz(j)) Then
                                    If Attz(j).ToString = Att Then
                                        If j = 11 Then
                                            AtRet(i).TextString = StrName
                                        End If
                                        If j = 14 Then
                                            AtRet(i).TextString = StrDate
                                        End If
                                        If j = 27 Then
                                            AtRet(i).TextString = Idx
                                        End If
                                    End If
                                End If
                            Next
                        Next
                        BlkRef.GetAttributes()
                        BlkRef.Update()

                        ' Save to DB
                        clLayouts.SaveAttributesToDb(Attz, AtRet, clLayouts.GetLayoutID(FullFilename, Document), Nothing)        ' So create null values for AtRef
                    End If
                    ActDoc.Save()
                End If
            Catch ex As Exception

            End Try
        End Sub

        Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
            ' The flag tells the note control that Cancel closed the form.
            Me.CtrlAddNote1.BtnEscapePressed = True
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        End Sub

        Private Sub MouseCancel() Handles Cancel_Button.MouseHover
            ' The flag is raised while the pointer is over Cancel and cleared when it leaves, so
            ' the control sees it set before the click happens.
            Me.CtrlAddNote1.BtnEscapePressed = True
        End Sub

        Private Sub MouseCancelLeave() Handles Cancel_Button.MouseLeave
            Me.CtrlAddNote1.BtnEscapePressed = False
        End Sub

        Private Sub NoteTypeChanged() Handles CtrlAddNote1.NoteTypeChanged
            Dim i As Integer
            Dim dRow() As DataRow
            Dim NP As String = Me.CtrlAddNote1.ComboBoxNoteType.SelectedItem

            ' Parses the numeric type ID before "-" in the "id-name" entry and shows the third
            ' column of that type row.
            i = Convert.ToInt32(Mid(NP, 1, NP.IndexOf("-")))
            dRow = clsDbTools.dsNoteType.Tables(0).Select("Id=" & i.ToString)
            CtrlAddNote1.TextBoxType.Text = dRow(0)(2)

        End Sub

        Private Sub TextTitleLeaved() Handles CtrlAddNote1.NoteTitleLeaved
            ' Enables OK only while a title is present.
            If Me.CheckOK Then
                Me.OK_Button.Enabled = True
            Else
                Me.OK_Button.Enabled = False
            End If

        End Sub

        ''' <summary>
        ''' Writes the form values into one note row. In new mode the row is added to the notes
        ''' table first and linked to DocNo2 through IDF. In edit mode the row named by EditRowId is
        ''' reused, and the index box replaces the Idx argument.
        ''' </summary>
        Private Sub SaveNewData(ByVal DocNo2 As Integer, Optional ByVal Idx As String = "")
            Dim RW As DataRow = Nothing
            Dim dR As DataRow()
            Dim txRtf As String
            Dim strValue As String
            Dim i As Integer
            Dim lvItem As ListViewItem

            If ModeNew = True Then
                RW = DsNotes.Tables(0).NewRow
                DsNotes.Tables(0).Rows.Add(RW)
                RW("IDF") = DocNo2
            Else
                dR = DsNotes.Tables(0).Select("ID=" & EditRowId.ToString)
                RW = dR(0)
                Idx = CtrlAddNote1.TextBoxIndex.Text
            End If

            ' Dates are stored from the pickers' display text. An unchecked change picker clears
            ' the change date and user, and an unchecked deadline picker clears the deadline.
            RW("CreateDate") = Me.CtrlAddNote1.DateTimePickerDate.Text
            If Me.CtrlAddNote1.DateTimePickerChange.Checked = True Then
                RW("ChangeDate") = Me.CtrlAddNote1.DateTimePickerChange.Text
                RW("ChangeUsr") = Me.CtrlAddNote1.TextBoxChangeUser.Text
            Else
                RW("ChangeDate") = System.DBNull.Value
                RW("ChangeUsr") = ""
            End If

            If Me.CtrlAddNote1.DateTimePickerDeadline.Checked = True Then
                RW("Deadline") = CtrlAddNote1.DateTimePickerDeadline.Text
            Else
                RW("Deadline") = System.DBNull.Value
            End If
            RW("CreateUsr") = Me.CtrlAddNote1.TextBoxDateUser.Text
            ' Both the RTF and the plain text are stored; EditNote reads the RTF back.
            RW("NoteMemo") = Me.CtrlAddNote1.RichTextBox1.Rtf
            RW("NoteTxt") = Me.CtrlAddNote1.RichTextBox1.Text
            RW("Title") = Me.CtrlAddNote1.TextBoxTitle.Text
            RW("NoteType") = Convert.ToInt32(Mid(Me.CtrlAddNote1.ComboBoxNoteType.SelectedItem.ToString, 1, Me.CtrlAddNote1.ComboBoxNoteType.SelectedItem.ToString.IndexOf("-")))
            RW("Contact") = Me.CtrlAddNote1.ComboBoxContactAdr.Text
            RW("Idx") = Idx
            ' The key is built from "x" plus the index, so a note with no index uses "x" alone.
            RW("ukey") = CreateUKey("x" & Idx)
            clsDbTools.UpdateDbChanges()

        End Sub

  End Class
