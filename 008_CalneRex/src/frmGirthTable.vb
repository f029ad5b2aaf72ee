''' <summary>
''' Edits a girth table kept as a two-table DataSet in an XML file: "Methods" rows (ID, Name,
''' Material, Layer, Type, ChangeDate) each own "Values" rows (Thickness, Angle, Value) linked
''' through MethodID. On load the form resolves the file path, reads the file or builds the schema,
''' binds both grids and swaps the Type column for a combo box. Selecting a method filters the
''' Values grid to that method's ID and shows a help picture chosen by the leading digit of Type.
''' Edits and deletions set ChangedSomething, which makes closing ask whether to save, and SaveXml
''' writes the data with its schema unless the file is read-only.
''' </summary>
Public Class frmGirthTable
    ''' <summary>
    ''' Table 0 is "Methods" and table 1 is "Values"; GetXml replaces this DataSet whenever another
    ''' file is loaded.
    ''' </summary>
    Private RsXml As DataSet
    Private XmlFile As String = ""
    Private xmlPath As String = ""
    Private DataBindingSourceMethods As BindingSource
    Private DataBindingSourceValues As BindingSource
    ''' <summary>
    ''' Set by edits and deletions and checked only in FormClosing; saving does not clear it.
    ''' </summary>
    Private ChangedSomething As Boolean = False
    Private txCanNotOpen As String = "Kann Datei nicht öffnen"
    ''' <summary>
    ''' The leading digit of each type text is parsed in SelectionChanged to pick the help image, so
    ''' the items must keep starting with 1, 2 and 3.
    ''' </summary>
    Private txGirthType1 As String = "1 K-Faktor"
    Private txGirthType2 As String = "2 Innenmass+Zuschlag"
    Private txGirthType3 As String = "3 Aussenmass-Abzug"

    Private txWrongFile As String = "Ungültige Tabellendatei"
    Private txNoRow As String = "Keine Reihe markiert"
    Private txFileWriteProtected As String = "Datei ist schreibgeschützt, speichern nicht möglich"
    Private txSaveChanges As String = "Änderungen speichern?"
    Private txValueNameMaterial As String = "Werte Name und Material sind erforderlich"
    Private txName As String = "Name"
    Private txMaterial As String = "Material"
    Private txLayer As String = "Layer"
    Private txType As String = "Typ"
    Private txChangeDate As String = "Geändert am"
    Private txMethodId As String = "Methode"
    Private txThickness As String = "Dicke"
    Private txAngle As String = "Winkel"
    Private txValue As String = "Wert"
    Private Sub frmGirthTable_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If ChangedSomething Then
            ' Answering No closes without writing, so unsaved edits are lost.
            If MsgBox(txSaveChanges, MsgBoxStyle.SystemModal Or MsgBoxStyle.YesNo) = vbYes Then
                SaveXml()
            End If
        End If
    End Sub

    Private Sub frmGirthTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RsXml = New DataSet("RsXml")
        DataBindingSourceMethods = New BindingSource
        DataBindingSourceValues = New BindingSource
        ' Creates the Girth subkey under HKEY_CURRENT_USER if it is missing, before GetXml reads
        ' the stored path from it.
        If Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Girth") Is Nothing Then
            basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Girth")

        End If
        GetXml()
        ' Must run after GetXml, because the Type column only exists once the grid is bound.
        FillCombo()
    End Sub
    Private Sub FillCombo()
        Dim colo As DataGridViewColumn
        colo = DataGridViewMethods.Columns("Type")
        If Not colo Is Nothing Then
            ' The bound text column is hidden and a combo column with the same DataPropertyName is
            ' added, so both edit the same field and users pick one of the three type texts.
            colo.Visible = False
            Dim combo As New DataGridViewComboBoxColumn
            combo.DataPropertyName = colo.Name
            combo.Items.Add(txGirthType1)
            combo.Items.Add(txGirthType2)
            combo.Items.Add(txGirthType3)
            combo.HeaderText = colo.HeaderText

            ' Places the combo where the hidden column was.
            combo.DisplayIndex = colo.Index
            combo.AutoComplete = True
            DataGridViewMethods.Columns.Add(combo)

        End If
    End Sub
    ''' <summary>
    ''' The path comes from the argument, then the registry value "xmlpath", then Girth_Standard.xml
    ''' under the common application data folder. An existing file is read. A missing file gets an
    ''' empty two-table schema and is written at once, which is how the Add button creates a new
    ''' table file.
    ''' </summary>
    Private Sub GetXml(Optional ByRef XmlFile1 As String = "")
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The previous path and DataSet are kept so a failed read can restore them.
            Dim oldFile As String = XmlFile
            Dim oldXml As DataSet = RsXml
            XmlFile = XmlFile1
            If XmlFile = "" Then
                XmlFile = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Girth\xmlpath")
            End If
            If XmlFile = "" Then
                XmlFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\CALDATEC\Database\Girth_Standard.xml"

            End If
            ' A DataSet that already holds tables is replaced, so reading another file does not
            ' merge into the old data.
            If RsXml.Tables.Count > 0 Then
                RsXml = New DataSet("RsXml")
            End If
            Dim tmpfoundFile As Boolean = False
            ' This runs at most once: an existing file jumps to ShowGrid, and a missing one sets
            ' tmpfoundFile and falls through to build the schema.
            While XmlFile <> "" And Not tmpfoundFile
                ToolStripStatusLabel1.Text = XmlFile
                If System.IO.File.Exists(XmlFile) Then
                    Try
                        RsXml.ReadXml(XmlFile)
                    Catch ex As Exception
                        MsgBox(txCanNotOpen & ": " & XmlFile, MsgBoxStyle.SystemModal)
                        ' The old state is restored only when a fresh DataSet was made above; on
                        ' the first load oldXml and RsXml are the same object.
                        If oldXml IsNot RsXml Then
                            RsXml = oldXml
                            XmlFile = oldFile
                            ToolStripStatusLabel1.Text = oldFile
                        End If
                        Exit Sub
                    End Try
                    GoTo ShowGrid
                End If
                tmpfoundFile = True
            End While
            ' The tables can only be empty here when no file was read.
            If RsXml.Tables.Count = 0 Then
                RsXml.Tables.Add(New DataTable("Methods"))
                RsXml.Tables.Add(New DataTable("Values"))


            End If
            RsXml.Tables.Item(0).Columns.Add(New DataColumn("ID", GetType(System.Int32)))
            RsXml.Tables.Item(0).Columns.Add(New DataColumn("Name", GetType(System.String)))
            RsXml.Tables.Item(0).Columns.Add(New DataColumn("Material", GetType(System.String)))
            RsXml.Tables.Item(0).Columns.Add(New DataColumn("Layer", GetType(System.String)))
            RsXml.Tables.Item(0).Columns.Add(New DataColumn("Type", GetType(System.String)))
            RsXml.Tables.Item(0).Columns.Add(New DataColumn("ChangeDate", GetType(System.DateTime)))

            ' ID gives each method its key. With seed 1 the first new row gets ID 1, so
            ' GetCurrentId's return of 0 can mean "no method".
            RsXml.Tables.Item(0).Columns("ID").AutoIncrement = True 'Autonummerierung für Spalte ID einschalten
            RsXml.Tables.Item(0).Columns("ID").AutoIncrementSeed = 1 'Autonummerierung beginnt bei 1
            RsXml.Tables.Item(1).Columns.Add(New DataColumn("ID", GetType(System.Int32)))
            ' Holds the ID of the owning Methods row; the Values grid is filtered by it and
            ' deletion uses it to find child rows.
            RsXml.Tables.Item(1).Columns.Add(New DataColumn("MethodID", GetType(System.Int32)))
            RsXml.Tables.Item(1).Columns.Add(New DataColumn("Thickness", GetType(System.Double)))
            RsXml.Tables.Item(1).Columns.Add(New DataColumn("Angle", GetType(System.Double)))
            RsXml.Tables.Item(1).Columns.Add(New DataColumn("Value", GetType(System.Double)))

            RsXml.Tables.Item(1).Columns("ID").AutoIncrement = True 'Autonummerierung für Spalte ID einschalten
            RsXml.Tables.Item(1).Columns("ID").AutoIncrementSeed = 1 'Autonummerierung beginnt bei 1
            ' The fallback above always supplies a path, so the new empty file is written to disk
            ' and exists for later reads and saves.
            If XmlFile <> "" Then
                SaveXml()
            End If
ShowGrid:
            ' The Values source is bound before the Methods source, because binding the Methods
            ' grid can raise SelectionChanged, which sets a filter on the Values source.
            DataBindingSourceValues.DataSource = RsXml.Tables(1)
            DataBindingSourceMethods.DataSource = RsXml.Tables(0)
            DataGridViewValues.DataSource = DataBindingSourceValues
            DataGridViewMethods.DataSource = DataBindingSourceMethods
            ' IDs and ChangeDate are maintained by code, not typed by the user.
            DataGridViewMethods.Columns(0).ReadOnly = True
            DataGridViewMethods.Columns.Item("ChangeDate").ReadOnly = True
            DataGridViewValues.Columns(0).ReadOnly = True
            DataGridViewValues.Columns(0).Visible = False
            ' MethodID is set by DataGridViewValues_CellBeginEdit, so users cannot point a value
            ' row at another method.
            DataGridViewValues.Columns.Item("MethodID").ReadOnly = True
            With DataGridViewMethods
                .Columns("Name").HeaderText = txName
                .Columns("Material").HeaderText = txMaterial
                .Columns("Layer").HeaderText = txLayer
                .Columns("Type").HeaderText = txType
                .Columns("ChangeDate").HeaderText = txChangeDate
            End With
            With DataGridViewValues
                .Columns("MethodID").HeaderText = txMethodId
                .Columns("Thickness").HeaderText = txThickness
                .Columns("Angle").HeaderText = txAngle
                .Columns("Value").HeaderText = txValue

            End With
            DataGridViewMethods.Columns(0).Width = 50
            ' With the column order built above, indexes 3 and 4 are Layer and Type.
            DataGridViewMethods.Columns(3).Width = 70
            DataGridViewMethods.Columns(4).Width = 70
            For Each col As DataGridViewColumn In DataGridViewValues.Columns
                If col.Index = 0 Then
                    col.Width = 50
                Else
                    col.Width = 70
                End If
            Next
        Catch ex As Exception

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub ToolStripButtonSave_Click(sender As Object, e As EventArgs) Handles ToolStripButtonSave.Click
        SaveXml()
    End Sub
    Private Sub SaveXml()
        ' A file that does not exist yet is written without the read-only check.
        Dim fi As New System.IO.FileInfo(XmlFile)
        If fi.Exists AndAlso fi.IsReadOnly Then
            MsgBox(txFileWriteProtected, vbSystemModal)
            Exit Sub
        End If
        ' WriteSchema embeds the column types and auto-increment settings, so a later ReadXml
        ' restores the same schema instead of plain strings.
        RsXml.WriteXml(XmlFile, XmlWriteMode.WriteSchema)
    End Sub

    Private Sub DataGridViewMethods_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewMethods.CellEndEdit
        Dim cell As DataGridViewCell = DataGridViewMethods.Rows(e.RowIndex).Cells(e.ColumnIndex)
        Dim dr As DataGridViewRow = DataGridViewMethods.Rows(cell.RowIndex)
        ' Stamps today's date on the row whenever any cell of that method is edited.
        dr.Cells("ChangeDate").Value = Today()
        ChangedSomething = True
    End Sub
    Private Sub DataGridViewMethods_RowLeave(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewMethods.RowLeave
        Dim dr As DataGridViewRow = DataGridViewMethods.Rows(e.RowIndex)
        Try
            ' A DBNull cell becomes an empty string and triggers the message. A cell whose Value
            ' is Nothing throws on ToString, and the empty Catch then skips the check.
            If dr.Cells("Name").Value.ToString = "" Or dr.Cells("Material").Value.ToString = "" Then
                MsgBox(txValueNameMaterial, vbSystemModal)
                ' The current cell is reset through BeginInvoke so it happens after the grid
                ' finishes changing rows; setting it inside RowLeave would interfere with the row
                ' change in progress.
                Me.BeginInvoke(New MethodInvoker(Sub()
                                                     Try
                                                         DataGridViewMethods.CurrentCell = DataGridViewMethods.Rows(e.RowIndex).Cells(e.ColumnIndex)
                                                         DataGridViewMethods.CurrentCell.Selected = True
                                                     Catch ex2 As Exception
                                                     End Try
                                                 End Sub))

            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub DataGridViewMethods_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridViewMethods.SelectionChanged
        Dim id As Integer = GetCurrentId()
        PanelHelp.BackgroundImage = Nothing
        Try
            ' An ID of 0 (no selection or no ID yet) leaves the previous filter in place. For
            ' example, ID 3 gives the filter "MethodID=3".
            If id > 0 Then
                DataBindingSourceValues.Filter = "MethodID=" & GetCurrentId()
            End If
        Catch ex As Exception
        End Try
        Try
            Dim cell As DataGridViewCell = DataGridViewMethods.SelectedCells(0)
            Dim dr As DataGridViewRow = DataGridViewMethods.Rows(cell.RowIndex)
            Dim strType As String = dr.Cells("Type").Value
            ' For "2 Innenmass+Zuschlag" the first character "2" gives Typ 2 and the AbwTyp2
            ' image. An empty or non-numeric Type fails to convert, and the panel stays blank
            ' because it was cleared above.
            Dim Typ As Integer = Convert.ToInt16(Mid(strType, 1, 1))
            If Typ = 1 Then
                PanelHelp.BackgroundImage = My.Resources.Resources.AbwTyp1
            ElseIf Typ = 2 Then
                PanelHelp.BackgroundImage = My.Resources.Resources.AbwTyp2
            ElseIf Typ = 3 Then
                PanelHelp.BackgroundImage = My.Resources.Resources.AbwTyp3
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub DataGridViewValues_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGridViewValues.CellBeginEdit
        Dim cell As DataGridViewCell = DataGridViewValues.Rows(e.RowIndex).Cells(e.ColumnIndex)
        Dim dr As DataGridViewRow = DataGridViewValues.Rows(cell.RowIndex)
        ' Ties a value row to the selected method as soon as editing starts, so a new row gets its
        ' MethodID before it is committed; with no method selected it gets 0.
        dr.Cells("MethodID").Value = GetCurrentId()

    End Sub
    ''' <summary>
    ''' Reads the ID from the row of the first selected cell and returns 0 when nothing is selected
    ''' or the ID is DBNull.
    ''' </summary>
    Private Function GetCurrentId() As Integer
        If DataGridViewMethods.SelectedCells.Count > 0 Then
            Dim cell As DataGridViewCell = DataGridViewMethods.SelectedCells(0)
            Dim dr As DataGridViewRow = DataGridViewMethods.Rows(cell.RowIndex)
            If Not IsDBNull(dr.Cells("ID").Value) Then
                Dim Id As Integer = dr.Cells("ID").Value
                Return Id
            End If
        End If
        Return 0
    End Function
    Private Sub ToolStripButtonOpen_Click(sender As Object, e As EventArgs) Handles ToolStripButtonOpen.Click
        Dim FileName As String = Common.OpenFile(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\CALDATEC\Database", ".xml")
        If FileName = "" Then Exit Sub
        If System.IO.File.Exists(FileName) Then
            ' The file is first read into a throwaway DataSet so that invalid files never replace
            ' the current data.
            Dim ds As DataSet = New DataSet("Test")
            Try
                ' A read error leaves ds without tables, so the check below rejects the file.
                ds.ReadXml(FileName)
            Catch ex As Exception
            End Try
            ' A file is accepted only if its first two tables are named Methods and Values, in
            ' that order.
            If ds.Tables.Count > 1 AndAlso ds.Tables(0).TableName = "Methods" AndAlso ds.Tables(1).TableName = "Values" Then
                GetXml(FileName)
                ' Stores the path so the next Load opens this file through the registry lookup in
                ' GetXml.
                basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Girth\xmlpath", FileName)
            Else
                MsgBox(txWrongFile, vbSystemModal)
            End If
        End If
    End Sub
    Private Sub ToolStripButtonAdd_Click(sender As Object, e As EventArgs) Handles ToolStripButtonAdd.Click
        Dim FileName As String = Common.SaveFile(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\CALDATEC\Database", ".xml")
        If FileName = "" Then Exit Sub
        ' A new path goes through the missing-file branch of GetXml and is created empty; an
        ' existing path is simply loaded. The path is not written to the registry.
        GetXml(FileName)
    End Sub

    Private Sub ToolStripButtonDelete_Click(sender As Object, e As EventArgs) Handles ToolStripButtonDelete.Click
        If DataGridViewMethods.SelectedRows.Count > 0 Then
            ' Only whole selected rows count; selected cells alone lead to the "no row" message.
            For Each row As DataGridViewRow In DataGridViewMethods.SelectedRows
                Dim Id As Integer = row.Cells("ID").Value

                Dim dr() As DataRow = RsXml.Tables("Methods").Select("ID=" & Id)
                If dr.Count > 0 Then
                    ' Child value rows are deleted before their method, so no Values row is left
                    ' with a MethodID whose method is gone.
                    Dim dr2() As DataRow = RsXml.Tables("Values").Select("MethodID=" & Id)
                    If dr2.Count > 0 Then
                        For i As Integer = 0 To dr2.Count - 1
                            dr2(i).Delete()
                        Next
                    End If
                    dr(0).Delete()
                    ChangedSomething = True
                End If
            Next
        Else
            MsgBox(txNoRow, vbSystemModal)
        End If
    End Sub
    Private Sub DataGridViewValues_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewValues.CellEndEdit
        ' Value edits and deleted value rows only mark the data as changed; the values have no
        ' date column to stamp.
        ChangedSomething = True
    End Sub
    Private Sub DataGridViewValues_UserDeletedRow(sender As Object, e As DataGridViewRowEventArgs) Handles DataGridViewValues.UserDeletedRow
        ChangedSomething = True
    End Sub

End Class
