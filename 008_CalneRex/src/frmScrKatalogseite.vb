' Shows a catalog grid where double-clicking a cell's content stores that selection in public
' fields, sets a flag and closes the form, so the values stay readable afterwards.
Imports TELVOVAN.Language_XML
Imports TELVOVAN

Friend Class frmScrKatalogseite
    Inherits Form

#Region "Deklarationen"
    Public Const SWP_NOMOVE As Short = &H2S
    Public Const SWP_NOSIZE As Short = &H1S
    ''' <summary>
    ''' Stays False if the form closes without a double-click, or if reading the cell fails.
    ''' </summary>
    Public DblClicked As Boolean = False
    Public SelM As String = ""
    Public SelL As String = ""
#End Region

    Private Sub Form_Katalogseite_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub Form_Katalogseite_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
    End Sub

    Private Sub DataGridViewCatalog_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewCatalog.CellContentDoubleClick
        Try
            ' Takes the first selected cell, not the one in e; an empty selection throws and is
            ' caught below.
            Dim curC As DataGridViewCell = DataGridViewCatalog.SelectedCells(0)
            SelM = CStr(curC.Tag)
            SelL = curC.ToolTipText
            DblClicked = True
        Catch ex As Exception
            DblClicked = False
        End Try
        ' Closes whether or not the selection was read.
        Me.Close()
    End Sub
End Class
