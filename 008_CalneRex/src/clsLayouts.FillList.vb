' Fills the two list views of the layouts control from the open drawing and the database.
' FillList2 is the main path: it moves itself onto the UI thread and reads the file, document and
' document-data tables through the late-bound clsDbTools. It then lists one row per recorded
' layout, followed by the drawing's layouts that have no record. FillList1 fills the header list
' with the drawing name, path and project fields, and FillList2 calls it whenever that list is
' empty. ResetForm clears both lists and disables the toolbar and menus.
Imports GrxCAD.Runtime
Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Shared and typed as Object, so one instance serves every control of this class and each call
    ''' on it is resolved at run time; a member it lacks fails only when that call runs.
    ''' </summary>
    Public Shared clsDbTools As Object


    Private Sub FillList2()  ' ---------------------------------------------------------------FILL 2
        ' When called from another thread, the method runs itself again on the control's thread
        ' through Invoke and returns, because the list views may only be changed on the thread
        ' that created them.
        If InvokeRequired Then
            Dim d As New DelgFillList(AddressOf FillList2)
            Invoke(d)
            Exit Sub
        End If
        Try
            ' Timer1 is paused during the rebuild. The Finally block calls EndUpdate and restarts
            ' the timer, and it also runs on the early Exit Sub returns below.
            Timer1.Stop()
            ListView2.BeginUpdate()
            ListView2.Items.Clear()
            If MyDoc Is Nothing Then Exit Sub
            ListView2.Enabled = True
            clsDbTools.UpdateDbChanges()
            ' The header list is filled here only when it is empty, so later refreshes leave its
            ' values as they are.
            If ListView1.Items.Count = 0 Then Call FillList1()
            If MyDwg = "" Then Exit Sub
            Dim docId As Integer
            Dim activelayout As String
            Dim FullPath As String
            Dim IDs As ArrayList

            docId = SearchFileId(MyDwg)
            IDs = New ArrayList
            Dim fInfo As System.IO.FileInfo
            fInfo = New System.IO.FileInfo(MyDwg)
            Dim FPath As String
            FPath = fInfo.DirectoryName
            Dim CdwgName As String = clsDbTools.SearchParent(MyDwg)
            Dim dsDocs = New DataSet("dsFiles")
            ' A parent name ending in a backslash is looked up as a folder, any other name as a
            ' parent file. Either way, FolderId decides which tbFiles rows are loaded into dsDocs.
            If CdwgName.LastIndexOf("\") = CdwgName.Length - 1 Then
                FolderId = clsDbTools.SearchFolderNo(CdwgName)
            Else
                FolderId = clsDbTools.SearchParentNo(CdwgName)
            End If
            clsDbTools.GetDataset("tbFiles", dsDocs, "MemberOf=" & FolderId)
            Dim dRows() As DataRow
            ' With the first combo entry, records of every file in the same folder are listed. If
            ' that folder has no files, or another entry is chosen, only the current drawing's id
            ' is used.
            If ComboBox1.SelectedIndex = 0 Then
                dRows = dsDocs.Tables(0).Select("MemberOf=" & FolderId)
                If dRows.Count > 0 Then
                    For i = 0 To dRows.Count - 1
                        IDs.Add(dRows(i).Item("Id"))
                    Next
                Else
                    IDs.Add(docId)
                End If
            Else
                IDs.Add(docId)
            End If

            ' Joins the ids into one filter, e.g. ids 3 and 7 give "MemberOf=3 OR MemberOf=7".
            Dim chSel As String = ""
            For i = 0 To IDs.Count - 1
                Dim idw As Integer
                If i > 0 Then chSel += " OR "
                idw = IDs.Item(i)
                chSel = chSel & "MemberOf=" & idw.ToString
            Next
            clsDbTools.GetDataset("tbUsage", clsDbTools.dsUsage)
            clsDbTools.GetDataset("tbDocuments", dsDocumentsList, chSel)

            ' Loads with IDF=0 only when the dataset has no table yet, so Tables(0) can be read
            ' and handed over at the end even if no document rows are found.
            If dsDocumentsDataList.Tables.Count = 0 Then
                clsDbTools.GetDataset("tbDocumentsData", dsDocumentsDataList, "IDF=0")
            End If

            Dim myFont As New Font(ListView1.Font, FontStyle.Bold)

            Dim Layoutnames As New ArrayList

            ' Every layout of the open drawing goes into Layoutnames. Names matched by a record
            ' are removed below, so what remains are the layouts without a record.
            For i = 0 To MyDoc.Layouts.Count - 1
                Dim Name As String
                Name = MyDoc.Layouts(i).Name
                Layoutnames.Add(Name)
            Next
            Dim itMdl As ListViewItem

            activelayout = ""
            If Not MyDoc.ActiveLayout Is Nothing Then
                activelayout = MyDoc.ActiveLayout.Name
            End If

            FullPath = ""
            ' The path for unrecorded layouts comes from the drawing's own tbFiles row. dsDocs
            ' holds only files with MemberOf equal to FolderId, so if the drawing is not among
            ' them its FullName is used, or its Name when FullName is empty.
            dRows = dsDocs.Tables(0).Select("Id=" & docId)
            If dRows.Count > 0 Then
                FullPath = dRows(0).Item("Location")
            Else
                If MyDoc.FullName <> "" Then
                    FullPath = MyDoc.FullName
                Else
                    FullPath = MyDoc.Name
                End If
            End If
            itMdl = Nothing
            Dim Nrows As Integer = dsDocumentsList.Tables(0).Rows.Count
            If Nrows > 0 Then
                ' One filter over all listed record ids, e.g. "IDF=12 OR IDF=15", loads their data
                ' rows in a single query rather than one query per record.
                Dim chSel1 As String = ""
                For i = 0 To Nrows - 1
                    Dim dRow1 As DataRow

                    dRow1 = dsDocumentsList.Tables(0).Rows(i)
                    If i > 0 Then chSel1 += " OR "
                    Dim Iddr As Integer
                    Iddr = dRow1.Item("Id")
                    chSel1 = chSel1 & "IDF=" & Iddr.ToString
                Next
                clsDbTools.GetDataset("tbDocumentsData", dsDocumentsDataList, chSel1)
                For i = 0 To Nrows - 1
                    Dim idr As Integer
                    Dim dr As DataRow
                    dr = dsDocumentsList.Tables(0).Rows(i)
                    Dim memberof As Integer
                    memberof = dr.Item("MemberOf")
                    idr = dr.Item("Id")

                    If IDs.Contains(memberof) Then
                        Dim j = 0
                        ' Tries each record once. If it fails, Exit Do skips only that record,
                        ' so later records are still listed.
                        ' The unrecorded layouts below are still added.
                        Do
                            Dim path1 As String

                            Try

                                path1 = ""

                                ' path1 is the Location of the file that owns the record, so the
                                ' tag points at that file rather than at the open drawing.
                                dRows = dsDocs.Tables(0).Select("Id=" & memberof)
                                If dRows.Count > 0 Then
                                    path1 = dRows(0).Item("Location")
                                End If

                                Dim ItM As ListViewItem = New ListViewItem
                                ItM.ImageIndex = 3
                                ' Rows of the open drawing get a light blue background, the same
                                ' as the unrecorded layouts added later, which sets them apart
                                ' from rows of sibling files.
                                If docId = memberof Then
                                    ItM.BackColor = Color.AliceBlue
                                End If

                                If Not IsDBNull(dr.Item("Item")) Then
                                    Dim sitem As String
                                    sitem = dr.Item("Item")
                                    ItM.Text = sitem
                                    ' Matching against Layoutnames is case-sensitive, while the
                                    ' active-layout test below ignores case. For the open drawing
                                    ' only, a recorded layout found in the drawing is removed so
                                    ' it is not listed twice, and one not found gets image 7 and
                                    ' grey text.
                                    If Layoutnames.Contains(sitem) And docId = memberof Then
                                        Layoutnames.Remove(sitem)
                                    ElseIf Not Layoutnames.Contains(sitem) And docId = memberof Then
                                        ItM.ImageIndex = 7
                                        ItM.ToolTipText = txDocMissed
                                        ItM.ForeColor = Color.Gray
                                    End If

                                    If activelayout.ToLower = sitem.ToLower Then
                                        ItM.ImageIndex = 2
                                        itMdl = ItM
                                    End If

                                Else
                                    ItM.Text = ""

                                End If
                                ' The tag joins the layout name and the file location with "@/",
                                ' e.g. "A1@/" followed by the location. The unrecorded items below
                                ' use the same form.
                                ItM.Tag = dr.Item("Item") & "@/" & path1

                                ' Sub-items are added in a fixed order: Idx, Usr, the three dates,
                                ' the ValChar values for ValNumber 5, 6 and 9, then Id and
                                ' MemberOf. The list's columns and any code that reads sub-items
                                ' by position depend on this order.
                                If Not IsDBNull(dr.Item("Idx")) Then
                                    ItM.SubItems.Add(dr.Item("Idx"))
                                Else
                                    ItM.SubItems.Add("")
                                End If


                                If Not IsDBNull(dr.Item("Usr")) Then
                                    ItM.SubItems.Add(dr.Item("Usr"))
                                Else
                                    ItM.SubItems.Add("")
                                End If
                                If Not IsDBNull(dr.Item("ChangeDate")) Then
                                    ' Dates are shown as two-digit day, two-digit month and
                                    ' four-digit year, separated by dots.
                                    ItM.SubItems.Add(Format(dr.Item("ChangeDate"), "dd.MM.yyyy"))
                                Else
                                    ItM.SubItems.Add("")
                                End If
                                If Not IsDBNull(dr.Item("CreateDate")) Then
                                    ItM.SubItems.Add(Format(dr.Item("CreateDate"), "dd.MM.yyyy"))
                                Else
                                    ItM.SubItems.Add("")
                                End If
                                If Not IsDBNull(dr.Item("CloseDate")) Then
                                    ItM.SubItems.Add(Format(dr.Item("CloseDate"), "dd.MM.yyyy"))
                                Else
                                    ItM.SubItems.Add("")
                                End If

                                ' Only the first data row per ValNumber is shown. A missing row
                                ' gives an empty cell, so the column count stays the same for
                                ' every item.
                                Dim drows1 As DataRow() = dsDocumentsDataList.Tables(0).Select("IDF=" & idr & " and ValNumber=5")
                                If drows1.Count > 0 Then
                                    ItM.SubItems.Add(drows1(0).Item("ValChar"))
                                Else
                                    ItM.SubItems.Add("")
                                End If
                                Dim drows2 As DataRow() = dsDocumentsDataList.Tables(0).Select("IDF=" & idr & " and ValNumber=6")
                                If drows2.Count > 0 Then
                                    ItM.SubItems.Add(drows2(0).Item("ValChar"))
                                Else
                                    ItM.SubItems.Add("")
                                End If
                                Dim drows9 As DataRow() = dsDocumentsDataList.Tables(0).Select("IDF=" & idr & " and ValNumber=9")
                                If drows9.Count > 0 Then
                                    ItM.SubItems.Add(drows9(0).Item("ValChar"))
                                Else
                                    ItM.SubItems.Add("")
                                End If
                                If Not IsDBNull(dr.Item("Id")) Then
                                    ItM.SubItems.Add(dr.Item("Id"))
                                Else
                                    ItM.SubItems.Add("")
                                End If
                                ' The Remark, or an empty text, replaces whatever tooltip was set
                                ' above, including the missing-layout text.
                                If Not IsDBNull(dr.Item("Remark")) Then
                                    ItM.ToolTipText = dr.Item("Remark")
                                Else
                                    ItM.ToolTipText = ""
                                End If

                                ItM.SubItems.Add(memberof)
                                ListView2.Items.Add(ItM)
                                Exit Do
                            Catch ex As Exception
                                ' An error while building the row drops only this record.
                                Exit Do
                            End Try
                        Loop
                    End If
                Next
            End If

            ' Layouts left here exist in the drawing but have no record. They are shown checked,
            ' in dark red, with no image, and tagged with FullPath. "model" in any case is shown
            ' as txModelspace, while its tag keeps the real layout name.
            For i = 0 To Layoutnames.Count - 1
                Dim ItM As ListViewItem = New ListViewItem
                ItM.BackColor = Color.AliceBlue
                ItM.ForeColor = Color.DarkRed
                ItM.Checked = True
                If Layoutnames.Item(i).ToString.ToLower = "model" Then
                    ItM.Text = txModelspace
                Else
                    ItM.Text = Layoutnames.Item(i)
                End If
                ItM.Tag = Layoutnames.Item(i) & "@/" & FullPath
                ItM.ImageIndex = -1
                ListView2.Items.Add(ItM)
                If activelayout.ToLower = Layoutnames.Item(i).ToString.ToLower Then
                    ItM.ImageIndex = 2
                    itMdl = ItM
                End If

            Next
            ListView2.ShowItemToolTips = True
            ' Removing the handler before adding it keeps exactly one attached, however often the
            ' list is refilled.
            RemoveHandler ListView2.ColumnClick, AddressOf listView1_ColumnClick
            AddHandler ListView2.ColumnClick, AddressOf listView1_ColumnClick
            listView1_Sort(0, True)
            ' itMdl holds the last item matching the active layout, from either loop. Scrolling to
            ' it keeps the active layout in view after the sort.
            If Not itMdl Is Nothing Then
                itMdl.EnsureVisible()
            End If
            ' The datasets are stored on clsDbTools only when the fill gets this far. An error
            ' above skips this step, and the swallowed exception leaves whatever datasets
            ' clsDbTools had before.
            clsDbTools.dsDocuments = dsDocumentsList
            clsDbTools.dsDocumentsData = dsDocumentsDataList
        Catch ex As Exception
        Finally

            ListView2.EndUpdate()
            Timer1.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds ListView1 as label and value pairs: the drawing name in bold, the path, the project
    ''' number and name, then Arch and Bauh. It does no Invoke of its own and is called from
    ''' FillList2, which is already on the UI thread.
    ''' </summary>
    Private Sub FillList1()
        ListView1.Items.Clear()
        ListView1.Enabled = True
        Dim nameDoc As String
        nameDoc = ""
        If MyDoc Is Nothing Then Exit Sub


        ' With a path, only the file name part is shown, e.g. a path ending in \plan.dwg shows
        ' plan.dwg. Without a path, the document's Name is used.
        If Not MyDwg = "" Then
            Dim Info As System.IO.FileInfo
            Info = New System.IO.FileInfo(MyDwg)
            nameDoc = Info.Name
        Else
            nameDoc = MyDoc.Name
        End If

        Dim ItM As ListViewItem

        ItM = New ListViewItem
        ItM.Text = txCurrentDwg
        ItM.SubItems.Add(nameDoc)

        Dim myFont As New Font(ItM.Font, FontStyle.Bold)
        ItM.Font = myFont
        ListView1.Items.Add(ItM)


        ItM = New ListViewItem
        ItM.Text = txPath
        ItM.SubItems.Add(MyDwg)
        ListView1.Items.Add(ItM)

        ItM = New ListViewItem
        ItM.Text = txPrjNo
        ItM.SubItems.Add(KommNo)
        ListView1.Items.Add(ItM)

        ItM = New ListViewItem
        ItM.Text = txPrjName
        ItM.SubItems.Add(ProjectName)
        ListView1.Items.Add(ItM)

        ItM = New ListViewItem
        ItM.Text = txArch
        ItM.SubItems.Add(Arch)
        ListView1.Items.Add(ItM)

        ItM = New ListViewItem
        ItM.Text = txBauh
        ItM.SubItems.Add(Bauh)
        ListView1.Items.Add(ItM)

    End Sub

    ''' <summary>
    ''' Empties both lists and disables the toolbar and both context menus, ignoring any error.
    ''' FillList2 and FillList1 enable their lists again, but not the toolbar or the menus.
    ''' </summary>
    Private Sub ResetForm()
        Try
            ToolStrip1.Enabled = False

            ContextMenuStrip1.Enabled = False
            ContextMenuStrip2.Enabled = False

            ListView1.Items.Clear()
            ListView2.Items.Clear()
        Catch ex As Exception

        End Try
    End Sub

End Class
