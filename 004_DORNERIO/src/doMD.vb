' Provides a facade that owns one instance of each table manager and routes reads to an Access
' (OleDb) or SQL Server helper. The route depends on a shared database-type value that the
' managers also read. Setting DATABASE_TYPE stores that value and, for SQL Server, also sets the
' shared connection string, so it should be set before any fetch. doParameterLanguageManager
' fetches the language table through the same switch. doSubCategory holds one subcategory row
' whose setters raise a change flag only when a value actually differs.
Imports DORNERIO.Standard
Imports System.Data.OleDb
Imports System.Data.Sql
Imports DORNERIO.OleDb
Imports DORNERIO.SQL
Public Class doMD

    ''' <summary>
    ''' Each manager is created along with the doMD instance; doCategory and doSubCategory stay
    ''' Nothing until a caller assigns them.
    ''' </summary>
    Public ParameterLanguageManager As New doParameterLanguageManager
    Public CategoryManager As New doCategoryManager
    Public DrawingLIBManager As New doDrawingLibraryManager
    Public SubCategoryManager As New doSubCategoryManager
    Public DrawingParameterManager As New doDrawingParametersManager
    Public doCategory As doCategory
    Public doSubCategory As doSubCategory
    Public LiveUpdateManager As New LiveUpdate
    Public ParameterDesciptionLang As New dotbParameterDescriptionLangmanager
    Public DrawingPDFManager As New dotbDrawingLibrary_PDFmanager
    Public RegistrationManager As New dotbRegistrationmanager
    Public ZipManager As New doZipEuropeManager
    Public PDFAliasManager As New dotbPDFAliasmanager
    Public ParamSubstituteManager As New dotbParamSubstmanager
    Public SupplierExclusionManager As New dotbSupplierExclusionmanager
    ''' <summary>
    ''' Write-only: the value goes into the shared CONNECTION_STRING and cannot be read back through
    ''' this property.
    ''' </summary>
    Public WriteOnly Property CONNECTIONSTRING() As String
        Set(ByVal value As String)
            CONNECTION_STRING = value

        End Set
    End Property
    Property DATABASE_TYPE() As DataBase
        Get
           
            Return DATABASE_NAME
            
        End Get
        Set(ByVal value As DataBase)
            DATABASE_NAME = value
            ' Choosing SQL Server overwrites any connection string set earlier with a fixed one,
            ' so assign CONNECTIONSTRING after DATABASE_TYPE when another is needed; choosing
            ' MSACCESS leaves the current string untouched.
            If DATABASE_NAME = DataBase.SQLSERVER Then
                CONNECTIONSTRING = "Data Source=dbhost.example;Initial Catalog=dbLIM; user id=aspnet; password=<password>"

            End If
        End Set
    End Property
    ''' <summary>
    ''' The Select Case blocks below test these numbers directly: 1 takes the OleDb helper and 2 the
    ''' SQL helper.
    ''' </summary>
    Public Enum DataBase
        MSACCESS = 1
        SQLSERVER = 2
    End Enum
    Public Function getAllParameterSubstitute() As DataSet
        On Error GoTo ErrorHandler

        Dim sel_qry As String
        sel_qry = "select * from tbParamSubst"
        ' Any other database value falls to Case Else, and the function returns Nothing without
        ' raising.
        Select Case (DATABASE_NAME)

            Case 1
                getAllParameterSubstitute = OleDb.generalOLEDB.FetchData(sel_qry)
            Case 2
                getAllParameterSubstitute = SQL.generalSQL.FetchData(sel_qry)
            Case Else

        End Select


        Exit Function

