' Handles the layout list of the drawing-document panel: deleting, editing, copying and annotating
' the selected entries, plus the combo and reload toolbar events. Each list item's Tag holds a
' layout name and a drawing path joined by "@/". The methods split that Tag to find the folder row
' in dsFiles and the document row in dsDocumentsList. Changes go to in-memory DataSets first, are
' then written with UpdateDbTable and UpdateDbChanges, and FillList2 rebuilds the list afterwards.
' Most handlers stop Timer1 while they work and restart it in a Finally block, so the timer does
' not fire during dialogs or database writes.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.VisualBasic.PowerPacks
Imports GrxCAD.DatabaseServices
Imports GrxCAD.ApplicationServices

Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports TELVOVAN_Lib.Functions

Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Removes every selected layout entry from the database; if the user answers Yes, it also
    ''' deletes the layout from its drawing. No removes only the database rows, and Cancel does
    ''' nothing. Only GrxCAD runtime exceptions are caught, but Finally still restarts the timer
    ''' when another exception type leaves the method.
    ''' </summary>
    Private Sub DeleteList2Item()
        Try
            Dim strFiles As String = ""
            Timer1.Stop()
            Dim lsMbox As MsgBoxResult = MsgBox(txDeleteAllDocuments, MsgBoxStyle.SystemModal + MsgBoxStyle.YesNoCancel, txTitle)
            If lsMbox = MsgBoxResult.Cancel Then Exit Sub

            For Each lsItem As ListViewItem In ListView2.SelectedItems
                Dim strTag As String
                strTag = lsItem.Tag

                ' Mid is 1-based while IndexOf is 0-based. For "A1@/C:\x.dwg", IndexOf gives 2, so
                ' the name is the first 2 characters, "A1", and the path starts at position 5,
                ' "C:\x.dwg".
                Dim strDocument As String = Mid(strTag, 1, strTag.IndexOf("@/"))
                Dim strFolderAddress As String = Mid(strTag, strTag.IndexOf("@/") + 3)
                '*** Load this subfolder ID
                Dim rsFolder() As DataRow = clsDbTools.dsFiles.Tables(0).Select("Location like '" & Replace(strFolderAddress, "'", "''") & "'")
                Dim intIdFolder As Integer = 0
                ' With no matching file row the id stays 0, so the document lookup below searches
                ' MemberOf=0.
                If rsFolder.Count > 0 Then intIdFolder = rsFolder(0)("Id")

                Try
                    Dim rsDocs() As DataRow = dsDocumentsList.Tables(0).Select("MemberOf=" & intIdFolder & " and Item like '" & Replace(strDocument, "'", "''") & "'")
                    If rsDocs.Count > 0 Then
                        Dim lngItem As Long = rsDocs(0)("Id")
                        Dim strFilter As String = "IDF=" & lngItem
                        ' Child data rows and note rows keyed by IDF are marked deleted before the
                        ' document row itself. DataRow.Delete only flags a row until its table is
                        ' updated.
                        Dim rsData() As DataRow = dsDocumentsDataList.Tables(0).Select(strFilter)
                        If rsData.Count > 0 Then
                            For i As Integer = 0 To rsData.Count - 1
                                rsData(i).Delete()
                            Next
                        End If

                        ' The notes table is fetched for this IDF before the Select, so its rows
                        ' are present to be flagged.
                        clsDbTools.GetDataset("tbDocumentsNotes", clsDbTools.dsDocumentsNotes, "IDF=" & lngItem)
                        Dim rsDocNote() As DataRow = clsDbTools.dsDocumentsNotes.Tables(0).Select("IDF=" & lngItem)
                        If rsDocNote.Count > 0 Then
                            For i As Integer = 0 To rsDocNote.Count - 1
                                rsDocNote(i).Delete()
                            Next
                        End If
                        rsDocs(0).Delete()
                    End If
                Catch ex As GrxCAD.Runtime.Exception
                End Try
                If lsMbox = MsgBoxResult.Yes Then
                    Try
                        ' An already open drawing is activated, otherwise it is opened. The layout
                        ' is then looked up in Acad.ActiveDocument.
                        AcDoc = CheckGcadDocument(strFolderAddress)
                        If AcDoc Is Nothing Then
                            Acad.Documents.Open(strFolderAddress)
                        Else
                            AcDoc.Activate()
                        End If

                        Dim d As GcadVbaLib.GcadDocument = Acad.ActiveDocument
                        Dim lotExist As GcadVbaLib.GcadLayout = Nothing
                        If IsLayoutExist(strDocument) Then lotExist = d.Layouts.Item(strDocument)
                        ' The Model layout is never deleted, and the name comparison ignores case.
                        If Not IsNothing(lotExist) AndAlso lotExist.Name.ToLower <> "model" Then lotExist.Delete()
                    Catch ex As GrxCAD.Runtime.Exception
                        MsgBox("DeleteDocument: " & strDocument & " - " & ex.Message, MsgBoxStyle.SystemModal, txTitle)
                    End Try
                End If
            Next

            ' Saving happens once after the loop, so the rows flagged for every selected item are
            ' written together.
            clsDbTools.UpdateDbTable(dsDocumentsList, Nothing)
            clsDbTools.UpdateDbTable(dsDocumentsDataList, Nothing)
            clsDbTools.UpdateDbChanges()
            FillList2()
        Catch ex As GrxCAD.Runtime.Exception
            MsgBox("DeleteDocument: " & Err.Description, MsgBoxStyle.SystemModal, txTitle)
        Finally
            Timer1.Start()
        End Try

    End Sub
    ''' <summary>
    ''' Opens frmNewLayout in edit mode for the layouts named in fPath, whose elements use the same
    ''' name@/path format; the drawing path comes from the first element only.
    ''' </summary>
    <STAThread()>
    Private Sub ChangeDocument(ByVal fPath() As String)
        Dim strLayouts() As String = {""}
        Dim strDocument As String = ""
        Dim strFirst As String
        strFirst = fPath(0)

        ' IndexOf > 0 requires a non-empty name before "@/". Otherwise strLayouts stays {""} and
        ' the check below skips the dialog.
        If strFirst.IndexOf("@/") > 0 Then
            strDocument = Mid(strFirst, strFirst.IndexOf("@/") + 3)
            Dim IntLayouts As Integer = fPath.Length - 1
            ReDim strLayouts(IntLayouts)
            For i As Integer = 0 To IntLayouts
                strLayouts(i) = Mid(fPath(i), 1, fPath(i).IndexOf("@/"))
            Next
        End If
        Try
            If strLayouts.Count > 0 And strLayouts(0) <> "" Then
                Dim frmNL As New frmNewLayout
                Dim cTran As New ANT_Trans.transLang
                ' The translator is initialised with the form so the form's texts are set before
                ' it is shown, and is then disposed.
                cTran.Init(Lang, frmNL, xmlpath)
                cTran.Dispose()

                frmNL.ModeNew = False
                frmNL.ActiveDwg = strDocument
                frmNL.LayoutName = strLayouts(0)
                frmNL.Layouts = strLayouts
                frmNL.dsOptions = clsDbTools.dsPluginData
                frmNL.dsFolderData = clsDbTools.dsFoldersData
                frmNL.dsFolders = clsDbTools.dsFolders
                frmNL.dsFoldersAddress = clsDbTools.dsFoldersAddrAllocation
                frmNL.dsFiles = clsDbTools.dsFiles
                frmNL.dsDocuments = dsDocumentsList
                Dim intAddress As Integer = clsDbTools.SearchDocumentId(strFirst)
                frmNL.dsDocumentsData = dsDocumentsDataList
                frmNL.DbTools = clsDbTools

                ' ModeMulti tells the form that more than one layout is being edited.
                If strLayouts.Count > 1 Then frmNL.ModeMulti = True

                frmNL.TopMost = True
                frmNL.ShowDialog()
                frmNL.Dispose()
                ' After the modal dialog closes, edits made through the shared DataSets are saved.
                ' The note table names are passed along with the documents data update.
                clsDbTools.UpdateDbTable(dsDocumentsList, Nothing)
                Dim strTables() As String _
                    = {"tbFoldersNotes", "tbFilesNotes", "tbDocumentsNotes"}
                clsDbTools.UpdateDbTable(dsDocumentsDataList, strTables)
                clsDbTools.UpdateDbChanges()
                FillList2()
            End If

        Catch ex As GrxCAD.Runtime.Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txTitle)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the note dialog for the first selected item only. With nothing selected it shows
    ''' txNoSelected and exits, and Finally still restarts the timer.
    ''' </summary>
    <STAThread()>
    Private Sub List2NewNote()
        Dim frm As New frmAddNote
        Dim intT As Integer = 1

        Try
            Timer1.Stop()
            If ListView2.SelectedItems.Count = 0 Then
                MsgBox(txNoSelected, MsgBoxStyle.SystemModal, txTitle)
                Exit Sub
            End If
            Dim strTag As String = CStr(ListView2.SelectedItems(0).Tag)
            ' Substring is 0-based, so +2 skips "@/" and gives the same path that Mid(..., IndexOf
            ' + 3) yields in the other methods.
            Dim strAddress As String = strTag.Substring(strTag.IndexOf("@/") + 2)
            Dim strName As String = ListView2.SelectedItems(0).Text
            clsDbTools.GetDataset("tbDocumentsNotes", clsDbTools.dsDocumentsNotes)

            frm.IndexT = intT
            frm.clsDbTools = clsDbTools
            frm.ActiveI = strTag
            frm.Lv = ListView2

            frm.dsDocuments = clsDbTools.dsDocuments
            frm.dsOptions = clsDbTools.dsPluginData
            frm.ShowDialog()
            frm.Dispose()
            FillList2()
        Catch ex As GrxCAD.Runtime.Exception
        Finally
            Timer1.Start()
        End Try
    End Sub
    Private Sub ComboBox1_DropDown(ByVal sender As Object, _
     ByVal e As System.EventArgs) Handles ComboBox1.DropDown
        ' While the drop-down is open and psLayout.Dock is not 0, KeepFocus is set; it is cleared
        ' again when the drop-down closes.
        If Not psLayout.Dock.Equals(0) Then psLayout.KeepFocus = True
    End Sub

    Private Sub ComboBox1_DropDownClosed(ByVal sender As Object, _
     ByVal e As System.EventArgs) Handles ComboBox1.DropDownClosed
        If Not psLayout.Dock.Equals(0) Then psLayout.KeepFocus = False
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, _
   ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Selection changes raised during the first load or while the combo is being refilled are
        ' ignored, so no list rebuild or settings save happens for them.
        If FirstLoad = True Then Exit Sub
        If ReloadCombo = True Then Exit Sub
        Try
            Timer1.Stop()
            FillList2()
            SaveSettings()
        Catch ex As GrxCAD.Runtime.Exception
        Finally
            Timer1.Start()
        End Try

    End Sub
    ''' <summary>
    ''' Both reload buttons share this handler, and DbDrawingReload runs with the timer stopped.
    ''' </summary>
    Private Sub ToolStripButtonReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonReload.Click, ToolStripButtonReload2.Click
        Try
            Timer1.Stop()
            DbDrawingReload()
        Catch ex As GrxCAD.Runtime.Exception
        Finally
            Timer1.Start()
        End Try
    End Sub
    Private Sub ToolStripButtonCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonCopy.Click, ToolStripMenuItemCopy.Click
        Try
            Timer1.Stop()
            If ListView2.SelectedItems.Count > 0 Then
                Dim strFiles As String = ""
                ' All tags are collected before any copy, so the loop works from a fixed snapshot
                ' of the selection.
                Dim strArray As New ArrayList
                For Each lsItem As ListViewItem In ListView2.SelectedItems
                    Dim strTag As String
                    strTag = lsItem.Tag
                    strArray.Add(strTag)
                Next

                For i As Integer = 0 To strArray.Count - 1
                    Dim strTag As String = CStr(strArray.Item(i))
                    Dim strDocument As String = Mid(strTag, 1, strTag.IndexOf("@/"))
                    Dim strFolderAddress As String = Mid(strTag, strTag.IndexOf("@/") + 3)
                    '*** Load this subfolder ID
                    Dim rsFolder() As DataRow = clsDbTools.dsFiles.Tables(0).Select("Location like '" & Replace(strFolderAddress, "'", "''") & "'")
                    Dim intIdFolder As Integer = 0
                    If rsFolder.Count > 0 Then intIdFolder = rsFolder(0)("Id")

                    ' CopyLayout runs only when the layout has a matching document row under its
                    ' folder. A failing copy is skipped and the loop continues.
                    Dim rsDocs() As DataRow = dsDocumentsList.Tables(0).Select("MemberOf=" & intIdFolder & " and Item like '" & Replace(strDocument, "'", "''") & "'")
                    If rsDocs.Count > 0 Then
                        Try
                            CopyLayout(strFolderAddress, strDocument)

                        Catch ex As GrxCAD.Runtime.Exception
                        End Try
                    End If
                Next
                clsDbTools.UpdateDbTable(dsDocumentsList, Nothing)
                clsDbTools.UpdateDbChanges()

            End If
        Catch ex As GrxCAD.Runtime.Exception
        Finally
            ' FillList2 sits in Finally so the list is rebuilt even when a GrxCAD exception ends
            ' the copy early.
            FillList2()
            Timer1.Start()
        End Try
    End Sub


End Class
