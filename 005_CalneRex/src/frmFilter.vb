''' <summary>
''' Filter dialog of the object explorer. Its callers (clsObjectExplorer Load, LabelPos and
''' UseFilter): the explorer fills ComboBoxFilter with MyComboitem entries ("kind" = the
''' tree image index, 0 = show all), sets myDoc, ImageId, EntList, TextBoxStatus,
''' TextBoxFilterName and TextBox1, shows the dialog modeless and on FormClosing with
''' DialogResult OK reads them back: ImageId (kind to keep, 0 = all), TextBoxFilterName (keep
''' names containing it), TextBox1 ("a;b" hide names containing a part) and EntList (handles of
''' the objects picked in the drawing; a tree entry is kept only when its handle is listed).
''' </summary>
Public Class frmFilter

    Public myDoc As ZWCAD.ZcadDocument
    Public ImageId As Integer = 0
    Public EntList() As String

    Dim txSelected As String = "Objekte gewählt"

    Private Sub ComboBoxFilter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxFilter.SelectedIndexChanged
        Dim Itm As MyComboitem = TryCast(ComboBoxFilter.SelectedItem, MyComboitem)
        If Not Itm Is Nothing Then ImageId = Itm.ID
    End Sub

    ''' <summary>
    ''' Picks objects in the drawing; their handles become EntList and the status shows how many.
    ''' </summary>
    Private Sub ButtonSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelect.Click
        If myDoc Is Nothing Then Exit Sub
        Dim SSet As ZWCAD.ZcadSelectionSet = Nothing
        Try
            Me.Hide()
            ' A set of the same name left over from an earlier pick is removed first.
            For i As Integer = myDoc.SelectionSets.Count - 1 To 0 Step -1
                If myDoc.SelectionSets.Item(i).Name = "ObjExFilter" Then myDoc.SelectionSets.Item(i).Delete()
            Next
            SSet = myDoc.SelectionSets.Add("ObjExFilter")
            SSet.SelectOnScreen()
            Dim HandleList As New List(Of String)
            For i As Integer = 0 To SSet.Count - 1
                HandleList.Add(SSet.Item(i).Handle)
            Next
            If HandleList.Count > 0 Then
                EntList = HandleList.ToArray
                TextBoxStatus.Text = HandleList.Count.ToString & " " & txSelected
            End If
        Catch ex As Exception
        Finally
            If Not SSet Is Nothing Then
                Try
                    SSet.Delete()
                Catch ex As Exception
                End Try
            End If
            Me.Show()
        End Try
    End Sub

    Private Sub ButtonClearSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClearSelection.Click
        EntList = Nothing
        TextBoxStatus.Text = ""
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
