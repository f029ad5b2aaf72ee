' Sets up and refreshes a user control that manages drawing layouts. On a database reload, the
' control rebuilds its two list views and its combo box, restores saved control values and starts
' a 3-second timer. It also seeds the plugin table with one form entry per paper size A0 to A4.
' Several members share state held outside this file: ProgName is read by ReadControls and
' SaveControls, MyDoc is read when highlighting layouts, and ReloadCombo is set while the combo
' box is refilled. When the CAD application reports a layout switch, the colours and icons in
' ListView2 are recomputed to mark the active layout and document.
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices.Application
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl

#Region "Class Member"

#End Region

#Region "Forms"
    Private Sub LoadFormTemplate()
        Try
            Dim DwgName As String = "CALDATEC-MBA.dwg"
            Dim TmpDwg As String = AppPath & "\"
            Dim DwgPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Documents\"
            ' The template drawing is copied into the shared application-data folder only if it is
            ' missing there and present beside the application. An existing copy is never
            ' overwritten, even though Copy is called with overwrite set to True.
            If Not IO.Directory.Exists(DwgPath) Then IO.Directory.CreateDirectory(DwgPath)
            If Not IO.File.Exists(DwgPath & DwgName) And IO.File.Exists(TmpDwg & DwgName) Then IO.File.Copy(TmpDwg & DwgName, DwgPath & DwgName, True)

            ' This value is stored with the environment variable left unexpanded, so it stays the
            ' same whichever machine's ProgramData path applies.
            Dim Template As String = "%programdata%\CALDATEC\Documents\" & DwgName
            Dim FormPdf As String() = {"A0 PDF", "A1 PDF", "A2 PDF", "A3 PDF", "A4 PDF"}
            Dim Formats = {"A0", "A1", "A2", "A3", "A4"}
            ' FormPdf and Formats are parallel arrays, so index i pairs "A3 PDF" with "A3".
            For i As Integer = 0 To FormPdf.Count - 1
                Dim sPDF = FormPdf(i)
                Dim sFormat = Formats(i)
                Dim resForm As DataRow() = clsDbTools.dsPluginData.Tables(0).Select("Allocation like 'FORM' and Plugin like 'Layoutmanager' and Item like '" & sPDF & "'")
                ' Rows are added only for a size that has no FORM row yet. Existing entries,
                ' including any detail rows already under them, are left as they are.
                If resForm.Count = 0 Then
                    Dim rowTemplate = clsDbTools.dsPluginData.Tables(0).NewRow
                    rowTemplate("Item") = sPDF
                    rowTemplate("Plugin") = "Layoutmanager"
                    rowTemplate("Allocation") = "FORM"
                    rowTemplate("ukey") = CreateUKey("X" & i.ToString())
                    clsDbTools.dsPluginData.Tables(0).Rows.Add(rowTemplate)
                    ' The parent row is saved first. The search that follows then supplies its ID,
                    ' which each of the three detail rows stores in IDF.
                    clsDbTools.UpdateDbChanges()

                    Dim resultTemplate As DataRow() = clsDbTools.dsPluginData.Tables(0).Select("Allocation like 'FORM' and Plugin like 'Layoutmanager' and Item like '" & sPDF & "'")
                    If resultTemplate.Count > 0 Then

                        Dim IDF As Integer = resultTemplate(0)("ID")

                        Dim rowPath = clsDbTools.dsPluginData.Tables(0).NewRow
                        rowPath("IDF") = IDF.ToString()
                        rowPath("Plugin") = "Layoutmanager"
                        rowPath("Item") = "Template"
                        rowPath("ValChar") = Template
                        ' For i = 2 the parent and its three children pass "X2", "X2a", "X2b" and
                        ' "X2c" to CreateUKey, so each key seed is distinct across the whole loop.
                        rowPath("ukey") = CreateUKey("X" & i.ToString() & "a")
                        clsDbTools.dsPluginData.Tables(0).Rows.Add(rowPath)

                        Dim rowPage = clsDbTools.dsPluginData.Tables(0).NewRow
                        rowPage("IDF") = IDF.ToString()
                        rowPage("Plugin") = "Layoutmanager"
                        rowPage("Item") = "Page"
                        ' For A3 the page value becomes "A3 Eingepasst".
                        rowPage("ValChar") = sFormat & " Eingepasst"
                        rowPage("ukey") = CreateUKey("X" & i.ToString() & "b")
                        clsDbTools.dsPluginData.Tables(0).Rows.Add(rowPage)

                        Dim rowSheet = clsDbTools.dsPluginData.Tables(0).NewRow
                        rowSheet("IDF") = IDF.ToString()
                        rowSheet("Plugin") = "Layoutmanager"
                        rowSheet("Item") = "Short"
                        rowSheet("ValChar") = sFormat
                        rowSheet("ukey") = CreateUKey("X" & i.ToString() & "c")
                        clsDbTools.dsPluginData.Tables(0).Rows.Add(rowSheet)

                        clsDbTools.UpdateDbChanges()

                    End If

                End If
            Next
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

#End Region

