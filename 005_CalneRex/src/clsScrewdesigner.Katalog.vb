Partial Public Class clsScrewdesigner

    ''' <summary>
    ''' Shows the catalogue page of the screw table Tab (the head's norm, material and surface above it):
    ''' one row per nominal size (#003#48) with the lengths (#014#48) the table lists for it. Each cell carries its size in Tag and its length in
    ''' ToolTipText; a double click picks that size in nenncombo.
    ''' </summary>
    Private Sub Katalogseite(ByVal Tab As String)
        If CurrentDB Is Nothing OrElse Not CurrentDB.Tables.Contains(Tab) Then Exit Sub
        Dim dt As DataTable = CurrentDB.Tables(Tab)
        If Not dt.Columns.Contains("#003#48") Then Exit Sub
        Dim sizes As New Dictionary(Of String, List(Of String))
        For Each r As DataRow In dt.Rows
            Dim m As String = r("#003#48").ToString
            If m = "" Then Continue For
            If Not sizes.ContainsKey(m) Then sizes(m) = New List(Of String)
            If dt.Columns.Contains("#014#48") AndAlso r("#014#48").ToString <> "" Then sizes(m).Add(r("#014#48").ToString)
        Next
        Using frm As New frmScrKatalogseite
            frm.Schraubenname.Text = Text_Kopf.Text
            frm.MAterial.Text = MaterialKopf.Text
            frm.Oberfläche.Text = oberflkopf.Text
            Dim g As DataGridView = frm.DataGridViewCatalog
            g.Columns.Clear()
            Dim nCols As Integer = Math.Max(1, sizes.Values.Select(Function(l) l.Count).DefaultIfEmpty(0).Max())
            For i As Integer = 1 To nCols
                g.Columns.Add("L" & i, "")
            Next
            For Each kv As KeyValuePair(Of String, List(Of String)) In sizes
                Dim row As DataGridViewRow = g.Rows(g.Rows.Add())
                row.HeaderCell.Value = kv.Key
                For i As Integer = 0 To nCols - 1
                    row.Cells(i).Tag = kv.Key
                    If i < kv.Value.Count Then
                        row.Cells(i).Value = kv.Value(i)
                        row.Cells(i).ToolTipText = kv.Value(i)
                    End If
                Next
            Next
            frm.ShowDialog()
            If frm.DblClicked AndAlso frm.SelM <> "" Then nenncombo.Text = frm.SelM
        End Using
    End Sub

End Class
