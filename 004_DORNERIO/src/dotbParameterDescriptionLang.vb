Option Strict Off
Option Explicit On

''' -----------------------------------------------------------------------------
''' 
''' Class	: dotbParameterDescriptionLang
''' 
''' -----------------------------------------------------------------------------
Public Class dotbParameterDescriptionLang

#Region "Member Variables"

    ''' <summary>
    ''' Key of the record: the manager matches on it in the Where clauses for edit, delete and
    ''' fetch, and getdotbParameterDescriptionLang returns Nothing for any value of 0 or below
    ''' without querying.
    ''' </summary>
    Dim m_int32_descriptionIDP As Int32
    ''' <summary>
    ''' Written by insert and edit and filled on fetch, but the manager never uses it to find a row.
    ''' </summary>
    Dim m_int32_drawingparameterIDF As Int32
    Dim m_str_German As String
    Dim m_str_English As String
    Dim m_str_French As String
    Dim m_str_Italian As String
    ''' <summary>
    ''' Declared as System.DateTime while the property is As Date; both name the same type. The
    ''' manager's fetch does not read this column, so a fetched object keeps Date.MinValue here
    ''' until it is set.
    ''' </summary>
    Dim m_dte_LastUpdateDate As System.DateTime

#End Region

#Region "Constructor/Destructor"
    ''' <summary>
    ''' Friend constructor: callers outside the assembly get instances from the manager's
    ''' getNewdotbParameterDescriptionLang or getdotbParameterDescriptionLang. Ids start at 0 and
    ''' strings at Nothing.
    ''' </summary>
    Friend Sub New()

    End Sub

#End Region

#Region "Properties"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' The Last Update Date 
    ''' </summary>
    ''' <returns>Date</returns>
    ''' -----------------------------------------------------------------------------
    Public Property LastUpdateDate() As Date
        Get
            LastUpdateDate = m_dte_LastUpdateDate
        End Get
        Set(ByVal Value As Date)
            ' No equality check here, unlike the other setters; each assignment overwrites the
            ' date.
            m_dte_LastUpdateDate = Value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Property descriptionIDP As Int32
    ''' </summary>
    ''' <returns>Int32</returns>
    ''' -----------------------------------------------------------------------------
    Public Property descriptionIDP() As Int32
        Get
            descriptionIDP = m_int32_descriptionIDP
        End Get
        Set(ByVal value As Int32)
            ' The early exit on an equal value leaves the field as it would be anyway; setting 0
            ' on a new object changes nothing.
            If m_int32_descriptionIDP = value Then Exit Property
            m_int32_descriptionIDP = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Property drawingparameterIDF As Int32
    ''' </summary>
    ''' <returns>Int32</returns>
    ''' -----------------------------------------------------------------------------
    Public Property drawingparameterIDF() As Int32
        Get
            drawingparameterIDF = m_int32_drawingparameterIDF
        End Get
        Set(ByVal value As Int32)
            If m_int32_drawingparameterIDF = value Then Exit Property
            ' Visual Basic names are case-insensitive, so Value here is the same parameter as
            ' value in the line above.
            m_int32_drawingparameterIDF = Value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Property German As String
    ''' </summary>
    ''' <returns>String</returns>
    ''' -----------------------------------------------------------------------------
    Public Property German() As String
        Get
            German = m_str_German
        End Get
        Set(ByVal value As String)
            ' VB's = treats Nothing and "" as equal, so assigning "" to a field that still holds
            ' Nothing exits and keeps Nothing; the manager appends "" when writing, so the
            ' database receives an empty string in both cases.
            If m_str_German = value Then Exit Property
            m_str_German = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Property English As String
    ''' </summary>
    ''' <returns>String</returns>
    ''' -----------------------------------------------------------------------------
    Public Property English() As String
        Get
            English = m_str_English
        End Get
        Set(ByVal value As String)
            If m_str_English = value Then Exit Property
            m_str_English = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Property French As String
    ''' </summary>
    ''' <returns>String</returns>
    ''' -----------------------------------------------------------------------------
    Public Property French() As String
        Get
            French = m_str_French
        End Get
        Set(ByVal value As String)
            If m_str_French = value Then Exit Property
            m_str_French = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Property Italian As String
    ''' </summary>
    ''' <returns>String</returns>
    ''' -----------------------------------------------------------------------------
    Public Property Italian() As String
        Get
            Italian = m_str_Italian
        End Get
        Set(ByVal value As String)
            If m_str_Italian = value Then Exit Property
            m_str_Italian = value
        End Set
    End Property

#End Region

End Class
