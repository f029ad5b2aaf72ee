' Fills the layer list view from the active drawing's layer table, then appends layers that exist
' only in the layer XML data as grey rows. While walking the table it copies missing descriptions
' from the XML rows into the drawing, so records are opened for write and the transaction commits.
' After sorting, it chooses the row to highlight from either Clayer or the starting CLAYER,
' depending on xMode. It then normalises the Users3 and Users4 switch variables. The Finally block
' always restores the cursor, ends the list update and resets the combo box.
Imports GrxCAD.DatabaseServices
Imports GrxCAD.ApplicationServices.Application

Partial Public Class clsLayers
    Inherits System.Windows.Forms.UserControl



    Private Sub LoadLayersList()
        Try
            Cursor = Cursors.WaitCursor
            'Kill old content
            Me.ListViewLayers.Items.Clear()
            RemoveList.Clear()
            Dim acDoc As GrxCAD.ApplicationServices.Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            ' Exit Sub still runs the Finally block, so the cursor and combo box are reset even
            ' when no document is open.
            If acDoc Is Nothing Then Exit Sub

            ListViewLayers.BeginUpdate()
            Dim edt As GrxCAD.EditorInput.Editor = acDoc.Editor
            Dim acCurDb As GrxCAD.DatabaseServices.Database = acDoc.Database


            Dim StartLayer As String = GetSystemVariable("CLAYER")
            ' Called before any read of Common.LayerXml below.
            basLayertools.GetLayerXml()

            ' Holds every name already listed, so the XML pass adds each missing layer only once,
            ' even when the XML repeats a name.
            Dim AllLayerNames As New ArrayList


            Dim acLyrTbl As GrxCAD.DatabaseServices.LayerTable = Nothing

            Using acTrans As GrxCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()

                Using acDocLock As GrxCAD.ApplicationServices.DocumentLock = acDoc.LockDocument()
                    ' Opens the Layer table for write
                    acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForWrite)
                    For Each layerId As GrxCAD.DatabaseServices.ObjectId In acLyrTbl
                        Dim acLyrTblRec As GrxCAD.DatabaseServices.LayerTableRecord

                        ' Opens the Layer table record for write
                        acLyrTblRec = acTrans.GetObject(layerId, OpenMode.ForWrite)

                        Dim LayerName As String = acLyrTblRec.Name
                        AllLayerNames.Add(LayerName)
                        Dim NewLi As New ListViewItem
                        NewLi.Text = LayerName
                        NewLi.Tag = LayerName
                        NewLi.ImageKey = GetIcon(LayerName)
                        NewLi.StateImageIndex = 0

                        Me.ListViewLayers.Items.Add(NewLi)


                        If acLyrTblRec.Description = "" Then
                            ' Apostrophes are doubled so a name like Bob's becomes 'Bob''s' inside
                            ' the filter string. Only the first matching row is used.
                            Dim xDr() As DataRow = Common.LayerXml.Tables(0).Select("Layername like '" & LayerName.Replace("'", "''") & "'")
                            If xDr.Count > 0 Then
                                ' The description is filled only when the drawing has none and the
                                ' XML value is not null. This write is why records are opened
                                ' ForWrite.
                                If Not IsDBNull(xDr(0).Item("Description")) Then acLyrTblRec.Description = xDr(0).Item("Description").ToString
                            End If
                        End If

                        CheckStateIconTr(NewLi, acLyrTblRec)
                        ' Added after the fill-in, so the column shows any description just copied
                        ' from the XML.
                        NewLi.SubItems.Add(acLyrTblRec.Description)

                    Next layerId
                    ' Committing makes the copied descriptions stay in the drawing.
                    acTrans.Commit()
                End Using
                acTrans.Dispose()
            End Using


            'Add Layers not used but in layer.xml
            Dim xDr1 As DataRow
            Dim xLayerName As String
            For i As Integer = 0 To Common.LayerXml.Tables(0).Rows.Count - 1
                xDr1 = Common.LayerXml.Tables(0).Rows(i)
                xLayerName = xDr1.Item("Layername")
                If AllLayerNames.Contains(xLayerName) = False Then
                    Dim NewLi As New ListViewItem
                    NewLi.Text = xLayerName
                    NewLi.Tag = xLayerName
                    NewLi.ImageKey = GetIcon(xLayerName)
                    ' XML-only rows are greyed and get no state image, unlike the drawing layers.
                    NewLi.ForeColor = Color.LightGray
                    Me.ListViewLayers.Items.Add(NewLi)
                    NewLi.SubItems.Add(xDr1.Item("Description").ToString)
                    AllLayerNames.Add(xLayerName)
                End If
            Next

            ' Sorting comes before the highlight search, so Greyone indexes the sorted order.
            ListViewLayers.Sort()

            'Find active CLAYER and highlight
            For j As Integer = 0 To ListViewLayers.Items.Count - 1
                ' If no row matches, Greyone keeps its earlier value.
                If xMode = 1 Then
                    If ListViewLayers.Items(j).Text = Clayer Then Greyone = j
                Else
                    If ListViewLayers.Items(j).Text = StartLayer Then Greyone = j
                End If
            Next

            Dim StartSw As String = GetSystemVariable("Users3")

            ' "OFF" or empty becomes MATOFF, and any other value is kept. For example, an empty
            ' Users3 gives MATOFF, which is then written back.
            If StartSw = "OFF" Or StartSw = "" Then
                CurrentMatSwitch = "MATOFF"
            Else
                CurrentMatSwitch = StartSw
            End If
            ChangeSwitch("Users3", CurrentMatSwitch)

            Dim StartSw1 As String = GetSystemVariable("Users4")

            ' Same rule as Users3, with LTOFF as the off value.
            If StartSw1 = "OFF" Or StartSw1 = "" Then
                CurrentLTSwitch = "LTOFF"
            Else
                CurrentLTSwitch = StartSw1
            End If
            ChangeSwitch("Users4", CurrentLTSwitch)

            Me.ListViewLayers.Items(Greyone).Selected = True
            ListViewLayers.Items(Greyone).EnsureVisible()
            ListViewLayers.Items(Greyone).BackColor = Color.LightBlue


        Catch ex As GrxCAD.Runtime.Exception
            MsgBox(ex.Message)
        Finally
            Cursor = Cursors.Default
            ListViewLayers.EndUpdate()
            ' With two or more entries the second is selected, otherwise the first.
            If MyCombo.Items.Count > 1 Then
                MyCombo.SelectedIndex = 1    ' Turn ON update-combo box again
            Else
                MyCombo.SelectedIndex = 0
            End If

        End Try
    End Sub

End Class
