' Holds one drawing library record in memory: its IDs, name, remarks, Published and Deleted flags,
' DWG and BMP byte payloads, size, sort order, extra text fields and last update date. An edit
' mode travels with the record, and general.EnumColEditMode marks it to be added, edited, deleted
' or left alone. Public callers set that mode through changeMode, which translates the class's own
' MMode values. Code in the same assembly can also read or write it through Mode. A new instance
' starts in Add mode with its own doDrawingParameters object.
#Region " Imports "

Imports System

#End Region

#Region " doDrawingLibrary "

Public Class doDrawingLibrary

#Region " Enumerations "
    ''' <summary>
    ''' Public mode values that changeMode maps one-to-one onto general.EnumColEditMode, so callers
    ''' outside the assembly can set the mode without using Mode.
    ''' </summary>
    Enum MMode
        Add = 0
        Edit = 1
        Delete = 2
        None = 3
    End Enum
#End Region

#Region " Private Members "

    Private m_lng_DrawingIDP As Long
    Private m_lng_SubCategoryIDF As Long
    Private m_lng_CategoryIDF As Long
    Private m_str_NameOfDrawing As String
    Private m_str_Remarks As String
    Private m_byt_Published As Byte
    Private m_byt_Deleted As Byte
    Private m_byt_DWG As Byte()
    Private m_byt_BMP As Byte()
    Private m_enm_mode As general.EnumColEditMode
    Private m_int_DrawingSize As Integer
    Private m_str_Extra2 As String
    ''' <summary>
    ''' Kept as Double but only written through the Long SortOrder setter, so it holds whole numbers
    ''' and reads back through CLng.
    ''' </summary>
    Private m_dbl_SortOrder As Double
    Private m_str_Extra1 As String
    ''' <summary>
    ''' Public field created in the constructor; callers can reach or replace it directly, so it may
    ''' be Nothing if someone assigns that.
    ''' </summary>
    Public m_obj_DrawingParameter As doDrawingParameters
    Private m_dte_LastUpdateDate As System.DateTime


#End Region

    ''' <summary>
    ''' Select Case has no Case Else, so an integer cast to MMode outside 0 to 3 leaves the current
    ''' mode unchanged.
    ''' </summary>
    Public Sub changeMode(ByVal smode As doDrawingLibrary.MMode)
        Select Case smode
            Case MMode.Add
                m_enm_mode = general.EnumColEditMode.Add

            Case MMode.Edit
                m_enm_mode = general.EnumColEditMode.Edit


            Case MMode.Delete
                m_enm_mode = general.EnumColEditMode.Delete


            Case MMode.None
                m_enm_mode = general.EnumColEditMode.None
        End Select
    End Sub

    Property LastUpdateDate() As System.DateTime
        Get
            Return m_dte_LastUpdateDate
        End Get
        Set(ByVal Value As System.DateTime)
            m_dte_LastUpdateDate = Value
        End Set
    End Property

    Property Extra1() As String
        Get
            Return m_str_Extra1
        End Get
        Set(ByVal Value As String)
            m_str_Extra1 = Value
        End Set
    End Property

    Property SortOrder() As Long
        Get
            Return CLng(m_dbl_SortOrder)
        End Get
        Set(ByVal Value As Long)
            m_dbl_SortOrder = Value
        End Set
    End Property


    Property Extra2() As String
        Get
            Return m_str_Extra2
        End Get
        Set(ByVal Value As String)
            m_str_Extra2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as Double but stored as Long: CLng rounds half to even, so 2.5 becomes 2 and 3.5
    ''' becomes 4, and values beyond the Long range raise OverflowException.
    ''' </summary>
    Property DrawingIDP() As Double
        Get
            Return m_lng_DrawingIDP
        End Get
        Set(ByVal Value As Double)
            m_lng_DrawingIDP = CLng(Value)
        End Set
    End Property

    Property SubCategoryIDF() As Long
        Get
            Return m_lng_SubCategoryIDF
        End Get
        Set(ByVal Value As Long)
            m_lng_SubCategoryIDF = Value
        End Set
    End Property

    Property CategoryIDF() As Long
        Get
            Return m_lng_CategoryIDF
        End Get
        Set(ByVal Value As Long)
            m_lng_CategoryIDF = Value
        End Set
    End Property

    Property NameOfDrawing() As String
        Get
            Return m_str_NameOfDrawing
        End Get
        Set(ByVal Value As String)
            m_str_NameOfDrawing = Value
        End Set
    End Property

    Property Remarks() As String
        Get
            Return m_str_Remarks
        End Get
        Set(ByVal Value As String)
            m_str_Remarks = Value
        End Set
    End Property

    Property Published() As Byte
        Get
            Return m_byt_Published
        End Get
        Set(ByVal Value As Byte)
            m_byt_Published = Value
        End Set
    End Property

    Property Deleted() As Byte
        Get
            Return m_byt_Deleted
        End Get
        Set(ByVal Value As Byte)
            m_byt_Deleted = Value
        End Set
    End Property

    ''' <summary>
    ''' The array reference is stored and returned as is, so later changes to the caller's array
    ''' show up in this record; BMP works the same way.
    ''' </summary>
    Property DWG() As Byte()
        Get
            Return m_byt_DWG
        End Get
        Set(ByVal Value As Byte())
            m_byt_DWG = Value
        End Set
    End Property

    Property BMP() As Byte()
        Get
            Return m_byt_BMP
        End Get
        Set(ByVal Value As Byte())
            m_byt_BMP = Value
        End Set
    End Property

    ''' <summary>
    ''' Friend limits direct access to this assembly; outside code goes through changeMode.
    ''' </summary>
    Friend Property Mode() As general.EnumColEditMode
        Get
            Return m_enm_mode
        End Get
        Set(ByVal Value As general.EnumColEditMode)
            m_enm_mode = Value
        End Set
    End Property

    ''' <summary>
    ''' Set independently of DWG, so it is not recalculated from the byte array's length.
    ''' </summary>
    Property DrawingSize() As Integer
        Get
            Return m_int_DrawingSize
        End Get
        Set(ByVal Value As Integer)
            m_int_DrawingSize = Value
        End Set
    End Property

    'constructor: sets 'add' mode and initializes the drawing parameters
    Public Sub New()
        ' New records default to Add, so a record that never calls changeMode is treated as one to
        ' insert.
        m_enm_mode = general.EnumColEditMode.Add
        m_obj_DrawingParameter = New doDrawingParameters
    End Sub
End Class

#End Region