' Re-raises with the original number, source and description, so callers see the underlying data
' error rather than a new one.
ErrorHandler:
        ' Raise error
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Function
    
    ''' <summary>
    ''' Stores the instance in the shared g_obj_MD reference; it cannot be read back through this
    ''' property.
    ''' </summary>
    Public WriteOnly Property MD() As doMD
        Set(ByVal Value As doMD)
            g_obj_MD = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns True when the table already exists or was just created, and False on any error; it
    ''' goes through the OleDb helper whatever DATABASE_TYPE holds, and the DDL uses Access-style
    ''' brackets and text(255).
    ''' </summary>
    Public Function CreateTableSuppExclusion() As Boolean
        On Error GoTo ErrorHandler
        CreateTableSuppExclusion = False
        If OleDb.generalOLEDB.IsTableExist("tbSupplierExclusion") = False Then
            OleDb.generalOLEDB.MakeTable("Create Table [tbSupplierExclusion] (FirstThreeNumbers int, SupplierNumbers text(255), LastUpdateDate datetime)")
        End If
        CreateTableSuppExclusion = True


        Exit Function


ErrorHandler:
        CreateTableSuppExclusion = False


    End Function
End Class
Public Class doParameterLanguageManager
    ''' <summary>
    ''' Friend constructor: code outside this assembly cannot create one and reaches it through
    ''' doMD.ParameterLanguageManager.
    ''' </summary>
    Friend Sub New()

    End Sub
    Public Function getParameterLanguageList() As DataSet
       
        Dim cmdSelect As String
        Dim ds As DataSet = Nothing
        'Create sql statement
        cmdSelect = "Select * from tbParamLanguage "
        'get the values
        Try
           
            Select Case (DATABASE_NAME)

                Case 1
                    ds = OleDb.generalOLEDB.FetchData(cmdSelect)
                Case 2
                    ds = SQL.generalSQL.FetchData(cmdSelect)
                Case Else

            End Select

        Catch ex As Exception
            Throw New Exception("Data could not fetch")
        End Try
        ' Returns Nothing when the database type is neither 1 nor 2.
        getParameterLanguageList = ds
    End Function
End Class
Public Class doSubCategory

    Private m_lng_SubCategoryIDP As Long
    Private m_str_Name As String
    Private m_str_Remarks As String
    Private m_lng_CategoryIDF As Long
    Private m_lng_SubCategoryIDF As Long
    Private m_byt_Deleted As Byte
    Private m_byt_Published As Byte
    ''' <summary>
    ''' Set to True by the setters below whenever they change a value; only the constructor or a
    ''' caller assigning PropertyChange resets it.
    ''' </summary>
    Private m_bln_PropertyChange As Boolean
    Private m_dte_LastUpdateDate As Date
    Public Property LastUpdateDate() As Date
        Get
            Return m_dte_LastUpdateDate
        End Get
        Set(ByVal Value As Date)
            m_dte_LastUpdateDate = Value


        End Set
    End Property
    Public Property PropertyChange() As Boolean
        Get
            Return m_bln_PropertyChange

        End Get
        Set(ByVal value As Boolean)
            m_bln_PropertyChange = value
        End Set
    End Property

    Public Property SubCategoryIDP() As Long
        Get
            Return m_lng_SubCategoryIDP

        End Get
        Set(ByVal value As Long)
            ' Assigning the same ID again does nothing, so a row re-filled with identical values
            ' keeps PropertyChange False.
            If m_lng_SubCategoryIDP <> value Then
                m_lng_SubCategoryIDP = value
                PropertyChange = True
            End If
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_str_Name

        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so changing Name
            ' from Nothing to an empty string does not set PropertyChange.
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

    Public Property CategoryIDF() As Long
        Get
            Return m_lng_CategoryIDF

        End Get
        Set(ByVal value As Long)
            If m_lng_CategoryIDF <> value Then
                m_lng_CategoryIDF = value
                PropertyChange = True
            End If
        End Set
    End Property

    Public Property SubCategoryIDF() As Long
        Get
            Return m_lng_SubCategoryIDF

        End Get
        Set(ByVal value As Long)
            If m_lng_SubCategoryIDF <> value Then
                m_lng_SubCategoryIDF = value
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

        'initialize
        m_bln_PropertyChange = False

    End Sub

End Class
