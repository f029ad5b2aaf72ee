''' <summary>
''' Shows a three-row summary in a dialog. The caller fills the public counts, label texts and image
''' indices, and loading the form calls UpdateForm, which adds rows in a fixed order: layouts,
''' headers, then zero-attribute entries. UpdateForm clears the list first, so calling it again
''' after changing the fields replaces the rows rather than appending to them. Each ImageIndex picks
''' an image from the list view's image list, and OK closes the dialog with DialogResult OK.
''' </summary>
Public Class frmReport
    Public StatusText As String = ""
    Public strTotalLayouts As String = ""
    Public strTotalHeaders As String = ""
    Public strTotalZeroAttrib As String = ""


    Public TotalHeaders As Integer = 0
    Public TotalLayouts As Integer = 0
    Public TotalZeroAttrib As Integer = 0
    Public Image1 As Integer = 0
    Public Image2 As Integer = 0
    Public Image3 As Integer = 0
    
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmReport_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        UpdateForm()


    End Sub

    Public Sub UpdateForm()


        ListViewLayoutImportResult.Items.Clear()

        Dim lvi1 As New ListViewItem
        lvi1.Text = "" & TotalLayouts.ToString
        lvi1.SubItems.Add("" & strTotalLayouts)
        lvi1.ImageIndex = Image1


        Dim lvi2 As New ListViewItem
        lvi2.Text = "" & TotalHeaders.ToString
        lvi2.SubItems.Add("" & strTotalHeaders)
        lvi2.ImageIndex = Image2

        Dim lvi3 As New ListViewItem
        lvi3.Text = "" & TotalZeroAttrib.ToString
        lvi3.SubItems.Add("" & strTotalZeroAttrib)
        lvi3.ImageIndex = Image3

        ListViewLayoutImportResult.Items.Add(lvi1)
        ListViewLayoutImportResult.Items.Add(lvi2)
        ListViewLayoutImportResult.Items.Add(lvi3)
        Me.BringToFront()
    End Sub
End Class
