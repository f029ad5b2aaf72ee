''' <summary>Finding and working the open forms (editor, import dialog, MsgBox, InputBox, file dialog).</summary>
Friend Module Ui

    Const TransKey As String = "HKEY_CURRENT_USER\Software\CALDATEC\Translations"

    Sub SetReg(name As String, value As String)
        Registry.SetValue(TransKey, name, value)
    End Sub

    Function GetReg(name As String) As String
        Return CStr(Registry.GetValue(TransKey, name, Nothing))
    End Function

    ''' <summary>The last visible open form whose type name is typeName, or Nothing.</summary>
    Function OpenForm(typeName As String) As Form
        Return Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = typeName)
    End Function

    Function Editor() As transLang
        Return CType(OpenForm("transLang"), transLang)
    End Function

    Function ImportDialog() As frmImport
        Return CType(OpenForm("frmImport"), frmImport)
    End Function

    ''' <summary>The control called name below root (depth first).</summary>
    Function Ctl(Of T As Control)(root As Control, name As String) As T
        For Each c As Control In root.Controls
            If c.Name = name AndAlso TypeOf c Is T Then Return CType(c, T)
            Dim found As T = Ctl(Of T)(c, name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>The tool strip or menu item called name in any strip below root.</summary>
    Function Item(root As Control, name As String) As ToolStripItem
        For Each c As Control In root.Controls
            If TypeOf c Is ToolStrip Then
                Dim found As ToolStripItem = FindItem(CType(c, ToolStrip).Items, name)
                If found IsNot Nothing Then Return found
            End If
            Dim inner As ToolStripItem = Item(c, name)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Private Function FindItem(items As ToolStripItemCollection, name As String) As ToolStripItem
        For Each i As ToolStripItem In items
            If i.Name = name Then Return i
            If TypeOf i Is ToolStripDropDownItem Then
                Dim found As ToolStripItem = FindItem(CType(i, ToolStripDropDownItem).DropDownItems, name)
                If found IsNot Nothing Then Return found
            End If
        Next
        Return Nothing
    End Function

    Function Grid(f As Form) As DataGridView
        Return Ctl(Of DataGridView)(f, "DataGridView1")
    End Function

    ''' <summary>The table the editor's grid shows.</summary>
    Function Table(f As Form) As DataTable
        Return CType(CType(Grid(f).DataSource, BindingSource).DataSource, DataTable)
    End Function

    Function Status(f As Form) As String
        Return Item(f, "ToolStripStatusLabel1").Text
    End Function

    Function ColumnNames(g As DataGridView) As String()
        Return g.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.Name).ToArray()
    End Function

    ''' <summary>The grid row whose Component cell holds component.</summary>
    Function RowOf(g As DataGridView, component As String) As DataGridViewRow
        Return g.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("Component").Value & "") = component)
    End Function

    ''' <summary>Runs act after the current timer tick, so a modal dialog it opens does not stop the timer.</summary>
    Sub Later(c As Control, act As Action)
        c.BeginInvoke(act)
    End Sub

    Sub Click(root As Control, itemName As String)
        Dim i As ToolStripItem = Item(root, itemName)
        Later(root, Sub() i.PerformClick())
    End Sub

    ''' <summary>Selects one cell, as a click on it does.</summary>
    Sub SelectCell(g As DataGridView, row As Integer, column As String)
        g.ClearSelection()
        g.CurrentCell = g.Rows(row).Cells(column)
        g.CurrentCell.Selected = True
    End Sub

    ''' <summary>Types text into a cell and leaves the row, as a user does.</summary>
    Sub EditCell(g As DataGridView, row As Integer, column As String, text As String)
        g.CurrentCell = g.Rows(row).Cells(column)
        g.BeginEdit(True)
        g.EditingControl.Text = text
        g.EndEdit()
        g.CurrentCell = g.Rows(If(row = 0, 1, 0)).Cells(column)
    End Sub

    ''' <summary>The text of a message box (Mono's message box form keeps it in a field).</summary>
    Function MessageText(f As Form) As String
        Return String.Join(vbLf, f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).
                           Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f))))
    End Function

    ''' <summary>Step: waits for a message box that says text and presses button.</summary>
    Function AnswerMsgBox(text As String, button As String) As Func(Of Boolean)
        Return Function()
                   Dim f As Form = OpenForm("MessageBoxForm")
                   If f Is Nothing Then Return False
                   Assert.Contains(text, MessageText(f))
                   Dim b As Button = f.Controls.OfType(Of Button)().First(Function(x) x.Text = button)
                   Later(f, Sub() b.PerformClick())
                   Return True
               End Function
    End Function

    ''' <summary>Step: waits for the InputBox titled title, types text and presses OK.</summary>
    Function AnswerInputBox(title As String, text As String) As Func(Of Boolean)
        Return Function()
                   Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.Text = title AndAlso x.Controls.OfType(Of TextBox)().Any())
                   If f Is Nothing Then Return False
                   f.Controls.OfType(Of TextBox)().First().Text = text
                   Dim ok As Button = f.Controls.OfType(Of Button)().First(Function(x) x.Text = "OK")
                   Later(f, Sub() ok.PerformClick())
                   Return True
               End Function
    End Function

    ''' <summary>Step: waits for the open-file dialog, enters file (no spaces: Mono's dialog splits on them) and
    ''' presses Open; with file Nothing it presses Cancel.</summary>
    Function AnswerFileDialog(file As String) As Func(Of Boolean)
        Return Function()
                   Dim f As Form = OpenForm("DialogForm")
                   If f Is Nothing Then Return False
                   If file IsNot Nothing Then
                       f.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                   End If
                   Dim b As Button = f.Controls.OfType(Of Button)().First(Function(x) x.Text = If(file Is Nothing, "Cancel", "Open"))
                   Later(f, Sub() b.PerformClick())
                   Return True
               End Function
    End Function

    ''' <summary>Step: waits until the editor shows.</summary>
    Function EditorShown() As Func(Of Boolean)
        Return Function() Editor() IsNot Nothing
    End Function

    ''' <summary>Closes the editor and answers its "save changed records?" question.</summary>
    Sub CloseEditor(d As Driver, answer As String, Optional question As String = "Save changed records?")
        d.Do("close the editor", Sub()
                                     Dim f As Form = Editor()
                                     Later(f, Sub() f.Close())
                                 End Sub)
        d.Await("answer " & answer & " to the save question", AnswerMsgBox(question, answer))
    End Sub

End Module
