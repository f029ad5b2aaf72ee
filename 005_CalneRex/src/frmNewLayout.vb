' Collects the name, header block, page form, date, remark and header attribute values for a
' paper-space layout in the running CAD application, then creates, renames or re-stamps that
' layout and records the result in the document datasets. Load reads the project data, fills the
' header and page combos (selecting a header drives FillAttribList, which builds the attribute
' grid) and opens or activates the target drawing. The grid is edited in place by a text box, date
' picker or lot combo, which all work on the row held in lvitem. OK validates the name;
' AddNewLayout then applies page setup and border through LayoutSizeBorder, inserts or finds the
' header block, writes its attributes and saves the rows through DbTools. The caller picks new,
' edit or multi-layout mode by setting ModeNew, ModeMulti, LayoutName and Layouts before the form
' loads.
Imports System.Reflection
Imports ZWCAD.ZcScale
Imports ZWCAD.ZcPlotType

Public Class frmNewLayout
    ''' <summary>
    ''' Project folder of the active drawing, resolved in Load; header lookup, the file list in
    ''' GetLastNumber, the address rows and the lot rows are all keyed by it.
    ''' </summary>
    Dim FolderId As Integer = 0
    Dim FileId As Integer = 0
    ''' <summary>
    ''' These datasets are assigned by the caller before the form loads, except dsFolderData, which
    ''' FillHeaderCombo reloads. DbTools is typed Object, so its members are bound at run time.
    ''' </summary>
    Public dsOptions As DataSet
    Public dsFolderData As DataSet
    Public dsFolders As DataSet
    Public dsFoldersAddress As DataSet
    Public dsFiles As DataSet
    Public dsDocuments As DataSet
    Public dsDocumentsData As DataSet
    Public DbTools As Object = Nothing
    ''' <summary>
    ''' Document row of the layout being edited, set only in single edit mode; FillHeaderCombo and
    ''' FillPageCombo preselect from it, and AddNewLayout writes the changed fields back into it.
    ''' </summary>
    Dim CurDoc As DataRow
    Dim CurDocData As DataRow
    ''' <summary>
    ''' CAD objects shared between AddNewLayout and LayoutSizeBorder; AddNewLayout must set mydoc,
    ''' myLayout and LayerObj before it calls LayoutSizeBorder.
    ''' </summary>
    Dim Acad As ZWCAD.ZcadApplication
    Dim mydoc As ZWCAD.ZcadDocument
    Dim myLayout As ZWCAD.ZcadLayout
    Dim LayerObj As ZWCAD.ZcadLayer
    ''' <summary>
    ''' Template path, named page setup and border block path of the chosen page form. AddNewLayout
    ''' clears and re-reads them from the options on each run, before LayoutSizeBorder uses them.
    ''' </summary>
    Dim Template As String = ""
    Dim PageSetup As String = ""
    Dim Border As String = ""
    ''' <summary>
    ''' Combo index of the header the layout had when the form was filled; AddNewLayout replaces the
    ''' header block only when the current selection differs from it.
    ''' </summary>
    Dim HeaderPreId As Integer = 0
    Dim basLayouts As basLayouts
    ''' <summary>
    ''' Grid row currently shown in an in-place editor; every editor handler reads or writes its
    ''' value column through this field, so it must be set by ListViewAttributes_AddControl first.
    ''' </summary>
    Dim lvitem As ListViewItem = Nothing
    ''' <summary>
    ''' DrawingId is the document row Id of the drawing file (parent of its layout rows); tbDocId is
    ''' the Id of the layout's own row, used as parent when attributes are saved.
    ''' </summary>
    Dim DrawingId As Integer = 0
    Dim tbDocId As Integer = 0
    ''' <summary>
    ''' Page form stored on the layout in edit mode; AddNewLayout reapplies page setup and border
    ''' only when the combo text differs from it.
    ''' </summary>
    Dim PrevForm As String = ""
    ''' <summary>
    ''' Header file path and header option Id; AddNewLayout takes them from the attribute allocation
    ''' entries 99 and 98, and ReadHeaderLayout also sets PkNo.
    ''' </summary>
    Dim PkFile As String = ""
    Dim PkNo As Integer = 0
    ''' <summary>
    ''' Document object for ActiveDwg captured at load; the validation and save paths reactivate it
    ''' when another drawing has become active.
    ''' </summary>
    Dim Drawing As ZWCAD.ZcadDocument
    Public ActiveDwg As String = ""
    ''' <summary>
    ''' ModeNew creates a layout; ModeNew False with ModeMulti False edits the layout named by
    ''' LayoutName; ModeMulti updates header attributes of many layouts at once.
    ''' </summary>
    Public ModeNew As Boolean = True
    Public LayoutName As String = ""
    Public ModeMulti As Boolean = False
    ''' <summary>
    ''' Layouts to process in multi mode, each either a layout name or "name@/drawing path"; when
    ''' Nothing, AddNewLayout runs one pass.
    ''' </summary>
    Public Layouts() As String
    ''' <summary>
    ''' When set, AddNewLayout hands its dsDocuments to DbTools before saving the new row.
    ''' </summary>
    Public Smallmode As Boolean = False
    ''' <summary>
    ''' Initials written into header attribute 10 of new layouts: taken from the registry, or the
    ''' upper-cased Windows user name when that value is empty.
    ''' </summary>
    Dim Initials As String = ""
    ''' <summary>
    ''' Message and caption texts, public so they can be replaced before the form is shown.
    ''' </summary>
    Public txNoHeader As String = "Please define Header first for this project"
    Public txLayoutExist As String = "This Layoutname already exist, please use other name"
    Public txClose As String = "Close"
    Public txTotalLayouts As String = "Total Layouts in database"
    Public txTotalHeaders As String = "Total Layouts in drawing found"
    Public txTotalZeroAttrib As String = "Total Headers found"
    Public txHelpImport As String = "Possible errors: Layouts in database are possible deleted on drawing or do not have valid header. Check headers configurations on 'Options, Layoutmanager, Headers'."
    Public txNoError As String = "Update complete without errors"
    Public txUpdateLayouts As String = "Update layouts status"
    Public txEditLayout As String = "Edit layout"
    Public txNothingSelected As String = "Nothing selected to change"
    Public txNoHeaderFound As String = "No header found"
    Public txForbiddenChars As String = "This chars are not allowed: "
    Public txTemplateFail As String = "Templatefile doesn't exist"
    Public txPageFail As String = "Named Page setup was not found"

    ''' <summary>
    ''' Rejects the click when the name is invalid or, in multi mode, when no attribute row is
    ''' checked, because only checked rows are written to the header blocks.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Moving focus through two text boxes takes it away from any open in-place editor, so its
        ' Leave handler copies the edited value into the grid before the layout is written.
        TextBoxRemark.Select()
        TextBoxLayout.Select()
        If CheckLayoutName() Then
            Exit Sub
        End If
        If ModeMulti And ListViewAttributes.CheckedItems.Count = 0 Then
            MsgBox(txNothingSelected, MsgBoxStyle.SystemModal)
            Exit Sub
        End If


        ' The dialog is hidden while AddNewLayout works in the CAD window, then closed with OK
        ' whether or not each layout succeeded; errors are reported by message boxes inside
        ' AddNewLayout.
        Me.Hide()
        AddNewLayout()
        Debug.Print("AddNewLayout complete")
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Order matters here: FolderId and CurDoc must be known before the combos are filled, since
    ''' both preselect from them, and the drawing must be open before ReadHeaderLayout reads its
    ''' layout.
    ''' </summary>
    Private Sub frmNewLayout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        basLayouts = New basLayouts

        hp.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
        hp.SetHelpKeyword(Me, "Newlayout")
        Dim TELVOVANInitialen As String = ""
        ' A non-empty registry value wins; otherwise the upper-cased Windows user name becomes the
        ' initials.
        TELVOVANInitialen = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\Plugins\Initials")
        If TELVOVANInitialen <> "" Then
            Initials = TELVOVANInitialen
        Else
            Initials = Environment.UserName.ToUpper
        End If

        ' DbTools resolves the folder that owns the drawing; project info, headers and layout
        ' names all depend on it.
        FolderId = DbTools.SearchParentNo(ActiveDwg)
        GetProjectInfo()
        DrawingId = basLayouts.GetDrawingId(ActiveDwg)
        Me.Text = Me.Text & " - " & basLayouts.GetDrawingName(ActiveDwg)
        ' Edit mode replaces the whole title with the edit caption, dropping the drawing name just
        ' appended; only new mode enables the header date picker.
        If ModeNew = False Then
            Me.Text = txEditLayout
        Else
            DateTimePicker1.Enabled = True
        End If
        Dim curDocRow() As DataRow
        ' Single edit mode finds the layout's row by drawing Id and layout name; its Id, remark
        ' and stored page form (ValChar) seed the form.
        If ModeNew = False And ModeMulti = False Then
            curDocRow = dsDocuments.Tables(0).Select("Location like 'Layoutmanager' and MemberOf=" & DrawingId & " and Item like '" & LayoutName & "'")
            If curDocRow.Count > 0 Then
                CurDoc = curDocRow(0)
                tbDocId = curDocRow(0)("Id")
                If Not IsDBNull(curDocRow(0)("Remark")) Then TextBoxRemark.Text = curDocRow(0)("Remark")
                TextBoxLayout.Text = LayoutName
                If Not IsDBNull(curDocRow(0)("ValChar")) Then PrevForm = curDocRow(0)("ValChar")

            Else ' how did this happen
                ' Without a document row there is nothing to edit, so the form closes during Load.
                Close()
            End If
        ElseIf ModeMulti Then
            ' Multi mode shows a placeholder name; FillAttribList later disables the box, and
            ' AddNewLayout never renames a layout in multi mode.
            TextBoxLayout.Text = "+++"
        Else
            ' New mode proposes the next layout name derived from the highest existing name in the
            ' folder.
            TextBoxLayout.Text = GetLastNumber()

        End If
        ' FillHeaderCombo sets SelectedIndex, which fires FillAttribList, so the grid is built
        ' here; FillPageCombo then selects the page form.
        FillHeaderCombo(FolderId)
        FillPageCombo()
        ' *** check if drawing is open in cad
        Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication) ' GetObject
        ' Opens the drawing when it is not already open in the CAD application, otherwise brings
        ' it to the front; either way it becomes the active document captured in Drawing.
        AcDoc = CheckZcadDocument(ActiveDwg)
        If AcDoc Is Nothing Then
            Acad.Documents.Open(ActiveDwg, Missing.Value, Missing.Value)
        Else
            AcDoc.Activate()
        End If

        ' *** There's an active drawing
        Drawing = Acad.ActiveDocument

        ' Edit mode looks for the header block actually placed on the layout, which may add it to
        ' the header combo and select it.
        If Not ModeNew Then ReadHeaderLayout()
        Activate()
        BringToFront()
        TextBoxLayout.Focus()
        TextBoxLayout.Select()
    End Sub

    ''' <summary>
    ''' Compares full paths case-insensitively against every open document and returns the match, or
    ''' Nothing when the drawing is not open; it also leaves AcDoc on the last document checked.
    ''' </summary>
    Private Function CheckZcadDocument(ByVal Drawing As String) As ZWCAD.ZcadDocument
        Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication) ' GetObject 
        Dim i As Integer
        For i = 0 To Acad.Documents.Count - 1
            AcDoc = CType(Acad.Documents(i), ZWCAD.ZcadDocument)
            If AcDoc.fullname.ToString.ToLower = Drawing.ToLower Then
                Return AcDoc
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Scans the layout named LayoutName for the first block reference whose name plus ".dwg"
    ''' matches a header ("PK") option item. On a match it sets PkNo, makes sure the combo holds the
    ''' entry "Item  [Id]", and returns the block name; otherwise it returns "". AddNewLayout uses
    ''' the name to find the old block before replacing it.
    ''' </summary>
    Private Function ReadHeaderLayout()
        Dim Layout As ZWCAD.ZcadLayout
        Dim ele As ZWCAD.ZcadEntity
        Dim BlockSel As ZWCAD.ZcadBlockReference
        Dim FoundPk As Boolean = False
        Dim FoundinCombo As Boolean = False
        Dim HeaderTxt As String = ""
        Dim PkItem As String = ""
        Dim IterAtt As Integer = 0
        Dim StrOldHeader As String = ""
        'Get the collection of layouts from the active document
        Layout = Drawing.Layouts.Item(LayoutName)

        For Each ele In Layout.Block
            ' Only block references can be headers; their block name is matched to the option's
            ' file name, e.g. block "PK_A" against item "PK_A.dwg".
            If ele.ObjectName = "AcDbBlockReference" Then ' Check if the element is a block
                BlockSel = CType(ele, ZWCAD.ZcadBlockReference)
                PkItem = BlockSel.Name & ".dwg"
                Dim PkRow() As DataRow = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'PK' and Item like '" & PkItem & "'")
                If PkRow.Count > 0 Then
                    FoundPk = True
                    PkNo = PkRow(0)("Id")
                    HeaderTxt = BlockSel.Name
                    IterAtt = IterAtt + 1
                    Exit For
                End If
            End If
        Next
        If FoundPk = True Then
            ' Builds the same "Item  [Id]" text that FillHeaderCombo uses, e.g. "PK_A.dwg  [12]",
            ' so an existing combo entry can be recognised.
            StrOldHeader = PkItem & "  [" & PkNo.ToString & "]"
            For index As Integer = 0 To ComboBoxHeader.Items.Count - 1
                If ComboBoxHeader.Items(index).ToString = StrOldHeader Then
                    FoundinCombo = True

                End If
            Next
            ' When the placed header is not among the folder's headers it is appended and
            ' selected, and its index becomes HeaderPreId so an unchanged selection later counts
            ' as "no header change".
            If Not FoundinCombo Then
                ComboBoxHeader.Items.Add(StrOldHeader)
                HeaderPreId = ComboBoxHeader.Items.Count - 1
                ComboBoxHeader.SelectedIndex = HeaderPreId
            End If

            Return HeaderTxt
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Validation runs only for its side effects: message box, disabled OK button and focus back in
    ''' the name box.
    ''' </summary>
    Private Sub TextBoxLayout_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxLayout.Leave
        Dim check As Boolean = CheckLayoutName()
    End Sub
    ''' <summary>
    ''' Returns True when the name must be rejected: it contains a forbidden character, or
    ''' basLayouts reports that it already exists in the folder. On rejection OK is disabled and
    ''' focus returns to the name box.
    ''' </summary>
    Private Function CheckLayoutName() As Boolean
        If CharSetLayout(TextBoxLayout.Text) Then
            OK_Button.Enabled = False
            TextBoxLayout.Focus()
            TextBoxLayout.Select()
            Return True
        End If
        ' In edit mode an unchanged name is accepted without the existence check, which would
        ' otherwise find the layout itself.
        If Not ModeNew And LayoutName = TextBoxLayout.Text Then
            Return False
        End If
        Dim Acad As ZWCAD.ZcadApplication 'The application object
        Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication) ' GetObject 
        ' *** There's an active drawing in AutoCAD


        'Check for active drawing of specified file
        Dim ActDoc As ZWCAD.ZcadDocument
        ActDoc = Acad.ActiveDocument
        ' Brings the form's drawing back to the front when another document is active; the path
        ' comparison here is case-sensitive.
        If Not ActDoc.FullName.ToString = ActiveDwg Then
            Drawing.Activate()
            ActDoc = Acad.ActiveDocument

        End If

        Dim ExistLayout As Boolean = basLayouts.CheckLayoutName(TextBoxLayout.Text, FolderId)
        If ExistLayout = True Then
            MsgBox(txLayoutExist, MsgBoxStyle.SystemModal)
            OK_Button.Enabled = False
            TextBoxLayout.Focus()
            TextBoxLayout.Select()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Scans the layout rows of every file in the current folder for the greatest name and hands it
    ''' to AutoNumChar to form the next proposal. Returns "001" when the folder has no layouts and
    ''' "" if any step throws.
    ''' </summary>
    Private Function GetLastNumber() As String
        Dim FoundLayout As Boolean = False

        Try


            Dim FolderLayFiles As New ArrayList
            Dim FileRows() As DataRow = dsFiles.Tables(0).Select("MemberOf=" & FolderId)
            If FileRows.Count > 0 Then
                For i = 0 To FileRows.Count - 1
                    FolderLayFiles.Add(FileRows(i)("Id"))
                Next
            End If
            Dim LastLayout As String = ""
            For i = 0 To FolderLayFiles.Count - 1
                ' Layout rows hang under file rows through MemberOf, so this collects the layouts
                ' of each file found in the folder.
                Dim oLayoutRows() As DataRow = dsDocuments.Tables(0).Select("MemberOf=" & FolderLayFiles.Item(i))
                If oLayoutRows.Count > 0 Then
                    For ii = 0 To oLayoutRows.Count - 1
                        Dim LayoutText As String = oLayoutRows(ii)("Item")
                        ' Any "(" suffix is cut off before comparing, e.g. "012(B)" has "(" at
                        ' index 3 and is compared as Mid(s,1,3) = "012"; the full item text is
                        ' what gets kept.
                        If LayoutText.IndexOf("(") > -1 Then LayoutText = Mid(LayoutText, 1, LayoutText.IndexOf("("))
                        ' Comparison is textual, character by character, so "010" is greater than
                        ' "009".
                        If LayoutText > LastLayout Then
                            LastLayout = oLayoutRows(ii)("Item")
                        End If
                    Next
                End If
            Next
            If Not LastLayout = "" Then
                Return AutoNumChar(LastLayout)
            Else
                Return "001"
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' OK is enabled only for a non-empty name without forbidden characters; CharSetLayout shows
    ''' its warning on each change that contains one.
    ''' </summary>
    Private Sub TextBoxLayout_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxLayout.TextChanged
        If TextBoxLayout.Text <> "" And Not CharSetLayout(TextBoxLayout.Text) Then
            OK_Button.Enabled = True
        Else
            OK_Button.Enabled = False
            TextBoxLayout.Focus()
            TextBoxLayout.Select()
        End If
    End Sub

    ''' <summary>
    ''' Returns True at the first forbidden character (the path, wildcard, quote and separator
    ''' characters listed below) after showing them in a message box; returns False for an empty
    ''' text.
    ''' </summary>
    Public Function CharSetLayout(ByVal txt As String) As Boolean
        Dim A As Integer
        Dim nurChar As String
        Dim TextLen As Integer

        ' Durchlaufen des Textes Zeichen für Zeichen

        TextLen = Len(txt)
        For A = 1 To TextLen
            nurChar = Mid(txt, A, 1)
            If nurChar = "\" Or nurChar = "/" Or nurChar = ":" _
            Or nurChar = "*" Or nurChar = "?" Or nurChar = "<" _
            Or nurChar = ">" Or nurChar = "'" Or nurChar = Chr(34) _
            Or nurChar = ";" Or nurChar = "=" Or nurChar = "," _
            Or nurChar = "|" Then
                MsgBox(txForbiddenChars & vbCrLf & "\ / : * "" ? , = ' < > | ;", MsgBoxStyle.Critical)
                Return True
            End If
        Next A
        Return False
    End Function

    ''' <summary>
    ''' Project number and name come from the folder row; AddNewLayout writes them into header
    ''' attributes 0 and 1 and multi mode shows them in the grid.
    ''' </summary>
    Private Sub GetProjectInfo()
        Dim Projektidrow() As DataRow = dsFolders.Tables(0).Select("Id=" & FolderId)
        If Projektidrow.Count > 0 Then

            If Not IsDBNull(Projektidrow(0)("Num")) Then
                TextBoxProjNo.Text = Projektidrow(0)("Num")
            End If
            If Not IsDBNull(Projektidrow(0)("Item")) Then
                TextBoxProjName.Text = Projektidrow(0)("Item")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists the headers assigned to the folder as "Item  [ID]". A folder with none inherits from
    ''' its parent folder recursively; at the top it falls back to the option flagged ValBoolean,
    ''' then to the "PK_Leer.dwg" option, and without either the form closes.
    ''' </summary>
    Private Sub FillHeaderCombo(ByVal FoId As Integer)
        ' Reloads the folder-data table for just this folder so the selects below and the lot
        ' lookup see its rows.
        clsLayouts.clsDbTools.GetDataset("tbFoldersData", clsLayouts.clsDbTools.dsFoldersData, "IDF=" & FoId) ' 07.08.2013 added 
        dsFolderData = clsLayouts.clsDbTools.dsFoldersData ' 07.08.2013

        ComboBoxHeader.Items.Clear()
        HeaderPreId = 0
        Dim Add As Integer = 0
        Dim idrows() As DataRow = dsFolderData.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'PK' and IDF=" & FoId)
        If idrows.Count > 0 Then
            For i As Integer = 0 To idrows.Count - 1

                ' The folder-data row's ValNumber holds the option Id of a header definition.
                Dim GetHeaderRows() As DataRow = dsOptions.Tables(0).Select("ID=" & idrows(i)("ValNumber"))
                If GetHeaderRows.Count > 0 Then
                    ComboBoxHeader.Items.Add(GetHeaderRows(0)("Item") & "  [" & GetHeaderRows(0)("ID") & "]")
                    ' In edit mode the layout's stored header Id (CurDoc ValNumber) picks the
                    ' entry to preselect; errors, e.g. a null field, are ignored and leave the
                    ' first entry.
                    Try ' *** bei zugewiesenen Plänen den Index setzen
                        If Not IsNothing(CurDoc) Then
                            If Not ModeNew And GetHeaderRows(0)("ID") = CurDoc("ValNumber") Then
                                HeaderPreId = Add
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    ' Add counts only items actually added, so it stays equal to the combo index
                    ' even when an option row is missing.
                    Add = Add + 1
                End If
            Next
            ' Setting the index raises SelectedIndexChanged, which rebuilds the attribute grid.
            ComboBoxHeader.SelectedIndex = HeaderPreId
        Else
            ' No header on this folder: try the parent folder. SearchParentNoByNo returns 0 for an
            ' unknown folder, which ends the climb.
            Dim ParentId As Integer = SearchParentNoByNo(FoId)
            If ParentId > 0 Then
                FillHeaderCombo(ParentId)
                ' The recursive call left dsFolderData holding the parent's rows; reloading
                ' restores this folder's rows, which the lot combo later filters by FolderId.
                clsLayouts.clsDbTools.GetDataset("tbFoldersData", clsLayouts.clsDbTools.dsFoldersData, "IDF=" & FoId)
                dsFolderData = clsLayouts.clsDbTools.dsFoldersData
            Else ' more search is nothing found
                Dim Headers() As DataRow = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'PK' and ValBoolean=" & True)
                If Headers.Count > 0 Then
                    ComboBoxHeader.Items.Add(Headers(0)("Item") & "  [" & Headers(0)("ID") & "]")
                    ComboBoxHeader.SelectedIndex = 0
                Else ' no header found probably no planko in optionen 
                    Dim PlankoRow() As DataRow = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'PK' and Item like 'PK_Leer.dwg'")
                    If PlankoRow.Count > 0 Then
                        ComboBoxHeader.Items.Add(PlankoRow(0)("Item") & "  [" & PlankoRow(0)("ID") & "]")
                        ComboBoxHeader.SelectedIndex = 0
                    Else
                        MsgBox(txNoHeader, MsgBoxStyle.SystemModal)
                        Close()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the MemberOf parent of a folder, or 0 when the folder Id is not in dsFolders.
    ''' </summary>
    Private Function SearchParentNoByNo(ByVal FoNo As Integer) As Integer
        Dim idrows() As DataRow = dsFolders.Tables(0).Select("Id=" & FoNo)
        If idrows.Count > 0 Then
            Return idrows(0)("MemberOf")
        Else
            Return 0
        End If
    End Function

#Region "Page Form setup"
    ''' <summary>
    ''' Lists every page form option. New mode preselects the form last used (stored in the registry
    ''' by AddNewLayout); edit mode preselects the layout's stored form, or adds and selects a
    ''' "&lt;&lt; &gt;&gt;" entry when that form is not in the list.
    ''' </summary>
    Private Sub FillPageCombo()

        ComboBoxForm.Items.Clear()
        Dim ItemId As Integer = 0
        Dim StartPointFound As Boolean = True
        Dim PageSetup As String = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\Layoutmanager\PageSetup")
        Dim IdInCombo As Integer = 0
        Dim PageRows() As DataRow = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'FORM'")
        If PageRows.Count > 0 Then
            For i As Integer = 0 To PageRows.Count - 1
                ComboBoxForm.Items.Add(PageRows(i)("Item"))
                ' A registry value matching no item leaves IdInCombo at 0, the first form.
                If PageRows(i)("Item") = PageSetup Then IdInCombo = i
                Try
                    If Not ModeNew Then
                        If CurDoc IsNot Nothing Then
                            ' Errors while comparing, e.g. a null ValChar, are ignored and keep
                            ' the default selection.
                            If PageRows(i)("Item") = CurDoc("ValChar") Then
                                ItemId = i
                                StartPointFound = False
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
            ComboBoxForm.SelectedIndex = ItemId
        End If
        ' StartPointFound stays True unless the stored form matched, so edit mode shows the
        ' placeholder rather than a wrong form.
        If Not ModeNew And StartPointFound Then
            ComboBoxForm.Items.Add("<< >>")
            Dim cbcount As Integer = ComboBoxForm.Items.Count
            ComboBoxForm.SelectedIndex = cbcount - 1
        End If
        If ModeNew Then ' beim ersten combobox füllen wird der erste Eintrag selektiert
            If ComboBoxForm.Items.Count > 0 Then ComboBoxForm.SelectedIndex = IdInCombo
        End If
    End Sub

    ''' <summary>
    ''' Finds the option row of the selected page form, then its child "Short" row, and returns that
    ''' ValChar (written into header attribute 16); "" when either row is missing.
    ''' </summary>
    Private Function GetPageShortname() As String
        Dim pageformText As String = ComboBoxForm.Text
        Dim Pagerows() As DataRow = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'FORM' and Item = '" & pageformText & "'")
        If Pagerows.Count > 0 Then
            Dim idpage As Integer = Pagerows(0)("ID")
            Dim Pagerowsshort() As DataRow = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Item like 'Short' and IDF=" & idpage)
            If Pagerowsshort.Count > 0 Then
                Return Pagerowsshort(0)("ValChar")

            End If
        End If
        Return ""
    End Function
