' Loads the shared plugin options data set and fills two list views from it: header definitions
' (rows with Allocation 'PK') and page formats (rows with Allocation 'FORM'). It then reads the
' per-user values from the current user's registry. Adding and editing go through the reused
' frmHeader and frmFormats dialogs, while deletion marks rows directly;
' clsLayouts.clsDbTools.UpdateDbChanges then writes the data set back and the affected list is
' rebuilt from the table. Child rows of a header or format point to the parent through IDF equal
' to the parent's ID, so deletion removes the children before the parent row. Two flags guard the
' event handlers: First keeps values set during load from being written back, and DoOne keeps the
' header ItemCheck handler from reacting to checks made by code.
Imports Microsoft.Win32
Imports System.Windows
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

''' <summary>
''' Options panel with three tabs: header configurations and plot formats, both kept in rows of
''' dsOptions.Tables(0), and per-user settings kept under the CurrentUser registry key
''' Software\CALDATEC\Documents\Plugins.
''' </summary>
Public Class ctrlMainOptions


    ''' <summary>
    ''' Controlform for setting general properties concerning the Layoutmanager
    ''' </summary>
    ''' <remarks></remarks>

    Dim frmNewHeader As frmHeader
    ''' <summary>
    ''' Both dialogs are created once in Load and reused, so ModeNew (and ActiveItem when editing)
    ''' must be set before every ShowDialog.
    ''' </summary>
    Dim frmNewFormat As frmFormats
    Dim dsOptions As DataSet
    Dim dsFolders As DataSet
    Dim dsDocuments As DataSet

#Region "Variables"

    ''' <summary>
    ''' While False, ListViewHeaders_ItemCheck does nothing. ListViewReload clears it while
    ''' rebuilding, and the handler clears it while it re-checks the other items itself, so checks
    ''' made by code do not re-enter the handler.
    ''' </summary>
    Dim DoOne As Boolean = True         'Flag to not react too quick
    ''' <summary>
    ''' Stays True until the end of Load, so the SelectedIndex and Checked values assigned during
    ''' loading do not trigger registry writes in the change handlers.
    ''' </summary>
    Dim First As Boolean = True

