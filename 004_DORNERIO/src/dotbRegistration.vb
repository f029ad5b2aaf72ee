' Holds one registration record in memory: contact and address details, product and licence
' values, machine identifiers, status bytes and a two-part application version. Nothing here reads
' or writes a database; callers assign the properties and read them back. Every property setter
' stores the incoming value only when it differs from the current one, and no setter has other
' side effects, so no call order is required. Members never assigned keep their type defaults: 0
' for numbers, Nothing for strings, the minimum Date for RegistrationDate and False for
' Re_Registration.
Imports System.Data.SqlClient

Public Class dotbRegistration

#Region " Private "
    ''' <summary>
    ''' Defaults to 0, so until RegistrationIDP is set, a record cannot be told apart from one whose
    ''' key really is 0.
    ''' </summary>
    Private m_int32_RegistrationIDP As Integer
    Private m_byt_Type As Byte
    Private m_str_Name As String
    Private m_str_Company As String
    Private m_str_Add1 As String
    Private m_str_Add2 As String
    Private m_str_City As String
    Private m_str_State As String
    Private m_str_PIN As String
    Private m_str_Country As String
    Private m_str_Tel As String
    Private m_str_Fax As String
    Private m_str_Email As String
    Private m_str_WWW As String
    Private m_str_Remarks As String
    Private m_str_ProductCode As String
    ''' <summary>
    ''' The only true Date field; unset it holds Date.MinValue (#1/1/0001#), not Nothing.
    ''' </summary>
    Private m_dte_RegistrationDate As Date
    ''' <summary>
    ''' Despite the prefix this field is a String, as is m_dte_ExpiryDate, so this class does no
    ''' date parsing or range checking on installation or expiry values.
    ''' </summary>
    Private m_dte_InstallationDate As String
    ''' <summary>
    ''' Int16 limits the user count to -32768 through 32767; a caller converting a larger number to
    ''' Int16 overflows before the setter runs.
    ''' </summary>
    Private m_int16_NumberOfUsers As Int16
    Private m_dte_ExpiryDate As String
    Private m_str_ComputerName As String
    Private m_str_ProcessorID As String
    Private m_str_WindowsSerialNumber As String
    Private m_str_LicenseCode As String
    ''' <summary>
    ''' Status, Subscription and LiveUpdatePDF are Bytes, so each takes only 0 through 255 and
    ''' starts at 0.
    ''' </summary>
    Private m_byt_Status As Byte
    Private m_byt_Subscription As Byte
    Private m_byt_LiveUpdatePDF As Byte

#End Region
#Region "----- added x64  -----"
    Private m_int16_ApplicationMajor As Short 'Major-independend version'
    Private m_byt_ApplicationMinor As Byte 'Minor-indepentdnt version
#End Region

#Region " Property "
    Public Property RegistrationIDP() As Integer
        Get
            Return m_int32_RegistrationIDP
        End Get
        Set(ByVal value As Integer)
            ' Compare-then-assign is repeated in every setter below; with no change event or dirty
            ' flag, the guard changes nothing observable for numeric fields and behaves exactly
            ' like a plain assignment.
            If m_int32_RegistrationIDP <> value Then
                m_int32_RegistrationIDP = value
            End If
        End Set
    End Property


    Public Property Type() As Byte
        Get
            Return m_byt_Type
        End Get
        Set(ByVal value As Byte)
            If m_byt_Type <> value Then
                m_byt_Type = value
            End If
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_str_Name
        End Get
        Set(ByVal value As String)
            ' VB string <> treats Nothing and "" as equal, so setting "" while the field is
            ' Nothing leaves it Nothing, and the reverse also holds; every String setter in this
            ' class shares this. The comparison also follows the project's Option Compare setting,
            ' so under Text a value that differs only in letter case is not stored.
            If m_str_Name <> value Then
                m_str_Name = value
            End If
        End Set
    End Property


    Public Property Company() As String
        Get
            Return m_str_Company
        End Get
        Set(ByVal value As String)
            If m_str_Company <> value Then
                m_str_Company = value
            End If
        End Set
    End Property


    Public Property Add1() As String
        Get
            Return m_str_Add1
        End Get
        Set(ByVal value As String)
            If m_str_Add1 <> value Then
                m_str_Add1 = value
            End If
        End Set
    End Property


    Public Property Add2() As String
        Get
            Return m_str_Add2
        End Get
        Set(ByVal value As String)
            If m_str_Add2 <> value Then
                m_str_Add2 = value
            End If
        End Set
    End Property


    Public Property City() As String
        Get
            Return m_str_City
        End Get
        Set(ByVal value As String)
            If m_str_City <> value Then
                m_str_City = value
            End If
        End Set
    End Property


    Public Property State() As String
        Get
            Return m_str_State
        End Get
        Set(ByVal value As String)
            If m_str_State <> value Then
                m_str_State = value
            End If
        End Set
    End Property


    Public Property PIN() As String
        Get
            Return m_str_PIN
        End Get
        Set(ByVal value As String)
            If m_str_PIN <> value Then
                m_str_PIN = value
            End If
        End Set
    End Property


    Public Property Country() As String
        Get
            Return m_str_Country
        End Get
        Set(ByVal value As String)
            If m_str_Country <> value Then
                m_str_Country = value
            End If
        End Set
    End Property


    Public Property Tel() As String
        Get
            Return m_str_Tel
        End Get
        Set(ByVal value As String)
            If m_str_Tel <> value Then
                m_str_Tel = value
            End If
        End Set
    End Property


    Public Property Fax() As String
        Get
            Return m_str_Fax
        End Get
        Set(ByVal value As String)
            If m_str_Fax <> value Then
                m_str_Fax = value
            End If
        End Set
    End Property


    Public Property Email() As String
        Get
            Return m_str_Email
        End Get
        Set(ByVal value As String)
            If m_str_Email <> value Then
                m_str_Email = value
            End If
        End Set
    End Property


    Public Property WWW() As String
        Get
            Return m_str_WWW
        End Get
        Set(ByVal value As String)
            If m_str_WWW <> value Then
                m_str_WWW = value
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
            End If
        End Set
    End Property


    Public Property ProductCode() As String
        Get
            Return m_str_ProductCode
        End Get
        Set(ByVal value As String)
            If m_str_ProductCode <> value Then
                m_str_ProductCode = value
            End If
        End Set
    End Property


    Public Property RegistrationDate() As Date
        Get
            Return m_dte_RegistrationDate
        End Get
        Set(ByVal value As Date)
            ' Date comparison includes the time of day, so 1 March 10:00 replaces 1 March 00:00
            ' even though the calendar day is the same.
            If m_dte_RegistrationDate <> value Then
                m_dte_RegistrationDate = value
            End If
        End Set
    End Property


    Public Property InstallationDate() As String
        Get
            Return m_dte_InstallationDate
        End Get
        Set(ByVal value As String)
            ' Compared as text, not as dates, so "01/03/2024" and "1/3/2024" count as different
            ' and the new string replaces the old one.
            If m_dte_InstallationDate <> value Then
                m_dte_InstallationDate = value
            End If
        End Set
    End Property


    Public Property NumberOfUsers() As Int16
        Get
            Return m_int16_NumberOfUsers
        End Get
        Set(ByVal value As Int16)
            ' Equal numbers skip the assignment; for example, setting 5 when 5 is already stored
            ' leaves the field untouched, with the same result as assigning it.
            If m_int16_NumberOfUsers <> value Then
                m_int16_NumberOfUsers = value
            End If
        End Set
    End Property


    Public Property ExpiryDate() As String
        Get
            Return m_dte_ExpiryDate
        End Get
        Set(ByVal value As String)
            If m_dte_ExpiryDate <> value Then
                m_dte_ExpiryDate = value
            End If
        End Set
    End Property


    Public Property ComputerName() As String
        Get
            Return m_str_ComputerName
        End Get
        Set(ByVal value As String)
            If m_str_ComputerName <> value Then
                m_str_ComputerName = value
            End If
        End Set
    End Property


    Public Property ProcessorID() As String
        Get
            Return m_str_ProcessorID
        End Get
        Set(ByVal value As String)
            If m_str_ProcessorID <> value Then
                m_str_ProcessorID = value
            End If
        End Set
    End Property


    Public Property WindowsSerialNumber() As String
        Get
            Return m_str_WindowsSerialNumber
        End Get
        Set(ByVal value As String)
            If m_str_WindowsSerialNumber <> value Then
                m_str_WindowsSerialNumber = value
            End If
        End Set
    End Property

    Public Property LicenseCode() As String
        Get
            Return m_str_LicenseCode
        End Get
        Set(ByVal value As String)
            If m_str_LicenseCode <> value Then
                m_str_LicenseCode = value
            End If
        End Set
    End Property

    Public Property Status() As Byte
        Get
            Return m_byt_Status
        End Get
        Set(ByVal value As Byte)
            If m_byt_Status <> value Then
                m_byt_Status = value
            End If
        End Set
    End Property


    Public Property Subscription() As Byte
        Get
            Return m_byt_Subscription
        End Get
        Set(ByVal value As Byte)
            If m_byt_Subscription <> value Then
                m_byt_Subscription = value
            End If
        End Set
    End Property


    Public Property LiveUpdatePDF() As Byte
        Get
            Return m_byt_LiveUpdatePDF
        End Get
        Set(ByVal value As Byte)
            If m_byt_LiveUpdatePDF <> value Then
                m_byt_LiveUpdatePDF = value
            End If
        End Set
    End Property

#End Region
#Region "----- added x64  -----"
    ''' <summary>
    ''' The version is held as two separate numbers, not one string: version 3.12 is kept as
    ''' ApplicationMajor 3 and ApplicationMinor 12. Major takes a Short, -32768 through 32767.
    ''' </summary>
    Public Property ApplicationMajor() As Short
        Get
            Return m_int16_ApplicationMajor
        End Get
        Set(ByVal Value As Short)
            If m_int16_ApplicationMajor <> Value Then
                m_int16_ApplicationMajor = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Minor is a Byte, so only minors 0 through 255 fit; a caller converting 300 to Byte overflows
    ''' before reaching this setter.
    ''' </summary>
    Public Property ApplicationMinor() As Byte
        Get
            Return m_byt_ApplicationMinor
        End Get
        Set(ByVal Value As Byte)
            If m_byt_ApplicationMinor <> Value Then
                m_byt_ApplicationMinor = Value
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' A public field rather than a property, so it has no compare guard and can be written
    ''' directly; it starts False until a caller sets it.
    ''' </summary>
    Public Re_Registration As Boolean

End Class
