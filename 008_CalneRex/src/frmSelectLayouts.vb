''' <summary>
''' Presents a dialog in which layouts are picked from a list view, closing with DialogResult OK or
''' Cancel. The OK button starts disabled on load and is kept enabled only while at least one item
''' is selected. Select-all is available from the toolbar or Ctrl+A. The status bar shows
''' StatusText, which must be set before the form loads.
''' </summary>
Public Class frmSelectLayouts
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

	Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOk.Click
		Me.DialogResult = Windows.Forms.DialogResult.OK
		Me.Close()
		
	End Sub

	Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click

		Me.DialogResult = Windows.Forms.DialogResult.Cancel
		Me.Close()
		
	End Sub

	Private Sub frmReport_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
		' OK stays disabled until a selection exists, so the dialog cannot be confirmed with
		' nothing chosen.
		ButtonOk.Enabled = False
		Call UpdateForm()
	End Sub

    Sub UpdateForm()
        ' Reads StatusText only when called, so a later change to StatusText needs another
        ' UpdateForm call to appear.
        ToolStripStatusLabelDrawing.Text = StatusText
    End Sub

	Private Sub ToolStripButtonSelectAll_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonSelectAll.Click
		Dim item As ListViewItem
		
		' Each selection fires SelectedIndexChanged, which enables OK; an empty list leaves OK
		' disabled.
		For Each item In ListViewLayouts.Items
			item.Selected = True
		Next
		ListViewLayouts.Focus()
		Me.Refresh()
	End Sub

	Private Sub ListViewLayouts_KeyDown(sender As Object, e As KeyEventArgs) Handles ListViewLayouts.KeyDown
		
		If e.KeyValue = 113 Then ' F2
			
		ElseIf e.Control And e.KeyCode = Keys.A Then
			' Reuses the toolbar handler, passing Nothing because it ignores both arguments.
			Call ToolStripButtonSelectAll_Click(Nothing, Nothing)
		End If

	End Sub

	Private Sub ListViewLayouts_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ListViewLayouts.SelectedIndexChanged
		
		If Me.ListViewLayouts.SelectedItems.Count > 0 Then
			Me.ButtonOk.Enabled = True
		Else
			Me.ButtonOk.Enabled = False
		End If
	End Sub
	
End Class