#End Region

    Private Sub ComboBoxHeader_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxHeader.SelectedIndexChanged
        FillAttribList()
    End Sub

    ''' <summary>
    ''' Rebuilds the attribute grid for the selected header: column 0 the display name, column 1 the
    ''' value, column 2 the block tag, with the attribute number kept in Tag. Values come from the
    ''' stored layout data in edit mode, from project and address data in multi mode, and are empty
    ''' in new mode.
    ''' </summary>
    Private Sub FillAttribList()
        ' *** ImageIndex to tag
        ListViewAttributes.Items.Clear()
        Dim PkItem As String = ComboBoxHeader.Text
        ' Extracts the Id between the last brackets, e.g. "Head  [12]": "[" at 0-based 6, "]" at
        ' 9, so Mid(s, 8, 2) = "12".
        Dim PkItemNewText As String = Mid(PkItem, PkItem.LastIndexOf("[") + 2, PkItem.LastIndexOf("]") - PkItem.LastIndexOf("[") - 1)
        Dim PkNo As Integer
        ' A combo text without a numeric Id, such as an empty selection, leaves the grid empty.
        Try
            PkNo = Convert.ToInt32(PkItemNewText)
        Catch ex As Exception
            Exit Sub
        End Try


        ' The ATTRIB option row is the parent of the rows that map each attribute number to its
        ' display name; without them nothing is listed.
        Dim attribTableRow() As DataRow = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'ATTRIB'")
        Dim attribRows() As DataRow
        If attribTableRow.Count > 0 Then
            Dim attribTableId As Integer = attribTableRow(0)("ID")
            attribRows = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and IDF=" & attribTableId)
            If attribRows.Count = 0 Then
                Exit Sub
            End If
        Else
            Exit Sub
        End If

        ' Attribute numbers in this list are left out of the grid; 0–4, 10, 13, 16 and 26 are
        ' filled by AddNewLayout itself. Edit mode hides fewer, so the rest become editable.
        Dim UsedAttLists() As Integer
        If ModeNew Then
            UsedAttLists = {0, 1, 2, 3, 4, 10, 13, 16, 26, 27}
        Else
            UsedAttLists = {4, 16, 26, 27}
        End If
        Dim strArchitektText As String = ""
        Dim strAuftraggeberText As String = ""
        ' Address rows with AllocId 1 and 3 provide the names shown for "Architekt" and "Bauherr"
        ' in multi mode; AddNewLayout reads the same rows for attributes 2 and 3.
        Dim strArchtektRow() As DataRow = dsFoldersAddress.Tables(0).Select("FolderIDF=" & FolderId & " and AllocId=1")
        If strArchtektRow.Count > 0 Then strArchitektText = strArchtektRow(0)("VisibleName")
        Dim strAuftraggeberRow() As DataRow = dsFoldersAddress.Tables(0).Select("FolderIDF=" & FolderId & " and AllocId=3")
        If strAuftraggeberRow.Count > 0 Then strAuftraggeberText = strAuftraggeberRow(0)("VisibleName")

        ' Multi mode offers only the grid, with check boxes, so each layout is changed only in the
        ' attributes the user ticks.
        If ModeMulti Then ' disable ListView
            ListViewAttributes.CheckBoxes = True
            ComboBoxForm.Enabled = False
            ComboBoxHeader.Enabled = False
            DateTimePicker1.Enabled = False
            TextBoxRemark.Enabled = False
            TextBoxLayout.Enabled = False
            LabelNote.Visible = True
        Else
            If Not ModeNew Then
            End If
        End If

        ' The header's child option rows give its attribute numbers (ValNumber) and block tags
        ' (ValChar).
        Dim AttRows() As DataRow = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and IDF=" & PkNo)
        If AttRows.Count > 0 Then

            For iatt = 0 To AttRows.Count - 1
                Dim ValNumb As Integer = AttRows(iatt)("ValNumber")
                ' In single edit mode the stored date attribute (number 13) sets the header date
                ' picker; a value ValidateDate cannot handle is ignored and the picker keeps its
                ' value.
                If Not ModeNew And Not ModeMulti Then
                    If ValNumb = 13 Then 'Date
                        Dim AttDbRows() As DataRow = dsDocumentsData.Tables(0).Select("Plugin like 'Layoutmanager' and IDF=" & tbDocId & " and ValNumber=" & ValNumb)
                        If AttDbRows.Count > 0 Then
                            If Not IsDBNull(AttDbRows(0)("ValChar")) Then
                                Try
                                    Dim Datum = ValidateDate(AttDbRows(0)("ValChar"))
                                    If Not IsDBNull(Datum) Then DateTimePicker1.Value = CDate(Datum)
                                Catch ex As Exception

                                End Try

                            End If
                        End If
                    End If
                End If
                ' Several option rows with the same attribute number give the last matching
                ' display name; with none the row text stays empty.
                If Not UsedAttLists.Contains(ValNumb) Then
                    Dim lvitem As New ListViewItem
                    lvitem.Tag = ValNumb
                    Dim attName As String = ""
                    For ii = 0 To attribRows.Count - 1
                        If attribRows(ii)("ValNumber") = ValNumb Then
                            attName = attribRows(ii)("ValChar")
                            lvitem.Text = attName
                        End If
                    Next
                    ' Stored value of this attribute for the edited layout; a missing or null
                    ' value or any error shows an empty cell.
                    If Not ModeNew And Not ModeMulti Then
                        Try
                            Dim AttDbRows() As DataRow = dsDocumentsData.Tables(0).Select("Plugin like 'Layoutmanager' and IDF=" & tbDocId & " and ValNumber=" & ValNumb)
                            If AttDbRows.Count > 0 Then
                                If Not IsDBNull(AttDbRows(0)("ValChar")) Then
                                    lvitem.SubItems.Add(AttDbRows(0)("ValChar"))
                                Else
                                    lvitem.SubItems.Add("")
                                End If
                            Else
                                lvitem.SubItems.Add("")
                            End If

                        Catch ex As Exception
                            lvitem.SubItems.Add("")
                        End Try
                    ElseIf ModeMulti Then
                        If attName = "Architekt" Then
                            lvitem.SubItems.Add(strArchitektText)
                        ElseIf attName = "Bauherr" Then
                            lvitem.SubItems.Add(strAuftraggeberText)
                        ElseIf attName = "Kom-Nummer" Then
                            lvitem.SubItems.Add(TextBoxProjNo.Text)
                        ElseIf attName = "Projektbezeichnung" Then
                            lvitem.SubItems.Add(TextBoxProjName.Text)
                        Else
                            lvitem.SubItems.Add("")
                        End If
                    Else
                        lvitem.SubItems.Add("")
                    End If

                    ' Single-layout rows start checked so all values are written; multi-mode rows
                    ' start unchecked.
                    If Not ModeMulti Then lvitem.Checked = True
                    ' This tag column is what AddNewLayout matches against the block's TagString.
                    lvitem.SubItems.Add(AttRows(iatt)("ValChar"))
                    ListViewAttributes.Items.Add(lvitem)
                End If
            Next
        Else
            Exit Sub
        End If
    End Sub

    Private Sub ListViewAttributes_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListViewAttributes.ItemCheck

    End Sub

    ''' <summary>
    ''' GetItemAt returns Nothing for a click below the rows, which ListViewAttributes_AddControl
    ''' ignores.
    ''' </summary>
    Private Sub ListViewAttributes_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListViewAttributes.MouseUp
        Dim lvi As ListViewItem = ListViewAttributes.GetItemAt(e.X, e.Y)
        ListViewAttributes_AddControl(lvi)
    End Sub

    ''' <summary>
    ''' Places an editor over the value cell of the given row and checks the row. Date attributes
    ''' 13–15 get the date picker, the listed text attributes get the text box, attribute 9 gets the
    ''' lot combo, and any other number gets no editor.
    ''' </summary>
    Private Sub ListViewAttributes_AddControl(ByVal lvi As ListViewItem)
        Dim lvs As ListView = ListViewAttributes
        lvitem = lvi
        If Not lvitem Is Nothing Then
            Dim r As Rectangle = lvitem.SubItems(1).Bounds
            ' A value column scrolled fully out of view to the left gets no editor.
            If r.Left + lvs.Columns(1).Width < 0 Then
                Exit Sub
            End If
            ' Negative Left means the list is scrolled horizontally; the editor is clipped to the
            ' visible part of the column or to the list width.
            If r.Left < 0 Then
                If r.Left + lvs.Columns(1).Width > lvs.Width Then
                    r.Width = lvs.Width
                    r.X = 0
                Else
                    r.Width = lvs.Columns(1).Width + r.Left
                    r.X = 2
                End If
            Else
                If lvs.Columns(1).Width > lvs.Width Then
                    r.Width = lvs.Width
                Else
                    r.Width = lvs.Columns(1).Width
                    r.X = 2
                End If


            End If
            ' Cell bounds are relative to the list; adding the list and group box offsets and the
            ' first column's width moves the editor to form coordinates.
            r.Y = r.Y + lvs.Top + GroupBox3.Top
            r.X = r.X + lvs.Left + lvs.Columns(0).Width + GroupBox3.Left

            Dim dateatt() As Integer = {13, 14, 15}
            Dim textatt() As Integer = {0, 1, 2, 3, 5, 6, 7, 8, 10, 11, 12, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27}
            lvi.Checked = True
            If dateatt.Contains(lvitem.Tag) Then
                DateTimePickerValue.Bounds = r
                If IsDate(lvitem.SubItems(1).Text) Then
                    DateTimePickerValue.Text = lvitem.SubItems(1).Text
                Else
                    ' A cell without a valid date starts the picker at today's date.
                    DateTimePickerValue.Text = Today
                End If

                DateTimePickerValue.Visible = True
                DateTimePickerValue.BringToFront()
                DateTimePickerValue.Focus()

            ElseIf textatt.Contains(lvitem.Tag) Then
                '*** add textbox
                TextBoxAttValue.Bounds = r
                TextBoxAttValue.Text = lvitem.SubItems(1).Text
                TextBoxAttValue.Visible = True
                TextBoxAttValue.BringToFront()
                TextBoxAttValue.Focus()
            ElseIf lvitem.Tag = 9 Then ' LOT
                ComboBoxAttLot.DropDownStyle = ComboBoxStyle.DropDown
                ComboBoxAttLot.Bounds = r
                ComboBoxAttLot.Items.Clear()
                ComboBoxAttLot.Items.Add("")
                Try
                    Dim LotRows() As DataRow = dsFolderData.Tables(0).Select("IDF=" & FolderId & " AND Allocation='LOT'")
                    If LotRows.Count > 0 Then
                        For i As Integer = 0 To LotRows.Count - 1
                            If Not IsDBNull(LotRows(i)("Item")) Then
                                ComboBoxAttLot.Items.Add(LotRows(i)("Item"))
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try
                '*** add combobox
                ComboBoxAttLot.Visible = True
                ComboBoxAttLot.BringToFront()
                ComboBoxAttLot.Focus()
            End If
        End If 'Not lvitem Is Nothing Then
    End Sub

    ''' <summary>
    ''' Esc puts the cell's old value back into the box before hiding it, so the value the Leave
    ''' handler later copies is the original; Enter only hides the box, leaving the copy to Leave.
    ''' </summary>
    Private Sub TextBoxAttValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxAttValue.KeyPress
        Dim tes As Char = e.KeyChar
        If tes = Chr(27) Then
            Dim EscNachricht As Boolean
            EscNachricht = True
            If EscNachricht Then
                TextBoxAttValue.Text = lvitem.SubItems(1).Text
                TextBoxAttValue.Visible = False
            End If
        ElseIf tes = Chr(13) Then
            Dim EntNachricht As Boolean
            EntNachricht = True
            If EntNachricht Then
                TextBoxAttValue.Visible = False
            End If
        End If


    End Sub


    ''' <summary>
    ''' Esc restores the old text; Enter writes the picked date as dd.MM.yyyy, e.g. 5 March 2024
    ''' becomes "05.03.2024".
    ''' </summary>
    Private Sub DateTimePickerValue_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DateTimePickerValue.KeyPress
        Dim tes As Char = e.KeyChar
        If tes = Chr(27) Then
            Dim EscNachricht As Boolean
            EscNachricht = True
            If EscNachricht Then
                DateTimePickerValue.Text = lvitem.SubItems(1).Text
                DateTimePickerValue.Visible = False
            End If
        ElseIf tes = Chr(13) Then
            Dim EntNachricht As Boolean
            EntNachricht = True
            If EntNachricht Then
                lvitem.SubItems(1).Text = Format(DateTimePickerValue.Value, "dd.MM.yyyy").ToString
                DateTimePickerValue.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by all three editors: Down or Tab opens the editor on the next row, Up or Shift+Tab
    ''' on the previous one, stopping at the first and last rows; all editors are hidden first.
    ''' </summary>
    Private Sub TextBoxAttValue_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAttValue.KeyUp, ComboBoxAttLot.KeyUp, DateTimePickerValue.KeyUp
        Dim lvit As ListViewItem = lvitem
        Dim index As Integer
        index = lvit.Index
        If e.KeyCode = Keys.Down Or (e.KeyCode = Keys.Tab And Not e.Shift) Then
            ' *** next row
            If Not IsNothing(lvit) And index < ListViewAttributes.Items.Count - 1 Then
                ComboBoxAttLot.Visible = False
                TextBoxAttValue.Visible = False
                DateTimePickerValue.Visible = False

                lvit = ListViewAttributes.Items(index + 1)
                ListViewAttributes_AddControl(lvit)
            End If
        ElseIf e.KeyCode = Keys.Up Or e.Shift And e.KeyCode = Keys.Tab Then ' *** previous row
            If Not IsNothing(lvit) And index <> 0 Then
                ComboBoxAttLot.Visible = False
                TextBoxAttValue.Visible = False
                DateTimePickerValue.Visible = False
                lvit = ListViewAttributes.Items(index - 1)
                ListViewAttributes_AddControl(lvit)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits the box into the value cell; an emptied value unchecks the row so AddNewLayout
    ''' leaves that attribute unchanged.
    ''' </summary>
    Private Sub TextBoxAttValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxAttValue.Leave
        lvitem.SubItems(1).Text = TextBoxAttValue.Text
        TextBoxAttValue.Visible = False
        If TextBoxAttValue.Text = "" Then lvitem.Checked = False
    End Sub

    ''' <summary>
    ''' An unticked picker check box means "no date" and clears the cell, which also unchecks the
    ''' row.
    ''' </summary>
    Private Sub DateTimePickerValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePickerValue.Leave
        If DateTimePickerValue.Checked = True Then
            lvitem.SubItems(1).Text = Format(DateTimePickerValue.Value, "dd.MM.yyyy").ToString
        Else
            lvitem.SubItems(1).Text = ""
        End If

        DateTimePickerValue.Visible = False
        If lvitem.SubItems(1).Text = "" Then lvitem.Checked = False
    End Sub
    ''' <summary>
    ''' Any change of the picker's value is written at once and the picker closes after a single
    ''' pick.
    ''' </summary>
    Private Sub DateTimePickerValue_TextChanged(sender As Object, e As System.EventArgs) Handles DateTimePickerValue.TextChanged

        If DateTimePickerValue.Checked = True Then
            lvitem.SubItems(1).Text = Format(DateTimePickerValue.Value, "dd.MM.yyyy").ToString
        Else
            lvitem.SubItems(1).Text = ""
        End If
        DateTimePickerValue.Visible = False
        If lvitem.SubItems(1).Text = "" Then lvitem.Checked = False
    End Sub

    ''' <summary>
    ''' Changing mouse capture on the list hides the text and date editors; the lot combo is not
    ''' hidden here.
    ''' </summary>
    Private Sub ListViewAttributes_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewAttributes.MouseCaptureChanged
        DateTimePickerValue.Visible = False
        TextBoxAttValue.Visible = False
    End Sub

#Region "Add new Layout"
    ''' <summary>
    ''' Applies the dialog to one or more layouts: reads template, page setup and border for the
    ''' page form, creates or renames the layout, then for each target layout activates it, sets
    ''' page setup and border when needed, inserts or finds the header block, fills its attributes
    ''' and saves the document rows. LastStep records the stage reached so the final error message
    ''' shows where it failed.
    ''' </summary>
    Private Sub AddNewLayout()
        Dim DateTexts As String
        Dim LastStep As String = "A"
        Dim i As Integer = 1
        ' One pass without a Layouts array; otherwise one pass per entry, whose count is also the
        ' report's layout total.
        If Not IsNothing(Layouts) Then i = Layouts.Count
        Dim ix, Counter, CounterHeaders As Integer
        Counter = 0
        CounterHeaders = 0
        ' Date text for attribute 13 of new layouts, in the same dd.MM.yyyy form the grid editors
        ' use.
        DateTexts = Format(DateTimePicker1.Value, "dd.MM.yyyy")
        Try
            Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication) ' GetObject 
            ' *** There's an active drawing in AutoCAD
            mydoc = Acad.ActiveDocument
            ' Another document may be active by now, so the form's drawing is activated again
            ' before any layout work.
            If Not mydoc.FullName.ToString.ToLower = ActiveDwg.ToLower Then
                Drawing.Activate()
                mydoc = Acad.ActiveDocument
            End If
            Template = ""
            PageSetup = ""
            Border = ""
            ' Template, page setup name and border block all hang below the selected page form's
            ' option row; a missing row leaves the value empty.
            Dim PaperSizeRow() As DataRow = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'FORM' and Item = '" & ComboBoxForm.Text & "'")
            If PaperSizeRow.Count > 0 Then
                Dim TemplateRow() As DataRow = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Item like 'Template' and IDF=" & PaperSizeRow(0)("ID"))
                If TemplateRow.Count > 0 Then
                    ' Template paths may contain %programdata% and %templates%, replaced by the
                    ' common application data and common templates folders.
                    Template = TemplateRow(0)("ValChar")
                    'Standort Vorlagenordner
                    Template = Replace(Template, "%programdata%", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData))
                    Template = Replace(Template, "%templates%", Environment.GetFolderPath(Environment.SpecialFolder.CommonTemplates))
                End If
                Dim PageSetupRow() As DataRow = dsOptions.Tables(0).Select("IDF= " & PaperSizeRow(0)("ID") & " and Item like 'Page'")
                If PageSetupRow.Count > 0 Then
                    PageSetup = PageSetupRow(0)("ValChar")
                End If
                Dim BorderRow() As DataRow = dsOptions.Tables(0).Select("IDF= " & PaperSizeRow(0)("ID") & " and Item like 'Border'")
                If BorderRow.Count > 0 Then
                    If Not IsDBNull(BorderRow(0)("ValChar")) Then Border = BorderRow(0)("ValChar")
                End If

            End If
            LastStep = "B"
            ' New mode adds the layout; single edit mode renames it when the name changed and
            ' keeps LayoutName in step, so later lookups by name find it.
            If ModeNew Then
                mydoc.Layouts.Add(TextBoxLayout.Text)
            Else
                If Not ModeMulti And Not LayoutName = TextBoxLayout.Text Then
                    Dim RenLayout As ZWCAD.ZcadLayout = mydoc.Layouts.Item(LayoutName)
                    RenLayout.Name = TextBoxLayout.Text
                    LayoutName = TextBoxLayout.Text
                End If

            End If
            ' Tag map for the selected header, indexed by attribute number; entries 98 and 99
            ' carry the header Id and header file path.
            Dim AttAllocation As Array = basLayouts.ReadAttribAllocation(ComboBoxHeader.Text)
            LastStep = "C"
            For ix = 0 To i - 1
                Dim AutoCADLayoutName As String = ""
                Try
                    If Not IsNothing(Layouts) Then
                        If Not ModeMulti Then
                            LastStep = "D"
                            mydoc.ActiveLayout = mydoc.Layouts.Item(TextBoxLayout.Text)
                        Else
                            Dim DwgFileName As String = ""
                            LastStep = "E"
                            ' Entry "A01@/D.dwg": "@/" is at index 3, so the layout name is
                            ' Mid(s,1,3) = "A01" and the drawing is Mid(s,6) = "D.dwg"; that
                            ' drawing is opened when it is not the current one.
                            If Layouts(ix).IndexOf("@/") > 0 Then
                                AutoCADLayoutName = Mid(Layouts(ix), 1, Layouts(ix).IndexOf("@/"))
                                DwgFileName = Mid(Layouts(ix), Layouts(ix).IndexOf("@/") + 3)
                                If Not mydoc.FullName.ToString.ToLower = DwgFileName.ToLower Then
                                    Acad.Documents.Open(DwgFileName, Missing.Value, Missing.Value)
                                    mydoc = Acad.ActiveDocument
                                End If
                            Else
                                LastStep = "F"
                                AutoCADLayoutName = Layouts(ix)
                            End If
                            mydoc.ActiveLayout = mydoc.Layouts.Item(AutoCADLayoutName)
                        End If
                    Else
                        LastStep = "G"
                        mydoc.ActiveLayout = mydoc.Layouts.Item(TextBoxLayout.Text)

                    End If
                Catch ex As Exception
                    Continue For
                End Try

                LastStep = "H"
                myLayout = mydoc.ActiveLayout
                ' Header and border are put on this cyan layer with colour ByLayer.
                LayerObj = mydoc.Layers.Add("PK_07")
                LayerObj.color = ZWCAD.ZcColor.zcCyan
                Counter = Counter + 1
                If Not ModeMulti Then
                    ' Page setup and border are applied only in single mode, when a named page
                    ' setup exists and the form differs from the stored one; new layouts always
                    ' have an empty PrevForm.
                    If Not PrevForm = ComboBoxForm.Text And Not PageSetup = "" Then
                        LayoutSizeBorder()
                        If ModeNew Then
                            ' The chosen page form is saved so FillPageCombo preselects it next
                            ' time.
                            If Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Documents\Layoutmanager") Is Nothing Then
                                create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\Layoutmanager")
                            End If
                            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\Layoutmanager\PageSetup", ComboBoxForm.Text)
                        End If
                    End If

                End If
                '  *** STEP I

                LastStep = "I"
                ' The defaults are overwritten by GetPaperSize; margin, scale and limit are given
                ' in millimetres.
                Dim PkPointY As Double = 10
                Dim PkPointX As Double = 10
                Dim margin As Double = 10
                Dim LayoutScale As Double = 1
                Dim Layoutlimit As Double = 500
                ' *** 01.12.2015
                myLayout.GetPaperSize(PkPointY, PkPointX)
                ' For inch paper all millimetre values are converted, e.g. the 10 mm margin
                ' becomes 10 / 25.4 ≈ 0.39.
                If myLayout.PaperUnits = ZWCAD.ZcPlotPaperUnits.zcInches Then
                    PkPointX = PkPointX / 25.4
                    PkPointY = PkPointY / 25.4
                    margin = margin / 25.4
                    LayoutScale = LayoutScale / 25.4
                    Layoutlimit = Layoutlimit / 25.4
                End If
                '=== end 01.12.2015

                Dim BasePoint() As Double = {PkPointX - margin, margin, 0}

                ' Paper under the limit in both directions gets the header at half scale: 420 ×
                ' 297 gives 0.5, 841 × 594 keeps 1. BasePoint sits one margin in from the right
                ' edge and the bottom, e.g. (410, 10) for a width of 420.
                LastStep = "J"
                If PkPointX < Layoutlimit And PkPointY < Layoutlimit Then ' A3 A4
                    LayoutScale = LayoutScale * 0.5
                End If

                ' The header Id and file from the allocation replace the values found earlier, and
                ' the path placeholders are expanded as for the template.
                PkNo = AttAllocation(98)
                PkFile = AttAllocation(99)
                PkFile = Replace(PkFile, "%programdata%", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData))
                PkFile = Replace(PkFile, "%templates%", Environment.GetFolderPath(Environment.SpecialFolder.CommonTemplates))

                Dim blockkel As ZWCAD.ZcadBlockReference = Nothing

                If Not IsNothing(AttAllocation) Then
                    ' *** STEP K
                    If Not PkFile = "" Then
                        ' Counts layouts that get a header file; a failure inside the following
                        ' Try takes the count back.
                        CounterHeaders = CounterHeaders + 1
                        Try
                            Dim PKFileName As String


                            ' Keeps the file name without folder and extension, e.g.
                            ' "...\PK_A.dwg" becomes "PK_A", the block name searched for when the
                            ' header is not replaced.
                            PKFileName = Mid(PkFile, PkFile.LastIndexOf("\") + 2)
                            PKFileName = Mid(PKFileName, 1, PKFileName.LastIndexOf("."))
                            ' New layouts get the header block inserted from its file at the
                            ' computed point and scale.
                            If ModeNew Then
                                LastStep = "K"
                                blockkel = myLayout.Block.InsertBlock(BasePoint, PkFile, LayoutScale, LayoutScale, LayoutScale, 0)
                                blockkel.Layer = LayerObj.Name
                                blockkel.color = ZWCAD.ZCAD_COLOR.zcByLayer
                            Else

                                ' A header changed in single edit mode is swapped: the old block
                                ' is found by the name read from the layout, deleted, and the new
                                ' file inserted in its place. Without a header on the layout this
                                ' layout is skipped.
                                If Not ComboBoxHeader.SelectedIndex = HeaderPreId And Not ModeMulti Then
                                    LastStep = "L"
                                    Dim OldHeaderName As String = ReadHeaderLayout()
                                    If OldHeaderName = "" Then ' header is nothing found
                                        MsgBox(txNoHeaderFound & " - " & txHelpImport, MsgBoxStyle.SystemModal)
                                        Continue For
                                    End If
                                    blockkel = basLayouts.GetBlockByName(OldHeaderName, myLayout)
                                    blockkel.Delete()
                                    blockkel = myLayout.Block.InsertBlock(BasePoint, PkFile, LayoutScale, LayoutScale, LayoutScale, 0)
                                    blockkel.Layer = LayerObj.Name
                                    blockkel.color = ZWCAD.ZCAD_COLOR.zcByLayer
                                Else
                                    ' Same header, or multi mode: the existing block with the
                                    ' file's name is reused so only its attributes change.
                                    LastStep = "M"
                                    blockkel = basLayouts.GetBlockByName(PKFileName, myLayout)

                                End If
                            End If
                        Catch ex As Exception
                            MsgBox("New Layout Hd1: " & Err.Description, MsgBoxStyle.SystemModal)
                            LastStep = "N"
                            CounterHeaders = CounterHeaders - 1
                            Continue For
                        End Try

                        ' Each block attribute is first matched by tag against the checked grid
                        ' rows, then, outside multi mode, against the allocation map to set the
                        ' values the form fills itself.
                        Dim att = blockkel.GetAttributes()
                        LastStep = "O"
                        For iblock = 0 To att.Length - 1
                            Dim blockTag As String = att(iblock).TagString
                            For IListView = 0 To ListViewAttributes.Items.Count - 1

                                If ListViewAttributes.Items(IListView).SubItems(2).Text = blockTag Then
                                    If ListViewAttributes.Items(IListView).Checked = True Then
                                        att(iblock).TextString = ListViewAttributes.Items(IListView).SubItems(1).Text
                                    End If
                                End If
                            Next
                            ' Allocation index decides the value: 0 project number, 1 project
                            ' name, 2 and 3 address names, 4 layout name, 16 page short name, 26
                            ' drawing path; 10 and 13 only on new layouts.
                            If Not ModeMulti Then
                                For ii = 0 To AttAllocation.Length - 1
                                    If Not IsNothing(AttAllocation(ii)) Then
                                        If AttAllocation(ii).ToString = blockTag Then
                                            If ii = 0 Then
                                                att(iblock).TextString = TextBoxProjNo.Text
                                            End If
                                            If ii = 1 Then
                                                att(iblock).TextString = TextBoxProjName.Text
                                            End If
                                            If ii = 2 Then
                                                Dim ArchitektRows() As DataRow = dsFoldersAddress.Tables(0).Select("FolderIDF=" & FolderId & " and AllocId=1")
                                                If ArchitektRows.Count > 0 Then
                                                    LastStep = "P"
                                                    att(iblock).TextString = ArchitektRows(0)("VisibleName")
                                                End If
                                            End If
                                            If ii = 3 Then
                                                Dim AuftraggeberRows() As DataRow = dsFoldersAddress.Tables(0).Select("FolderIDF=" & FolderId & " and AllocId=3")
                                                If AuftraggeberRows.Count > 0 Then
                                                    LastStep = "Q"
                                                    att(iblock).TextString = AuftraggeberRows(0)("VisibleName")
                                                End If
                                            End If
                                            If ii = 4 Then

                                                att(iblock).TextString = TextBoxLayout.Text
                                            End If

                                            ' Initials and date are written only when the layout
                                            ' is created, so editing keeps the original author and
                                            ' date.
                                            If ModeNew Then
                                                If ii = 10 Then
                                                    att(iblock).TextString = Initials
                                                End If
                                                If ii = 13 Then
                                                    att(iblock).TextString = DateTexts
                                                End If
                                            End If

                                            If ii = 16 Then att(iblock).TextString = GetPageShortname()
                                            If ii = 26 Then att(iblock).TextString = mydoc.FullName.ToString
                                        End If
                                    End If
                                Next
                            End If
                        Next
                        ' Update applies the changed attribute texts to the block reference in the
                        ' drawing.
                        LastStep = "R"
                        blockkel.GetAttributes()
                        blockkel.Update()

                        ' New layouts get a document row under the drawing holding name, remark,
                        ' user, date, header Id (ValNumber) and page form (ValChar); after saving,
                        ' the row is selected again by name to read its Id for the attribute rows.
                        If ModeNew Then
                            LastStep = "S"
                            Acad.ZoomAll()
                            Dim Documentrow As DataRow = dsDocuments.Tables(0).NewRow
                            Documentrow("Item") = TextBoxLayout.Text
                            Documentrow("Remark") = TextBoxRemark.Text
                            Documentrow("MemberOf") = DrawingId
                            Documentrow("Usr") = Environment.UserName
                            Documentrow("CreateDate") = Today ' Datum
                            Documentrow("Location") = "Layoutmanager"
                            Documentrow("ValNumber") = PkNo
                            Documentrow("ValChar") = ComboBoxForm.Text
                            Documentrow("ukey") = CreateUKey("x" & TextBoxLayout.Text & Format(Now, "fff"))
                            dsDocuments.Tables(0).Rows.Add(Documentrow)
                            ' In small mode DbTools is given this dataset before the update.
                            If Smallmode Then
                                DbTools.dsDocuments = dsDocuments
                            End If
                            DbTools.UpdateDbTable(dsDocuments, Nothing)
                            DbTools.UpdateDbTable(dsDocumentsData, Nothing)
                            Dim DocIdRow() As DataRow = dsDocuments.Tables(0).Select("Location like 'Layoutmanager' and Item like '" & TextBoxLayout.Text & "' and MemberOf=" & DrawingId)
                            If DocIdRow.Count > 0 Then
                                tbDocId = DocIdRow(0)("Id")
                            Else
                                Continue For
                            End If
                        ElseIf Not ModeMulti Then
                            ' Single edit mode writes the changed fields into the existing row and
                            ' saves both tables.
                            LastStep = "T" ' erro after 15.12.2015
                            CurDoc("Item") = TextBoxLayout.Text
                            CurDoc("Remark") = TextBoxRemark.Text
                            CurDoc("MemberOf") = DrawingId
                            CurDoc("ChangeDate") = Today ' Datum
                            CurDoc("Location") = "Layoutmanager"
                            CurDoc("ValNumber") = PkNo
                            CurDoc("ValChar") = ComboBoxForm.Text
                            DbTools.UpdateDbTable(dsDocuments, Nothing)
                            DbTools.UpdateDbTable(dsDocumentsData, Nothing)
                        Else
                            LastStep = "U"
                            ' Multi mode looks up each layout's row by its own name in its own
                            ' drawing.
                            Dim curDocRow() As DataRow = dsDocuments.Tables(0).Select("Location like 'Layoutmanager' and MemberOf=" & basLayouts.GetDrawingId(mydoc.FullName.ToString) & " and Item like '" & AutoCADLayoutName & "'")
                            If curDocRow.Count > 0 Then
                                tbDocId = curDocRow(0)("Id")
                            Else
                                tbDocId = 0
                            End If
                        End If
                        ' Attribute values are stored under the layout's row only when one was
                        ' found; multi-mode layouts without a row are drawn but not saved.
                        If tbDocId > 0 Then
                            LastStep = "V"
                            basLayouts.SaveAttributesToDb(AttAllocation, att, tbDocId, dsDocumentsData)
                            DbTools.UpdateDbTable(dsDocuments, Nothing)
                            DbTools.UpdateDbTable(dsDocumentsData, Nothing)
                        End If
                    End If
                End If
            Next
            ' Multi mode ends with a report: Counter (layouts activated) is compared with the
            ' number of entries and CounterHeaders with Counter; each check shows image 1 when
            ' complete, 2 when partial, 3 when none, and any shortfall switches the help text on.
            If ModeMulti Then
                LastStep = "W"
                Dim MyReport As New frmReport
                MyReport.TopMost = True
                Dim NoError As Boolean = True
                MyReport.OK_Button.Text = txClose
                MyReport.ToolStripStatusLabelDrawing.Text = mydoc.FullName.ToString
                MyReport.strTotalLayouts = txTotalLayouts
                MyReport.strTotalHeaders = txTotalHeaders
                MyReport.strTotalZeroAttrib = txTotalZeroAttrib
                MyReport.TotalHeaders = Counter
                MyReport.TotalLayouts = i
                MyReport.TotalZeroAttrib = CounterHeaders
                MyReport.Text = txUpdateLayouts
                MyReport.Image1 = 0
                If Counter = 0 Then
                    MyReport.Image2 = 3
                    NoError = False
                ElseIf Counter < i Then
                    MyReport.Image2 = 2
                    NoError = False
                Else
                    MyReport.Image2 = 1
                End If
                If CounterHeaders = 0 Then
                    MyReport.Image3 = 3
                    NoError = False
                ElseIf CounterHeaders >= Counter Then
                    MyReport.Image3 = 1
                Else
                    MyReport.Image3 = 2
                    NoError = False
                End If
                If Not NoError Then
                    MyReport.LabelHelpText.Text = txHelpImport
                Else
                    MyReport.LabelHelpText.Text = txNoError
                End If
                LastStep = "X"
                MyReport.ShowDialog()
                MyReport.Dispose()
            End If
        Catch ex As Exception
            ' Any failure not handled above ends all remaining layouts and reports the last stage
            ' letter with the error text.
            MsgBox("New Layout - " & LastStep & ": " & Err.Description, MsgBoxStyle.SystemModal)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the named page setup onto myLayout, from the drawing itself or else from the template
    ''' file, then draws the border: the configured border block, or without one a rectangle one
    ''' margin inside the paper. It relies on mydoc, myLayout, LayerObj, PageSetup, Template and
    ''' Border being set by AddNewLayout.
    ''' </summary>
    Private Sub LayoutSizeBorder() ' *** neue Funktion 26.03.2014

        ' *** STEP I
        Dim myPlot As ZWCAD.ZcadPlotConfiguration = Nothing
        ' Page setup names are compared without regard to case; if several match, the last one is
        ' used.
        Dim PlotNamed As Boolean = False
        Dim PlotFound As ZWCAD.ZcadPlotConfiguration = Nothing

        For i As Integer = 0 To mydoc.PlotConfigurations.Count - 1
            myPlot = CType(mydoc.PlotConfigurations(i), ZWCAD.ZcadPlotConfiguration)
            If String.Compare(myPlot.Name, PageSetup, True) = 0 Then
                PlotNamed = True
                PlotFound = myPlot
            Else
                Debug.Print("LayoutSizeBorder: " + myPlot.Name)
            End If
        Next
        If Not PlotNamed Then

            ' The template is opened read-only only to borrow its page setup and is closed again
            ' without saving; a missing setup or template file is reported and the layout keeps
            ' its current settings.
            If System.IO.File.Exists(Template) Then
                ' *** the Named PageSetup doesn't exist but the template to load the PageSetup
                Acad.Documents.Open(Template, True, Missing.Value)
                ' Opening the template makes it the active document, which is why mydoc is
                ' activated again below.
                Dim LodDoc As ZWCAD.ZcadDocument
                LodDoc = Acad.ActiveDocument
                Debug.Print(LodDoc.FullName.ToString)
                For i As Integer = 0 To LodDoc.PlotConfigurations.Count - 1
                    myPlot = CType(LodDoc.PlotConfigurations(i), ZWCAD.ZcadPlotConfiguration)
                    If String.Compare(myPlot.Name, PageSetup, True) = 0 Then
                        PlotFound = myPlot
                    End If
                Next
                If Not IsNothing(PlotFound) Then
                    myLayout.CopyFrom(PlotFound)
                Else
                    MsgBox(txPageFail, MsgBoxStyle.SystemModal)
                End If
                LodDoc.Close(False)
            Else
                ' *** the Template file does't exist....
                MsgBox(txTemplateFail, MsgBoxStyle.SystemModal)
            End If
        Else
            ' *** use the Named PageSetup and copy it 
            myLayout.CopyFrom(PlotFound)
        End If
        ' Regenerating after the copy brings the layout up to date before its paper size is read
        ' for the border.
        mydoc.Activate()
        mydoc.Regen(ZWCAD.ZcRegenType.zcActiveViewport)
        Dim PkPointY As Double = 10
        Dim PkPointX As Double = 10
        Dim margin As Double = 10
        ' The paper size is read again because the copied page setup may have changed it.
        myLayout.GetPaperSize(PkPointY, PkPointX)
        If myLayout.PaperUnits = ZWCAD.ZcPlotPaperUnits.zcInches Then
            PkPointX = PkPointX / 25.4
            PkPointY = PkPointY / 25.4
            margin = margin / 25.4
        End If

        Dim BasePoint() As Double = {PkPointX - margin, margin, 0}
        ' Five vertices with x, y, z each make 15 values, the last repeating the first to close
        ' the rectangle; for 420 × 297 the corners are (10,10), (410,10), (410,287), (10,287).
        Dim OuterRect() As Double = New Double(14) {}

        ' A border block is inserted at the same base point as the header at scale 1; it goes on
        ' the header layer like the fallback rectangle.
        If Not Border = "" Then
            Dim Block As ZWCAD.ZcadBlockReference = myLayout.Block.InsertBlock(BasePoint, Border, 1, 1, 1, 0)
            Block.Layer = LayerObj.Name
            Block.color = ZWCAD.ZCAD_COLOR.zcByLayer
        Else
            OuterRect(0) = margin : OuterRect(1) = margin : OuterRect(2) = 0
            OuterRect(3) = PkPointX - margin : OuterRect(4) = margin : OuterRect(5) = 0
            OuterRect(6) = PkPointX - margin : OuterRect(7) = PkPointY - margin : OuterRect(8) = 0
            OuterRect(9) = margin : OuterRect(10) = PkPointY - margin : OuterRect(11) = 0
            OuterRect(12) = margin : OuterRect(13) = margin : OuterRect(14) = 0
            Dim pline As ZWCAD.ZcadPolyline = mydoc.PaperSpace.AddPolyline(OuterRect)
            pline.Layer = LayerObj.Name
            pline.color = ZWCAD.ZCAD_COLOR.zcByLayer
        End If
        Dim PlotPoint() As Double = {0, 0}

        ' Plot origin is reset to 0,0 without centring, then centring is switched on; errors from
        ' either step are ignored.
        Try
            myLayout.CenterPlot = False
            myLayout.PlotOrigin = PlotPoint
        Catch ex As Exception
        End Try
        mydoc.Regen(ZWCAD.ZcRegenType.zcActiveViewport)
        Try
            myLayout.CenterPlot = True
            mydoc.Regen(ZWCAD.ZcRegenType.zcActiveViewport)

        Catch ex As Exception

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Enter copies the typed lot text into the cell, so free text not in the list is kept.
    ''' </summary>
    Private Sub ComboBoxAttLot_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBoxAttLot.KeyPress
        Dim tes As Char = e.KeyChar
        If tes = Chr(13) Then
            lvitem.SubItems(1).Text = ComboBoxAttLot.Text
        End If
    End Sub
    Private Sub ComboBoxAttLot_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBoxAttLot.SelectedIndexChanged
        lvitem.SubItems(1).Text = ComboBoxAttLot.Text
    End Sub
    ''' <summary>
    ''' Leaving writes the combo text into the cell and hides the combo; an empty lot unchecks the
    ''' row so it is not written.
    ''' </summary>
    Private Sub ComboBoxAttLot_Leave(sender As Object, e As System.EventArgs) Handles ComboBoxAttLot.Leave
        lvitem.SubItems(1).Text = ComboBoxAttLot.Text
        ComboBoxAttLot.Visible = False
        If ComboBoxAttLot.Text = "" Then lvitem.Checked = False
    End Sub
End Class
