' Fills the two list views of a ZWCAD-hosted user control from the active drawing and from a
' database reached through the late-bound clsDbTools object. FillList2 does the main refresh on
' the UI thread. It pauses Timer1 and finds the current drawing's file record and folder. It then
' loads document rows for either the whole folder or just this drawing, depending on ComboBox1,
' and lists them along with drawing layouts that have no document row. FillList1 writes the fixed
' drawing and project summary into ListView1, and FillList2 calls it only while that list is
' empty. ResetForm disables the menus and clears both lists.
Imports System.IO

Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Runtime

Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Held as Object, so every member call on it is late-bound and resolved at run time; being
    ''' Shared, one instance serves every clsLayouts control.
    ''' </summary>
    Public Shared clsDbTools As Object

    Private Sub FillList2()
        ' When called from a non-UI thread, the same method is re-run synchronously on the
        ' control's thread through Invoke, so all list and timer work below happens on the UI
        ' thread.
        If InvokeRequired Then
            Dim d As New DelgFillList(AddressOf FillList2)
            Me.Invoke(d)
        Else
            Try
                ' Timer1 is paused for the refresh; the Finally block restarts it and closes
                ' BeginUpdate on every exit, including the early Exit Sub returns below.
                Timer1.Stop()
                ListView2.BeginUpdate()
                ListView2.Items.Clear()
                If MyDoc Is Nothing Then Exit Sub
                ListView2.Enabled = True
                clsDbTools.UpdateDbChanges()

                ' ListView1 is filled only while it is empty, so its summary rows are not rebuilt
                ' on later refreshes.
                If ListView1.Items.Count = 0 Then
                    FillList1()
                End If

                If MyDwg = "" Then
                    Exit Sub
                End If

                Dim iCurrFileId As Integer = SearchFileId(MyDwg)
                If iCurrFileId = 0 Then
                End If

                Dim iParentIds As New ArrayList
                Dim fFile As New System.IO.FileInfo(MyDwg)
                Dim DwgPath As String = fFile.DirectoryName

                Dim DwgParent As String = clsDbTools.SearchParent(MyDwg)

                Dim dsFiles As New DataSet("dsFiles")

                ' A parent ending in a backslash is treated as a folder path and looked up with
                ' SearchFolderNo; any other value goes through SearchParentNo. The resulting
                ' FolderId then filters tbFiles.
                If DwgParent.LastIndexOf("\") = DwgParent.Length - 1 Then
                    FolderId = clsDbTools.SearchFolderNo(DwgParent)
                Else
                    FolderId = clsDbTools.SearchParentNo(DwgParent)
                End If

                clsDbTools.GetDataset("tbFiles", dsFiles, "MemberOf=" & FolderId)

                ' Index 0 lists documents of every file in the folder; any other selection lists
                ' only the current drawing. The fallback to iCurrFileId keeps iParentIds
                ' non-empty, so the filter built below always has at least one term.
                If ComboBox1.SelectedIndex = 0 Then
                    'get dwglist from parent folder
                    Dim rDwgsList() As DataRow = dsFiles.Tables(0).Select("MemberOf=" & FolderId)
                    If rDwgsList.Count > 0 Then
                        For i As Integer = 0 To rDwgsList.Count - 1
                            iParentIds.Add(rDwgsList(i)("Id"))
                        Next
                    Else
                        iParentIds.Add(iCurrFileId)
                    End If
                Else
                    iParentIds.Add(iCurrFileId)
                End If

                'get usage dwglist and documentslist from the table by conditions
                Dim sWhereUsage As String = ""

                ' The file Ids are joined into one filter, e.g. Ids 3 and 7 give "MemberOf=3 OR
                ' MemberOf=7".
                For j As Integer = 0 To iParentIds.Count - 1
                    If j > 0 Then
                        sWhereUsage += " OR "
                    End If
                    Dim i As Integer = CInt(iParentIds(j))
                    sWhereUsage += "MemberOf=" & i.ToString
                Next

                clsDbTools.GetDataset("tbUsage", clsDbTools.dsUsage)

                clsDbTools.GetDataset("tbDocuments", dsDocumentsList, sWhereUsage)

                ' Loading with IDF=0 only when no table exists yet gives dsDocumentsDataList a
                ' table, so the Tables(0).Select calls later do not fail when there are no
                ' document rows.
                If dsDocumentsDataList.Tables.Count = 0 Then
                    clsDbTools.GetDataset("tbDocumentsData", dsDocumentsDataList, "IDF=0")
                End If

                Dim fEmphasizeFont As New Font(ListView1.Font, Drawing.FontStyle.Bold)

                ' Starts with every layout name of the drawing; names matched by a document row of
                ' the current file are removed below, and those left over are appended as extra
                ' items after the document rows.
                Dim aFrozen As New ArrayList

                For j As Integer = 0 To MyDoc.Layouts.Count - 1
                    Dim nameFrozen As String = MyDoc.Layouts.Item(j).Name
                    aFrozen.Add(nameFrozen)
                Next

                Dim sCurrLayout As String = MyDoc.ActiveLayout.Name
                Dim sCurrLocation As String = ""

                ' The location used in the Tag of leftover layout items comes from the file
                ' record, else from the document's full name, else from its plain name when the
                ' full name is empty.
                Dim rowsCurrFile() As DataRow = dsFiles.Tables(0).Select("Id=" & iCurrFileId)
                If rowsCurrFile.Count > 0 Then
                    sCurrLocation = CStr(rowsCurrFile(0).Item("Location"))
                Else
                    If MyDoc.FullName <> "" Then
                        sCurrLocation = MyDoc.FullName
                    Else
                        sCurrLocation = MyDoc.Name
                    End If
                End If

                Dim lviHit As ListViewItem = Nothing

                Dim iMaxCount As Integer = dsDocumentsList.Tables(0).Rows.Count
                Dim rowDoc As DataRow

                'Read the table
                If iMaxCount > 0 Then
                    ' All document Ids are joined into one filter, e.g. Ids 12 and 15 give "IDF=12
                    ' OR IDF=15", so the data rows are fetched in a single GetDataset call rather
                    ' than one per document.
                    Dim sWhereData As String = ""
                    For i As Integer = 0 To iMaxCount - 1
                        rowDoc = dsDocumentsList.Tables(0).Rows(i)
                        If i > 0 Then
                            sWhereData += " OR "
                        End If
                        Dim y As Integer = CInt(rowDoc.Item("Id"))
                        sWhereData += "IDF=" & y.ToString
                    Next

                    clsDbTools.GetDataset("tbDocumentsData", dsDocumentsDataList, sWhereData)

                    For i As Integer = 0 To iMaxCount - 1
                        rowDoc = dsDocumentsList.Tables(0).Rows(i)
                        Dim IDF As Integer = CInt(rowDoc.Item("MemberOf"))
                        Dim ID As Integer = CInt(rowDoc.Item("Id"))

                        ' Only document rows whose MemberOf is in the chosen file set become
                        ' items.
                        If iParentIds.Contains(IDF) Then

                            ' A ZWCAD exception while building a row skips that row only; the
                            ' remaining documents are still listed.
                            While True
                                ' The While loop runs at most once: Exit While leaves it both
                                ' after the item is added and in the Catch.
                                Try
                                    Dim sLocation As String = ""
                                    Dim rowsFile() As DataRow = dsFiles.Tables(0).Select("Id=" & IDF)
                                    If rowsFile.Count > 0 Then
                                        sLocation = CStr(rowsFile(0).Item("Location"))
                                    End If

                                    Dim lvi As New ListViewItem
                                    lvi.ImageIndex = 3

                                    ' Documents of the current drawing get the same AliceBlue tint
                                    ' as the leftover layout items.
                                    If iCurrFileId = IDF Then
                                        lvi.BackColor = Color.AliceBlue
                                    End If

                                    If Not IsDBNull(rowDoc("Item")) Then
                                        Dim sDocName As String = CStr(rowDoc.Item("Item"))
                                        lvi.Text = sDocName

                                        ' For the current drawing, a document whose name is a
                                        ' layout (case-sensitive match in aFrozen) consumes that
                                        ' layout. A document with no such layout gets image 7, the
                                        ' missing tooltip and gray text. Documents of other files
                                        ' are never compared with layouts.
                                        If aFrozen.Contains(sDocName) And iCurrFileId = IDF Then
                                            aFrozen.Remove(sDocName)
                                        ElseIf Not aFrozen.Contains(sDocName) And iCurrFileId = IDF Then
                                            lvi.ImageIndex = 7
                                            lvi.ToolTipText = txDocMissed
                                            lvi.ForeColor = Color.Gray
                                        End If

                                        ' The active layout is matched case-insensitively; the
                                        ' matching item becomes lviHit and is scrolled into view
                                        ' after sorting.
                                        If sCurrLayout.ToLower = sDocName.ToLower And iCurrFileId = IDF Then
                                            lvi.ImageIndex = 2
                                            lviHit = lvi
                                        End If
                                    Else
                                        lvi.Text = ""
                                    End If

                                    ' Tag holds the document name and the file location joined as
                                    ' "Name@/Location"; leftover layout items use the same form.
                                    lvi.Tag = rowDoc.Item("Item") & "@/" & sLocation

                                    ' Subitems follow a fixed column order: Idx, Usr, three dates
                                    ' as dd.MM.yyyy, the ValChar of data rows with ValNumber 5, 6
                                    ' and 9, Id, and last MemberOf. Null fields become empty
                                    ' strings so the columns stay aligned.
                                    If Not IsDBNull(rowDoc("Idx")) Then
                                        lvi.SubItems.Add(rowDoc("Idx"))
                                    Else
                                        lvi.SubItems.Add("")
                                    End If

                                    If Not IsDBNull(rowDoc("Usr")) Then
                                        lvi.SubItems.Add(rowDoc("Usr"))
                                    Else
                                        lvi.SubItems.Add("")
                                    End If

                                    If Not IsDBNull(rowDoc("ChangeDate")) Then
                                        lvi.SubItems.Add(Format(rowDoc("ChangeDate"), "dd.MM.yyyy"))
                                    Else
                                        lvi.SubItems.Add("")
                                    End If
                                    If Not IsDBNull(rowDoc("CreateDate")) Then
                                        lvi.SubItems.Add(Format(rowDoc("CreateDate"), "dd.MM.yyyy"))
                                    Else
                                        lvi.SubItems.Add("")
                                    End If
                                    If Not IsDBNull(rowDoc("CloseDate")) Then
                                        lvi.SubItems.Add(Format(rowDoc("CloseDate"), "dd.MM.yyyy"))
                                    Else
                                        lvi.SubItems.Add("")
                                    End If

                                    ' Only the first matching data row for each ValNumber is
                                    ' shown.
                                    Dim rowsData() As DataRow = dsDocumentsDataList.Tables(0).Select("IDF=" & ID & " and ValNumber=5")
                                    If rowsData.Count > 0 Then
                                        lvi.SubItems.Add(rowsData(0)("ValChar"))
                                    Else
                                        lvi.SubItems.Add("")
                                    End If

                                    rowsData = dsDocumentsDataList.Tables(0).Select("IDF=" & ID & " and ValNumber=6")
                                    If rowsData.Count > 0 Then
                                        lvi.SubItems.Add(rowsData(0)("ValChar"))
                                    Else
                                        lvi.SubItems.Add("")
                                    End If

                                    rowsData = dsDocumentsDataList.Tables(0).Select("IDF=" & ID & " and ValNumber=9")
                                    If rowsData.Count > 0 Then
                                        lvi.SubItems.Add(rowsData(0)("ValChar"))
                                    Else
                                        lvi.SubItems.Add("")
                                    End If

                                    If Not IsDBNull(rowDoc("Id")) Then
                                        lvi.SubItems.Add(rowDoc("Id"))
                                    Else
                                        lvi.SubItems.Add("")
                                    End If

                                    ' The remark becomes the tooltip, or an empty string when Remark
                                    ' is null; the missing-document tooltip set above is kept.
                                    If lvi.ToolTipText <> txDocMissed Then
                                        If Not IsDBNull(rowDoc("Remark")) Then
                                            lvi.ToolTipText = CStr(rowDoc("Remark"))
                                        Else
                                            lvi.ToolTipText = ""
                                        End If
                                    End If

                                    lvi.SubItems.Add(CStr(IDF))
                                    ListView2.Items.Add(lvi)
                                    Exit While
                                Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                                    Exit While
                                End Try
                            End While
                        End If
                    Next
                End If

                ' Remaining names are layouts with no matching document row. They are added
                ' checked, in dark red, with no image unless one is the active layout. "model" in
                ' any letter case is shown as txModelspace, while the Tag keeps the raw name.
                For k As Integer = 0 To aFrozen.Count - 1
                    Dim lvi As New ListViewItem
                    lvi.BackColor = Color.AliceBlue
                    lvi.ForeColor = Color.DarkRed
                    lvi.Checked = True
                    If aFrozen(k).ToString.ToLower = "model" Then
                        lvi.Text = txModelspace
                    Else
                        lvi.Text = aFrozen(k)
                    End If
                    lvi.Tag = aFrozen(k) & "@/" & sCurrLocation
                    lvi.ImageIndex = -1
                    ListView2.Items.Add(lvi)
                    If sCurrLayout.ToLower = aFrozen(k).ToString.ToLower Then
                        lvi.ImageIndex = 2
                        lviHit = lvi
                    End If
                Next

                ListView2.ShowItemToolTips = True
                ' Removing before adding keeps repeated refreshes from attaching the same
                ' ColumnClick handler more than once.
                RemoveHandler ListView2.ColumnClick, AddressOf listView1_ColumnClick
                AddHandler ListView2.ColumnClick, AddressOf listView1_ColumnClick

                ' Sorting happens before EnsureVisible so the scroll targets the item's final
                ' position.
                Call listView1_Sort(0, True)

                If Not lviHit Is Nothing Then
                    lviHit.EnsureVisible()
                End If

                ' The newly loaded datasets are handed to clsDbTools only when the refresh gets
                ' this far; early exits and caught exceptions leave its previous datasets in
                ' place.
                clsDbTools.dsDocuments = dsDocumentsList
                clsDbTools.dsDocumentsData = dsDocumentsDataList
            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                ' A ZWCAD exception outside the per-row block abandons the rest of the refresh, so
                ' ListView2 may be left partly filled.
                Exit Sub
            Finally
                ListView2.EndUpdate()
                Timer1.Start()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes six label/value rows describing the current drawing and project, with the first row
    ''' in bold. The file name comes from MyDwg, or from the document name when MyDwg is empty. When
    ''' no document is open, the list is left cleared and empty.
    ''' </summary>
    Private Sub FillList1()
        ListView1.Items.Clear()
        ListView1.Enabled = True

        Dim sDwgName As String = ""
        Dim lvi As ListViewItem
        Dim fEmphasizeFont As Font

        If MyDoc Is Nothing Then
            Exit Sub
        End If

        If MyDwg <> "" Then
            Dim fFile As New System.IO.FileInfo(MyDwg)
            sDwgName = fFile.Name
        Else
            sDwgName = MyDoc.Name
        End If

        lvi = New ListViewItem
        lvi.Text = txCurrentDwg
        lvi.SubItems.Add(sDwgName)
        fEmphasizeFont = New Font(lvi.Font, Drawing.FontStyle.Bold)
        lvi.Font = fEmphasizeFont
        ListView1.Items.Add(lvi)

        lvi = New ListViewItem
        lvi.Text = txPath
        lvi.SubItems.Add(MyDwg)
        ListView1.Items.Add(lvi)

        lvi = New ListViewItem
        lvi.Text = txPrjNo
        lvi.SubItems.Add(KommNo)
        ListView1.Items.Add(lvi)

        lvi = New ListViewItem
        lvi.Text = txPrjName
        lvi.SubItems.Add(ProjectName)
        ListView1.Items.Add(lvi)

        lvi = New ListViewItem
        lvi.Text = txArch
        lvi.SubItems.Add(Arch)
        ListView1.Items.Add(lvi)

        lvi = New ListViewItem
        lvi.Text = txBauh
        lvi.SubItems.Add(Bauh)
        ListView1.Items.Add(lvi)

    End Sub

    ''' <summary>
    ''' Disables the toolbar and both context menus and clears both lists; a ZWCAD exception simply
    ''' ends the reset early.
    ''' </summary>
    Private Sub ResetForm()
        Try
            ToolStrip1.Enabled = False
            ContextMenuStrip1.Enabled = False
            ContextMenuStrip2.Enabled = False
            ListView1.Items.Clear()
            ListView2.Items.Clear()
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Exit Sub
        End Try
    End Sub

End Class
