' Handles the layout list (ListView2) of the clsLayouts control: deleting, editing, annotating and
' copying layout records, plus combo and reload toolbar events. Each list item's Tag holds a
' layout name and a drawing path joined by "@/". The code splits the Tag, finds the drawing's row
' in clsDbTools.dsFiles, and matches that row's Id to MemberOf in dsDocumentsList. Changes to
' these shared datasets are written back through clsDbTools.UpdateDbTable and UpdateDbChanges, and
' FillList2 then rebuilds the list. Most handlers pause Timer1 while they run and restart it in a
' Finally block.
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Customization
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Windows
Imports DbMgd = ZwSoft.ZwCAD.DatabaseServices
Imports CadEd = ZwSoft.ZwCAD.ApplicationServices.Application
Imports System.IO
Imports System.Data.OleDb
Imports System.IO.Directory
Imports ANT_Trans
Imports System.ComponentModel
Imports System.Windows
Imports ZwManaged.Core
Imports Dornerio

Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Removes the document records for every selected layout. When the user answers Yes it also
    ''' deletes the layout from the drawing in ZWCAD; No removes only the records.
    ''' </summary>
    Private Sub DeleteList2Item()
        Dim lvItem As ListViewItem
        Dim xPath, xNameFolder, Path, xLayout As String
        Dim tmpMemberOf As Integer
        Dim drXfolder() As DataRow
        Dim drXFtemp() As DataRow
        Dim tmpFileId As Long
        Dim drIfiles() As DataRow
        Dim drIFiletemp() As DataRow
        Dim result As MsgBoxResult
        Try
            xNameFolder = ""
            Timer1.Stop()
            result = MsgBox(txDeleteAllDocuments, MsgBoxStyle.SystemModal + MsgBoxStyle.YesNoCancel, txTitle)
            ' Cancel leaves at once, and the Finally block still restarts Timer1.
            If result = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            For Each lvItem In ListView2.SelectedItems
                Path = lvItem.Tag
                ' Mid is 1-based while IndexOf is 0-based. For "A1@/C:\d.dwg", IndexOf gives 2, so
                ' Mid(Path,1,2) is "A1" and Mid(Path,5) is "C:\d.dwg", which skips both separator
                ' characters.
                xLayout = Mid(Path, 1, Path.IndexOf("@/"))
                xNameFolder = Mid(Path, Path.IndexOf("@/") + 3)
                ' Single quotes are doubled so that a path containing ' stays a valid filter
                ' literal.
                drXfolder = clsDbTools.dsFiles.Tables(0).Select("Location = '" & xNameFolder.Replace("'", "''") & "'")
                tmpMemberOf = 0
                ' If the drawing has no row, MemberOf 0 is used, which then matches only documents
                ' filed under Id 0.
                If drXfolder.Count > 0 Then tmpMemberOf = drXfolder(0)("Id") 'find folder Id
                Try
                    drIfiles = dsDocumentsList.Tables(0).Select("MemberOf=" & tmpMemberOf & " and Item like '" & xLayout.Replace("'", "''") & "'")
                    If drIfiles.Count > 0 Then 'find file Id
                        tmpFileId = drIfiles(0)("Id")
                        ' Child rows are marked deleted before the document row: first the data
                        ' rows keyed by IDF, then the notes. Any failure in this block is
                        ' swallowed, and the loop still goes on to the CAD step.
                        drIFiletemp = dsDocumentsDataList.Tables(0).Select("IDF=" & tmpFileId)
                        If drIFiletemp.Count > 0 Then
                            For i As Integer = 0 To drIFiletemp.Count - 1
                                drIFiletemp(i).Delete()
                            Next
                        End If
                        ' The notes dataset is refilled with only this file's notes before those
                        ' rows are marked deleted.
                        clsDbTools.GetDataset("tbDocumentsNotes", clsDbTools.dsDocumentsNotes, "IDF=" & tmpFileId)
                        Dim drNotestemp() As DataRow = clsDbTools.dsDocumentsNotes.Tables(0).Select("IDF=" & tmpFileId)
                        If drNotestemp.Count > 0 Then
                            For i As Integer = 0 To drNotestemp.Count - 1
                                drNotestemp(i).Delete()
                            Next
                        End If
                        ' Only the first matching document row is removed, even if the LIKE
                        ' pattern matches more than one.
                        drIfiles(0).Delete()
                    End If
                Catch ex As Exception
                End Try
                If result = MsgBoxResult.Yes Then '' delete all layouts in acad 
                    Try
                        ' The drawing is reused if it is already open, otherwise it is opened.
                        ' Either way it is expected to be the active document read on the next
                        ' line.
                        Common.AcDoc = CheckZcadDocument(xNameFolder)
                        If Common.AcDoc Is Nothing Then
                            Acad.Documents.Open(xNameFolder)
                        Else
                            Common.AcDoc.Activate()
                        End If
                        Dim ldb As ZWCAD.ZcadDocument = Acad.ActiveDocument
                        Dim layoutToRem As ZWCAD.ZcadLayout = Nothing
                        ' The layout is fetched only when IsLayoutExist returns True; otherwise
                        ' layoutToRem stays Nothing and nothing is deleted.
                        If basCADComDotNET.IsLayoutExist(xLayout) Then
                            layoutToRem = ldb.Layouts.Item(xLayout)
                        End If
                        If Not IsNothing(layoutToRem) Then
                            layoutToRem.Delete()
                        End If
                    Catch ex As Exception
                        ' A CAD failure is reported for that layout only and does not stop the
                        ' remaining items.
                        MsgBox("DeleteDocument: " & xLayout & " - " & ex.Message, MsgBoxStyle.SystemModal, txTitle)
                    End Try
                End If
            Next
            ' Deletions are saved in one batch after the loop, and then the list is rebuilt from
            ' the datasets.
            clsDbTools.UpdateDbTable(dsDocumentsList, Nothing)
            clsDbTools.UpdateDbTable(dsDocumentsDataList, Nothing)
            clsDbTools.UpdateDbChanges()
            FillList2()
        Catch Ex As Exception
            MsgBox("DeleteDocument: " & Err.Description, MsgBoxStyle.SystemModal, txTitle)
        Finally
            Timer1.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmNewLayout in edit mode for one or more layouts of the same drawing, then saves the
    ''' datasets and refreshes the list. Each entry of fPath is "layout@/drawing", but the drawing
    ''' path is taken from the first entry only.
    ''' </summary>
    <STAThread()>
    Private Sub ChangeDocument(ByVal fPath() As String)
        Dim xNameFolder() As String = {""}
        Dim xNameFolder2 As String = ""
        Dim LmDB As String = fPath(0)
        Dim ifolder, xfolder, i As Integer
        Dim File_Columns_Name(), Data_Columns_Name() As String
        ' Without a separator after position 0, xNameFolder stays {""} and the form is never
        ' shown.
        If LmDB.IndexOf("@/") > 0 Then
            xNameFolder2 = Mid(LmDB, LmDB.IndexOf("@/") + 3)
            ifolder = fPath.Length - 1
            ReDim xNameFolder(ifolder)
            ' Each entry keeps only its layout name, which is the text before "@/".
            For xfolder = 0 To ifolder
                xNameFolder(xfolder) = Mid(fPath(xfolder), 1, fPath(xfolder).IndexOf("@/"))
            Next xfolder
        End If

        Try

            If xNameFolder.Count > 0 And xNameFolder(0) <> "" Then
                Dim locfrmChangeFile As New frmNewLayout
                Dim ltxtLayoutEnumTranslator As New transLang
                ' The translator applies the language texts to the form and is disposed straight
                ' away, before the form is shown.
                ltxtLayoutEnumTranslator.Init(Lang, locfrmChangeFile, xmlpath)
                ltxtLayoutEnumTranslator.Dispose()
                locfrmChangeFile.ModeNew = False
                locfrmChangeFile.ActiveDwg = xNameFolder2
                locfrmChangeFile.LayoutName = xNameFolder(0)
                locfrmChangeFile.Layouts = xNameFolder
                locfrmChangeFile.dsOptions = clsDbTools.dsPluginData
                locfrmChangeFile.dsFolderData = clsDbTools.dsFoldersData
                locfrmChangeFile.dsFolders = clsDbTools.dsFolders
                locfrmChangeFile.dsFoldersAddress = clsDbTools.dsFoldersAddrAllocation
                locfrmChangeFile.dsFiles = clsDbTools.dsFiles
                locfrmChangeFile.dsDocuments = dsDocumentsList
                Dim file_Id As Integer = clsDbTools.SearchDocumentId(LmDB)
                locfrmChangeFile.dsDocumentsData = dsDocumentsDataList
                locfrmChangeFile.DbTools = clsDbTools
                ' Choosing several layouts switches the form to multi-layout editing, while
                ' LayoutName still holds the first one.
                If xNameFolder.Count > 1 Then
                    locfrmChangeFile.ModeMulti = True
                End If

                locfrmChangeFile.TopMost = True
                locfrmChangeFile.ShowDialog()
                locfrmChangeFile.Dispose()
                ' After the dialog closes, documents and their data are saved. The data update
                ' receives the names of the three notes tables, and UpdateDbChanges then commits.
                clsDbTools.UpdateDbTable(dsDocumentsList, Nothing)
                File_Columns_Name = New String() {"tbFoldersNotes", "tbFilesNotes", "tbDocumentsNotes"}
                clsDbTools.UpdateDbTable(dsDocumentsDataList, File_Columns_Name)
                clsDbTools.UpdateDbChanges()
                FillList2()
            Else
            End If
        Catch Ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txTitle)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Opens frmAddNote for the first selected layout. The form receives that item's full Tag
    ''' string and the ListView2 control itself, and the list is refilled afterwards.
    ''' </summary>
    <STAThread()>
    Private Sub List2NewNote()
        Dim locfrmAddNote As New frmAddNote
        'Load File Notes Data
        Dim index As Integer = 1
        ' Takes Current Folder and Layer in selected items and Open Add Note function
        Try
            Timer1.Stop()
            If ListView2.SelectedItems.Count = 0 Then
                MsgBox(txNoSelected, MsgBoxStyle.SystemModal, txTitle)
                Exit Sub
            End If
            Dim xNameTablet As String
            Dim LvPath As String = ListView2.SelectedItems.Item(0).Tag
            xNameTablet = (LvPath.Substring(LvPath.IndexOf("@/") + 2))
            Dim xNameLay As String = ListView2.SelectedItems.Item(0).Text
            ' Unlike the delete path, this loads every note rather than just one file's notes.
            clsDbTools.GetDataset("tbDocumentsNotes", clsDbTools.dsDocumentsNotes)
            locfrmAddNote.IndexT = index
            locfrmAddNote.clsDbTools = clsDbTools
            locfrmAddNote.ActiveI = LvPath
            locfrmAddNote.Lv = ListView2
            locfrmAddNote.dsDocuments = clsDbTools.dsDocuments
            locfrmAddNote.dsOptions = clsDbTools.dsPluginData
            locfrmAddNote.ShowDialog()
            locfrmAddNote.Dispose()
            FillList2()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txTitle)
        Finally
            Timer1.Start()
        End Try
    End Sub

    ''' <summary>
    ''' While the drop-down is open on a docked palette, KeepFocus is set, and DropDownClosed clears
    ''' it again. A palette with DockSides.None is left alone.
    ''' </summary>
    Private Sub ComboBox1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDown
        If Not psLayout.Dock.Equals(DockSides.None) Then psLayout.KeepFocus = True
    End Sub

    Private Sub ComboBox1_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDownClosed
        If Not psLayout.Dock.Equals(DockSides.None) Then psLayout.KeepFocus = False
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The list is refilled and settings saved only when neither FirstLoad nor ReloadCombo is
        ' set. Errors are ignored, and Timer1 restarts regardless.
        If Not FirstLoad And Not ReloadCombo Then
            Try
                Timer1.Stop()
                FillList2()
                Me.SaveSettings()
            Catch Ex As Exception
            Finally
                Timer1.Start()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shared by both reload buttons; any error from DbDrawingReload is ignored.
    ''' </summary>
    Private Sub ToolStripButtonReload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonReload.Click, ToolStripButtonReload2.Click
        Try
            Timer1.Stop()
            Me.DbDrawingReload()
        Catch Ex As Exception
        Finally
            Timer1.Start()
        End Try

    End Sub

    ''' <summary>
    ''' Copies each selected layout that has a document record via CopyLayout, then saves the
    ''' document list. Tags are gathered into tmpList first, so the loop works from a fixed copy of
    ''' the selection.
    ''' </summary>
    Private Sub ToolStripButtonCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonCopy.Click, ToolStripMenuItemCopy.Click
        Try
            Timer1.Stop()
            If ListView2.SelectedItems.Count > 0 Then
                Dim lvItem As ListViewItem
                Dim xNameFolder = ""
                Dim tmpList As New ArrayList, tmp As String
                For Each lvItem In ListView2.SelectedItems
                    tmp = lvItem.Tag
                    tmpList.Add(tmp)
                Next
                Dim aPath, xLayoutName As String
                Dim tmpMemberOf As Integer
                Dim drXfolder() As DataRow
                Dim drXFtemp() As DataRow
                For i As Integer = 0 To tmpList.Count - 1
                    aPath = tmpList.Item(i)
                    xLayoutName = Mid(aPath, 1, aPath.IndexOf("@/"))
                    xNameFolder = Mid(aPath, aPath.IndexOf("@/") + 3)
                    drXfolder = clsDbTools.dsFiles.Tables(0).Select("Location = '" & xNameFolder.Replace("'", "''") & "'")
                    tmpMemberOf = 0
                    If drXfolder.Count > 0 Then tmpMemberOf = drXfolder(0)("Id") 'find folder Id
                    drXFtemp = dsDocumentsList.Tables(0).Select("MemberOf=" & tmpMemberOf & " and Item like '" & xLayoutName.Replace("'", "''") & "'")
                    ' Layouts without a matching record are skipped, and a failed copy is ignored
                    ' so the rest still run.
                    If drXFtemp.Count > 0 Then
                        Try
                            CopyLayout(xNameFolder, xLayoutName)
                        Catch ex As Exception
                        End Try
                    End If
                Next
                clsDbTools.UpdateDbTable(dsDocumentsList, Nothing)
                clsDbTools.UpdateDbChanges()
            End If
        Catch Ex As Exception

        Finally
            ' The list is rebuilt and Timer1 restarted even when nothing was selected or an error
            ' occurred.
            FillList2()
            Timer1.Start()
        End Try
    End Sub

End Class