#End Region

    Dim txWouldYou As String = "Delete all selected items?"
    ''' <summary>
    ''' $1 is replaced by the header name and $2 by the number of documents that still use it.
    ''' </summary>
    Dim txHeaderStillUserd As String = "Header $1 is used in $2 documents. Please replace them first. Header can not be deleted."

#Region "Load"
    
    ''' <summary>
    ''' Order matters here: dsOptions must be assigned before the two reload methods query it, and
    ''' First is cleared only after all controls hold their loaded values.
    ''' </summary>
    Private Sub ctrlMainOptions_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        'Variables
        frmNewHeader = New frmHeader()
        frmNewFormat = New frmFormats()

        'Read all saved values
        dsOptions = clsLayouts.clsDbTools.dsPluginData

        'Fill ComboBox
        FillComboCAD()

        'Fill the listviews (Header/Pages)
        ListViewReload()
        ListPagesReload()

        'Read the userdefined settings
        ReadUserSettings()

        First = False
    End Sub

    Private Sub FillComboCAD()
    
        'Fill ComboCAD
        Dim strCAD As String = ""

        strCAD = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\Plugins\CurrentCAD")

        ComboBoxCAD.Items.Clear()
        ComboBoxCAD.Items.Add("Auto")
        ComboBoxCAD.Items.Add("AutoCAD")
        ComboBoxCAD.Items.Add("ZWCAD")

        ' Any stored value other than the three listed entries, including an empty or missing one,
        ' falls through to index 0, "Auto".
        If strCAD = "Auto" Then
            ComboBoxCAD.SelectedIndex = 0
        ElseIf strCAD = "AutoCAD" Then
            ComboBoxCAD.SelectedIndex = 1
        ElseIf strCAD = "ZWCAD" Then
            ComboBoxCAD.SelectedIndex = 2
        Else
            ComboBoxCAD.SelectedIndex = 0
        End If


    End Sub

    Private Sub ReadUserSettings()
    
        Dim strCAD As String = ""
        Dim strAcadTimeout As String = ""
        Dim strIgnoreIdx As String = ""

        ' Each setting is read in its own Try block, so a failed read leaves only that control
        ' unchanged and the remaining settings still load.
        Try
            'Read if the existing Index-Value should be ignored 
            strIgnoreIdx = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\Plugins\IgnoreIdxAtt")
            ' Only the exact text "True" checks the box. CheckBoxIndex1_CheckedChanged stores
            ' CStr(Checked), which is "True" or "False", so the two sides agree.
            If strIgnoreIdx = "True" Then
                CheckBoxIndex1.Checked = True
            Else
                CheckBoxIndex1.Checked = False
            End If
        Catch ex As Exception
        End Try

        Try
            'Initilas for titleblock
            strCAD = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\Plugins\Initials")
            ' Empty initials fall back to the Windows user name in upper case, e.g. "jdoe" shows
            ' as "JDOE". This default reaches the registry only when the text box is left.
            If strCAD <> "" Then
                TextBoxInitials.Text = strCAD
            Else
                TextBoxInitials.Text = Environment.UserName.ToUpper
            End If
        Catch ex As Exception
        End Try

        Try
            'Timeout for starting AutoCAD
            strAcadTimeout = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\Plugins\AcadTimeout")
            ' Without a stored timeout the box shows 60. TextBoxTimeout_Leave saves a value only
            ' when it is above 5.
            If strAcadTimeout <> "" Then
                TextBoxTimeout.Text = strAcadTimeout
            Else
                TextBoxTimeout.Text = "60"
            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Builds one item per header row. The Tag holds the row's ID, which the delete, edit and
    ''' ItemCheck handlers use to find the row again. The subitems are the ValChar path with its
    ''' placeholders expanded, then the ValMemo content, or an empty string when that is null.
    ''' </summary>
    Public Sub ListViewReload()
    
        Dim i As Integer
        Dim objItem As ListViewItem
        Dim dtrNew() As DataRow
        Dim strVal As String

        Try
            'Get already defined entries
            ListViewHeaders.Items.Clear()
            DoOne = False

            ' 'like' without wildcards acts as an equality test here.
            dtrNew = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'PK'")

            If dtrNew.Count > 0 Then
                For i = 0 To dtrNew.Count - 1
                    objItem = New ListViewItem
                    objItem.Text = dtrNew(i).Item("Item")
                    objItem.Tag = dtrNew(i).Item("ID")

                    strVal = dtrNew(i).Item("ValChar")

                    ' The expansion is only for display; the row keeps its placeholders. E.g.
                    ' "%programdata%\x.dwg" is shown as the common application data folder
                    ' followed by \x.dwg. Replace compares case-sensitively by default, so other
                    ' spellings of a placeholder stay unexpanded.
                    strVal = Replace(strVal, "%programdata%", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData))
                    strVal = Replace(strVal, "%templates%", Environment.GetFolderPath(Environment.SpecialFolder.CommonTemplates))

                    objItem.SubItems.Add(strVal)

                    'Fill in header-content
                    If IsDBNull(dtrNew(i).Item("ValMemo")) = False Then
                        objItem.SubItems.Add(dtrNew(i).Item("ValMemo"))
                    Else
                        objItem.SubItems.Add("")
                    End If

                    ' The item is checked only when ValBoolean is True; both DBNull and False
                    ' leave it unchecked.
                    If IsDBNull(dtrNew(i).Item("ValBoolean")) = False Then
                        If dtrNew(i).Item("ValBoolean") = True Then
                            objItem.Checked = True
                        End If
                    End If

                    objItem.ImageIndex = 0

                    ListViewHeaders.Items.Add(objItem)
                Next
            End If

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try

        ' Restored outside the Try block, so the ItemCheck handler works again even after a load
        ' error.
        DoOne = True
    End Sub

    Private Sub ToolStripButtonAddHeader_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonAddHeader.Click

        'Add a new header
        frmNewHeader.ModeNew = True
        ' The data is written and the list rebuilt only when the dialog returns OK; any other
        ' result leaves the view unchanged.
        frmNewHeader.ShowDialog()

        'after creation
        If frmNewHeader.DialogResult = DialogResult.OK Then

            'update database
            clsLayouts.clsDbTools.UpdateDbChanges()

            'load again
            ListViewReload()

        End If

    End Sub

    ''' <summary>
    ''' For each selected header, documents whose Location is 'Layoutmanager' and whose ValNumber
    ''' equals the header ID count as users. A header that is in use is reported and kept, while
    ''' unused ones lose their child rows and then their own row. One UpdateDbChanges call after the
    ''' loop saves all deletions together.
    ''' </summary>
    Private Sub ToolStripButtonDeleteHeader_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonDeleteHeader.Click

        'Delete header if not in use!
        If ListViewHeaders.SelectedItems.Count > 0 Then

            Dim strHeader As String
            Dim iIDF As Integer
            Dim strText As String
            Dim dtrDoc() As DataRow
            Dim dtrHead() As DataRow
            Dim dtr() As DataRow

            Try
                'Delete if Yes
                If MsgBox(txWouldYou, MsgBoxStyle.SystemModal Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                    'First check which items are selected
                    For i = 0 To ListViewHeaders.SelectedItems.Count - 1
                        iIDF = ListViewHeaders.SelectedItems(i).Tag

                        'Get item-name
                        dtrHead = dsOptions.Tables(0).Select("ID=" & iIDF)
                        strHeader = ""
                        If dtrHead.Count > 0 Then
                            strHeader = dtrHead(0).Item("Item")
                        End If

                        'First change txBefore-String
                        strText = Replace(txHeaderStillUserd, "$1", strHeader)

                        'if header is still used - skip deletion
                        dsDocuments = clsLayouts.clsDbTools.dsDocuments
                        ' dsDocuments is fetched again from clsDbTools on each pass, so every
                        ' check sees its current content.
                        dtrDoc = dsDocuments.Tables(0).Select("Location like 'Layoutmanager' and ValNumber=" & iIDF)
                        If dtrDoc.Count > 0 Then
                            strText = Replace(strText, "$2", dtrDoc.Count.ToString)
                            MsgBox(strText, MsgBoxStyle.SystemModal)
                        Else
                            'When no longer used delete the item-values
                            dtr = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and IDF=" & iIDF)
                            If dtr.Count > 0 Then
                                For ii = 0 To dtr.Count - 1
                                    ' Delete only marks the row in the data set; nothing changes
                                    ' in the database until UpdateDbChanges runs after the loop.
                                    dtr(ii).Delete()
                                Next
                            End If

                            'Delete the ID
                            If dtrHead.Count > 0 Then
                                dtrHead(0).Delete()
                            End If
                        End If
                    Next

                    'update database
                    clsLayouts.clsDbTools.UpdateDbChanges()

                    'load again
                    ListViewReload()
                End If
            Catch ex As Exception
                MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Only the first selected item is edited. The list is reloaded however the dialog closes, but
    ''' UpdateDbChanges is not called here.
    ''' </summary>
    Private Sub ToolStripButtonHeaderProperties_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonHeaderProperties.Click

        'open properties of selected item
        If ListViewHeaders.SelectedItems.Count > 0 Then
            frmNewHeader.ModeNew = False
            frmNewHeader.ActiveItem = ListViewHeaders.SelectedItems(0)
            frmNewHeader.ShowDialog()

            'reload
            ListViewReload()
        End If

    End Sub

    Private Sub ListViewHeaders_DoubleClick(sender As Object, e As System.EventArgs) Handles ListViewHeaders.DoubleClick

        'open properties of selected item
        ToolStripButtonHeaderProperties_Click(Nothing, Nothing)

    End Sub
    
#Region "Pages"

    ''' <summary>
    ''' Each FORM row becomes one item. Its Page, Short and Border columns come from child rows
    ''' whose IDF equals the format's ID, and each column is blank when no such row exists.
    ''' </summary>
    Public Sub ListPagesReload()
    
        Dim i As Integer
        Dim objItem As ListViewItem
        Dim dtrNew() As DataRow
        Dim dtrShort() As DataRow
        Dim dtrForm() As DataRow
        Dim dtrBorder() As DataRow

        Try
            'Get already defined entries
            ListViewFormats.Items.Clear()

            dtrNew = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'FORM'")

            If dtrNew.Count > 0 Then
                For i = 0 To dtrNew.Count - 1
                    objItem = New ListViewItem
                    objItem.Text = dtrNew(i).Item("Item")
                    objItem.Tag = dtrNew(i).Item("ID")

                    'name
                    'already set

                    'Page format
                    dtrForm = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Item like 'Page' and IDF=" & dtrNew(i).Item("ID"))
                    If dtrForm.Count > 0 Then
                        ' ToString turns DBNull into an empty string, so a null ValChar shows as a
                        ' blank cell.
                        objItem.SubItems.Add(dtrForm(0).Item("ValChar").ToString)
                    Else
                        objItem.SubItems.Add("")
                    End If

                    'shortname
                    dtrShort = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Item like 'Short' and IDF=" & dtrNew(i).Item("ID"))
                    If dtrShort.Count > 0 Then
                        objItem.SubItems.Add(dtrShort(0).Item("ValChar").ToString)
                    Else
                        objItem.SubItems.Add("")
                    End If

                    'Border
                    dtrBorder = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Item like 'Border' and IDF=" & dtrNew(i).Item("ID"))
                    If dtrBorder.Count > 0 Then
                        If IsDBNull(dtrBorder(0).Item("ValChar")) = False Then
                            objItem.SubItems.Add(dtrBorder(0).Item("ValChar").ToString)
                        Else
                            objItem.SubItems.Add("")
                        End If
                    Else
                        objItem.SubItems.Add("")
                    End If

                    objItem.ImageIndex = 1

                    ListViewFormats.Items.Add(objItem)
                Next
            End If

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try

    End Sub

    Private Sub ToolStripButtonAddFormat_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonAddFormat.Click

        'Show dialog for creating a new pagedefinition
        frmNewFormat.ModeNew = True
        ' Unlike adding a header, the list is reloaded whatever the dialog returns, and
        ' UpdateDbChanges is not called here.
        frmNewFormat.ShowDialog()

        ListPagesReload()

    End Sub

    ''' <summary>
    ''' Formats are not checked for use by documents before deletion. Child rows (IDF) are marked
    ''' first, then the format's own row, and all changes are saved in one call after the loop.
    ''' </summary>
    Private Sub ToolStripButtonDeleteFormat_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonDeleteFormat.Click

        'Delete pageformat
        If ListViewFormats.SelectedItems.Count > 0 Then
            Dim iIDF As Integer
            Dim dtr() As DataRow
            Dim dtrHead() As DataRow

            Try
                If MsgBox(txWouldYou, MsgBoxStyle.SystemModal Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                    'First check which items are selected
                    For i = 0 To ListViewFormats.SelectedItems.Count - 1
                        iIDF = ListViewFormats.SelectedItems(i).Tag

                        'Delete the item-values
                        dtr = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and IDF=" & iIDF)
                        If dtr.Count > 0 Then
                            For ii = 0 To dtr.Count - 1
                                dtr(ii).Delete()
                            Next
                        End If

                        'Delete the ID
                        dtrHead = dsOptions.Tables(0).Select("ID=" & iIDF)
                        If dtrHead.Count > 0 Then
                            dtrHead(0).Delete()
                        End If

                    Next

                    'update database
                    clsLayouts.clsDbTools.UpdateDbChanges()

                    'load again
                    ListPagesReload()
                End If
            Catch ex As Exception
                MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            End Try
        End If

    End Sub

    Private Sub ToolStripButtonChangeFormat_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonChangeFormat.Click

        'Change pageformat
        'open properties of selected item
        If ListViewFormats.SelectedItems.Count > 0 Then
            frmNewFormat.ModeNew = False
            frmNewFormat.ActiveItem = ListViewFormats.SelectedItems(0)
            ' As with headers, ActiveItem carries the selected item, whose Tag identifies the row.
            frmNewFormat.ShowDialog()

            ListPagesReload()
        End If

    End Sub

    Private Sub ListViewFormats_DoubleClick(sender As Object, e As System.EventArgs) Handles ListViewFormats.DoubleClick

        'change pageformat
        ToolStripButtonChangeFormat_Click(Nothing, Nothing)

    End Sub
  
#End Region

#Region "Events for initials and timeout"

    ''' <summary>
    ''' Whatever is typed is saved, including an empty string; an empty value makes ReadUserSettings
    ''' fall back to the user name on the next load.
    ''' </summary>
    Private Sub TextBoxInitials_Leave(sender As Object, e As System.EventArgs) Handles TextBoxInitials.Leave

        'Initials for titleblock
        basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\Plugins\Initials", TextBoxInitials.Text)

    End Sub

    Private Sub TextBoxTimeout_Leave(sender As Object, e As System.EventArgs) Handles TextBoxTimeout.Leave

        If TextBoxTimeout.Text <> "" Then
            Dim iTimeout As Integer
            ' Only whole numbers above 5 are saved: "30" is stored, while "5", "abc" or "2.5" are
            ' ignored silently. In that case the box keeps the rejected text and the registry
            ' keeps its old value.
            If Integer.TryParse(TextBoxTimeout.Text, iTimeout) AndAlso iTimeout > 5 Then
                'Timeout for starting AutoCAD
                basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\Plugins\AcadTimeout", TextBoxTimeout.Text)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Makes header checks exclusive, like radio buttons. The item being changed is forced to
    ''' Checked, so clicking a checked item cannot clear it, and every other item is unchecked. Each
    ''' item's ValBoolean is mirrored in its row, and the whole set is saved on every click.
    ''' </summary>
    Private Sub ListViewHeaders_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles ListViewHeaders.ItemCheck

        'Only check one header - even with select all - strange!
        If DoOne = True Then
            Try
                Me.Cursor = Cursors.WaitCursor

                'don't react that fast
                DoOne = False
                Dim iTag As Integer = 0
                Dim dtr() As DataRow

                'Noting in the list?
                If ListViewHeaders.Items.Count = 0 Then
                    ' Exit Sub inside Try still runs Finally, so DoOne and the cursor are reset.
                    Exit Sub
                End If

                For Each objItem As ListViewItem In ListViewHeaders.Items
                    If Not objItem Is Nothing Then
                        If e.Index = objItem.Index Then
                            objItem.Checked = True
                            ' Setting e.NewValue overrides the state the list view would apply
                            ' after this event, which is what keeps the clicked item checked.
                            e.NewValue = CheckState.Checked

                            iTag = CInt(objItem.Tag)
                            ' Items whose Tag is 0 or less change only on screen, not in the
                            ' table.
                            If iTag > 0 Then
                                'For true set in table
                                dtr = dsOptions.Tables(0).Select("ID=" & iTag)
                                If dtr.Count > 0 Then dtr(0).Item("ValBoolean") = True
                            End If
                        Else
                            objItem.Checked = False

                            iTag = CInt(objItem.Tag)
                            If iTag > 0 Then
                                'For false set in table
                                dtr = dsOptions.Tables(0).Select("ID=" & iTag)
                                If dtr.Count > 0 Then dtr(0).Item("ValBoolean") = False
                            End If
                        End If
                    End If
                Next

                'update database
                clsLayouts.clsDbTools.UpdateDbChanges()
                DoOne = True

            Catch ex As Exception
                MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            Finally
                DoOne = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

#End Region

#Region "Keydown-Events"

    Private Sub ListViewHeaders_KeyDown(sender As Object, e As KeyEventArgs) Handles ListViewHeaders.KeyDown

        If e.KeyCode = Keys.Delete Then
            ' The Delete key uses the same path as the toolbar button, including the confirmation
            ' prompt.
            ToolStripButtonDeleteHeader_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub ListViewFormats_KeyDown(sender As Object, e As KeyEventArgs) Handles ListViewFormats.KeyDown

        If e.KeyCode = Keys.Delete Then
            ToolStripButtonDeleteFormat_Click(Nothing, Nothing)
        End If

    End Sub

#End Region

    Private Sub ComboBoxCAD_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBoxCAD.SelectedIndexChanged
    
        Try
            If First = False Then
                'set value in registry
                Dim strCad As String = ComboBoxCAD.Text
                basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\Plugins\CurrentCAD", strCad)
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub CheckBoxIndex1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxIndex1.CheckedChanged
        
        Try
            If First = False Then
                'set value in registry
                basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\Plugins\IgnoreIdxAtt", CStr(CheckBoxIndex1.Checked))
            End If
        Catch ex As Exception
        End Try

    End Sub

End Class
