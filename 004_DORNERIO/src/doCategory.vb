''' <summary>
''' Category record (tbCategory), on the pattern of doSubCategory: remembers whether any of its
''' tracked values changed since PropertyChange was last cleared.
''' </summary>
Public Class doCategory

    ''' <summary>
    ''' Every tracked setter below sets PropertyChange only when the new value differs, so assigning
    ''' the same value again leaves the flag as it was.
    ''' </summary>
    Private m_lng_CategoryIDP As Long
    Private m_str_Name As String
    Private m_str_Remarks As String
    Private m_byt_ICON As Byte()
    Private m_byt_Deleted As Byte
    Private m_byt_Published As Byte
    ''' <summary>
    ''' Any tracked setter sets this to True, and nothing in this class clears it; callers reset it
    ''' through the PropertyChange setter.
    ''' </summary>
    Private m_bln_PropertyChange As Boolean
    Private m_dte_LastUpdateDate As Date

    ''' <summary>
    ''' LastUpdateDate is not tracked, so setting it never changes PropertyChange.
    ''' </summary>
    Public Property LastUpdateDate() As Date
        Get
            Return m_dte_LastUpdateDate
        End Get
        Set(ByVal Value As Date)
            m_dte_LastUpdateDate = Value
        End Set
    End Property

    ''' <summary>
    ''' A plain flag: setting it to False is how a caller starts a new change window.
    ''' </summary>
    Public Property PropertyChange() As Boolean
        Get
            Return m_bln_PropertyChange
        End Get
        Set(ByVal value As Boolean)
            m_bln_PropertyChange = value
        End Set
    End Property

    Public Property CategoryIDP() As Long
        Get
            Return m_lng_CategoryIDP
        End Get
        Set(ByVal value As Long)
            If m_lng_CategoryIDP <> value Then
                m_lng_CategoryIDP = value
                PropertyChange = True
            End If
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_str_Name
        End Get
        Set(ByVal value As String)
            ' VB's <> on strings treats Nothing like "", so changing Name from Nothing to ""
            ' leaves PropertyChange as it was.
            If m_str_Name <> value Then
                m_str_Name = value
                PropertyChange = True
            End If
        End Set
    End Property

    Public Property Remarks() As String
        Get
            Return m_str_Remarks
        End Get
        Set(ByVal value As String)
            If m_str_Remarks <> value Then
                m_str_Remarks = value
                PropertyChange = True
            End If
        End Set
    End Property

    Public Property ICON() As Byte()
        Get
            Return m_byt_ICON
        End Get
        Set(ByVal value As Byte())
            ' IsNot compares references, so a new array holding the same bytes still counts as a
            ' change, while editing the held array in place does not.
            If m_byt_ICON IsNot value Then
                m_byt_ICON = value
                PropertyChange = True
            End If
        End Set
    End Property

    Public Property Deleted() As Byte
        Get
            Return m_byt_Deleted
        End Get
        Set(ByVal value As Byte)
            If m_byt_Deleted <> value Then
                m_byt_Deleted = value
                PropertyChange = True
            End If
        End Set
    End Property

    Public Property Published() As Byte
        Get
            Return m_byt_Published
        End Get
        Set(ByVal value As Byte)
            If m_byt_Published <> value Then
                m_byt_Published = value
                PropertyChange = True
            End If
        End Set
    End Property

    Public Sub New()
        ' A new record starts unchanged; the other fields keep their defaults of 0, Nothing and
        ' Date.MinValue.
        m_bln_PropertyChange = False
    End Sub

End Class