#Region "Mdi"
    Private Sub ReloadDb(Optional FastMode As Boolean = False)
        ' FastMode skips re-reading the database and only rebuilds the UI. Without FastMode, a
        ' failed reload returns before any control is touched.
        If Not FastMode Then
            If clsDbTools.ReloadDb = False Then Exit Sub
        End If

        ListView1.Columns.Clear()
        ListView1.Columns.Add("Descr", 125)
        ListView1.Columns.Add("Value", 400)
        ' ListView1 is a two-column description/value grid with its header hidden.
        ListView1.HeaderStyle = ColumnHeaderStyle.None

        Call List2ColumnsAdd()
        Call FillCombo1()

        ComboBox1.Enabled = False
        ResetForm()
        ' GetSettings runs after ResetForm, so saved values overwrite the reset defaults.
        GetSettings()

        Timer1.Interval = 3000
        Timer1.Start()

    End Sub

    Private Sub GetSettings()
        ' ProgName is shared state used by ReadControls and SaveControls, so it is set before
        ' every pass. Only the top-level Controls collection is iterated here, with 0 as the
        ' second argument.
        ProgName = "MBA-Tools\" & Name
        For Each CTL As Control In Controls
            ReadControls(CTL, 0)
        Next

    End Sub
    Public Sub SaveSettings()
        ProgName = "MBA-Tools\" & Name
        For Each CTL As Control In Controls
            SaveControls(CTL, 0)
        Next
    End Sub

    Private Sub AcInit()
        ' With the path argument omitted, GetObject attaches to an already running instance
        ' instead of starting one.
        Acad = GetObject(, "ZWCAD+.Application")
        If Acad IsNot Nothing Then
            MyDoc = Acad.ActiveDocument
        Else
            MyDoc = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sorts ListView2 by the given column. The direction flag is stored on the header of column 0,
    ''' whatever column is sorted. Items are wrapped, sorted in an ArrayList, then cleared and
    ''' re-added in the new order.
    ''' </summary>
    Private Sub listView1_Sort(Column As Integer, Ascending As Boolean)
        With ListView2
            Dim LsCol As ColHeader = .Columns(0)
            LsCol.ascending = Ascending
            Dim lsCount As Integer = .Items.Count
            ' BeginUpdate and EndUpdate suppress redrawing while every item is removed and added
            ' again.
            .BeginUpdate()
            Dim list As New ArrayList()
            For i As Integer = 0 To lsCount - 1
                list.Add(New SortWrapper(.Items(i), Column))
            Next
            list.Sort(0, list.Count, New SortWrapper.SortComparer(LsCol.ascending))
            .Items.Clear()
            For k As Integer = 0 To lsCount - 1
                .Items.Add(DirectCast(list(k), SortWrapper).sortItem)
            Next
            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Each header keeps its own ascending flag, so repeated clicks on one column alternate the
    ''' direction. Clicking a different column flips that column's own flag.
    ''' </summary>
    Private Sub listView1_ColumnClick(sender As Object, e As System.Windows.Forms.ColumnClickEventArgs)
        With ListView2
            ' Get the new sorting column.
            Dim LsCol As ColHeader = .Columns(e.Column)
            ' Reverse the current sort direction for the column you click.
            LsCol.ascending = Not LsCol.ascending
            Dim lsCount As Integer = .Items.Count
            .BeginUpdate()
            Dim list As New ArrayList()
            For i As Integer = 0 To lsCount - 1
                list.Add(New SortWrapper(.Items(i), e.Column))
            Next
            list.Sort(0, list.Count, New SortWrapper.SortComparer(LsCol.ascending))
            ' Sort the list
            ' Sort the items 

            .Items.Clear()
            For k As Integer = 0 To lsCount - 1
                .Items.Add(DirectCast(list(k), SortWrapper).sortItem)
            Next
            .EndUpdate()
        End With
    End Sub
#End Region

#Region "Listview1"
    Private Sub FillCombo1()
        ' ReloadCombo stays True while the items are replaced and index 0 is selected, then drops
        ' back to False.
        ReloadCombo = True
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add(txFromFolder)
        ComboBox1.Items.Add(txFromFile)
        ComboBox1.SelectedIndex = 0
        ReloadCombo = False
    End Sub


#End Region


#Region "Listview2"
    Private Function SearchFileId(FilePath As String) As Integer
        Try
            ' Apostrophes are doubled for the DataTable filter literal, so a path like C:\a'b.dwg
            ' is searched as 'C:\a''b.dwg'.
            Dim SafePath As String = Replace(FilePath, "'", "''")
            Dim resultsFiles As DataRow() = clsDbTools.dsFiles.Tables(0).Select("Location = '" & SafePath & "'")
            ' When several rows share a location, the first match's Id is returned. With no match
            ' the result is 0, and if an exception is thrown the function falls through and also
            ' returns 0, the Integer default.
            If resultsFiles.Count > 0 Then
                Return resultsFiles(0)("Id")
            Else
                Return 0
            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' The column order fixes the indexes that the sort routines receive as column numbers.
    ''' </summary>
    Private Sub List2ColumnsAdd()
        With ListView2
            .Columns.Clear()
            .Columns.Add(New ColHeader(txNumberName, 90, HorizontalAlignment.Left, True))
            .Columns.Add(New ColHeader(txIndex, 40, HorizontalAlignment.Left, True))
            .Columns.Add(New ColHeader(txUser, 40, HorizontalAlignment.Left, True))
            .Columns.Add(New ColHeader(txChangeDate, 70, HorizontalAlignment.Left, True))
            .Columns.Add(New ColHeader(txCreateDate, 70, HorizontalAlignment.Left, True))
            .Columns.Add(New ColHeader(txDeadline, 70, HorizontalAlignment.Left, True))
            .Columns.Add(New ColHeader(txDescr1, 90, HorizontalAlignment.Left, True))
            .Columns.Add(New ColHeader(txDescr2, 90, HorizontalAlignment.Left, True))
            .Columns.Add(New ColHeader(txLos, 30, HorizontalAlignment.Left, True))
            .Columns.Add(New ColHeader(txID, 30, HorizontalAlignment.Left, True))
            .Columns.Add(New ColHeader(txFileId, 32, HorizontalAlignment.Left, True))

        End With

    End Sub


