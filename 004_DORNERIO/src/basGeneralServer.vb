''' <summary>
''' Holds shared server-side helpers: a numbered error catalogue, a routine that turns a catalogue
''' code into a message and raises it, converters that swap database nulls for defaults, and small
''' date, array and text utilities. The routines share no state. Several helpers catch any runtime
''' error and raise it again with their own name as the source, so callers see which helper failed
''' while keeping the original number and description. The errhandler routine always ends by
''' raising, so code that calls it does not continue past the call.
''' </summary>
Module basGeneralServer
    ''' <summary>
    ''' Codes are grouped by number range: general codes from 10001, category codes from 10075,
    ''' supplier codes from 11000, supplier data codes from 11100 and driver library codes from
    ''' 11200. Only the general group has text in errhandler; the module-specific codes raise with
    ''' an empty message unless a description is passed in.
    ''' </summary>
    Enum ErrConst
        errEOFBOF = 10001
        errNotAllowed = 10002
        errInvalidFind = 10003
        errInvalidBookMark = 10004 'This should never happen, some coding error.
        errRelativeReference = 10005
        errDuplicateRecord = 10006
        errInsertFail = 10007
        errEditFail = 10008
        errDeleteFail = 10009
        errAnotherUserDelete = 10010
        errObjectNotSet = 10011
        errOtherErrors = 10012
        errNotAuthorised = 10013
        errInvalidArguments = 10014
        errInvalidSearch = 10015
        errNullNotAllowed = 10016
        errNotLogOFF = 10017
        errAddAuthorizationFailed = 10018
        errEditAuthorizationFailed = 10019
        errDeleteAuthorizationFailed = 10020
        errViewAuthorizationFailed = 10021
        errPrintAuthorixationFailed = 10022
        errInvalidLoginNameORPassword = 10023

        'Category Module Errors
        err_Cate_NameNullNotAllowed = 10075
        err_Cate_NameNullOnlyNumNotAllowed = 10076
        err_Cate_RemarksOnlyNumNotAllowed = 10077
        err_Cate_ObjectNotSet = 10078
        err_Cate_NotNewObject = 10079
        err_Cate_NameAlreadyExist = 10080
        err_Cate_NotExistingObject = 10081

        'Supplier Module Errors
        err_Sup_NameNullNotAllowed = 11000
        err_Sup_NameAlreadyExist = 11001
        err_Sup_NameOnlyNumNotAllowed = 11002
        err_Sup_ContactPersonNullNotAllowed = 11003
        err_Sup_ContactPersonOnlyNumNotAllowed = 11004
        err_Sup_ManufacturerOnlyNumNotAllowed = 11005
        err_Sup_ObjectNotSet = 11006
        err_Sup_NotNewObject = 11007


        'Supplier Data Module Errors

        err_Data_CDKEYNullNotAllowed = 11100
        err_Data_DataFormatOnlyNumNotAllowed = 11101
        err_Data_SupplierDataObjectNotSet = 11102
        err_Data_NotANewObject = 11103
        err_Data_SupplierRefShouldExist = 11104
        err_Data_CDKEYAlreadyExist = 11105
        err_Data_NotAExistingObject = 11106

        'Driver Lib Module Errors
        err_DrLib_NameOnlyNumNotAllowed = 11200
        err_DrLib_RemarksOnlyNumNotAllowed = 11201
        err_DrLib_ObjectNotSet = 11202
        err_DrLib_NotANewObject = 11203
        err_DrLib_NameNullNotAllowed = 11204
        err_DrLib_SuuplierDataRefShouldExist = 11205
        err_DrLib_CategoryRefShouldExist = 11206
        err_DrLib_NotExistingObject = 11207
    End Enum
    ''' <summary>
    ''' Builds a text date for the first of the month from the month abbreviation and year, then
    ''' counts the days to the same day one month later. For example, a February in a leap year
    ''' gives 29 and any April gives 30. The time part of the input is ignored.
    ''' </summary>
    Public Function DaysOfMonth(ByVal dtDate As Date) As Integer
        DaysOfMonth = DateDiff("D", _
                             "01/" & Format(dtDate, "MMM") & "/" & _
                             Format(dtDate, "yyyy"), _
                             DateAdd("M", 1, "01/" & Format(dtDate, "MMM") & "/" & _
                             Format(dtDate, "yyyy")))
    End Function

    'Fills the given array with the given values
    Public Sub FillFromToInArray(ByVal a_int_From As Integer, ByVal a_int_To As Integer, ByVal a_vnt_arr As Object)
        Dim l_int_Count As Integer, l_int_StartIndex As Integer

        On Error GoTo errhandler

        l_int_Count = 0
        For l_int_StartIndex = a_int_From To a_int_To
            a_vnt_arr(l_int_Count, l_int_StartIndex) = l_int_StartIndex
            l_int_Count = l_int_Count + 1
        Next

        Exit Sub

errhandler:
        Err.Raise(Err.Number, "FillFromToInArray", Err.Description)
    End Sub

    ''' <summary>
    ''' Adds 10 to the character code of each character. For example, "AB" (codes 65 and 66) becomes
    ''' "KL" (codes 75 and 76). Text that is empty or only spaces returns an empty string.
    ''' </summary>
    Public Function getEncryptString(ByVal a_str_Text As String) As String
        On Error GoTo errhandler

        Dim l_int_Count As Integer
        Dim l_str_ResultString As String

        If Trim(a_str_Text) = "" Then
            Return ""
        End If

        l_int_Count = 0
        l_str_ResultString = ""
        ' The loop runs for the length of the trimmed text but reads characters from the start of
        ' the untrimmed text. Leading spaces are therefore shifted too, and that many characters
        ' are dropped from the end.
        While l_int_Count < Len(Trim(a_str_Text))
            l_str_ResultString = l_str_ResultString & Chr(Asc(Mid(a_str_Text, l_int_Count + 1, 1)) + 10)
            l_int_Count = l_int_Count + 1
        End While

        Return l_str_ResultString

errhandler:
        Err.Raise(Err.Number, "getEncryptString", Err.Description)
    End Function
    'This function checks if vField is a vdNull, if it is, then it replaces it
    'with a zero for a Long
    Public Function FixNullLong(ByVal vField As Object, Optional ByVal DefaultValue As Long = 0) As Long
        If IsDBNull(vField) Then
            FixNullLong = DefaultValue
        Else
            FixNullLong = CLng(vField)
        End If
    End Function

    'This function checks if vField is a vdNull, if it is, then it replaces it
    'with a zero for a Double
    Public Function FixNullDouble(ByVal vField As Object, Optional ByVal DefaultValue As Double = 0) As Double
        ' Unlike the Long and Boolean versions, a value that cannot be converted does not raise an
        ' error. It gives 0, not DefaultValue.
        Try
            If IsDBNull(vField) Then
                FixNullDouble = DefaultValue
            Else
                FixNullDouble = CDbl(vField)
            End If
        Catch ex As Exception
            FixNullDouble = 0
        End Try
    End Function

    'This function checks if vField is a vdNull, if it is, then it replaces it
    'with False for a Boolean
    Public Function FixNullBoolean(ByVal vField As Object, Optional ByVal DefaultValue As Boolean = False) As Boolean
        If IsDBNull(vField) Then
            FixNullBoolean = DefaultValue
        Else
            ' CBool turns any nonzero number into True and also accepts the strings "True" and
            ' "False". Other text raises a conversion error.
            FixNullBoolean = CBool(vField)
        End If
    End Function

    ''' <summary>
    ''' Raises ErrNumber with ErrSource as the source. The message is the fixed text for that code;
    ''' when ErrDescription is given, it is added after a blank line. For example,
    ''' errDuplicateRecord with the description "Code X" raises 10006 with "Duplicate record
    ''' found.", a blank line, then "Code X".
    ''' </summary>
    Public Sub errhandler(ByVal ErrNumber As ErrConst, Optional ByVal ErrSource As String = "", _
                          Optional ByVal ErrDescription As String = "", Optional ByVal Help As Long = 0)
        Dim strErrorString As String
        strErrorString = ""
        Select Case ErrNumber
            Case ErrConst.errEOFBOF
                strErrorString = "Either EOF or BOF is true."
            Case ErrConst.errNotAllowed
                strErrorString = "Not allowed."
            Case ErrConst.errInvalidFind
                ' The message is left empty on purpose, so only a passed-in description is shown.
                strErrorString = ""
            Case ErrConst.errInvalidBookMark
                strErrorString = "Invalid bookmark."
            Case ErrConst.errRelativeReference
                strErrorString = "Reference found in other table. You can not delete current record."
            Case ErrConst.errDuplicateRecord
                strErrorString = "Duplicate record found."
            Case ErrConst.errInsertFail
                strErrorString = "Insertion failed."
            Case ErrConst.errEditFail
                strErrorString = "Edition failed."
            Case ErrConst.errDeleteFail
                strErrorString = "Deletion failed."
            Case ErrConst.errAnotherUserDelete
                strErrorString = "Another user has deleted this record."
            Case ErrConst.errObjectNotSet
                strErrorString = "Object Not Set"
            Case ErrConst.errOtherErrors
                ' Reuses the description of the error that is current when this routine is called,
                ' so it must be called before that error is cleared.
                strErrorString = Err.Description
            Case ErrConst.errNotAuthorised
                strErrorString = "Not Authorised for this Module"
            Case ErrConst.errInvalidArguments
                strErrorString = "Argument Passed Not Valid"
            Case ErrConst.errInvalidSearch
                strErrorString = "Search Condition is Not Valid"
            Case ErrConst.errNullNotAllowed
                strErrorString = "Null value not allowed"
            Case ErrConst.errNotLogOFF
                strErrorString = "Not properly LOGOFF when last time LOGON..."
            Case ErrConst.errAddAuthorizationFailed
                strErrorString = "Authorization failed for Add"
            Case ErrConst.errEditAuthorizationFailed
                strErrorString = "Authorization failed for Edit"
            Case ErrConst.errDeleteAuthorizationFailed
                strErrorString = "Authorization failed for Delete"
            Case ErrConst.errViewAuthorizationFailed
                strErrorString = "Authorization failed for View"
            Case ErrConst.errPrintAuthorixationFailed
                strErrorString = "Authorization failed for Print"
            Case ErrConst.errInvalidLoginNameORPassword
                strErrorString = "Invalid User Name OR Password"
        End Select


        ' An empty base message stays empty after trimming, so the caller's description follows
        ' the two line breaks on its own.
        If Len(Trim(ErrDescription)) <> 0 Then
            strErrorString = Trim(strErrorString) & vbCrLf & vbCrLf & ErrDescription
        End If
        Err.Raise(ErrNumber, ErrSource, strErrorString)

    End Sub

End Module
