''' <summary>
''' Pairs a display string with two untyped objects that the constructor sets and the properties
''' read back unchanged, and overrides ToString to return only Contents, so anything that renders an
''' item through ToString shows that text while Tag and Val stay hidden.
''' </summary>
Friend Class CmbItem
    Private _Contents As String
    Public Property Contents As String
        Get
            Return _Contents
        End Get
        Set(value As String)
            _Contents = value
        End Set
    End Property
    Private _Tag As Object
    Public Property Tag As Object
        Get
            Return _Tag
        End Get
        Set(value As Object)
            _Tag = value
        End Set
    End Property
    Private _Val As Object
    Public Property Val As Object
        Get
            Return _Val
        End Get
        Set(value As Object)
            _Val = value
        End Set
    End Property

    Public Sub New(contents As String, tag As Object, val As Object)
        Me._Contents = contents
        Me._Tag = tag
        Me._Val = val
    End Sub

    Public Overrides Function ToString() As String
        Return Me._Contents
    End Function
End Class
