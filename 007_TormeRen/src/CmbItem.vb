''' <summary>
''' Bundles a display string with two arbitrary objects, and ToString returns only that string for
''' display.
''' </summary>
Class CmbItem

    Public Property Contents As String
    Public Property Tag As Object
    Public Property Val As Object
    Public Sub New(contents As String, tag As Object, val As Object)
        _Contents = contents
        _Tag = tag
        _Val = val
    End Sub

    ''' <summary>
    ''' Tag and Val never appear in the displayed text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _Contents
    End Function

End Class
