''' <summary>
''' Combo box entry that carries an id and values next to its text. Its callers use:
''' New(ID, text, ObjDouble, Double1) and .ID (clsObjectExplorer TreeViewObjectsExpand/UseFilter: ID is the filter kind or
''' the index into the search hits), .ObjDouble and .Double1 (008 clsGlassRailing: the pane
''' widths of one split and the width of the main pane).
''' </summary>
Public Class MyComboitem

    Public ID As Integer
    Public Text As String
    Public ObjDouble() As Double
    Public Double1 As Double

    Public Sub New(ByVal ID As Integer, ByVal Text As String, ByVal ObjDouble() As Double, ByVal Double1 As Double)
        Me.ID = ID
        Me.Text = Text
        Me.ObjDouble = ObjDouble
        Me.Double1 = Double1
    End Sub

    ''' <summary>
    ''' A ComboBox shows this text for the entry.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Text
    End Function

End Class
