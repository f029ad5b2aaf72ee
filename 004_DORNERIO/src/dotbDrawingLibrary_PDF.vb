''' <summary>
''' Holds one PDF record tied to a drawing library: two integer keys, the PDF file name, page
''' number, bookmark, folder and last update time. The class has no behaviour of its own; callers
''' set and read these properties.
''' </summary>
Public Class dotbDrawingLibrary_PDF

    Private m_DrawingLibraryPDFIDP As Int32

    Private m_DrawingLibraryIDF As Int32

    Private m_PDFFileName As String

    Private m_PageNumber As Int16

    Private m_BookMark As String

    Private m_Folder As String

    Private m_LastUpdateDate As DateTime

    ''' <summary>
    ''' Friend, so only code in the same assembly can create instances; fields start at 0, Nothing
    ''' or DateTime.MinValue.
    ''' </summary>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Unlike the other setters, this one assigns without comparing first.
    ''' </summary>
    Public Property LastUpdateDate() As DateTime
        Get
            Return Me.m_LastUpdateDate
        End Get
        Set(ByVal Value As DateTime)
            Me.m_LastUpdateDate = Value
        End Set
    End Property

    Public Property DrawingLibraryPDFIDP() As Int32
        Get
            Return Me.m_DrawingLibraryPDFIDP
        End Get
        Set(ByVal Value As Int32)
            ' The compare-then-assign leaves the stored value the same as a plain assignment
            ' would.
            If Me.m_DrawingLibraryPDFIDP <> Value Then
                Me.m_DrawingLibraryPDFIDP = Value
            End If
        End Set
    End Property

    Public Property DrawingLibraryIDF() As Int32
        Get
            Return Me.m_DrawingLibraryIDF
        End Get
        Set(ByVal Value As Int32)
            If Me.m_DrawingLibraryIDF <> Value Then
                Me.m_DrawingLibraryIDF = Value
            End If
        End Set
    End Property

    Public Property PDFFileName() As String
        Get
            Return Me.m_PDFFileName
        End Get
        Set(ByVal Value As String)
            ' VB string <> treats Nothing and "" as equal, so setting "" on an unset field leaves
            ' it Nothing; BookMark and Folder behave the same.
            If Me.m_PDFFileName <> Value Then
                Me.m_PDFFileName = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backed by Int16, so page values range from -32768 to 32767.
    ''' </summary>
    Public Property PageNumber() As Short
        Get
            Return Me.m_PageNumber
        End Get
        Set(ByVal Value As Short)
            If Me.m_PageNumber <> Value Then
                Me.m_PageNumber = Value
            End If
        End Set
    End Property

    Public Property BookMark() As String
        Get
            Return Me.m_BookMark
        End Get
        Set(ByVal Value As String)
            If Me.m_BookMark <> Value Then
                Me.m_BookMark = Value
            End If
        End Set
    End Property

    Public Property Folder() As String
        Get
            Return Me.m_Folder
        End Get
        Set(ByVal Value As String)
            If Me.m_Folder <> Value Then
                Me.m_Folder = Value
            End If
        End Set
    End Property

End Class
