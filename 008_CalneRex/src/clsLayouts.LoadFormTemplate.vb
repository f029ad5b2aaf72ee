' Prepares and maintains the control's layout list inside the CAD host. LoadFormTemplate seeds the
' plugin data table with five paper-format entries, each with its own child rows. ReloadDb
' rebuilds both list views and the combo box, restores control settings, and starts Timer1.
' ListView2 is sorted by wrapping its items in SortWrapper and re-adding them in order. After the
' LAYOUT_CONTROL command ends, its rows are recoloured to mark the active layout. AcInit fills the
' shared Acad and MyDoc fields that the highlighting reads, and Common.ProgName must be set before
' settings are read or saved.
Imports myAcad = GrxCAD

Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl

#Region "Methods"

    ''' <summary>
    ''' Safe to run repeatedly: a format is written only when no FORM row for its PDF name exists
    ''' yet. Only GrxCAD runtime exceptions are caught here, so file or data errors reach the
    ''' caller.
    ''' </summary>
    Private Sub LoadFormTemplate()
        Try
            Dim FileName As String = "CALDATEC-TELVOVAN.dwg"
            Dim InternFile As String = basInit.AppPath & "\"
            Dim ExternFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Documents\"
            If IO.Directory.Exists(ExternFolder) = False Then IO.Directory.CreateDirectory(ExternFolder)
            ' The template is copied into the shared data folder only when it is missing there and
            ' present beside the application, so an existing copy is never overwritten.
            If IO.File.Exists(ExternFolder & FileName) = False And IO.File.Exists(InternFile & FileName) Then IO.File.Copy(InternFile & FileName, ExternFolder & FileName, True)
            ' The stored path keeps the %programdata% token unexpanded, so whatever reads it must
            ' expand the variable itself.
            Dim DBPath As String = "%programdata%\CALDATEC\Documents\" & FileName

            ' Template hinzufügen
            Dim FormatNamesPdf() As String = {"A0 PDF", "A1 PDF", "A2 PDF", "A3 PDF", "A4 PDF"}
            Dim FormatNamesDgn() As String = {"A0", "A1", "A2", "A3", "A4"}

            ' Both arrays are indexed by the same i, so their order must match. For example, i = 2
            ' pairs "A2 PDF" with "A2".
            For i As Integer = 0 To FormatNamesPdf.Count - 1
                Dim str As String = FormatNamesPdf(i)
                Dim DgnFormat As String = FormatNamesDgn(i)

                ' Selektion
                Dim dra() As DataRow = clsDbTools.dsPluginData.Tables(0).Select("Allocation like 'FORM' and Plugin like 'Layoutmanager' and Item like '" & str & "'")
                ' No matching row means this format has not been seeded. Otherwise the whole block
                ' is skipped, and existing child rows are left unchanged.
                If dra.Count = 0 Then

                    'Formatname eintragen
                    Dim drm As DataRow = clsDbTools.dsPluginData.Tables(0).NewRow
                    drm.Item("Item") = str
                    drm.Item("Plugin") = "Layoutmanager"
                    drm.Item("Allocation") = "FORM"
                    ' The ukey seeds follow the index, e.g. for i = 2 the parent uses "X2" and its
                    ' three children use "X2a", "X2b" and "X2c".
                    drm.Item("ukey") = Common.CreateUKey("X" & i.ToString)
                    clsDbTools.dsPluginData.Tables(0).Rows.Add(drm)
                    clsDbTools.UpdateDbChanges()

                    ' The parent is saved first and then selected again, so that its ID is read
                    ' from the table after UpdateDbChanges.
                    Dim dra1() As DataRow = clsDbTools.dsPluginData.Tables(0).Select("Allocation like 'FORM' and Plugin like 'Layoutmanager' and Item like '" & str & "'")
                    If dra1.Count > 0 Then
                        ' Each of the three child rows stores this ID as a string in IDF, which
                        ' links it to the format row.
                        Dim index As Integer = dra1(0).Item("ID")
                        Dim dre As DataRow
                        Dim druser, drshort As DataRow

                        ' Pfad
                        dre = clsDbTools.dsPluginData.Tables(0).NewRow
                        dre.Item("IDF") = index.ToString
                        dre.Item("Plugin") = "Layoutmanager"
                        dre.Item("Item") = "Template"
                        dre.Item("ValChar") = DBPath
                        dre.Item("ukey") = Common.CreateUKey("X" & i.ToString & "a")
                        clsDbTools.dsPluginData.Tables(0).Rows.Add(dre)

                        ' Einpassen
                        druser = clsDbTools.dsPluginData.Tables(0).NewRow
                        druser.Item("IDF") = index.ToString
                        druser.Item("Plugin") = "Layoutmanager"
                        druser.Item("Item") = "Page"
                        ' For i = 0 this stores "A0 Eingepasst", while the Short row below stores
                        ' just "A0".
                        druser.Item("ValChar") = DgnFormat & " Eingepasst"
                        druser.Item("ukey") = Common.CreateUKey("X" & i.ToString & "b")
                        clsDbTools.dsPluginData.Tables(0).Rows.Add(druser)

                        ' Format
                        drshort = clsDbTools.dsPluginData.Tables(0).NewRow
                        drshort.Item("IDF") = index.ToString
                        drshort.Item("Plugin") = "Layoutmanager"
                        drshort.Item("Item") = "Short"
                        drshort.Item("ValChar") = DgnFormat
                        drshort.Item("ukey") = Common.CreateUKey("X" & i.ToString & "c")
                        clsDbTools.dsPluginData.Tables(0).Rows.Add(drshort)

                        ' The child rows are saved together in a second update. If the re-select
                        ' finds nothing, the parent is left without children.
                        clsDbTools.UpdateDbChanges()
                    End If

                End If
            Next
        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Sub
    ''' <summary>
    ''' FastMode skips the database reload and only rebuilds the UI. Without FastMode, a failed
    ''' reload leaves the form exactly as it was.
    ''' </summary>
    Private Sub ReloadDb(Optional FastMode As Boolean = False)
        If FastMode = False Then
            If clsDbTools.ReloadDb = False Then Exit Sub
        End If

        ' ListView1 becomes a header-less two-column list with a description column and a value
        ' column.
        ListView1.Columns.Clear()
        ListView1.Columns.Add("Descr", 125)
        ListView1.Columns.Add("Value", 400)
        ListView1.HeaderStyle = ColumnHeaderStyle.None

        List2ColumnsAdd()

        FillCombo1()

        ' The combo box is filled first and then disabled.
        ComboBox1.Enabled = False

        ResetForm()
        GetSettings()

        ' The timer starts only after the form has been reset and its settings restored, and it
        ' then fires every 3000 ms.
        Timer1.Interval = 3000
        Timer1.Start()
    End Sub
    ''' <summary>
    ''' ProgName is set before any control is read, because Common.ReadControls is called with no
    ''' other context for where to read from.
    ''' </summary>
    Private Sub GetSettings()
        Common.ProgName = "TELVOVAN-Tools\" & Me.Name

        Dim ctld As Control
        For Each ctld In Me.Controls
            Common.ReadControls(ctld, 0)
        Next
    End Sub
    ''' <summary>
    ''' Mirrors GetSettings, using the same ProgName, so values saved here are found again on the
    ''' next read. Only the control's direct children are passed in.
    ''' </summary>
    Public Sub SaveSettings()
        Common.ProgName = "TELVOVAN-Tools\" & Me.Name

        Dim ctld As Control
        For Each ctld In Me.Controls
            Common.SaveControls(ctld, 0)
        Next
    End Sub
    ''' <summary>
    ''' MyDoc ends up Nothing when no application object is obtained or its active document cannot
    ''' be read, so code using MyDoc depends on this having run.
    ''' </summary>
    Private Sub AcInit()
        Acad = GetObject(, "GCAD.Application")
        If Not Acad Is Nothing Then
            Try
                MyDoc = Acad.ActiveDocument
            Catch ex As myAcad.Runtime.Exception
                MyDoc = Nothing
            End Try
        Else
            MyDoc = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Although named for ListView1, this sorts ListView2. The direction is stored on the header of
    ''' column 0, while the sort keys come from Column.
    ''' </summary>
    Private Sub listView1_Sort(ByVal Column As Integer, ByVal Ascending As Boolean)
        With ListView2
            Dim ch As ColHeader = .Columns(0)

            ch.ascending = Ascending

            Dim items As Integer = .Items.Count

            ' Temporarily suspend repaint to user
            .BeginUpdate()

            ' Load all the items into the array
            Dim list As New ArrayList
            Dim i As Integer = 0
            Do While i <= (items - 1)
                ' Each item is wrapped with the column index, so the comparer compares that
                ' column's text rather than the whole item.
                list.Add(New SortWrapper(.Items(i), Column))

                i += 1
            Loop

            ' Sort the list in place
            list.Sort(0, list.Count, New SortWrapper.SortComparer(ch.ascending))

            ' Clear the list, then add back in with the new order
            .Items.Clear()

            ' The list was cleared above, so re-adding the wrapped items in sorted order is what
            ' changes the visible order.
            Dim n As Integer = 0

            Do While n <= (items - 1)
                .Items.Add((CType(list(n), SortWrapper)).sortItem)
                n += 1
            Loop

            ' All done
            .EndUpdate()
        End With
    End Sub
    Private Sub listView1_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs)
        With ListView2
            Dim ch As ColHeader = .Columns(e.Column)
            ' Flipping the clicked column's flag means a second click on the same column reverses
            ' the order. ColHeaders start as ascending, as set in List2ColumnsAdd.
            ch.ascending = Not ch.ascending
            Dim items As Integer = .Items.Count

            ' Temporarily suspend repaint to user
            .BeginUpdate()

            ' Load all the items into the array
            Dim list As New ArrayList
            Dim i As Integer = 0
            Do While i <= (items - 1)
                list.Add(New SortWrapper(.Items(i), e.Column))
                i += 1
            Loop

            ' Sort the list in place
            list.Sort(0, list.Count, New SortWrapper.SortComparer(ch.ascending))

            ' Clear the list, then add back in with the new order
            .Items.Clear()

            Dim n As Integer = 0

            Do While n <= (items - 1)
                .Items.Add((CType(list(n), SortWrapper)).sortItem)
                n += 1
            Loop

            ' All done
            .EndUpdate()
        End With
    End Sub
    Private Sub FillCombo1()
        ' ReloadCombo stays True while the items are replaced and index 0 is selected, so code
        ' reading the flag can tell these changes from a user's choice.
        ReloadCombo = True

        ComboBox1.Items.Clear()
        ComboBox1.Items.Add(txFromFolder)
        ComboBox1.Items.Add(txFromFile)
        ComboBox1.SelectedIndex = 0

        ReloadCombo = False
    End Sub
    Private Function SearchFileId(ByVal FilePath As String) As Integer
        Try
            ' Single quotes are doubled for the filter syntax, e.g. C:\a'b.dwg becomes
            ' C:\a''b.dwg. Wildcard characters in the path still act as LIKE patterns.
            Dim dra() As DataRow = clsDbTools.dsFiles.Tables(0).Select("Location like '" & Replace(FilePath, "'", "''") & "'")
            If dra.Count > 0 Then
                ' When several rows match, the first one in table order wins.
                Return dra(0).Item("Id")
            Else
                ' Zero means no match. A caught GrxCAD exception also ends with the Integer
                ' default of 0.
                Return 0
            End If
        Catch ex As myAcad.Runtime.Exception

        End Try
    End Function
    ''' <summary>
    ''' The column order fixes the index that SortWrapper sorts by. The first column's text is what
    ''' the highlighting compares with the layout name.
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
    ''' <summary>
    ''' Only the end of the LAYOUT_CONTROL command triggers a repaint of the markers; all other
    ''' commands are ignored.
    ''' </summary>
    Private Sub LayoutSwitched2(ByVal sender As Object, e As myAcad.ApplicationServices.CommandEventArgs) Handles cev.CommandEnded
        If e.GlobalCommandName = "LAYOUT_CONTROL" Then
            HighlightCurrentLayoutListview()
        End If
    End Sub
    Private Sub HighlightCurrentLayoutListview()
        ' The command event may be raised off the UI thread, so the call is re-entered on the
        ' control's thread before any ListView access.
        If Me.InvokeRequired Then
            Dim d As New DelgCLayout(AddressOf HighlightCurrentLayoutListview)
            Me.Invoke(d)
        Else
            Try
                ListView2.BeginUpdate()

                Dim name As String = MyDoc.ActiveLayout.Name
                ' The model tab is matched case-insensitively and shown under the localized
                ' txModelspace text, so it can equal a row's text.
                If name.ToLower = "model" Then name = txModelspace

                Dim file As String = MyDoc.FullName
                ' An unsaved drawing has no full path, so its name is used for the Tag comparison
                ' instead.
                If file = "" Then file = MyDoc.Name

                ' Selected Filenames
                Dim selectedFilenames As New ArrayList
                ' The selected texts are collected before any colours change, so the selection can
                ' still get its highlight colour after the loop resets the rest.
                If ListView2.SelectedItems.Count > 0 Then
                    For i As Integer = 0 To ListView2.SelectedItems.Count - 1
                        Dim filename As String = ListView2.SelectedItems.Item(i).Text
                        selectedFilenames.Add(filename)
                    Next
                End If
                Dim lvi As ListViewItem = Nothing
                Dim markerGesetzt As Color = ColorTranslator.FromHtml("#3399FF")
                ' For each row, the foreground is reset to black first, then coloured by icon
                ' state. Checked rows lose their icon and therefore turn dark red, and icon 7
                ' turns grey.
                For i = 0 To ListView2.Items.Count - 1
                    ' Zuerst alles schwarz
                    ListView2.Items(i).ForeColor = System.Drawing.Color.Black

                    ' Alle gecheckten transparent
                    If ListView2.Items(i).Checked Then ListView2.Items(i).ImageIndex = -1

                    ' Und bei allen Transparenten den Text markieren
                    If ListView2.Items(i).ImageIndex = -1 Then
                        ListView2.Items(i).ForeColor = Color.DarkRed
                    ElseIf ListView2.Items(i).ImageIndex = 7 Then
                        ListView2.Items(i).ForeColor = Color.Gray
                    ElseIf ListView2.Items(i).ImageIndex = 2 Then ' Altes Icon wiederherstellen
                        ' Icon 2 marks the previously current layout. Turning it back to 3 before
                        ' the new match is marked lets the marker move, e.g. the old row goes from
                        ' 2 to 3 while the new one becomes 2.
                        ListView2.Items(i).ImageIndex = 3
                    End If

                    ' Aktuellen Layoutnamen markieren
                    If ListView2.Items(i).Text = name Then
                        ' Every row whose text equals the layout name gets icon 2, and lvi keeps
                        ' the last of them.
                        lvi = ListView2.Items(i)
                        ListView2.Items(i).ImageIndex = 2
                    End If

                    ' A selection outranks the file match: selected rows turn blue with white
                    ' text, and rows whose Tag contains the current drawing's path, compared
                    ' case-insensitively, get a light background.
                    If selectedFilenames.Contains(ListView2.Items(i).Text.ToString) Then
                        ListView2.Items(i).BackColor = markerGesetzt
                        ListView2.Items(i).ForeColor = Color.White
                    ElseIf ListView2.Items(i).Tag.ToString.ToLower.Contains(file.ToLower) Then
                        ListView2.Items(i).BackColor = Color.AliceBlue
                    Else
                        ListView2.Items(i).BackColor = Color.Transparent
                    End If
                Next

                ' The view scrolls to the active layout only when nothing is selected, so a user's
                ' selection is not scrolled away.
                If Not lvi Is Nothing Then
                    If ListView2.SelectedItems.Count = 0 Then lvi.EnsureVisible()
                End If

            Catch ex As GrxCAD.Runtime.Exception

            Finally
                ' EndUpdate sits in Finally so that repainting resumes even when reading the
                ' document throws.
                ListView2.EndUpdate()
            End Try
        End If

    End Sub

#End Region

End Class
