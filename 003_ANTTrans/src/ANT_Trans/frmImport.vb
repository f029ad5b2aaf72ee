Namespace ANT_Trans
''' <summary>
''' Imports records of another translation table into the shown one (xmlMain, table "Dialog").
''' Rows are matched on Module + Component; missing rows and language columns are added, and the
''' chosen languages' texts are copied. The header row (Module = "Language") only gives the names
''' of new columns.
''' </summary>
Public Class frmImport

    Public xmlMain As DataSet
    Public xmlSource As DataSet

    Dim txNoLanguage As String = "Please select at least one language"
    Dim txImported As String = "Records imported"

    Private Sub frmImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'The fields are set after New and after the dialog was translated, so the list is filled here
        CheckedListLanguages.Items.Clear()
        If xmlSource Is Nothing OrElse xmlSource.Tables.Count = 0 Then Exit Sub
        For i As Integer = 4 To xmlSource.Tables(0).Columns.Count - 1
            CheckedListLanguages.Items.Add(xmlSource.Tables(0).Columns(i).ColumnName)
        Next
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        If CheckedListLanguages.CheckedItems.Count = 0 Then
            MsgBox(txNoLanguage, MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim n As Integer = ImportRecords()
        MsgBox(txImported & ": " & n, MsgBoxStyle.Information)
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Merges the checked language columns of xmlSource into xmlMain and returns the number of
    ''' rows that were added or changed.
    ''' </summary>
    Public Function ImportRecords() As Integer
        Dim main As DataTable = xmlMain.Tables("Dialog")
        Dim src As DataTable = xmlSource.Tables(0)
        Dim count As Integer = 0
        For Each item As Object In CheckedListLanguages.CheckedItems
            If Not main.Columns.Contains(item.ToString) Then
                main.Columns.Add(New DataColumn(item.ToString, GetType(String)))
                Dim header() As DataRow = src.Select("Module='Language'")
                If header.Length > 0 AndAlso main.Rows.Count > 0 Then main.Rows(0)(item.ToString) = header(0)(item.ToString)
            End If
        Next
        For Each srow As DataRow In src.Rows
            If srow.RowState = DataRowState.Deleted Then Continue For
            If srow("Module").ToString = "Language" Then Continue For
            Dim found() As DataRow = main.Select("Module='" & srow("Module").ToString.Replace("'", "''") & "' and Component='" & srow("Component").ToString.Replace("'", "''") & "'")
            Dim mrow As DataRow
            Dim changed As Boolean = False
            If found.Length = 0 Then
                mrow = main.NewRow
                mrow("Module") = srow("Module")
                mrow("Component") = srow("Component")
                mrow("Original") = srow("Original")
                main.Rows.Add(mrow)
                changed = True
            Else
                mrow = found(0)
            End If
            For Each item As Object In CheckedListLanguages.CheckedItems
                Dim col As String = item.ToString
                If IsDBNull(srow(col)) OrElse srow(col).ToString = "" Then Continue For
                If chkOverwrite.Checked OrElse IsDBNull(mrow(col)) OrElse mrow(col).ToString = "" Then
                    If Not mrow(col).Equals(srow(col)) Then
                        mrow(col) = srow(col)
                        changed = True
                    End If
                End If
            Next
            If changed Then count += 1
        Next
        Return count
    End Function

End Class
End Namespace
