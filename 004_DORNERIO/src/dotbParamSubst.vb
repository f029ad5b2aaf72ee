Option Strict Off
Option Explicit On

''' -----------------------------------------------------------------------------
''' 
''' Class	: dotbParamSubst
''' 
''' -----------------------------------------------------------------------------
Public Class dotbParamSubst

#Region "Member Variables"

	''' <summary>
	''' Held as Int16; the ParamNr property below is declared As Short, which is the same type in
	''' Visual Basic, so nothing is converted between them.
	''' </summary>
	Dim m_int16_ParamNr As Int16
	Dim m_str_ParamValue As String
	Dim m_str_SubValue As String
	''' <summary>
	''' German, French and Italian variants sit beside SubValue with no English one, and nothing
	''' here falls back from one language to another, so each is read and written on its own.
	''' </summary>
	Dim m_str_SV_German As String
	Dim m_str_SV_French As String
	Dim m_str_SV_Italian As String
	''' <summary>
	''' Starts at Date.MinValue (1 January 0001, midnight) until a caller sets LastUpdateDate,
	''' because the constructor assigns nothing.
	''' </summary>
	Dim m_dte_LastUpdateDate As Date

#End Region

#Region "Constructor/Destructor"
	''' <summary>
	''' Friend, so only code in the same assembly can create an instance; every field starts at its
	''' type default, 0 for ParamNr and Nothing for the strings.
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
			' Unlike the other setters this one has no equality check, so every assignment
			' overwrites the stored date.
			m_dte_LastUpdateDate = Value
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Property ParamNr As Int16
	''' </summary>
	''' <returns>Int16</returns>
	''' -----------------------------------------------------------------------------
	Public Property ParamNr() As Short
		Get
			ParamNr = m_int16_ParamNr
		End Get
		Set(ByVal value As Short)
			' Returns early when the number is unchanged; since the setter does nothing else, the
			' field ends up with the same value either way.
			If m_int16_ParamNr = value Then Exit Property
			m_int16_ParamNr = value
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Property ParamValue As String
	''' </summary>
	''' <returns>String</returns>
	''' -----------------------------------------------------------------------------
	Public Property ParamValue() As String
		Get
			ParamValue = m_str_ParamValue
		End Get
		Set(ByVal value As String)
			' The VB = operator treats Nothing and an empty string as equal, so if the field is
			' Nothing and the caller assigns "" the setter exits and the field stays Nothing;
			' readers can get either one for an empty value.
			If m_str_ParamValue = value Then Exit Property
			m_str_ParamValue = value
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Property SubValue As String
	''' </summary>
	''' <returns>String</returns>
	''' -----------------------------------------------------------------------------
	Public Property SubValue() As String
		Get
			SubValue = m_str_SubValue
		End Get
		Set(ByVal value As String)
			If m_str_SubValue = value Then Exit Property
			m_str_SubValue = value
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Property SV_German As String
	''' </summary>
	''' <returns>String</returns>
	''' -----------------------------------------------------------------------------
	Public Property SV_German() As String
		Get
			SV_German = m_str_SV_German
		End Get
		Set(ByVal value As String)
			If m_str_SV_German = value Then Exit Property
			m_str_SV_German = value
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Property SV_French As String
	''' </summary>
	''' <returns>String</returns>
	''' -----------------------------------------------------------------------------
	Public Property SV_French() As String
		Get
			SV_French = m_str_SV_French
		End Get
		Set(ByVal value As String)
			' Same guard as ParamValue: switching between Nothing and "" here, or in SubValue,
			' SV_German and SV_Italian, leaves the old value in place.
			If m_str_SV_French = value Then Exit Property
			m_str_SV_French = value
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Property SV_Italian As String
	''' </summary>
	''' <returns>String</returns>
	''' -----------------------------------------------------------------------------
	Public Property SV_Italian() As String
		Get
			SV_Italian = m_str_SV_Italian
		End Get
		Set(ByVal value As String)
			If m_str_SV_Italian = value Then Exit Property
			m_str_SV_Italian = value
		End Set
	End Property

#End Region

End Class
