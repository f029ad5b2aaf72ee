''' <summary>
''' Holds one set of drawing parameters: two identifiers, twenty-one typed values and a last-update
''' date, and tracks whether the object needs saving. The identifiers, Param1 to Param10 and the
''' string setters follow one pattern. Each returns early when the value is unchanged, then stores
''' the value, cutting strings to 50 characters. It then calls PropertyChanged, which moves the edit
''' mode from None to Edit. Param11 to Param21 and LastUpdateDate only store their value and never
''' touch the mode. A new instance starts in Add mode and builds its own ParameterDescriptionLang
''' object.
''' </summary>
Public Class doDrawingParameters
    ''' <summary>
    ''' Maximum stored length for the string parameters; a 60-character input is kept as its first
    ''' 50 characters. The length constants for the numeric parameters are declared but not read in
    ''' this class.
    ''' </summary>
    Private Const PARAM1_LEN As Integer = 50
    Private Const PARAM2_LEN As Integer = 50
    Private Const PARAM3_LEN As Integer = 50
    Private Const PARAM4_LEN As Integer = 50
    Private Const PARAM5_LEN As Integer = 50
    Private Const PARAM6_LEN As Integer = 50
    Private Const PARAM7_LEN As Integer = 50
    Private Const PARAM8_LEN As Integer = 50
    Private Const PARAM9_LEN As Integer = 50
    Private Const PARAM10_LEN As Integer = 50
    ''' <summary>
    ''' Record identifier of this parameter set; changing it counts as an edit through
    ''' PropertyChanged.
    ''' </summary>
    Private m_lng_DrawingParametersIDP As Long
    Private m_lng_DrawingLibraryIDF As Long 'Stores a code for the Drawing Library
    Private m_str_Param1 As String
    Private m_dbl_Param2 As Double
    Private m_str_Param3 As String
    Private m_sng_Param4 As Single
    Private m_sng_Param5 As Single
    Private m_sng_Param6 As Single
    Private m_sng_Param7 As Single
    Private m_str_Param8 As String
    Private m_str_Param9 As String
    Private m_str_Param10 As String
    Private m_dbl_Param11 As Double
    Private m_dbl_Param12 As Double
    Private m_dbl_Param13 As Double
    Private m_dbl_Param14 As Double
    Private m_dbl_Param15 As Double
    Private m_dbl_Param16 As Double
    Private m_dbl_Param17 As Double
    Private m_dbl_Param18 As Double
    Private m_dbl_Param19 As Double
    Private m_dbl_Param20 As Double
    Private m_str_Param21 As String
    ''' <summary>
    ''' Edit state of the object. New sets it to Add, and PropertyChanged moves it from None to
    ''' Edit. Only the Mode setter can put it back to None.
    ''' </summary>
    Private m_enm_mode As general.EnumColEditMode
    ''' <summary>
    ''' Public field, so callers can replace it or set it to Nothing; New always assigns a fresh
    ''' instance.
    ''' </summary>
    Public m_obj_ParameterDescriptionLang As dotbParameterDescriptionLang
    Private m_dte_LastUpdateDate As Date

    ''' <summary>
    ''' Param11 through Param21 assign directly with no equality check and no PropertyChanged call.
    ''' Changing only these leaves Mode as it was, so a None object stays None.
    ''' </summary>
    Public Property Param11() As Double
        Get
            Return m_dbl_Param11
        End Get
        Set(ByVal value As Double)
            m_dbl_Param11 = value
        End Set
    End Property

    Public Property Param12() As Double
        Get
            Return m_dbl_Param12
        End Get
        Set(ByVal value As Double)
            m_dbl_Param12 = value
        End Set
    End Property

    Public Property Param13() As Double
        Get
            Return m_dbl_Param13
        End Get
        Set(ByVal value As Double)
            m_dbl_Param13 = value
        End Set
    End Property

    Public Property Param14() As Double
        Get
            Return m_dbl_Param14
        End Get
        Set(ByVal value As Double)
            m_dbl_Param14 = value
        End Set
    End Property

    Public Property Param15() As Double
        Get
            Return m_dbl_Param15
        End Get
        Set(ByVal value As Double)
            m_dbl_Param15 = value
        End Set
    End Property

    Public Property Param16() As Double
        Get
            Return m_dbl_Param16
        End Get
        Set(ByVal value As Double)
            m_dbl_Param16 = value
        End Set
    End Property

    Public Property Param17() As Double
        Get
            Return m_dbl_Param17
        End Get
        Set(ByVal value As Double)
            m_dbl_Param17 = value
        End Set
    End Property

    Public Property Param18() As Double
        Get
            Return m_dbl_Param18
        End Get
        Set(ByVal value As Double)
            m_dbl_Param18 = value
        End Set
    End Property

    Public Property Param19() As Double
        Get
            Return m_dbl_Param19
        End Get
        Set(ByVal value As Double)
            m_dbl_Param19 = value
        End Set
    End Property

    Public Property Param20() As Double
        Get
            Return m_dbl_Param20
        End Get
        Set(ByVal value As Double)
            m_dbl_Param20 = value
        End Set
    End Property

    Public Property Param21() As String
        Get
            Return m_str_Param21
        End Get
        Set(ByVal value As String)
            m_str_Param21 = value
        End Set
    End Property

    ''' <summary>
    ''' Plain storage like Param11 to Param21; setting the date does not mark the object as edited.
    ''' </summary>
    Public Property LastUpdateDate() As Date
        Get
            Return m_dte_LastUpdateDate
        End Get
        Set(ByVal value As Date)
            m_dte_LastUpdateDate = value
        End Set
    End Property

    Public Property DrawingParametersIDP() As Long
        Get
            Return m_lng_DrawingParametersIDP
        End Get
        Set(ByVal value As Long)
            ' Exiting on an equal value keeps a no-op assignment from moving the mode from None to
            ' Edit.
            If m_lng_DrawingParametersIDP = value Then Exit Property
            m_lng_DrawingParametersIDP = value

            PropertyChanged()
        End Set
    End Property

    Public Property DrawingLibraryIDF() As Long
        Get
            Return m_lng_DrawingLibraryIDF
        End Get
        Set(ByVal value As Long)
            If m_lng_DrawingLibraryIDF = value Then Exit Property
            m_lng_DrawingLibraryIDF = value

            PropertyChanged()
        End Set
    End Property

    Public Property Param1() As String
        Get
            Return m_str_Param1
        End Get
        Set(ByVal value As String)
            ' The check compares the raw input, before truncation, with the stored text. Setting
            ' the same 60-character string twice therefore still passes and calls PropertyChanged.
            ' VB string equality treats Nothing and "" as equal, so switching between them is
            ' ignored.
            If m_str_Param1 = value Then Exit Property
            ' Left also turns Nothing into "", so after a change the field holds a string of 0 to
            ' 50 characters.
            m_str_Param1 = Left(value, PARAM1_LEN)

            PropertyChanged()
        End Set
    End Property

    Public Property Param2() As Double
        Get
            Return m_dbl_Param2
        End Get
        Set(ByVal value As Double)
            ' Exact floating-point comparison: a value differing only in the last bits counts as a
            ' change.
            If m_dbl_Param2 = value Then Exit Property
            m_dbl_Param2 = value

            PropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Param4 to Param7 are Single. A Double assigned from outside is narrowed before the equality
    ''' test runs.
    ''' </summary>
    Public Property Param4() As Single
        Get
            Return m_sng_Param4
        End Get
        Set(ByVal value As Single)
            If m_sng_Param4 = value Then Exit Property
            m_sng_Param4 = value

            PropertyChanged()
        End Set
    End Property

    Public Property Param5() As Single
        Get
            Return m_sng_Param5
        End Get
        Set(ByVal value As Single)
            If m_sng_Param5 = value Then Exit Property
            m_sng_Param5 = value

            PropertyChanged()
        End Set
    End Property

    Public Property Param6() As Single
        Get
            Return m_sng_Param6
        End Get
        Set(ByVal value As Single)
            If m_sng_Param6 = value Then Exit Property
            m_sng_Param6 = value

            PropertyChanged()
        End Set
    End Property

    Public Property Param7() As Single
        Get
            Return m_sng_Param7
        End Get
        Set(ByVal value As Single)
            If m_sng_Param7 = value Then Exit Property
            m_sng_Param7 = value

            PropertyChanged()
        End Set
    End Property

    Public Property Param3() As String
        Get
            Return m_str_Param3
        End Get
        Set(ByVal value As String)
            If m_str_Param3 = value Then Exit Property
            m_str_Param3 = Left(value, PARAM3_LEN)

            PropertyChanged()
        End Set
    End Property

    Public Property Param8() As String
        Get
            Return m_str_Param8
        End Get
        Set(ByVal value As String)
            If m_str_Param8 = value Then Exit Property
            m_str_Param8 = Left(value, PARAM8_LEN)

            PropertyChanged()
        End Set
    End Property

    Public Property Param9() As String
        Get
            Return m_str_Param9
        End Get
        Set(ByVal value As String)
            If m_str_Param9 = value Then Exit Property
            m_str_Param9 = Left(value, PARAM9_LEN)

            PropertyChanged()
        End Set
    End Property

    Public Property Param10() As String
        Get
            Return m_str_Param10
        End Get
        Set(ByVal value As String)
            If m_str_Param10 = value Then Exit Property
            m_str_Param10 = Left(value, PARAM10_LEN)

            PropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Friend, so only code in the same assembly can set the state. Setting it bypasses
    ''' PropertyChanged, so assigning None here makes the next changing setter switch it to Edit.
    ''' </summary>
    Friend Property Mode() As general.EnumColEditMode
        Get
            Return m_enm_mode
        End Get
        Set(ByVal value As general.EnumColEditMode)
            m_enm_mode = value
        End Set
    End Property

    ''' <summary>
    ''' Only None is promoted. Add and Edit stay as they are, so a newly created object that has
    ''' been modified still reports Add.
    ''' </summary>
    Private Sub PropertyChanged()
        If m_enm_mode = general.EnumColEditMode.None Then m_enm_mode = general.EnumColEditMode.Edit
    End Sub

    ''' <summary>
    ''' Add is chosen here, so PropertyChanged never turns a new object into Edit until Mode is set
    ''' to None first.
    ''' </summary>
    Public Sub New()
        m_enm_mode = general.EnumColEditMode.Add
        m_obj_ParameterDescriptionLang = New dotbParameterDescriptionLang()
    End Sub
End Class
