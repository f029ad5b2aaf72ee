Imports ANT_Trans

''' <summary>Issue 3: the translation editor transLang.Start(sender), driven as a user works it.</summary>
Public Class EditorTests

    <Fact>
    Sub Start_shows_the_callers_table_where_it_was_left_with_the_dialog_in_the_users_language()
        If RanInChild(GetType(EditorTests)) Then Return
        Register(CopySample(), OwnFile(), 4)
        SetReg("PosH", "40") : SetReg("PosV", "30") : SetReg("Width", "700") : SetReg("Height", "500")
        Dim d As New Driver
        d.Await("editor shown", EditorShown())
        d.Do("check the editor", Sub()
                                     Dim f As Form = Editor()
                                     Assert.Equal("Spracheinstellungen", f.Text)
                                     Assert.Equal(New Rectangle(40, 30, 700, 500), f.Bounds)
                                     Dim g As DataGridView = Grid(f)
                                     Assert.Equal({"ID", "Module", "Component", "Original", "German", "English"}, ColumnNames(g))
                                     Assert.Equal({True, True, True, True, False, False}, g.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.ReadOnly).ToArray())
                                     Assert.Equal(6, g.Rows.Count)
                                     Assert.Equal("No CAD found", RowOf(g, "VA_txNoAcad").Cells("English").Value)
                                     Assert.Equal("Datensätze gesamt: 6 - sichtbar: 6", Status(f))
                                 End Sub)
        CloseEditor(d, "No", "Geänderte Datensätze speichern?")
        Dim t As New transLang
        d.Run(Sub() t.Start(New Caller()))
    End Sub

End Class