#End Region

#Region "Layer"

    Private Sub LayoutSwitched() Handles cev.LayoutSwitched
        HighlightCurrentLayoutListview()
    End Sub

    Private Sub HighlightCurrentLayoutListview()
        ' Layout-switch events may arrive on a thread other than the UI thread. Invoke re-enters
        ' this same method on the control's thread before any ListView2 access.
        If Me.InvokeRequired Then
            Dim d As New DelgCLayout(AddressOf HighlightCurrentLayoutListview)
            Me.Invoke(d)
        Else
            Try
                ListView2.BeginUpdate()

                Dim CurrentLayout As String = MyDoc.ActiveLayout.Name
                ' The model space layout is renamed to txModelspace so it matches the text shown
                ' in the list.
                If CurrentLayout.ToLower = "model" Then CurrentLayout = txModelspace
                Dim CurrentDoc As String = MyDoc.FullName
                ' An unsaved drawing has an empty FullName, so its Name is used for the document
                ' match instead.
                If CurrentDoc = "" Then CurrentDoc = MyDoc.Name

                Dim selectedLayouts As New ArrayList
                If ListView2.SelectedItems.Count > 0 Then
                    For i As Integer = 0 To ListView2.SelectedItems.Count - 1
                        selectedLayouts.Add(ListView2.SelectedItems(i).Text)
                    Next
                End If

                Dim VisibleLayout As ListViewItem = Nothing
                Dim clrSelected As Color = ColorTranslator.FromHtml("#3399FF")
                ' Each item is recoloured from scratch. Checked items lose their icon (-1) and
                ' turn dark red, icon 7 turns gray, and any icon 2 is demoted to 3. The item
                ' matching the active layout then receives icon 2, so the marker moves to the
                ' current layout.
                For i As Integer = 0 To ListView2.Items.Count - 1
                    ListView2.Items(i).ForeColor = Color.Black

                    If ListView2.Items(i).Checked = True Then ListView2.Items(i).ImageIndex = -1

                    If ListView2.Items(i).ImageIndex = -1 Then
                        ListView2.Items(i).ForeColor = Color.DarkRed
                    Else
                        If ListView2.Items(i).ImageIndex = 7 Then
                            ListView2.Items(i).ForeColor = Color.Gray
                        Else
                            If ListView2.Items(i).ImageIndex = 2 Then
                                ListView2.Items(i).ImageIndex = 3
                            End If
                        End If
                    End If

                    ' Matching is by text only, so every item with this layout name gets icon 2.
                    ' VisibleLayout ends up as the last such item.
                    If ListView2.Items(i).Text = CurrentLayout Then VisibleLayout = ListView2.Items(i) : ListView2.Items(i).ImageIndex = 2

                    ' Selection colours take precedence. Otherwise, an item whose Tag contains the
                    ' current document's path (compared case-insensitively) gets a light blue
                    ' background.
                    If selectedLayouts.Contains(ListView2.Items(i).Text.ToString) Then
                        ListView2.Items(i).BackColor = clrSelected
                        ListView2.Items(i).ForeColor = Color.White
                    Else
                        If ListView2.Items(i).Tag.ToString.ToLower.Contains(CurrentDoc.ToLower) Then
                            ListView2.Items(i).BackColor = Color.AliceBlue
                        Else
                            ListView2.Items(i).BackColor = Color.Transparent
                        End If
                    End If

                Next

                If Not VisibleLayout Is Nothing Then
                    ' The list scrolls to the active layout only when nothing is selected.
                    If ListView2.SelectedItems.Count = 0 Then
                        VisibleLayout.EnsureVisible()
                    End If
                End If

            Catch ex As Exception
                Exit Sub
            Finally
                ' EndUpdate sits in Finally, so ListView2 redraws again even when the loop fails
                ' partway.
                ListView2.EndUpdate()
            End Try
        End If
    End Sub
#End Region

End Class
