' Fills the layer list view of this user control from the active drawing's layer table, merged
' with the rows of Common.LayerXml.Tables(0). One transaction, under a document lock, adds an item
' per drawing layer and copies a missing description from the XML into the layer record before
' committing. Layers found only in the XML are then added greyed out, the list is sorted, the
' current layer is highlighted, and the Users3/Users4 switches are synced.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel


Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.EditorInput

Imports CalneRex.My.Comands
Imports TELVOVAN.Col
Imports System.Runtime.InteropServices


Partial Public Class clsLayers
    Inherits System.Windows.Forms.UserControl

#Region "Daten einlesen"
    Private Sub LoadLayersList()
        Dim curLayer As String
        Dim db As Database
        Dim doc As Document
        Dim ed As Editor
        Dim X As String
        Dim mLayerTable As LayerTable
        Dim sLMatMode As String
        Dim ListedLayers As ArrayList
        Dim lname As String
        Try
            Cursor = Cursors.WaitCursor
            ListViewLayers.BeginUpdate()

            ListViewLayers.Items.Clear()

            ' --- Aktuellen Layer abfragen
            RemoveList.Clear()
            doc = Application.DocumentManager.MdiActiveDocument
            ' Returning here still runs the Finally block, so the cursor is reset, EndUpdate is
            ' called and the combo selection is set.
            If doc Is Nothing Then Return

            ed = doc.Editor

            db = doc.Database

            curLayer = CStr(Application.GetSystemVariable("CLAYER"))

            ' Runs before the loop because both the loop and the later merge query
            ' Common.LayerXml.Tables(0).
            GetLayerXml()

            ' --- Die ListView füllen
            ListedLayers = New ArrayList

            mLayerTable = Nothing
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' The lock is needed because the loop may write a layer description through
                ' UpgradeOpen.
                Using dl As DocumentLock = doc.LockDocument

                    mLayerTable = DirectCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)

                    ' --- Knoten erstellen
                    For Each Lid As ObjectId In mLayerTable

                        ' Den Layer öffnen
                        Dim ltr As LayerTableRecord = DirectCast(tr.GetObject(Lid, OpenMode.ForRead), LayerTableRecord)


                        lname = ltr.Name
                        ' Records each drawing layer name so that the XML pass below skips layers
                        ' already listed.
                        ListedLayers.Add(lname)
                        Dim Item As New ListViewItem
                        With Item
                            .Text = lname
                            .Tag = lname
                            .ImageKey = GetIcon(lname)
                            .StateImageIndex = 0
                        End With
                        ListViewLayers.Items.Add(Item)
                        ' den Helptext auslesen und im Item vermerken

                        If ltr.Description = "" Then
                            ' Single quotes are doubled for the filter expression, so a name such
                            ' as A'B is searched as A''B.
                            Dim row As DataRow() = Common.LayerXml.Tables(0).Select("Layername = '" + lname.Replace("'", "''") + "'")
                            If row.Count > 0 Then

                                If Not IsDBNull(row(0)("Description")) Then
                                    ' The record is upgraded for writing only when a description
                                    ' is actually copied; the Commit below keeps the change.
                                    ltr.UpgradeOpen()
                                    ltr.Description = row(0)("Description").ToString
                                End If
                            End If

                        End If
                        CheckStateIconTr(Item, ltr)
                        ' Added after the description may have been written, so the column shows
                        ' the copied XML text.
                        Item.SubItems.Add(ltr.Description)
                    Next

                    tr.Commit()
                End Using
                tr.Dispose()
            End Using

            For i As Integer = 0 To Common.LayerXml.Tables(0).Rows.Count - 1
                Dim mylayerRow As DataRow = Common.LayerXml.Tables(0).Rows(i)
                Dim Layername As String = CStr(mylayerRow("Layername"))

                ' Adding the name to ListedLayers as well means duplicate XML rows for one layer
                ' give only one item.
                If Not ListedLayers.Contains(Layername) Then
                    Dim itemx As New ListViewItem
                    With itemx
                        .Text = Layername

                        .Tag = Layername

                        .ImageKey = GetIcon(Layername)


                        .ForeColor = Color.LightGray
                    End With
                    ListViewLayers.Items.Add(itemx)
                    ' A DBNull description becomes an empty string through ToString.
                    itemx.SubItems.Add(mylayerRow("Description").ToString)
                    ListedLayers.Add(Layername)
                End If

            Next

            ' Sorting comes before the search below because Greyone must index the sorted order.
            ListViewLayers.Sort()

            For ax As Integer = 0 To ListViewLayers.Items.Count - 1
                ' In mode 1 the Clayer field is matched instead of the CLAYER system variable read
                ' above.
                If xMode = 1 Then
                    If ListViewLayers.Items(ax).Text = Clayer Then Greyone = ax

                Else
                    If ListViewLayers.Items(ax).Text = curLayer Then Greyone = ax
                End If
            Next

            ' --- Userschalter
            sLMatMode = CStr(Application.GetSystemVariable("Users3"))
            ' An empty value or "OFF" maps to "MATOFF"; any other value is kept, so "ABC" stays
            ' "ABC".
            If sLMatMode = "OFF" Or sLMatMode = "" Then CurrentMatSwitch = "MATOFF" Else CurrentMatSwitch = sLMatMode
            ChangeSwitch("Users3", CurrentMatSwitch)


            X = CStr(Application.GetSystemVariable("Users4"))
            If X = "OFF" Or X = "" Then CurrentLTSwitch = "LTOFF" Else CurrentLTSwitch = X
            ChangeSwitch("Users4", CurrentLTSwitch)

            ListViewLayers.Items(Greyone).Selected = True
            ListViewLayers.Items(Greyone).EnsureVisible()
            ListViewLayers.Items(Greyone).BackColor = Color.LightBlue
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox(ex.Message)
        Finally
            Cursor = Cursors.Default
            ListViewLayers.EndUpdate()
            ' With more than one entry the second one is selected, otherwise the first.
            If MyCombo.Items.Count > 1 Then
                MyCombo.SelectedIndex = 1
            Else
                MyCombo.SelectedIndex = 0
            End If

        End Try

    End Sub


#End Region

End Class
