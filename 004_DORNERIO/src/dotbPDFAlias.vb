' Holds one record's values in memory as a plain data object with no database access of its own.
' Each property reads and writes a private backing field, and callers may fill or read them in any
' order. Every setter except FileSize returns early when the new value equals the stored one.
Option Explicit On
Option Strict On


Public Class dotbPDFAlias

#Region "Declarations"

    '===== Fields =====
    Private m_int32_PDFAliasIDP As Integer

    Private m_str_PDFFileName As String

    Private m_str_AliasName As String

    Private m_dte_FileDate As Date

    Private m_str_CRC32 As String

    Private m_byt_Deleted As Byte

    Private m_dte_LastUpdateDate As Date

    Private m_dbl_FileSize As Double

#End Region

    ''' <summary>
    ''' Friend, so only code in the same assembly can create instances. Nothing is set here, so
    ''' strings start as Nothing, numbers as 0 and dates as Date.MinValue until assigned.
    ''' </summary>
    Friend Sub New()
    End Sub

#Region "Properties "

    ''' <summary>
    ''' Unlike the other setters, this one has no equality check and always assigns.
    ''' </summary>
    Public Property FileSize() As Double
        Get
            Return m_dbl_FileSize
        End Get
        Set(ByVal value As Double)
            m_dbl_FileSize = value
        End Set
    End Property

    Public Property PDFAliasIDP() As Integer
        Get
            Return m_int32_PDFAliasIDP
        End Get
        Set(ByVal value As Integer)
            If m_int32_PDFAliasIDP = value Then Exit Property
            m_int32_PDFAliasIDP = value
        End Set
    End Property

    Public Property PDFFileName() As String
        Get
            Return m_str_PDFFileName
        End Get
        Set(ByVal value As String)
            ' VB's String "=" treats Nothing and "" as equal, so assigning "" while the field is
            ' Nothing exits early and leaves it Nothing; readers of the string properties should
            ' allow for Nothing.
            If m_str_PDFFileName = value Then Exit Property
            m_str_PDFFileName = value
        End Set
    End Property

    Public Property AliasName() As String
        Get
            Return m_str_AliasName
        End Get
        Set(ByVal value As String)
            If m_str_AliasName = value Then Exit Property
            m_str_AliasName = value
        End Set
    End Property

    Public Property FileDate() As Date
        Get
            Return m_dte_FileDate
        End Get
        Set(ByVal value As Date)
            If m_dte_FileDate = value Then Exit Property
            m_dte_FileDate = value
        End Set
    End Property

    Public Property CRC32() As String
        Get
            Return m_str_CRC32
        End Get
        Set(ByVal value As String)
            If m_str_CRC32 = value Then Exit Property
            m_str_CRC32 = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a Byte, so values range from 0 to 255.
    ''' </summary>
    Public Property Deleted() As Byte
        Get
            Return m_byt_Deleted
        End Get
        Set(ByVal value As Byte)
            If m_byt_Deleted = value Then Exit Property
            m_byt_Deleted = value
        End Set
    End Property

    Public Property LastUpdateDate() As Date
        Get
            Return m_dte_LastUpdateDate
        End Get
        Set(ByVal value As Date)
            If m_dte_LastUpdateDate = value Then Exit Property
            m_dte_LastUpdateDate = value
        End Set
    End Property

#End Region

End Class
