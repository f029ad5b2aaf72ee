' Copies a layout inside a drawing and records the copy in the plugin's database tables. The
' drawing is opened or activated in the CAD application, and a new layout named by
' basLayouts.GetNewLayoutName receives every entity and the plot settings of the source layout.
' The source layout's row in dsDocumentsList is then cloned with reset fields and saved. Next, the
' title block attributes in the new layout are rewritten and stored for the new row. The steps
' share clsDbTools' datasets, the basLayouts helper and Timer1.
Imports Profiler
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Windows
Imports ZwSoft.ZwCAD.EditorInput
Imports TELVOVANLib
Imports WW = System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Linq
Imports System.Xml.Linq

Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl

    <STAThread()>
    Private Sub CopyLayout(FullFilename As String, Document As String)
        ' The plugin dataset is used twice: as bas.dsOptions, and later searched by ID=valNumber
        ' to find the file row.
        Dim dsDwgData As DataSet = clsDbTools.dsPluginData
        ' The lookup key joins layout name and path, e.g. Document "A1" with path "a.dwg" gives
        ' "A1@/a.dwg".
        Dim iDwgid As Integer = clsDbTools.SearchDocumentId(Document & "@/" & FullFilename)
        Dim bas As New basLayouts
        bas.dsDocuments = dsDocumentsList
        ' Fills clsDbTools.dsDocumentsData with only the tbDocumentsData rows whose IDF matches
        ' that id, before bas receives it.
        clsDbTools.GetDataset("tbDocumentsData", clsDbTools.dsDocumentsData, "IDF=" & iDwgid)
        bas.dsDocumentsData = clsDbTools.dsDocumentsData
        bas.dsFiles = clsDbTools.dsFiles
        bas.dsFolderData = clsDbTools.dsFoldersData
        bas.dsFolders = clsDbTools.dsFolders
        bas.dsOptions = clsDbTools.dsPluginData

        Dim sMessage As String = ""
        Dim sInitials As String = ""

        Try
            ' The Finally block restarts the timer on every exit path, including the early Exit
            ' Sub and a caught exception, whose message is shown.
            Timer1.Stop()
            ' Initials stored under the current user's registry key win, and the upper-cased login
            ' name is the fallback. The result later fills attribute slot 10.
            sInitials = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\Plugins\Initials")
            If sInitials <> "" Then
                sMessage = sInitials
            Else
                sMessage = Environment.UserName.ToUpper()
            End If

            Dim DrawingNo As Integer = 0
            Dim iDrawingId As Integer
            ' iDrawingId is the MemberOf value that both row searches below filter on.
            iDrawingId = bas.GetDrawingId(FullFilename)

            ' An empty path stops here, before any document is opened or changed.
            If FullFilename = "" Then Exit Sub

            AcDoc = CheckZcadDocument(FullFilename)
            If AcDoc Is Nothing Then Acad.Documents.Open(FullFilename) Else AcDoc.Activate()

            ' The parent number is passed to GetNewLayoutName to build the copy's name.
            DrawingNo = clsDbTools.SearchParentNo(FullFilename)

            Dim cadDoc As ZWCAD.ZcadDocument = Me.Acad.ActiveDocument
            Dim cadLayout As ZWCAD.ZcadLayout


            Dim newLayout As ZWCAD.ZcadLayout
            Dim nLayout As String

            Dim objectIds() As ZWCAD.ZcadEntity
            Dim drFiles() As DataRow
            Dim i As Integer

            cadLayout = cadDoc.Layouts.Item(Document)
            If Not IsNothing(cadLayout) Then
                nLayout = bas.GetNewLayoutName(Document, DrawingNo)
                ' An empty name from GetNewLayoutName means no layout is created and nothing
                ' further happens.
                If nLayout <> "" Then
                    cadDoc.Layouts.Add(nLayout)

                    newLayout = cadDoc.Layouts.Item(nLayout)

                    objectIds = Nothing
                    ' Collects every entity of the source layout's block into an array and copies
                    ' them into the new layout's block. An empty layout skips the copy.
                    If cadLayout.Block.Count > 0 Then
                        ReDim objectIds(cadLayout.Block.Count - 1)
                        For i = 0 To cadLayout.Block.Count - 1
                            objectIds(i) = cadLayout.Block.Item(i)
                        Next
                        cadDoc.CopyObjects(objectIds, newLayout.Block)
                    End If

                    cadDoc.ActiveLayout = newLayout
                    ' Plot settings are copied by treating the source layout as its plot
                    ' configuration.
                    newLayout.CopyFrom(CType(cadLayout, ZWCAD.ZcadPlotConfiguration))
                    ' Finds the source layout's row. Single quotes are doubled for the filter
                    ' literal, so "O'Neil" becomes "O''Neil".
                    drFiles = dsDocumentsList.Tables(0).Select("Location like 'Layoutmanager' and MemberOf=" & iDrawingId & " and Item like '" & Replace(Document, "'", "''") & "'")
                    If drFiles.Count > 0 Then
                        Dim newLayoutRow As DataRow = dsDocumentsList.Tables(0).NewRow()
                        ' Columns are copied by position from the first match. Column 0 is left
                        ' unset, 2 gets the new name, 8 the user name and 9 today. Columns 10 and
                        ' 13 are set to DBNull, and a DBNull source value is left unset.
                        For i = 0 To dsDocumentsList.Tables(0).Columns.Count - 1
                            If i = 2 Then
                                newLayoutRow(i) = nLayout
                            Else
                                If i = 0 Then
                                    'do nothing
                                ElseIf i = 8 Then
                                    newLayoutRow(i) = Environment.UserName
                                ElseIf i = 9 Then
                                    newLayoutRow(i) = Today
                                ElseIf i = 10 Then
                                    newLayoutRow(i) = DBNull.Value
                                ElseIf i = 13 Then
                                    newLayoutRow(i) = DBNull.Value
                                Else
                                    If Not IsDBNull(drFiles(0).Item(i)) Then
                                        newLayoutRow(i) = drFiles(0).Item(i)
                                    End If
                                End If
                            End If
                        Next
                        Dim valNumber As Integer = newLayoutRow.Item("ValNumber")
                        ' For example, ValNumber 42 at millisecond 357 gives "x42357" as the input
                        ' to CreateUKey.
                        newLayoutRow.Item("ukey") = CreateUKey("x" & valNumber.ToString & Format(Now(), "fff"))
                        dsDocumentsList.Tables(0).Rows.Add(newLayoutRow)
                        ' The new row is written and committed here, so it stays in the database
                        ' even if the attribute steps below exit early or fail.
                        clsDbTools.UpdateDbTable(dsDocumentsList, Nothing)
                        clsDbTools.UpdateDbChanges()
                        Dim sDrawingNo As String = ""
                        Dim sFileName As String = ""
                        Dim sFileNameAttrib As String = ""
                        Dim tbAttributes As System.Array
                        Dim objAttributes As Object
                        Dim ix As Integer
                        Dim attrValue As String
                        Dim Blockreference As ZWCAD.ZcadBlockReference = Nothing
                        ' With a match, sFileName becomes e.g. "A-100.dwg  [42]", the key
                        ' ReadAttribAllocation expects. Without one, both names stay empty.
                        Dim drDocs() As DataRow = dsDwgData.Tables(0).Select("ID=" & valNumber)
                        If drDocs.Count > 0 Then
                            sFileNameAttrib = drDocs(0).Item("Item")
                            sFileName = sFileNameAttrib & "  [" & valNumber.ToString & "]"
                        End If
                        tbAttributes = bas.ReadAttribAllocation(sFileName)
                        ' Strips the last extension, so "A-100.dwg" becomes "A-100". A name
                        ' without a dot is used whole.
                        Dim iDot As Integer = sFileNameAttrib.LastIndexOf(".")
                        If iDot < 0 Then iDot = sFileNameAttrib.Length
                        sDrawingNo = Mid(sFileNameAttrib, 1, iDot)
                        ' The title block is the block reference named after the drawing number in
                        ' the new layout. If none is found, the sub ends with the row saved but no
                        ' attributes changed or stored.
                        Blockreference = bas.GetBlockByName(sDrawingNo, newLayout)
                        If Blockreference Is Nothing Then Exit Sub
                        objAttributes = Blockreference.GetAttributes()
                        ' Each attribute tag is compared with every entry of tbAttributes, and the
                        ' matching entry's index chooses the action. Index 4 gets the new layout
                        ' name, 10 the initials and 13 today's date as dd.MM.yyyy. Indices 11, 12,
                        ' 14, 15 and 27 are cleared, and other tags keep their text.
                        For ix = 0 To objAttributes.Length - 1
                            attrValue = objAttributes(ix).TagString
                            For j = 0 To tbAttributes.Length - 1
                                If Not IsNothing(tbAttributes(j)) Then
                                    If tbAttributes(j).ToString = attrValue Then
                                        If j = 4 Then
                                            objAttributes(ix).TextString = nLayout
                                        End If
                                        If j = 10 Then
                                            objAttributes(ix).TextString = sMessage
                                        End If
                                        If j = 11 Then
                                            objAttributes(ix).TextString = ""
                                        End If
                                        If j = 12 Then
                                            objAttributes(ix).TextString = ""
                                        End If
                                        If j = 13 Then
                                            objAttributes(ix).TextString = Format(Today, "dd.MM.yyyy")
                                        End If
                                        If j = 14 Then
                                            objAttributes(ix).TextString = ""
                                        End If
                                        If j = 15 Then
                                            objAttributes(ix).TextString = ""
                                        End If
                                        If j = 27 Then
                                            objAttributes(ix).TextString = ""
                                        End If
                                    End If
                                End If
                            Next
                        Next
                        Blockreference.GetAttributes()
                        ' Update redraws the block reference so the new attribute texts appear.
                        Blockreference.Update()

                        ' Searches again by the new layout's name to get the saved row's Id. Its
                        ' tbDocumentsData rows are then loaded, and the rewritten attributes are
                        ' stored against them.
                        drFiles = dsDocumentsList.Tables(0).Select("Location like 'Layoutmanager' and MemberOf=" & iDrawingId & " and Item like '" & Replace(nLayout, "'", "''") & "'")
                        If drFiles.Count > 0 Then
                            Dim lDocumentsId As Integer = drFiles(0).Item("Id")
                            clsDbTools.GetDataset("tbDocumentsData", bas.dsDocumentsData, "IDF=" & lDocumentsId)
                            bas.SaveAttributesToDb(tbAttributes, objAttributes, lDocumentsId, bas.dsDocumentsData)
                            clsDbTools.UpdateDbChanges()
                        End If
                    End If


                End If
            End If

        Catch ex As System.Exception
            ' Any error is only shown to the user. Database changes committed before it remain.
            WW.MessageBox.Show(ex.Message)
        Finally
            Timer1.Start()
        End Try

    End Sub

End Class
