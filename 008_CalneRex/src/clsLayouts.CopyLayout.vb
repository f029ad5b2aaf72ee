' Copies a named layout of a drawing into a new layout, then records the copy in the document list
' and refills the new layout's title block. CopyLayout opens or activates the drawing, lets
' basLayouts choose the new name, and copies the source layout's entities and settings. It then
' clones the source list row with a few columns reset and saves it before looking up the title
' block. Attribute tags are matched against an allocation array from basLayouts, whose positions
' decide which attribute gets the new name, the initials, today's date or an empty value. The new
' row is queried again for its Id so the edited attributes can be stored against it.
Imports GrxCAD.DatabaseServices
Imports GrxCAD.ApplicationServices
Imports GrxCAD.EditorInput
Imports GrxCAD.Runtime
Imports GrxCAD.Geometry
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data
Imports System.Linq
Imports System.Data.Common

Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl

    <System.STAThreadAttribute()> _
    Private Sub CopyLayout(FullFilename As String, Document As String)
        Dim IDF As Integer
        Dim dsDocuments As DataSet
        dsDocuments = clsDbTools.dsPluginData
        ' The lookup key joins the layout name and the drawing path with "@/"; the Id found
        ' filters the documents data loaded next.
        IDF = clsDbTools.SearchDocumentId(Document + "@/" + FullFilename)

        Dim dsClass As New basLayouts
        ' dsDocumentsList is a class-level dataset; the cloned row is appended to its first table
        ' further down.
        dsClass.dsDocuments = dsDocumentsList
        clsDbTools.GetDataset("tbDocumentsData", clsDbTools.dsDocumentsData, "IDF=" & IDF)
        dsClass.dsDocumentsData = clsDbTools.dsDocumentsData
        dsClass.dsFiles = clsDbTools.dsFiles
        dsClass.dsFolderData = clsDbTools.dsFoldersData
        dsClass.dsFolders = clsDbTools.dsFolders
        dsClass.dsOptions = clsDbTools.dsPluginData


        Dim Title As String = ""
        Dim Initals As String = ""
        Try
            ' Timer1 stays paused for the whole copy; Finally restarts it on every exit, including
            ' each Exit Sub inside the Try.
            Me.Timer1.Stop()
            ' Initials come from the registry value; when it is empty, the upper-cased Windows
            ' user name is used instead.
            Title = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\Plugins\Initials")
            If Not Title = "" Then
                Initals = Title
            Else
                Initals = Environment.UserName.ToUpper
            End If
            Dim MemberOf As Integer = 0

            Dim DrawingId As Integer = dsClass.GetDrawingId(FullFilename)
            Dim NewDocId As Integer

            If FullFilename = "" Then
                Exit Sub
            End If
            ' The ActiveDocument lookup below relies on this drawing being the active one after
            ' either branch.
            AcDoc = CheckGcadDocument(FullFilename)
            If AcDoc Is Nothing Then
                Acad.Documents.Open(FullFilename)
            Else
                AcDoc.Activate()
            End If

            ' The parent number is passed to GetNewLayoutName along with the source layout name.
            MemberOf = clsDbTools.SearchParentNo(FullFilename)



            Dim gcDoc As GcadVbaLib.GcadDocument
            gcDoc = Acad.ActiveDocument
            Dim myLayout As GcadVbaLib.GcadLayout = gcDoc.Layouts.Item(Document)
            If Not IsNothing(myLayout) Then
                'Name neues Layout ermitteln
                Dim NewLayoutName As String
                NewLayoutName = dsClass.GetNewLayoutName(Document, MemberOf)
                ' An empty name from GetNewLayoutName means no layout is created and nothing is
                ' written.
                If Not NewLayoutName = "" Then
                    gcDoc.Layouts.Add(NewLayoutName)

                    Dim NewLayout As GcadVbaLib.GcadLayout = gcDoc.Layouts.Item(NewLayoutName)

                    Dim myEntities() As GcadVbaLib.GcadEntity = Nothing
                    ' Entities are gathered into an array only when the source block has any. With
                    ' three entities the array holds indices 0 to 2, and they are copied into the
                    ' new layout's block in one CopyObjects call.
                    If myLayout.Block.Count > 0 Then
                        ReDim myEntities(myLayout.Block.Count - 1)
                        For i As Integer = 0 To myLayout.Block.Count - 1
                            myEntities(i) = myLayout.Block.Item(i)
                        Next
                        gcDoc.CopyObjects(myEntities, NewLayout.Block)
                    End If
                    gcDoc.ActiveLayout = NewLayout
                    ' CopyFrom takes over the source layout's settings after the entities have
                    ' been copied.
                    NewLayout.CopyFrom(myLayout)
                    Dim DocEntry As DataRow()
                    ' Single quotes are doubled for the filter expression, so Plan's becomes
                    ' Plan''s. The row must match the source layout name within this drawing.
                    DocEntry = dsDocumentsList.Tables(0).Select("Location like 'Layoutmanager' and MemberOf=" & DrawingId & " and Item like '" & Document.Replace("'", "''") & "'")
                    If DocEntry.Count > 0 Then
                        Dim Entry As DataRow
                        Entry = dsDocumentsList.Tables(0).NewRow
                        For i As Integer = 0 To dsDocumentsList.Tables(0).Columns.Count - 1
                            ' Column 0 is never assigned, so it keeps the new row's default.
                            ' Column 2 receives the new layout name.
                            If i = 2 Then
                                Entry(i) = NewLayoutName
                            ElseIf Not i = 0 Then
                                If i = 8 Then
                                    Entry(i) = Environment.UserName
                                ElseIf i = 9 Then
                                    Entry(i) = Today
                                ElseIf i = 10 Then
                                    Entry(i) = DBNull.Value
                                ElseIf i = 13 Then
                                    Entry(i) = DBNull.Value
                                Else
                                    ' Source columns holding DBNull are skipped and left at the
                                    ' new row's default.
                                    If Not IsDBNull(DocEntry(0)(i)) Then
                                        Entry(i) = DocEntry(0)(i)
                                    End If
                                End If
                            End If
                        Next
                        ' ValNumber is copied from the source row and later used as the ID to look
                        ' up in the plugin data.
                        Dim listVal As Integer = Entry("ValNumber")

                        ' The seed joins "x", ValNumber and the current milliseconds. For example,
                        ' ValNumber 7 at 123 ms gives "x7123".
                        Entry("ukey") = CreateUKey("x" & listVal.ToString & Format(Now, "fff"))
                        dsDocumentsList.Tables(0).Rows.Add(Entry)
                        ' The row is saved here, before the title block work, so that the later
                        ' query by the new name can read its Id.
                        clsDbTools.UpdateDbTable(dsDocumentsList, Nothing)
                        clsDbTools.UpdateDbChanges()
                        Dim TitleBlock As String = ""
                        Dim TitleDir As String = ""
                        Dim TitleFull As String = ""
                        Dim TitleBlockRef As GcadVbaLib.GcadBlockReference = Nothing
                        Dim NameRow As DataRow()
                        NameRow = dsDocuments.Tables(0).Select("ID=" & listVal)
                        If NameRow.Count > 0 Then
                            TitleBlock = NameRow(0)("Item")
                            ' The name and Id are joined with two spaces and brackets, for example
                            ' "Frame.dwg  [7]".
                            TitleFull = TitleBlock & "  [" & listVal.ToString & "]"
                        End If

                        Dim titleAttributes As Array = dsClass.ReadAttribAllocation(TitleFull)
                        ' Mid is 1-based and the index is 0-based, so the text before the last dot
                        ' is kept: "Frame.dwg" has its dot at 5 and gives "Frame".
                        If TitleBlock.LastIndexOf(".") >= 0 Then
                            TitleDir = Mid(TitleBlock, 1, TitleBlock.LastIndexOf("."))
                        Else
                            TitleDir = TitleBlock
                        End If
                        TitleBlockRef = dsClass.GetBlockByName(TitleDir, NewLayout)
                        ' Without a matching block reference the method returns, but the new
                        ' layout and its list row are already saved.
                        If TitleBlockRef Is Nothing Then
                            Exit Sub
                        End If
                        Dim attrib As Object
                        Dim valueAttrib As String
                        attrib = TitleBlockRef.GetAttributes
                        For k As Integer = 0 To attrib.Length - 1
                            valueAttrib = attrib(k).TagString
                            ' Each tag is compared with every allocation entry. The position j of
                            ' a match decides the new attribute text, and positions without a rule
                            ' leave the copied text unchanged.
                            For j As Integer = 0 To titleAttributes.Length - 1
                                If Not IsNothing(titleAttributes(j)) Then
                                    If titleAttributes(j).ToString = valueAttrib Then
                                        If j = 4 Then
                                            attrib(k).TextString = NewLayoutName
                                        End If
                                        If j = 10 Then
                                            attrib(k).TextString = Initals
                                        End If
                                        If j = 11 Then
                                            attrib(k).TextString = ""
                                        End If
                                        If j = 12 Then
                                            attrib(k).TextString = ""
                                        End If

                                        If j = 13 Then
                                            attrib(k).TextString = Format(Today, "dd.MM.yyyy")
                                        End If
                                        If j = 14 Then

                                            attrib(k).TextString = ""
                                        End If
                                        If j = 15 Then

                                            attrib(k).TextString = ""
                                        End If
                                        If j = 27 Then

                                            attrib(k).TextString = ""
                                        End If

                                    End If
                                End If
                            Next
                        Next
                        TitleBlockRef.GetAttributes()
                        TitleBlockRef.Update()
                        ' The new row is read back by the new layout name to obtain the Id it was
                        ' given when saved.
                        DocEntry = dsDocumentsList.Tables(0).Select("Location like 'Layoutmanager' and MemberOf=" & DrawingId & " and Item like '" & NewLayoutName.Replace("'", "''") & "'")
                        If DocEntry.Count > 0 Then

                            NewDocId = DocEntry(0)("Id")
                            clsDbTools.GetDataset("tbDocumentsData", dsClass.dsDocumentsData, "IDF=" & NewDocId)
                            ' The attribute values as they are now edited are written to the new
                            ' document's data rows.
                            dsClass.SaveAttributesToDb(titleAttributes, attrib, NewDocId, dsClass.dsDocumentsData)
                            clsDbTools.UpdateDbChanges()
                        End If
                    End If
                End If
            End If
        Catch ex As System.Exception
            ' Err.Description holds the message of the caught exception.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txTitle)
        Finally
            Me.Timer1.Start()
        End Try
    End Sub
End Class
