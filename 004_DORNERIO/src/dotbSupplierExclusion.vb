Public Class dotbSupplierExclusion

    'local variable(s) to hold property value(s)
    Private m_int_FirstThreeNumbers As Integer 'local copy
    Private m_str_SupplierNumbers As String 'local copy
    Private m_dte_LastUpdateDate As Date 'local copy
    
    'Implementing the Getting and Putting The Class key.
    'Getting and Putting in SQL and OLE database.

    Friend Sub New()
    End Sub

    Public Property FirstThreeNumbers() As Integer
        Get
            FirstThreeNumbers = m_int_FirstThreeNumbers
        End Get
        Set(ByVal Value As Integer)
            'used when assigning a value to the property, on the left side 
            'of an assignment.
            If m_int_FirstThreeNumbers = Value Then Exit Property
            m_int_FirstThreeNumbers = Value
        End Set
    End Property

    Public Property SupplierNumbers() As String
        Get
            SupplierNumbers = m_str_SupplierNumbers
        End Get
        Set(ByVal Value As String)
            'used when assigning a value to the property, on the left side 
            'of an assignment.
            If m_str_SupplierNumbers = Value Then Exit Property
            m_str_SupplierNumbers = Value
        End Set
    End Property

    Public Property LastUpdateDate() As Date
        Get
            LastUpdateDate = m_dte_LastUpdateDate
        End Get
        Set(ByVal Value As Date)
            'used when assigning a value to the property, on the left side 
            'of an assignment.
            If m_dte_LastUpdateDate = Value Then Exit Property
            m_dte_LastUpdateDate = Value
        End Set
    End Property
End Class
