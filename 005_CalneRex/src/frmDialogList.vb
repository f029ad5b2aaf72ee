''' <summary>
''' Lets the user pick a layer of the active drawing. Its callers (the object
''' explorer's layer row, clsObjectExplorer.FillListviewProperties): LayerName is set to the
''' current layer before ShowDialog and read back after OK; an empty LayerName leaves the object
''' on its layer.
''' </summary>
Public Class frmDialogList

    Public LayerName As String = ""

    Private Sub frmDialogList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListBoxLayers.Items.Clear()
        Try
            Dim App As ZWCAD.ZcadApplication = GetObject(, "ZWCAD+.Application")
            Dim Layers As ZWCAD.ZcadLayers = App.ActiveDocument.Layers
            For i As Integer = 0 To Layers.Count - 1
                ListBoxLayers.Items.Add(Layers.Item(i).Name)
            Next
        Catch ex As Exception
        End Try
        ' The layer handed in is selected; the comparison ignores case as layer names do.
        For i As Integer = 0 To ListBoxLayers.Items.Count - 1
            If CStr(ListBoxLayers.Items(i)).ToLower = LayerName.ToLower Then
                ListBoxLayers.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If ListBoxLayers.SelectedItem Is Nothing Then
            LayerName = ""
        Else
            LayerName = CStr(ListBoxLayers.SelectedItem)
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ListBoxLayers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxLayers.DoubleClick
        If Not ListBoxLayers.SelectedItem Is Nothing Then OK_Button_Click(sender, e)
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
