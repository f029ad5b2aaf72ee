Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' "Read all": imports the selected layouts into the layout database. Its caller is
    ''' ToolStripButtonReadAll_Click (entries "layout@/drawing path", as FillList2 tags the rows)
    ''' and from what the class keeps for it: the report texts txTotalLayouts, txTotalHeaders,
    ''' txTotalZeroAttrib, txHelpImport, txNoError and txClose, shown in frmReport as frmNewLayout
    ''' does for several layouts. For each layout of the drawing: a layout without a document row
    ''' (FillList2 shows it in dark red) gets one, like a new layout in frmNewLayout; the title
    ''' block is found as frmNewLayout.ReadHeaderLayout finds it (a block reference on the layout
    ''' whose name plus ".dwg" is a configured header, Allocation 'PK'), its attributes are stored
    ''' through basLayouts.SaveAttributesToDb under the header's allocation. The model tab is not a
    ''' layout of the manager and is skipped.
    ''' </summary>
    Private Sub ReadLayouts(ByVal Dr() As String)
        Dim bas As New basLayouts
        Dim TotalLayouts As Integer = 0
        Dim TotalHeaders As Integer = 0
        Dim TotalZeroAttrib As Integer = 0
        Dim LastDwg As String = ""

        Try
            Timer1.Stop()
            Me.Cursor = Cursors.WaitCursor
            Acad = GetObject(, "ZWCAD+.Application")

            For Each Entry As String In Dr
                If Entry Is Nothing OrElse Entry.IndexOf("@/") < 1 Then Continue For
                Dim LayoutName As String = Mid(Entry, 1, Entry.IndexOf("@/"))
                Dim DwgPath As String = Mid(Entry, Entry.IndexOf("@/") + 3)
                If LayoutName.ToLower = "model" Then Continue For

                ' The drawing is opened when it is not open yet.
                Dim Doc As ZWCAD.ZcadDocument = CheckZcadDocument(DwgPath)
                If Doc Is Nothing Then
                    Acad.Documents.Open(DwgPath)
                    Doc = Acad.ActiveDocument
                End If
                LastDwg = DwgPath

                Dim Lay As ZWCAD.ZcadLayout = Nothing
                Try
                    Lay = Doc.Layouts.Item(LayoutName)
                Catch ex As Exception
                    Lay = Nothing
                End Try
                If Lay Is Nothing Then Continue For
                TotalLayouts += 1

                ' Title block of the layout.
                Dim PkNo As Integer = 0
                Dim Header As ZWCAD.ZcadBlockReference = Nothing
                For Each Ent As ZWCAD.ZcadEntity In Lay.Block
                    If Ent.ObjectName = "AcDbBlockReference" Then
                        Dim BlkRef As ZWCAD.ZcadBlockReference = CType(Ent, ZWCAD.ZcadBlockReference)
                        Dim PkItem As String = BlkRef.Name & ".dwg"
                        Dim PkRow() As DataRow = clsDbTools.dsPluginData.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'PK' and Item like '" & Replace(PkItem, "'", "''") & "'")
                        If PkRow.Count > 0 Then
                            PkNo = PkRow(0)("Id")
                            Header = BlkRef
                            Exit For
                        End If
                    End If
                Next

                ' Document row of the layout; a layout not yet in the database is added.
                Dim DrawingId As Integer = bas.GetDrawingId(DwgPath)
                If DrawingId = 0 Then Continue For
                Dim Filter As String = "Location like 'Layoutmanager' and MemberOf=" & DrawingId & " and Item like '" & Replace(LayoutName, "'", "''") & "'"
                Dim DocRows() As DataRow = dsDocumentsList.Tables(0).Select(Filter)
                If DocRows.Count = 0 Then
                    Dim DocRow As DataRow = dsDocumentsList.Tables(0).NewRow
                    DocRow("Item") = LayoutName
                    DocRow("MemberOf") = DrawingId
                    DocRow("Usr") = Environment.UserName
                    DocRow("CreateDate") = Today
                    DocRow("Location") = "Layoutmanager"
                    DocRow("ValNumber") = PkNo
                    DocRow("ukey") = CreateUKey("x" & LayoutName & Format(Now, "fff"))
                    dsDocumentsList.Tables(0).Rows.Add(DocRow)
                    clsDbTools.UpdateDbTable(dsDocumentsList, Nothing)
                    DocRows = dsDocumentsList.Tables(0).Select(Filter)
                    If DocRows.Count = 0 Then Continue For
                ElseIf PkNo > 0 Then
                    DocRows(0)("ValNumber") = PkNo
                    DocRows(0)("ChangeDate") = Today
                End If
                Dim DocId As Integer = DocRows(0)("Id")

                If Header Is Nothing Then Continue For
                TotalHeaders += 1
                Dim Att As Object = Header.GetAttributes()
                If Att.Length = 0 Then
                    TotalZeroAttrib += 1
                    Continue For
                End If
                Dim AttAllocation As Array = bas.ReadAttribAllocation("[" & PkNo.ToString & "]")
                If Not AttAllocation Is Nothing Then
                    bas.SaveAttributesToDb(AttAllocation, Att, DocId, dsDocumentsDataList)
                End If
            Next

            clsDbTools.UpdateDbTable(dsDocumentsList, Nothing)
            Dim NotesTables() As String = {"tbFoldersNotes", "tbFilesNotes", "tbDocumentsNotes"}
            clsDbTools.UpdateDbTable(dsDocumentsDataList, NotesTables)
            clsDbTools.UpdateDbChanges()
            FillList2()

            ' Report: 1 check, 2 warning, 3 nothing done (frmReport's images).
            Dim MyReport As New frmReport
            MyReport.TopMost = True
            MyReport.Text = txTitle
            MyReport.OK_Button.Text = txClose
            MyReport.ToolStripStatusLabelDrawing.Text = LastDwg
            MyReport.strTotalLayouts = txTotalLayouts
            MyReport.strTotalHeaders = txTotalHeaders
            MyReport.strTotalZeroAttrib = txTotalZeroAttrib
            MyReport.TotalLayouts = TotalLayouts
            MyReport.TotalHeaders = TotalHeaders
            MyReport.TotalZeroAttrib = TotalZeroAttrib
            MyReport.Image1 = 0
            Dim NoError As Boolean = True
            If TotalHeaders = 0 Then
                MyReport.Image2 = 3
                NoError = False
            ElseIf TotalHeaders < TotalLayouts Then
                MyReport.Image2 = 2
                NoError = False
            Else
                MyReport.Image2 = 1
            End If
            If TotalZeroAttrib = 0 Then
                MyReport.Image3 = 1
            Else
                MyReport.Image3 = 2
                NoError = False
            End If
            If NoError Then
                MyReport.LabelHelpText.Text = txNoError
            Else
                MyReport.LabelHelpText.Text = txHelpImport
            End If
            Me.Cursor = Cursors.Default
            MyReport.ShowDialog()
            MyReport.Dispose()

        Catch ex As Exception
            MsgBox("ReadLayouts: " & Err.Description, MsgBoxStyle.SystemModal, txTitle)
        Finally
            Me.Cursor = Cursors.Default
            Timer1.Start()
        End Try
    End Sub

End Class
