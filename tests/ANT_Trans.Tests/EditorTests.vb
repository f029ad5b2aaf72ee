''' <summary>The translation editor transLang.Start(sender), driven as a user works it.</summary>
Public Class EditorTests

    ''' <summary>
    ''' Like every test in this class, it returns at once when RanInChild reports True, so the steps
    ''' below run only when that call returns False.
    ''' </summary>
    <Fact>
    Sub Start_shows_the_callers_table_where_it_was_left_with_the_dialog_in_the_users_language()
        If RanInChild(GetType(EditorTests)) Then Return
        ' The last argument picks the dialog language: with 4 the title and status below are
        ' German, while the tests that pass 5 expect English texts such as "Total: 6 - visible:
        ' 6".
        Register(CopySample(), OwnFile(), 4)
        ' These four registry values are expected back as the editor's Bounds (40, 30, 700, 500),
        ' so the window is placed from the stored position and size.
        SetReg("PosH", "40") : SetReg("PosV", "30") : SetReg("Width", "700") : SetReg("Height", "500")
        Dim d As New Driver
        ' The Driver runs its steps in the order they are added. This Await is retried on every
        ' 100 ms tick until the editor form exists, and each later step waits behind it.
        d.Await("editor shown", EditorShown())
        d.Do("check the editor", Sub()
                                     Dim f As Form = Editor()
                                     Assert.Equal("Spracheinstellungen", f.Text)
                                     Assert.Equal(New Rectangle(40, 30, 700, 500), f.Bounds)
                                     Dim g As DataGridView = Grid(f)
                                     ' The four fixed columns come first and are read-only. Every
                                     ' language column after them is editable, as the next
                                     ' assertion checks column by column.
                                     Assert.Equal({"ID", "Module", "Component", "Original", "German", "English"}, ColumnNames(g))
                                     Assert.Equal({True, True, True, True, False, False}, g.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.ReadOnly).ToArray())
                                     Assert.Equal(6, g.Rows.Count)
                                     ' The sample already holds an English text for this row,
                                     ' which the import tests later rely on when they check
                                     ' whether a text was overwritten.
                                     Assert.Equal("No CAD found", RowOf(g, "VA_txNoAcad").Cells("English").Value)
                                     ' 6 total and 6 visible, because no filter is set yet. The
                                     ' German wording matches language 4.
                                     Assert.Equal("Datensätze gesamt: 6 - sichtbar: 6", Status(f))
                                 End Sub)
        ' CloseEditor adds its steps after the checks, so the editor closes only once they have
        ' passed. The save question is answered No, so the sample file is not written.
        CloseEditor(d, "No", "Geänderte Datensätze speichern?")
        Dim t As New transLang
        ' Run blocks inside Start until the editor closes. It then asserts that no step failed and
        ' that every step was reached.
        d.Run(Sub() t.Start(New Caller()))
    End Sub

    <Fact>
    Sub Save_writes_the_table_and_the_place_and_translates_the_caller_anew()
        If RanInChild(GetType(EditorTests)) Then Return
        Dim sample As String = CopySample()
        Register(sample, OwnFile(), 5)
        Dim caller As New Caller
        Using first As New transLang
            ' After Init, the caller's txHello reads Hallo. The Hello asserted at the end can
            ' therefore only come from the save done in the editor.
            first.Init(5, caller, sample)               'as the plug-in's translation does: adds the caller's text
        End Using
        Assert.Equal("Hallo", caller.txHello)
        Dim d As New Driver
        d.Await("editor shown", EditorShown())
        d.Do("move, size, edit and save", Sub()
                                              Dim f As Form = Editor()
                                              ' The new bounds must come back from the registry as
                                              ' the strings "50", "60", "720" and "520" after the
                                              ' editor closes.
                                              f.SetBounds(50, 60, 720, 520)
                                              Dim g As DataGridView = Grid(f)
                                              EditCell(g, RowOf(g, "VA_txHello").Index, "English", "Hello")
                                              Click(f, "btnSave")
                                          End Sub)
        ' The file is read again on each tick until it holds the new text, so the close steps
        ' cannot start before the save has reached the sample file.
        d.Await("table saved", Function() Cell(ReadTable(sample), "VA_txHello", "English") = "Hello")
        CloseEditor(d, "No")
        ' VB needs the Call keyword to use a method of a New expression as a statement.
        d.Run(Sub() Call New transLang().Start(caller))

        Dim t As DataTable = ReadTable(sample)
        Assert.Equal({"ID", "Module", "Component", "Original", "German", "English"}, t.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToArray())
        ' Row 0 is the language header row: its language columns hold the language names rather
        ' than texts.
        Assert.Equal({"Language", "", "byCode", "Deutsch", "English"}, {t.Rows(0)("Module"), t.Rows(0)("Component"), t.Rows(0)("Original"), t.Rows(0)("German"), t.Rows(0)("English")})
        ' 7 rows: the 6 rows of the sample plus the one that Init added for the caller's text.
        Assert.Equal(7, t.Rows.Count)
        ' The ID column must still be AutoIncrement after the save and reload, so new rows keep
        ' getting their own IDs.
        Assert.True(t.Columns("ID").AutoIncrement)
        Assert.Equal({"50", "60", "720", "520"}, {GetReg("PosH"), GetReg("PosV"), GetReg("Width"), GetReg("Height")})
        Assert.Equal("Hello", caller.txHello)
    End Sub

    <Fact>
    Sub Open_file_shows_the_chosen_table_and_a_cancelled_choice_keeps_the_shown_one()
        If RanInChild(GetType(EditorTests)) Then Return
        Register(CopySample(), OwnFile(), 4)
        Dim other As String = Path.Combine(Home, "Other.xml")
        ' Other.xml has a header row and one text row, so the grid must show 2 rows once it is
        ' loaded, and it has a third language, French.
        WriteTable(other, {"German", "English", "French"},
                   {"Language", "", "byCode", "Deutsch", "English", "Français"},
                   {"frmOther.Panel1.btnOk", "TX_btnOk", "Übernehmen", "Übernehmen", "Apply", "Appliquer"})
        Dim d As New Driver
        d.Await("editor shown", EditorShown())
        d.Do("open file", Sub() Click(Editor(), "ToolStripButtonOpen"))
        ' Passing Nothing cancels the file dialog instead of choosing a file.
        d.Await("cancel the file dialog", AnswerFileDialog(Nothing))
        ' The check below waits until the dialog has gone, so it sees the table as it is after the
        ' cancel.
        d.Await("file dialog gone", Function() OpenForm("DialogForm") Is Nothing)
        d.Do("shown table kept", Sub() Assert.Equal(6, Grid(Editor()).Rows.Count))
        d.Do("open file again", Sub() Click(Editor(), "ToolStripButtonOpen"))
        d.Await("choose the other file", AnswerFileDialog(other))
        ' Both conditions are needed, because the grid still shows the old 6 rows for a moment
        ' after the file dialog closes.
        d.Await("other file shown", Function() OpenForm("DialogForm") Is Nothing AndAlso Grid(Editor()).Rows.Count = 2)
        d.Do("check", Sub()
                          Dim f As Form = Editor()
                          Dim g As DataGridView = Grid(f)
                          Assert.Equal({"ID", "Module", "Component", "Original", "German", "English", "French"}, ColumnNames(g))
                          ' The new French column is editable like the other language columns,
                          ' while the four fixed columns stay read-only.
                          Assert.Equal({True, True, True, True, False, False, False}, g.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.ReadOnly).ToArray())
                          Assert.Equal("Appliquer", RowOf(g, "TX_btnOk").Cells("French").Value)
                          Assert.Equal("Datensätze gesamt: 2 - sichtbar: 2", Status(f))
                          ' The title stays German, because opening another table does not change
                          ' the language stored in the registry.
                          Assert.Equal("Spracheinstellungen", f.Text)
                      End Sub)
        CloseEditor(d, "No", "Geänderte Datensätze speichern?")
        d.Run(Sub() Call New transLang().Start(New Caller()))
    End Sub

    <Fact>
    Sub Columns_are_added_copied_and_deleted_and_the_fixed_ones_refused()
        If RanInChild(GetType(EditorTests)) Then Return
        Register(CopySample(), OwnFile(), 4)
        Dim d As New Driver
        d.Await("editor shown", EditorShown())
        d.Do("add an empty column", Sub() Click(Editor(), "btnAdd"))
        d.Await("name it French", AnswerInputBox("New Column", "French"))
        d.Await("French shown", Function() Grid(Editor()).Columns.Contains("French"))
        d.Do("French is empty and editable", Sub()
                                                 Dim f As Form = Editor()
                                                 Assert.False(Grid(f).Columns("French").ReadOnly)
                                                 ' Every row of the new column, including the header
                                                 ' row, starts as DBNull.
                                                 Assert.True(Table(f).Rows.Cast(Of DataRow)().All(Function(r) IsDBNull(r("French"))))
                                             End Sub)
        d.Do("copy the German column", Sub()
                                           ' Copy works on the column of the selected cell. Here
                                           ' that is German, in row 2.
                                           SelectCell(Grid(Editor()), 2, "German")
                                           Click(Editor(), "btnCopy")
                                       End Sub)
        d.Await("name the copy Swiss", AnswerInputBox("New Column", "Swiss"))
        d.Await("Swiss shown", Function() Grid(Editor()).Columns.Contains("Swiss"))
        d.Do("Swiss holds the German texts", Sub()
                                                 Dim t As DataTable = Table(Editor())
                                                 ' The columns are compared as strings row by row, so
                                                 ' the copy must match German in every row.
                                                 Assert.Equal(t.Rows.Cast(Of DataRow)().Select(Function(r) r("German").ToString()), t.Rows.Cast(Of DataRow)().Select(Function(r) r("Swiss").ToString()))
                                                 ' The header row is copied too, so the new column is
                                                 ' labelled with the German language name.
                                                 Assert.Equal("Deutsch", t.Rows(0)("Swiss"))
                                                 Assert.True(t.Rows.Cast(Of DataRow)().All(Function(r) IsDBNull(r("French"))))
                                             End Sub)
        d.Do("delete the Swiss column", Sub()
                                            ' Delete removes the column of the selected cell. It
                                            ' is removed from both the DataTable and the grid, and
                                            ' the next Await checks both.
                                            SelectCell(Grid(Editor()), 1, "Swiss")
                                            Click(Editor(), "btnDelete")
                                        End Sub)
        d.Await("Swiss gone", Function() Not Table(Editor()).Columns.Contains("Swiss") AndAlso Not Grid(Editor()).Columns.Contains("Swiss"))
        d.Do("delete the Original column", Sub()
                                               SelectCell(Grid(Editor()), 1, "Original")
                                               Click(Editor(), "btnDelete")
                                           End Sub)
        ' Original is one of the fixed columns, so deleting it is refused with a message box,
        ' which this step confirms.
        d.Await("refused with txNotAlowed", AnswerMsgBox("Für diese Spalte nicht erlaubt", "OK"))
        d.Do("delete with a whole row selected", Sub()
                                                     Dim g As DataGridView = Grid(Editor())
                                                     g.ClearSelection()
                                                     ' With a whole row selected instead of one cell, no
                                                     ' column can be picked, and the editor asks for a
                                                     ' single field.
                                                     g.Rows(1).Selected = True
                                                     Click(Editor(), "btnDelete")
                                                 End Sub)
        d.Await("asked for one field", AnswerMsgBox("Please select one field in a column", "OK"))
        ' The step waits until the message box has closed. Only Swiss may be gone: French and
        ' every fixed column must remain.
        d.Await("columns kept", Function() OpenForm("MessageBoxForm") Is Nothing AndAlso
                                         ColumnNames(Grid(Editor())).SequenceEqual({"ID", "Module", "Component", "Original", "German", "English", "French"}))
        CloseEditor(d, "No", "Geänderte Datensätze speichern?")
        d.Run(Sub() Call New transLang().Start(New Caller()))
    End Sub

    ''' <summary>Other.xml: one row of the sample with other texts, one whose English the sample lacks, one new row, and French.</summary>
    Private Function OtherFile() As String
        ' The rows, in order, are: the header with French added; VA_txNoAcad with another English
        ' text and a French one; TX_btnCancel; and TX_btnOk, which is new and has no German text
        ' (Nothing).
        Dim other As String = Path.Combine(Home, "Other.xml")
        WriteTable(other, {"German", "English", "French"},
                   {"Language", "", "byCode", "Deutsch", "English", "Français"},
                   {"MibeBex2.MibeBex2", "VA_txNoAcad", "Kein CAD gefunden", "Kein CAD gefunden", "No CAD available", "Aucun CAD trouvé"},
                   {"frmMain.Panel1.btnCancel", "TX_btnCancel", "Abbrechen", "Abbrechen", "Cancel", "Annuler"},
                   {"frmOther.Panel1.btnOk", "TX_btnOk", "Übernehmen", Nothing, "Apply", "Appliquer"})
        Return other
    End Function

    Private Sub PressImportButton(d As Driver, name As String)
        d.Do("press " & name, Sub()
                                  Dim f As Form = ImportDialog()
                                  Dim b As Button = Ctl(Of Button)(f, name)
                                  ' The click shows modal dialogs, so it is posted through Later.
                                  ' The step then returns at once and the timer keeps ticking to
                                  ' answer them.
                                  Later(f, Sub() b.PerformClick())
                              End Sub)
    End Sub

    Private Sub CheckLanguages(d As Driver, ParamArray languages As String())
        d.Do("check " & String.Join(", ", languages), Sub()
                                                          Dim l As CheckedListBox = Ctl(Of CheckedListBox)(ImportDialog(), "CheckedListLanguages")
                                                          For Each lang As String In languages
                                                              ' IndexOf gives -1 for a language that is not
                                                              ' offered, and SetItemChecked then throws, which the
                                                              ' Driver records as a failure of this step.
                                                              l.SetItemChecked(l.Items.IndexOf(lang), True)
                                                          Next
                                                      End Sub)
    End Sub

    <Fact>
    Sub Import_merges_the_chosen_languages_of_another_table_and_cancel_leaves_the_table()
        If RanInChild(GetType(EditorTests)) Then Return
        Dim own As String = OwnFile()
        Register(CopySample(), own, 4)
        Dim other As String = OtherFile()
        Dim d As New Driver
        d.Await("editor shown", EditorShown())
        d.Do("import", Sub() Click(Editor(), "ToolStripButtonImport"))
        d.Await("choose the other file", AnswerFileDialog(other))
        d.Await("import dialog shown", Function() ImportDialog() IsNot Nothing)
        d.Do("it offers the other file's languages", Sub()
                                                         Dim f As Form = ImportDialog()
                                                         Assert.Equal({"German", "English", "French"}, Ctl(Of CheckedListBox)(f, "CheckedListLanguages").Items.Cast(Of Object)().Select(Function(o) o.ToString()))
                                                         ' Overwrite starts unticked, so by default an import
                                                         ' fills only the texts that are missing.
                                                         Assert.False(Ctl(Of CheckBox)(f, "chkOverwrite").Checked)
                                                     End Sub)
        CheckLanguages(d, "English", "French")
        ' The first pass cancels after ticking the languages, to show that a cancel changes
        ' nothing in the table.
        PressImportButton(d, "btnCancel")
        d.Await("import dialog gone", Function() ImportDialog() Is Nothing)
        d.Do("table unchanged", Sub()
                                    Assert.Equal(6, Grid(Editor()).Rows.Count)
                                    Assert.False(Table(Editor()).Columns.Contains("French"))
                                End Sub)
        d.Do("import again", Sub() Click(Editor(), "ToolStripButtonImport"))
        d.Await("choose the other file", AnswerFileDialog(other))
        d.Await("import dialog shown", Function() ImportDialog() IsNot Nothing)
        CheckLanguages(d, "English", "French")
        PressImportButton(d, "btnImport")
        ' 3 is the number of text rows in Other.xml, not counting the header row.
        d.Await("told how many", AnswerMsgBox("Records imported: 3", "OK"))
        d.Await("import dialog gone", Function() ImportDialog() Is Nothing AndAlso OpenForm("MessageBoxForm") Is Nothing)
        d.Do("merged", Sub()
                           Dim g As DataGridView = Grid(Editor())
                           Assert.Equal({"ID", "Module", "Component", "Original", "German", "English", "French"}, ColumnNames(g))
                           Assert.Equal({True, True, True, True, False, False, False}, g.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.ReadOnly).ToArray())
                           ' 7 rows: the 6 rows of the sample plus TX_btnOk, the only component
                           ' the sample lacks.
                           Assert.Equal(7, g.Rows.Count)
                           Dim t As DataTable = Table(Editor())
                           ' The header row also takes the French language name from the other
                           ' file.
                           Assert.Equal("Français", t.Rows(0)("French"))
                           ' Overwrite is off, so the existing English text is kept while the
                           ' missing French one is filled in.
                           Assert.Equal("No CAD found", Cell(t, "VA_txNoAcad", "English"))
                           Assert.Equal("Aucun CAD trouvé", Cell(t, "VA_txNoAcad", "French"))
                           ' The sample has no English text for this row, so the imported "Cancel"
                           ' fills the gap.
                           Assert.Equal("Cancel", Cell(t, "TX_btnCancel", "English"))
                           Dim added As DataRow = t.Select("Component='TX_btnOk'").Single()
                           ' The German of the new row was Nothing in Other.xml and stays empty,
                           ' so ToString gives "".
                           Assert.Equal({"frmOther.Panel1.btnOk", "Übernehmen", "", "Apply", "Appliquer"}, {added("Module"), added("Original"), added("German").ToString(), added("English"), added("French")})
                           ' Every ID is distinct, so the imported row received a new ID of its
                           ' own.
                           Assert.Equal(7, t.Rows.Cast(Of DataRow)().Select(Function(r) r("ID")).Distinct().Count())
                       End Sub)
        CloseEditor(d, "No", "Geänderte Datensätze speichern?")
        d.Run(Sub() Call New transLang().Start(New Caller()))

        Dim ownTable As DataTable = ReadTable(own)
        ' After the run, the own file also holds rows for the texts that the import used, with
        ' their Original texts.
        Assert.Equal("Records imported", Cell(ownTable, "VA_txImported", "Original"))
        Assert.Equal("Import", Cell(ownTable, "TX_btnImport", "Original"))
    End Sub

    <Fact>
    Sub Import_asks_for_a_language_and_overwrites_texts_only_when_told()
        If RanInChild(GetType(EditorTests)) Then Return
        Register(CopySample(), OwnFile(), 4)
        Dim other As String = OtherFile()
        Dim d As New Driver
        d.Await("editor shown", EditorShown())
        d.Do("import", Sub() Click(Editor(), "ToolStripButtonImport"))
        d.Await("choose the other file", AnswerFileDialog(other))
        d.Await("import dialog shown", Function() ImportDialog() IsNot Nothing)
        PressImportButton(d, "btnImport")
        ' With no language ticked, pressing Import only asks for one. The next Await checks that
        ' the import dialog stays open.
        d.Await("asked for a language", AnswerMsgBox("Please select at least one language", "OK"))
        d.Await("import dialog still open", Function() OpenForm("MessageBoxForm") Is Nothing AndAlso ImportDialog() IsNot Nothing)
        CheckLanguages(d, "English")
        d.Do("tick overwrite", Sub() Ctl(Of CheckBox)(ImportDialog(), "chkOverwrite").Checked = True)
        PressImportButton(d, "btnImport")
        d.Await("told how many", AnswerMsgBox("Records imported: 3", "OK"))
        d.Await("import dialog gone", Function() ImportDialog() Is Nothing AndAlso OpenForm("MessageBoxForm") Is Nothing)
        d.Do("English overwritten, French not taken", Sub()
                                                          Dim t As DataTable = Table(Editor())
                                                          ' With overwrite ticked, the existing English text
                                                          ' is replaced by the text from the other file.
                                                          Assert.Equal("No CAD available", Cell(t, "VA_txNoAcad", "English"))
                                                          ' TX_btnSave is not in Other.xml, so overwrite
                                                          ' leaves its English text untouched.
                                                          Assert.Equal("Save", Cell(t, "TX_btnSave", "English"))
                                                          ' Only English was ticked, so the French column of
                                                          ' the other file is not taken.
                                                          Assert.False(t.Columns.Contains("French"))
                                                      End Sub)
        CloseEditor(d, "No", "Geänderte Datensätze speichern?")
        d.Run(Sub() Call New transLang().Start(New Caller()))
    End Sub

    ''' <summary>Types text into the filter box and presses Enter (the key goes to the text box, as from the keyboard).</summary>
    Private Sub FilterWithEnter(f As Form, text As String)
        ' Item is cast to ToolStripTextBox so that its inner TextBox can be reached.
        Dim box As ToolStripTextBox = CType(Item(f, "ToolStripTextBoxFilter"), ToolStripTextBox)
        box.Text = text
        ' OnKeyDown is protected, so it is called through reflection on the inner TextBox. This
        ' raises KeyDown as a real Enter key press would.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(box.TextBox, {New KeyEventArgs(Keys.Enter)})
    End Sub

    <Fact>
    Sub Filter_shows_the_rows_with_the_text_in_any_text_column_and_reset_shows_all()
        If RanInChild(GetType(EditorTests)) Then Return
        Register(CopySample(), OwnFile(), 5)
        Dim d As New Driver
        d.Await("editor shown", EditorShown())
        d.Do("filter on Speichern with Enter", Sub() FilterWithEnter(Editor(), "Speichern"))
        d.Do("one row", Sub()
                            Dim f As Form = Editor()
                            ' "Speichern" occurs only in the TX_btnSave row. The status is English
                            ' because this test registers language 5.
                            Assert.Equal("TX_btnSave", Grid(f).Rows.Cast(Of DataGridViewRow)().Single().Cells("Component").Value)
                            Assert.Equal("Total: 6 - visible: 1", Status(f))
                        End Sub)
        d.Do("reset", Sub() Item(Editor(), "ToolStripButtonReset").PerformClick())
        d.Do("all rows", Sub()
                             Assert.Equal(6, Grid(Editor()).Rows.Count)
                             Assert.Equal("Total: 6 - visible: 6", Status(Editor()))
                         End Sub)
        d.Do("filter on cad with the button", Sub()
                                                  ' Lower-case "cad" still finds the row with "CAD",
                                                  ' so the filter ignores case.
                                                  Item(Editor(), "ToolStripTextBoxFilter").Text = "cad"
                                                  Item(Editor(), "ToolStripButtonFilter").PerformClick()
                                              End Sub)
        d.Do("the row of any case", Sub()
                                        Assert.Equal("VA_txNoAcad", Grid(Editor()).Rows.Cast(Of DataGridViewRow)().Single().Cells("Component").Value)
                                        Assert.Equal("Total: 6 - visible: 1", Status(Editor()))
                                    End Sub)
        ' A text with a single quote must give no rows, and no exception, which the Driver would
        ' record as a failure of this step.
        d.Do("filter on a quote", Sub() FilterWithEnter(Editor(), "O'Neil"))
        d.Do("no row", Sub() Assert.Equal("Total: 6 - visible: 0", Status(Editor())))
        ' An empty filter confirmed with Enter shows every row again, just as Reset does.
        d.Do("empty filter with Enter", Sub() FilterWithEnter(Editor(), ""))
        d.Do("all rows again", Sub() Assert.Equal("Total: 6 - visible: 6", Status(Editor())))
        CloseEditor(d, "No")
        d.Run(Sub() Call New transLang().Start(New Caller()))
    End Sub

    <Fact>
    Sub Select_language_saves_it_and_translates_the_dialog_and_own_translation_shows_the_default_file()
        If RanInChild(GetType(EditorTests)) Then Return
        Dim own As String = OwnFile()
        Register(CopySample(), own, 4)
        Dim d As New Driver
        d.Await("editor shown", EditorShown())
        d.Do("Extras, Select Language", Sub() Item(Editor(), "mnuMyLanguage").PerformClick())
        d.Do("the languages of the default file, the saved one chosen", Sub()
                                                                            Dim f As Form = Editor()
                                                                            ' The menu item shows ToolStrip2, which holds the
                                                                            ' language combo box and the update button.
                                                                            Assert.True(Ctl(Of ToolStrip)(f, "ToolStrip2").Visible)
                                                                            Dim combo As ToolStripComboBox = CType(Item(f, "ComboLanguage"), ToolStripComboBox)
                                                                            Assert.Equal({"byCode", "Deutsch", "English"}, combo.Items.Cast(Of Object)().Select(Function(o) o.ToString()))
                                                                            Assert.Equal("Deutsch", combo.SelectedItem)
                                                                            ' Index 2 is "English". The Await below expects the
                                                                            ' title "Languages", and the registry value is then
                                                                            ' "5".
                                                                            combo.SelectedIndex = 2
                                                                            Click(f, "btLangUpdate")
                                                                        End Sub)
        d.Await("dialog in English", Function() Editor().Text = "Languages")
        d.Do("language saved, caller's table still shown", Sub()
                                                               Assert.Equal("5", GetReg("Language"))
                                                               ' Changing the language re-translates the dialog but
                                                               ' keeps the caller's table shown, still with 6 rows.
                                                               Assert.Equal("Total: 6 - visible: 6", Status(Editor()))
                                                           End Sub)
        d.Do("Extras, Own Translation", Sub() Item(Editor(), "mnuOwnTrans").PerformClick())
        d.Do("the default file shown", Sub()
                                           Dim f As Form = Editor()
                                           Dim rows As Integer = ReadTable(own).Rows.Count
                                           ' More than 6 rows tells the default file apart from
                                           ' the caller's table of 6 rows.
                                           Assert.True(rows > 6)
                                           Assert.Equal(rows, Grid(f).Rows.Count)
                                           Assert.Equal("Languages", RowOf(Grid(f), "TX_transLang").Cells("English").Value)
                                           Assert.Equal("Total: " & rows & " - visible: " & rows, Status(f))
                                       End Sub)
        CloseEditor(d, "No")
        d.Run(Sub() Call New transLang().Start(New Caller()))
    End Sub

    <Fact>
    Sub Closing_with_changes_asks_to_save_and_saves_only_on_yes()
        If RanInChild(GetType(EditorTests)) Then Return
        Dim sample As String = CopySample()
        Register(sample, OwnFile(), 4)
        ' No runs first, so the file still holds "Save" when it is checked. If Yes ran first, the
        ' No pass would find "Store".
        For Each answer As String In {"No", "Yes"}
            ' Each pass gets a new Driver, because a Driver keeps its step position and its
            ' failures and is never reset.
            Dim d As New Driver
            d.Await("editor shown", EditorShown())
            d.Do("edit a text", Sub()
                                    Dim g As DataGridView = Grid(Editor())
                                    EditCell(g, RowOf(g, "TX_btnSave").Index, "English", "Store")
                                End Sub)
            CloseEditor(d, answer, "Geänderte Datensätze speichern?")
            d.Run(Sub() Call New transLang().Start(New Caller()))
            Assert.Equal(If(answer = "Yes", "Store", "Save"), Cell(ReadTable(sample), "TX_btnSave", "English"))
        Next
    End Sub

    <Fact>
    Sub Start_on_a_damaged_own_file_shows_the_errors_and_the_callers_table_and_keeps_the_file()
        If RanInChild(GetType(EditorTests)) Then Return
        Dim own As String = OwnFile()
        ' Only the first 200 characters of the own file are kept, so it can no longer be read as a
        ' table.
        File.WriteAllText(own, File.ReadAllText(own).Substring(0, 200))
        Dim damaged As String = File.ReadAllText(own)
        Register(CopySample(), own, 4)
        Dim d As New Driver
        d.Await("errors answered, editor shown", Function()
                                                     ' AnswerMsgBox returns a step, which is invoked here
                                                     ' on every tick. Error boxes are answered while the
                                                     ' step waits for the editor, and it returns True
                                                     ' only once the editor is shown.
                                                     AnswerMsgBox("Cannot find table 0", "OK")()
                                                     Return Editor() IsNot Nothing
                                                 End Function)
        d.Do("check the table", Sub() Assert.Equal(6, Grid(Editor()).Rows.Count))
        CloseEditor(d, "No")
        d.Run(Sub() Call New transLang().Start(New Caller()))
        ' The damaged file must be byte for byte the same after the run, so it is not rewritten.
        Assert.Equal(damaged, File.ReadAllText(own))
    End Sub

    <Fact>
    Sub A_list_views_column_order_is_restored_and_a_list_view_never_saved_keeps_its_own()
        If RanInChild(GetType(EditorTests)) Then Return
        ' Common is reached by name through reflection on the assembly of transLang, and its
        ' methods are invoked on Nothing as Shared members.
        Dim common As Type = GetType(transLang).Assembly.GetType("BribeRel.Common")
        Dim newList = Function()
                          Dim lv As New ListView With {.Name = "lvColumns", .View = View.Details}
                          For Each n As String In {"colA", "colB", "colC"}
                              lv.Columns.Add(New ColumnHeader With {.Name = n, .Text = n})
                          Next
                          Return lv
                      End Function
        Dim fresh As ListView = newList()
        ' Reading the order for a list view that was never saved leaves its own order, 0, 1, 2.
        common.GetMethod("ReadControls").Invoke(Nothing, {fresh})
        Assert.Equal({0, 1, 2}, fresh.Columns.Cast(Of ColumnHeader)().Select(Function(c) c.DisplayIndex).ToArray())
        ' Moving colC to position 0 shifts the others: colA becomes 1 and colB becomes 2, giving
        ' {1, 2, 0}.
        fresh.Columns("colC").DisplayIndex = 0
        common.GetMethod("SaveControls").Invoke(Nothing, {fresh})
        Dim restored As ListView = newList()
        ' A new list view with the same name and columns receives the saved order, so the order is
        ' stored outside the control.
        common.GetMethod("ReadControls").Invoke(Nothing, {restored})
        Assert.Equal({1, 2, 0}, restored.Columns.Cast(Of ColumnHeader)().Select(Function(c) c.DisplayIndex).ToArray())
    End Sub

End Class
