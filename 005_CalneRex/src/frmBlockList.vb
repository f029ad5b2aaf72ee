''' <summary>
''' Lets the user locate the drawing file of each block that was not found in the library.
''' Its callers (AddMacroFromDwg in clsMacros.AddMacro): Missed holds the
''' file names ("name.dwg"); after ShowDialog AllPath holds one path per entry of Missed, in the
''' same order, and "" where no file was chosen or the dialog was cancelled.
''' </summary>
Public Class frmBlockList

    Private m_Missed() As String
    Public AllPath() As String

    Dim txDrawing As String = "Zeichnung"
    Dim txSelectFile As String = "Datei wählen"

    Public Property Missed() As String()
        Get
            Return m_Missed
        End Get
        Set(ByVal value As String())
            m_Missed = value
            ' AllPath always has one entry per missed block, so the callers may index it even
            ' after Cancel.
            If value Is Nothing Then
                AllPath = Nothing
            Else
                ReDim AllPath(value.Length - 1)
                For i As Integer = 0 To value.Length - 1
                    AllPath(i) = ""
                Next
            End If
        End Set
    End Property

    Private Sub frmBlockList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListViewBlocks.Items.Clear()
        If m_Missed Is Nothing Then Exit Sub
        For i As Integer = 0 To m_Missed.Length - 1
            Dim lvi As New ListViewItem(m_Missed(i))
            lvi.SubItems.Add(AllPath(i))
            lvi.Tag = i
            ListViewBlocks.Items.Add(lvi)
        Next
        If ListViewBlocks.Items.Count > 0 Then ListViewBlocks.Items(0).Selected = True
    End Sub

    Private Sub ButtonBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBrowse.Click, ListViewBlocks.DoubleClick
        If ListViewBlocks.SelectedItems.Count = 0 Then Exit Sub
        Dim lvi As ListViewItem = ListViewBlocks.SelectedItems(0)
        Using dlg As New OpenFileDialog
            dlg.Title = txSelectFile & ": " & lvi.Text
            dlg.Filter = txDrawing & " (*.dwg)|*.dwg"
            dlg.FileName = lvi.Text
            dlg.RestoreDirectory = True
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                lvi.SubItems(1).Text = dlg.FileName
            End If
        End Using
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        For Each lvi As ListViewItem In ListViewBlocks.Items
            AllPath(CInt(lvi.Tag)) = lvi.SubItems(1).Text
        Next
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
