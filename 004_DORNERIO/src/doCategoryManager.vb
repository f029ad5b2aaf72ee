Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Strings
Public Class doCategoryManager
    ''' <summary>
    ''' Sort order that CreateOrderString reads for getAllCategory. It defaults to ByName, so
    ''' category lists come back ordered by CategoryName unless a caller changes it first.
    ''' </summary>
    Public OrderInfo As EnumdoCategoryOrder = EnumdoCategoryOrder.ByName
    ''' <summary>
    ''' NotOrdered sorts by CategoryIDP and ByName sorts by CategoryName, as mapped in
    ''' CreateOrderString.
    ''' </summary>
    Public Enum EnumdoCategoryOrder
        NotOrdered = 1
        ByName = 2
    End Enum
    ''' <summary>
    ''' Being Friend, the constructor lets only code in the same assembly create a manager.
    ''' </summary>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Applies a batch of category rows to the local database inside one outer transaction. Rows
    ''' flagged Deleted=1 have their drawings, parameters, PDFs and subcategories removed, and the
    ''' category is then soft-deleted. Other rows are loaded by CategoryIDP and are either updated
    ''' or inserted. Any error rolls back the outer transaction and re-raises. The called helpers
    ''' (deletedoCategory, editdoCategory, adddoCategory) each begin and commit their own
    ''' transaction through the same BeginTransaction calls.
    ''' </summary>
    Public Sub addLiveUpdateCategory(ByVal a_dts_CategoryList As DataSet)

        Dim l_int_counter As Long
        Dim l_obj_doCategory As doCategory
        Dim l_lng_TransactionID As Long
        Dim l_str_SQL As String
        ' Computed once so every branch in the loop and in the error handler picks the same
        ' provider.
        Dim l_bol_Flag As Boolean = (DATABASE_NAME = DATABASENAME.SQLServerDB)

        On Error GoTo ErrHandler
        'Check Parameter
        If l_lng_TransactionID > 0 Then
        End If

        ' An empty batch opens no transaction, so the handler's rollback is skipped because
        ' TransactionID stays 0.
        If (a_dts_CategoryList.Tables(0).Rows.Count > 0) Then

            If l_bol_Flag Then
                ' A positive ID returned here is what the error handler tests before rolling back.
                l_lng_TransactionID = SQL.generalSQL.BeginTransaction
            Else
                l_lng_TransactionID = OleDb.generalOLEDB.BeginTransaction
            End If

            ' The loop reads rows by position and uses only the first table of the DataSet.
            For l_int_counter = 0 To a_dts_CategoryList.Tables(0).Rows.Count - 1

                ' A Deleted value of 1 selects the cascade-delete path. Any other value, including
                ' 0 after a null is replaced by the default, goes to update-or-insert.
                If FixNullLong(a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("Deleted"), 0) = 1 Then
                    ' This single joined DELETE is the form handed to the OleDb provider. It
                    ' targets every table tied to the category through tbDrawingLibrary in one
                    ' statement.
                    l_str_SQL = "DELETE tbParameterDescriptionLang.*, tbDrawingParameters.*, tbDrawingLibrary_PDF.*, tbDrawingLibrary.*, tbSubCategory.* " _
                        & "FROM (((tbDrawingLibrary LEFT JOIN tbDrawingParameters ON tbDrawingLibrary.DrawingIDP = tbDrawingParameters.DrawingLibraryIDF) " _
                        & "LEFT JOIN tbParameterDescriptionLang ON tbDrawingParameters.DrawingParametersIDP = tbParameterDescriptionLang.drawingparameterIDF) " _
                        & "LEFT JOIN tbDrawingLibrary_PDF ON tbDrawingLibrary.DrawingIDP = tbDrawingLibrary_PDF.DrawingLibraryIDF) " _
                        & "LEFT JOIN tbSubCategory ON tbDrawingLibrary.CategoryIDF = tbSubCategory.CategoryIDF where tbDrawingLibrary.CategoryIDF=" _
                        & CStr(CLng(a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("CategoryIDP")))
                    If l_bol_Flag Then
                        ' SQL Server gets five separate DELETEs, run child table first.
                        ' tbParameterDescriptionLang and tbDrawingParameters are found through
                        ' subqueries on tbDrawingLibrary, so tbDrawingLibrary must still hold the
                        ' category's drawings when they run. If tbDrawingLibrary were cleared
                        ' first, those subqueries would match nothing and the child rows would
                        ' remain.
                        l_str_SQL = "DELETE FROM tbParameterDescriptionLang WHERE drawingparameterIDF IN (SELECT tbDrawingParameters.DrawingParametersIDP FROM tbDrawingParameters INNER JOIN tbDrawingLibrary ON tbDrawingParameters.DrawingLibraryIDF = tbDrawingLibrary.DrawingIDP WHERE tbDrawingLibrary.CategoryIDF=@CategoryIDP); " & _
                                    "DELETE FROM tbDrawingParameters WHERE DrawingLibraryIDF IN (SELECT DrawingIDP FROM tbDrawingLibrary WHERE CategoryIDF=@CategoryIDP); " & _
                                    "DELETE FROM tbDrawingLibrary_PDF WHERE DrawingLibraryIDF IN (SELECT DrawingIDP FROM tbDrawingLibrary WHERE CategoryIDF=@CategoryIDP); " & _
                                    "DELETE FROM tbDrawingLibrary WHERE CategoryIDF=@CategoryIDP; " & _
                                    "DELETE FROM tbSubCategory WHERE CategoryIDF=@CategoryIDP"
                        ' The command is bound to the shared connection and the transaction opened
                        ' above, so the deletes commit or roll back with the rest of the batch.
                        Dim l_cmd_Delete As New SqlCommand(l_str_SQL, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)
                        ' One parameter serves all five statements, because every occurrence of
                        ' @CategoryIDP in the batch refers to it.
                        l_cmd_Delete.Parameters.AddWithValue("@CategoryIDP", CLng(a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("CategoryIDP")))
                        l_cmd_Delete.ExecuteNonQuery()
                    Else
                        OleDb.generalOLEDB.Execute(l_str_SQL)
                    End If
                    ' After the dependent rows are gone, the category row itself is only marked
                    ' deleted=1, not removed.
                    deletedoCategory(CLng(a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("CategoryIDP")))
                Else
                    ' getdoCategory returns Nothing both for an unknown ID and for an ID of 0 or
                    ' below, so either case leads to an insert.
                    l_obj_doCategory = getdoCategory(CLng(a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("CategoryIDP")))

                    'Update if exists
                    If Not IsNothing(l_obj_doCategory) Then
                        With l_obj_doCategory
                            .PropertyChange = False
                            .CategoryIDP = CLng(a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("CategoryIDP"))
                            ' IIf turns a DBNull Deleted into 0 before CByte. For example, a null
                            ' column gives 0, and a stored 1 stays 1.
                            .Deleted = CByte(IIf(IsDBNull(a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("Deleted")), 0, a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("Deleted")))
                            ' A null ICON column becomes Nothing, which adddoCategory and
                            ' editdoCategory later write back as DBNull.
                            .ICON = CType(IIf(IsDBNull(a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("ICON")), Nothing, a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("ICON")), Byte())
                            ' Appending an empty string yields a String for a null column, so Name
                            ' never becomes DBNull.
                            .Name = a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("CategoryName") & ""
                            .Published = CByte(FixNullLong(a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("Published"), 0))
                            .Remarks = a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("Remarks") & ""
                            ' CDate has no null default here, so a row without LastUpdateDate
                            ' raises an error and the whole batch rolls back.
                            .LastUpdateDate = CDate(a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("LastUpdateDate"))
                        End With
                        ' editdoCategory re-checks that the ID exists and that the name is unique
                        ' among other IDs. A name clash with another category therefore aborts the
                        ' batch.
                        editdoCategory(l_obj_doCategory)
                    Else
                        ' The new object is filled field by field below with the same mapping as
                        ' the update branch.
                        l_obj_doCategory = getNewdoCategory()
                        With l_obj_doCategory
                            .CategoryIDP = CLng(a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("CategoryIDP"))
                            .Deleted = CByte(IIf(IsDBNull(a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("Deleted")), 0, a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("Deleted")))
                            .ICON = CType(IIf(IsDBNull(a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("ICON")), Nothing, a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("ICON")), Byte())
                            .Name = a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("CategoryName") & ""
                            .Published = CByte(FixNullLong(a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("Published"), 0))
                            .Remarks = a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("Remarks") & ""

                            .LastUpdateDate = CDate(a_dts_CategoryList.Tables(0).Rows(CInt(l_int_counter)).Item("LastUpdateDate"))
                        End With
                        ' adddoCategory rejects an ID of 0, a blank or all-numeric name, and a
                        ' name already in tbCategory. Any of these rejections rolls the batch
                        ' back.
                        l_obj_doCategory = adddoCategory(l_obj_doCategory)
                    End If
                End If

            Next l_int_counter

            ' The commit is reached only if every row was applied without error.
            If l_bol_Flag Then
                SQL.generalSQL.CommitTransaction(l_lng_TransactionID)
            Else
                OleDb.generalOLEDB.CommitTransaction(l_lng_TransactionID)
            End If


        End If
        ' Exits before the label so the rollback code runs only when an error occurs.
        Exit Sub

ErrHandler:
        If l_lng_TransactionID > 0 Then
            If l_bol_Flag Then
                SQL.generalSQL.RollBackTransaction(l_lng_TransactionID)
            Else
                OleDb.generalOLEDB.RollBackTransaction(l_lng_TransactionID)
            End If
        End If
        ' Re-raises with the original number, source and description, so the caller sees the same
        ' error after the rollback.
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub
    'category
    Public Function adddoCategory(ByVal a_obj_doCategory As doCategory) As doCategory
        On Error GoTo ErrHandler

        Select Case DATABASE_NAME
            Case DATABASENAME.AccessDB

            Case DATABASENAME.SQLServerDB

        End Select

        Dim l_lng_TransactionID As Long
        Dim l_str_SQL As String
        ' Validation runs before any transaction is opened. An error raised from here reaches
        ' ErrHandler while TransactionID is still 0, so no rollback is attempted.
        insertValidations(a_obj_doCategory)

        With a_obj_doCategory
            Select Case DATABASE_NAME
                Case DATABASENAME.AccessDB
                    ' The insert lists CategoryIDP explicitly, which is why insertValidations
                    ' insists on a non-zero ID.
                    l_str_SQL = "Insert into tbCategory " & _
                        "([CategoryIDP], " & _
                        " [CategoryName], " & _
                        " [Remarks], " & _
                        "[ICON], " & _
                        "[Deleted], " & _
                        "[Published], " & _
                        "[LastUpdateDate]" & _
                        ") " & _
                        "Values(@CategoryIDP, @CategoryName, @Remarks, @ICON, @Deleted, @Published, @LastUpdateDate)"

                    l_lng_TransactionID = OleDb.generalOLEDB.BeginTransaction
                    ' OleDb binds parameters by position, not by name, so the AddWithValue calls
                    ' below must stay in the same order as the placeholders in Values(...).
                    Dim cmd As New OleDbCommand(l_str_SQL, OleDb.generalOLEDB.m_cn_OLEDBConnection, OleDb.generalOLEDB.m_trn_Transaction)
                    cmd.Parameters.AddWithValue("@CategoryIDP", a_obj_doCategory.CategoryIDP)
                    cmd.Parameters.AddWithValue("@CategoryName", a_obj_doCategory.Name & "")
                    cmd.Parameters.AddWithValue("@Remarks", a_obj_doCategory.Remarks & "")

                    'Icon   
                    If IsNothing(a_obj_doCategory.ICON) Then
                        ' The Value set right after AddWithValue replaces the initial value, so
                        ' the parameter ends up holding DBNull.
                        cmd.Parameters.AddWithValue("@ICON", OleDbType.Binary).Value = DBNull.Value
                    Else
                        cmd.Parameters.AddWithValue("@ICON", OleDbType.Binary).Value = a_obj_doCategory.ICON
                    End If

                    cmd.Parameters.AddWithValue("@Deleted", a_obj_doCategory.Deleted)
                    cmd.Parameters.AddWithValue("@Published", a_obj_doCategory.Published)

                    ' The parameter is typed explicitly as Date so the provider does not have to
                    ' infer the type from a DateTime value.
                    cmd.Parameters.Add("@LastUpdateDate", OleDbType.Date).Value = a_obj_doCategory.LastUpdateDate
                    cmd.ExecuteNonQuery()
                    OleDb.generalOLEDB.CommitTransaction(l_lng_TransactionID)
                Case DATABASENAME.SQLServerDB

                    l_str_SQL = "Insert into tbCategory " & _
                        "([CategoryIDP], " & _
                        " [CategoryName], " & _
                        " [Remarks], " & _
                        "[ICON], " & _
                        "[Deleted], " & _
                        "[Published], " & _
                        "[LastUpdateDate]" & _
                        ") " & _
                        "Values(@CategoryIDP, @CategoryName, @Remarks, @ICON, @Deleted, @Published, @LastUpdateDate)"

                    ' The command below uses the transaction held by generalSQL, which this
                    ' BeginTransaction call opens.
                    l_lng_TransactionID = SQL.generalSQL.BeginTransaction

                    Dim cmd As New SqlCommand(l_str_SQL, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)


                    cmd.Parameters.AddWithValue("@CategoryIDP", a_obj_doCategory.CategoryIDP)
                    cmd.Parameters.AddWithValue("@CategoryName", a_obj_doCategory.Name & "")
                    cmd.Parameters.AddWithValue("@Remarks", a_obj_doCategory.Remarks & "")

                    If a_obj_doCategory.ICON Is Nothing Then
                        ' A missing icon is written as DBNull so the column stores NULL instead of
                        ' an empty array.
                        cmd.Parameters.AddWithValue("@ICON", SqlDbType.Image).Value = DBNull.Value
                    Else
                        ' A present icon is passed as the byte array, and its SQL type is inferred
                        ' from that value.
                        cmd.Parameters.AddWithValue("@ICON", a_obj_doCategory.ICON)
                    End If

                    cmd.Parameters.AddWithValue("@Deleted", a_obj_doCategory.Deleted)
                    cmd.Parameters.AddWithValue("@Published", a_obj_doCategory.Published)

                    cmd.Parameters.Add("@LastUpdateDate", SqlDbType.DateTime).Value = a_obj_doCategory.LastUpdateDate
                    cmd.ExecuteNonQuery()
                    SQL.generalSQL.CommitTransaction(l_lng_TransactionID)
            End Select
        End With

        ' Returning here keeps successful calls away from the handler below.
        Return a_obj_doCategory

ErrHandler:
        ' Rollback happens only if BeginTransaction had already produced a positive ID.
        If l_lng_TransactionID > 0 Then
            If DATABASE_NAME = DATABASENAME.SQLServerDB Then
                SQL.generalSQL.RollBackTransaction(l_lng_TransactionID)
            Else
                OleDb.generalOLEDB.RollBackTransaction(l_lng_TransactionID)
            End If
        End If
        adddoCategory = Nothing
        a_obj_doCategory = Nothing

        ' The error is re-raised with its number and description, and its source is set to
        ' "doCategory".
        Err.Raise(Err.Number, "doCategory", Err.Description)

    End Function
    'edit method
    Public Function editdoCategory(ByVal a_obj_doCategory As doCategory) As Boolean
        On Error GoTo ErrHandler
        ' Validation runs before the transaction, so its errors reach ErrHandler with
        ' TransactionID 0 and no rollback is attempted.
        editValidations(a_obj_doCategory)
        Dim l_lng_TransactionID As Long
        Dim l_str_SQL As String


        With a_obj_doCategory

            Select Case DATABASE_NAME
                Case DATABASENAME.AccessDB
                    ' The key appears both in SET, as a parameter, and in WHERE, as concatenated
                    ' text. Both come from the same property, so the key value stays as it is.
                    l_str_SQL = "Update tbCategory " & _
                        "set [CategoryIDP]=@CategoryIDP, " & _
                        "[CategoryName] = @categoryName, " & _
                        "[Remarks] =@Remarks , " & _
                        "[ICON]=@ICON, " & _
                        "[Deleted]=@Deleted, " & _
                        "[Published]=@Published, " & _
                        "[LastUpdateDate]=@LastUpdateDate " & _
                        " Where CategoryIDP = " & .CategoryIDP

                    l_lng_TransactionID = OleDb.generalOLEDB.BeginTransaction

                    Dim cmd As New OleDbCommand(l_str_SQL, OleDb.generalOLEDB.m_cn_OLEDBConnection, OleDb.generalOLEDB.m_trn_Transaction)

                    ' For OleDb the parameters are matched by position, so this order must follow
                    ' the SET clause: CategoryIDP, CategoryName, Remarks, ICON, Deleted,
                    ' Published, LastUpdateDate.
                    cmd.Parameters.AddWithValue("@CategoryIDP", a_obj_doCategory.CategoryIDP)
                    cmd.Parameters.AddWithValue("@CategoryName", a_obj_doCategory.Name & "")
                    cmd.Parameters.AddWithValue("@Remarks", a_obj_doCategory.Remarks & "")
                    If IsNothing(a_obj_doCategory.ICON) Then
                        cmd.Parameters.AddWithValue("@ICON", OleDbType.Binary).Value = DBNull.Value
                    Else
                        cmd.Parameters.AddWithValue("@ICON", OleDbType.Binary).Value = a_obj_doCategory.ICON
                    End If

                    cmd.Parameters.AddWithValue("@Deleted", a_obj_doCategory.Deleted)
                    cmd.Parameters.AddWithValue("@Published", a_obj_doCategory.Published)

                    cmd.Parameters.Add("@LastUpdateDate", OleDbType.Date).Value = a_obj_doCategory.LastUpdateDate
                    cmd.ExecuteNonQuery()
                    OleDb.generalOLEDB.CommitTransaction(l_lng_TransactionID)
                    ' True is returned only after the commit succeeds.
                    Return True
                Case DATABASENAME.SQLServerDB

                    l_str_SQL = "Update tbCategory " & _
                        "set [CategoryIDP]=@CategoryIDP, " & _
                        "[CategoryName] = @categoryName, " & _
                        "[Remarks] =@Remarks , " & _
                        "[ICON]=@ICON, " & _
                        "[Deleted]=@Deleted, " & _
                        "[Published]=@Published, " & _
                        "[LastUpdateDate]=@LastUpdateDate " & _
                        " Where CategoryIDP = " & .CategoryIDP

                    l_lng_TransactionID = SQL.generalSQL.BeginTransaction

                    Dim cmd As New SqlCommand(l_str_SQL, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)


                    cmd.Parameters.AddWithValue("@CategoryIDP", a_obj_doCategory.CategoryIDP)
                    cmd.Parameters.AddWithValue("@CategoryName", a_obj_doCategory.Name & "")
                    cmd.Parameters.AddWithValue("@Remarks", a_obj_doCategory.Remarks & "")

                    If a_obj_doCategory.ICON Is Nothing Then
                        cmd.Parameters.AddWithValue("@ICON", SqlDbType.Image).Value = DBNull.Value
                    Else
                        cmd.Parameters.AddWithValue("@ICON", a_obj_doCategory.ICON)
                    End If


                    cmd.Parameters.AddWithValue("@Deleted", a_obj_doCategory.Deleted)
                    cmd.Parameters.AddWithValue("@Published", a_obj_doCategory.Published)

                    cmd.Parameters.Add("@LastUpdateDate", SqlDbType.DateTime).Value = a_obj_doCategory.LastUpdateDate
                    cmd.ExecuteNonQuery()
                    SQL.generalSQL.CommitTransaction(l_lng_TransactionID)
                    Return True
            End Select
        End With
        ' This line is reached only when DATABASE_NAME matches neither provider, and the function
        ' then returns False by default.
        Exit Function

ErrHandler:
        ' The provider is checked again here because the transaction belongs to whichever helper
        ' opened it.
        Select Case DATABASE_NAME
            Case DATABASENAME.AccessDB
                If l_lng_TransactionID > 0 Then
                    OleDb.generalOLEDB.RollBackTransaction(l_lng_TransactionID)
                End If
            Case DATABASENAME.SQLServerDB
                If l_lng_TransactionID > 0 Then
                    SQL.generalSQL.RollBackTransaction(l_lng_TransactionID)
                End If
        End Select
        editdoCategory = False
        a_obj_doCategory = Nothing
        Err.Raise(Err.Number, "doCategory", Err.Description)
    End Function
    'delete method
    Public Function deletedoCategory(ByVal l_lng_doCategoryID As Long) As Boolean
        On Error GoTo ErrHandler
        deleteValidations(l_lng_doCategoryID)
        Dim l_lng_TransactionID As Long
        Dim l_str_SQL As String


        ' Keeping the row with deleted=1 is what lets getCategory_LiveUpdate still return it
        ' through its "OR deleted =1" clause.
        l_str_SQL = "update tbCategory set deleted=1 where CategoryIDP= " & CStr(l_lng_doCategoryID)

        Select Case DATABASE_NAME
            Case DATABASENAME.AccessDB
                l_lng_TransactionID = OleDb.generalOLEDB.BeginTransaction
                Dim l_cmd As New OleDbCommand(l_str_SQL, OleDb.generalOLEDB.m_cn_OLEDBConnection, OleDb.generalOLEDB.m_trn_Transaction)

                l_cmd.ExecuteNonQuery()
                OleDb.generalOLEDB.CommitTransaction(l_lng_TransactionID)
            Case DATABASENAME.SQLServerDB

                l_lng_TransactionID = SQL.generalSQL.BeginTransaction

                Dim l_cmd As New SqlCommand(l_str_SQL, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)

                l_cmd.ExecuteNonQuery()
                SQL.generalSQL.CommitTransaction(l_lng_TransactionID)
        End Select
        ' True is returned after either provider branch, and also when neither case ran.
        Return True


ErrHandler:
        Select Case DATABASE_NAME
            Case DATABASENAME.AccessDB
                If l_lng_TransactionID > 0 Then
                    OleDb.generalOLEDB.RollBackTransaction(l_lng_TransactionID)
                End If
            Case DATABASENAME.SQLServerDB
                If l_lng_TransactionID > 0 Then
                    SQL.generalSQL.RollBackTransaction(l_lng_TransactionID)
                End If
        End Select

        deletedoCategory = False
        Err.Raise(Err.Number, "doCategory", Err.Description)

    End Function

    'get method
    Public Function getdoCategory(ByVal l_lng_doCategoryID As Long) As doCategory
        ' The DataSet is set to Nothing before On Error. An unmatched provider therefore leaves it
        ' Nothing, the row count check below fails, and control passes to ErrHandler.
        Dim l_dts_doCategory As DataSet = Nothing
        On Error GoTo ErrHandler

        Dim l_obj_doCategory As doCategory
        Dim l_str_SQL As String


        ' Non-positive IDs skip the database entirely. addLiveUpdateCategory relies on this to
        ' treat them as not found.
        If l_lng_doCategoryID <= 0 Then
            getdoCategory = Nothing
            Exit Function
        End If

        l_str_SQL = "Select * from tbCategory where CategoryIDP = " & Trim(CStr(l_lng_doCategoryID))

        Select Case DATABASE_NAME
            Case DATABASENAME.AccessDB
                l_dts_doCategory = OleDb.generalOLEDB.FetchData(l_str_SQL)
            Case DATABASENAME.SQLServerDB
                l_dts_doCategory = SQL.generalSQL.FetchData(l_str_SQL)
        End Select

        'Check if nothing found
        If l_dts_doCategory.Tables(0).Rows.Count > 0 Then
            ' Only the first row is read. CategoryIDP is the filter, so at most one row is
            ' expected.
            l_obj_doCategory = New doCategory

            With l_obj_doCategory
                .CategoryIDP = FixNullLong(l_dts_doCategory.Tables(0).Rows(0)("CategoryIDP"), 0)
                .Name = l_dts_doCategory.Tables(0).Rows(0)("CategoryName") & ""
                .Remarks = l_dts_doCategory.Tables(0).Rows(0)("Remarks") & ""

                If IsDBNull(l_dts_doCategory.Tables(0).Rows(0)("ICON")) Then
                    .ICON = Nothing
                Else
                    ' A non-null ICON must already be a byte array, otherwise CType fails and
                    ' ErrHandler runs.
                    .ICON = CType(l_dts_doCategory.Tables(0).Rows(0)("ICON"), Byte())
                End If

                .Deleted = CByte(FixNullLong(l_dts_doCategory.Tables(0).Rows(0)("Deleted"), 0))
                .Published = CByte(FixNullLong(l_dts_doCategory.Tables(0).Rows(0)("Published"), 0))

                ' CDate is applied without a null default, so a NULL LastUpdateDate sends control
                ' to ErrHandler.
                .LastUpdateDate = CDate(l_dts_doCategory.Tables(0).Rows(0)("LastUpdateDate"))
            End With
            Return l_obj_doCategory
        End If
        ' Reached when no row matched, in which case the function returns Nothing.
        Exit Function


ErrHandler:
        getdoCategory = Nothing
        ' Errors are reported through errhandler with a fixed message instead of being re-raised
        ' with the original description.
        errhandler(ErrConst.errOtherErrors, "doCategory", "Unexpected Error", 0)
    End Function

    'search
    Public Function searchdoCategory(ByVal a_str_Condition As String) As doCategory
        ' The same Nothing-before-On-Error pattern as getdoCategory applies, so an unmatched
        ' provider ends in ErrHandler.
        Dim l_dts_doCategory As DataSet = Nothing
        On Error GoTo ErrHandler

        Dim l_str_SQL As String
        'Check Parameter
        If Trim(a_str_Condition) = vbNullString Then
            ' Trim of Nothing gives an empty string, so a null, empty or all-blank condition is
            ' reported here as invalid.
            errhandler(ErrConst.errInvalidArguments, "", "Invalid Search Condition", 0)
        End If

        'Fetch Record
        l_str_SQL = "Select CategoryIDP from tbCategory where " & a_str_Condition

        Select Case DATABASE_NAME
            Case DATABASENAME.AccessDB
                l_dts_doCategory = OleDb.generalOLEDB.FetchData(l_str_SQL)
            Case DATABASENAME.SQLServerDB
                l_dts_doCategory = SQL.generalSQL.FetchData(l_str_SQL)
        End Select

        'Check if nothing found
        If l_dts_doCategory.Tables(0).Rows.Count <= 0 Then
            Return Nothing
        End If

        ' When several rows match, only the first returned row's ID is used. For example, the
        ' condition "Published=1" yields whichever published category the database returns first.
        Return getdoCategory(CLng(l_dts_doCategory.Tables(0).Rows(0)("CategoryIDP")))

ErrHandler:
        searchdoCategory = Nothing
        errhandler(ErrConst.errOtherErrors, "doCategory", "Unexpected Error", 0)
    End Function

    'LiveUpdate
    Public Function getCategory_LiveUpdate(ByVal a_lng_CategoryID As Long) As DataSet

        On Error GoTo ErrHandler

        Dim l_str_SQL As String

        l_str_SQL = "Select * from tbCategory where CategoryIDP > " & CStr(a_lng_CategoryID) & " OR deleted =1"

        'Fetch Record
        Select Case DATABASE_NAME
            Case DATABASENAME.AccessDB
                getCategory_LiveUpdate = OleDb.generalOLEDB.FetchData(l_str_SQL)
            Case DATABASENAME.SQLServerDB
                getCategory_LiveUpdate = SQL.generalSQL.FetchData(l_str_SQL)
            Case Else
                ' An unknown provider gives Nothing instead of a DataSet.
                Return Nothing
        End Select

        Exit Function

ErrHandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function
    ''' <summary>
    ''' Returns the distinct ID and name of each category that has at least one drawing with Deleted
    ''' = 0, sorted by name. The RIGHT JOIN starts from tbDrawingLibrary, so categories without live
    ''' drawings are left out.
    ''' </summary>
    Public Function getAllCategory_PDTreeview() As DataSet

        Dim l_str_SQL As String


        l_str_SQL = "SELECT DISTINCT (tbCategory.CategoryIDP), tbCategory.CategoryName " & _
                        " FROM tbCategory RIGHT JOIN tbDrawingLibrary ON tbCategory.CategoryIDP = " & _
                        " tbDrawingLibrary.CategoryIDF WHERE tbDrawingLibrary.Deleted = 0 " & _
                        " ORDER BY tbCategory.CategoryName"

        Try
            Select Case DATABASE_NAME
                Case DATABASENAME.AccessDB
                    Return OleDb.generalOLEDB.FetchData(l_str_SQL)
                Case DATABASENAME.SQLServerDB
                    Return SQL.generalSQL.FetchData(l_str_SQL)
                Case Else
                    Return Nothing
            End Select
        Catch ex As Exception
            ' Any fetch failure is replaced by this generic exception, so callers see only its
            ' message.
            Throw New Exception("Can not fetch data")
        End Try

    End Function
    ''' <summary>
    ''' Builds "Select &lt;fields&gt; from tbCategory [Where &lt;condition&gt;] Order By
    ''' &lt;column&gt;" from caller text. For example, ("CategoryIDP, CategoryName", "Deleted=0")
    ''' with OrderInfo ByName gives "... Where Deleted=0 Order By CategoryName". Both arguments are
    ''' inserted verbatim, so they must be valid SQL fragments.
    ''' </summary>
    Public Function getAllCategory(Optional ByVal a_str_FieldList As String = "*", Optional ByVal a_str_Condition As String = Nothing) As DataSet
        Dim l_str_SQL As String

        l_str_SQL = "Select " & a_str_FieldList & " from tbCategory "
        ' A Nothing or blank condition leaves out the WHERE clause and returns every row.
        If Trim(a_str_Condition) <> vbNullString Then
            l_str_SQL = l_str_SQL + " Where " + a_str_Condition
        End If
        ' An ORDER BY is always appended, so a condition must not contain its own ORDER BY.
        l_str_SQL = l_str_SQL + CreateOrderString()

        Try
            Select Case DATABASE_NAME
                Case DATABASENAME.AccessDB
                    getAllCategory = OleDb.generalOLEDB.FetchData(l_str_SQL)
                Case DATABASENAME.SQLServerDB
                    getAllCategory = SQL.generalSQL.FetchData(l_str_SQL)
                Case Else
                    Return Nothing
            End Select
        Catch ex As Exception
            Throw New Exception("Can not fetch data")
        End Try
    End Function
    ''' <summary>
    ''' Maps OrderInfo to the column used for sorting in getAllCategory: NotOrdered sorts by
    ''' CategoryIDP and ByName by CategoryName.
    ''' </summary>
    Private Function CreateOrderString() As String
        Dim l_str_PropertyName As String

        Select Case OrderInfo
            Case EnumdoCategoryOrder.NotOrdered
                l_str_PropertyName = "CategoryIDP"
            Case EnumdoCategoryOrder.ByName
                l_str_PropertyName = "CategoryName"
            Case Else
                l_str_PropertyName = ""
        End Select
        CreateOrderString = " Order By " + l_str_PropertyName

    End Function
    ''' <summary>
    ''' Returns an unsaved object. addLiveUpdateCategory fills it before passing it to
    ''' adddoCategory.
    ''' </summary>
    Public Function getNewdoCategory() As doCategory
        getNewdoCategory = New doCategory
    End Function
    ''' <summary>
    ''' Raises through errhandler when an insert would break a rule. The object must be set, its ID
    ''' must be non-zero, and its name must be non-blank, not purely numeric and not already used.
    ''' </summary>
    Private Sub insertValidations(ByVal a_obj_doCategory As doCategory)
        Dim l_str_SQL As String

        'Check object is empty
        If a_obj_doCategory Is Nothing Then
            errhandler(ErrConst.errObjectNotSet, vbNullString, "Category Object Not Set", 0)
        End If

        'Check object is existing object
        If (a_obj_doCategory.CategoryIDP = 0) Then
            errhandler(ErrConst.errInvalidArguments, vbNullString, "insertValidations: Not a New Object", 0)
        End If


        '''''--------  Name
        ''-- Name is null
        If (Trim(a_obj_doCategory.Name) = vbNullString) Then
            errhandler(ErrConst.errNullNotAllowed, vbNullString, "Category Name Null not Allowed.", 0)
        Else
            ' IsNumeric rejects names such as "123" or "4.5", while "A1" passes.
            If IsNumeric(a_obj_doCategory.Name) = True Then
                errhandler(ErrConst.errNullNotAllowed, vbNullString, "Category Name Only Number Not Allowed.", 0)
            End If
        End If

        'Check name is already existing
        l_str_SQL = "Select CategoryIDP from tbCategory Where CategoryName = '" + Replace(a_obj_doCategory.Name, "'", "''") + "'"


        Select Case DATABASE_NAME
            Case DATABASENAME.AccessDB
                If OleDb.generalOLEDB.IsRecordExist(l_str_SQL) Then
                    errhandler(ErrConst.errInvalidFind, vbNullString, "CategoryName Already Exist", 0)
                End If
            Case DATABASENAME.SQLServerDB
                If SQL.generalSQL.IsRecordExist(l_str_SQL) Then
                    errhandler(ErrConst.errInvalidFind, vbNullString, "CategoryName Already Exist", 0)
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Same rules as insertValidations, adapted for an update. The ID must already exist in
    ''' tbCategory, and the name may match only the row being edited.
    ''' </summary>
    Private Sub editValidations(ByVal a_obj_doCategory As doCategory)
        Dim l_str_SQL As String

        'Check object is empty
        If a_obj_doCategory Is Nothing Then
            errhandler(ErrConst.errObjectNotSet, vbNullString, "Category Object Not Set", 0)
        End If

        'Check object is existing object
        If (a_obj_doCategory.CategoryIDP = 0) Then
            ' A zero ID never reaches the existence query below.
            errhandler(ErrConst.errInvalidArguments, vbNullString, "Not an Existing Object", 0)
        Else
            'Check ID is already existing
            l_str_SQL = "Select CategoryIDP from tbCategory Where CategoryIDP = " & CStr(a_obj_doCategory.CategoryIDP)

            Select Case DATABASE_NAME
                Case DATABASENAME.AccessDB
                    If Not OleDb.generalOLEDB.IsRecordExist(l_str_SQL) Then
                        errhandler(ErrConst.errInvalidArguments, vbNullString, "Not an Existing Object", 0)
                    End If
                Case DATABASENAME.SQLServerDB
                    If Not SQL.generalSQL.IsRecordExist(l_str_SQL) Then
                        errhandler(ErrConst.errInvalidArguments, vbNullString, "Not an Existing Object", 0)
                    End If
            End Select
        End If

        '''''--------  Name
        ''-- Name is null
        If (Trim(a_obj_doCategory.Name) = vbNullString) Then
            errhandler(ErrConst.errNullNotAllowed, vbNullString, "Category Name Null not Allowed.", 0)
        Else
            If IsNumeric(a_obj_doCategory.Name) = True Then
                errhandler(ErrConst.errNullNotAllowed, vbNullString, "Category Name Only Number Not Allowed.", 0)
            End If
        End If

        ' Excluding the row's own ID lets an edit keep its current name unchanged. A clash is
        ' raised only when another ID already uses the name.
        l_str_SQL = "Select CategoryIDP from tbCategory Where CategoryName = '" + Replace(a_obj_doCategory.Name, "'", "''") + "' and CategoryIDP <> " + CStr(a_obj_doCategory.CategoryIDP)

        Select Case DATABASE_NAME
            Case DATABASENAME.AccessDB
                If OleDb.generalOLEDB.IsRecordExist(l_str_SQL) Then
                    errhandler(ErrConst.errInvalidFind, vbNullString, "CategoryName Already Exist", 0)
                End If
            Case DATABASENAME.SQLServerDB
                If SQL.generalSQL.IsRecordExist(l_str_SQL) Then
                    errhandler(ErrConst.errInvalidFind, vbNullString, "CategoryName Already Exist", 0)
                End If
        End Select

    End Sub
    Private Sub deleteValidations(ByVal l_lng_doCategoryID As Long)

    End Sub
    ''' <summary>
    ''' Returns the latest LastUpdateDate in tbCategory. An empty table, or one with only null
    ''' dates, gives the fixed date 1900-01-01 instead of DBNull.
    ''' </summary>
    Public Function getMaxCount_Category() As DateTime

        On Error GoTo ErrHandler
        Dim l_str_SQL As String
        l_str_SQL = "SELECT MAX(lastupdatedate) FROM tbCategory"


        Select Case DATABASE_NAME
            Case DATABASENAME.AccessDB
                ' The MAX query runs once for this null check and again in the Else branch to read
                ' the value.
                If IsDBNull(OleDb.generalOLEDB.getValue(l_str_SQL)) = True Then
                    Return New DateTime(1900, 1, 1, 0, 0, 0)
                Else
                    getMaxCount_Category = CDate(OleDb.generalOLEDB.getValue(l_str_SQL))
                End If
            Case DATABASENAME.SQLServerDB
                If IsDBNull(SQL.generalSQL.getValue(l_str_SQL)) = True Then
                    Return New DateTime(1900, 1, 1, 0, 0, 0)
                Else
                    getMaxCount_Category = CDate(SQL.generalSQL.getValue(l_str_SQL))
                End If
        End Select

        Exit Function
ErrHandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function

    ''' <summary>
    ''' Returns every row of tbCategory_PDF unfiltered. An unknown provider returns Nothing, and
    ''' fetch errors are re-raised unchanged.
    ''' </summary>
    Public Function getCategoryPDFList() As DataSet

        On Error GoTo ErrHandler
        Dim l_str_SQL As String

        l_str_SQL = "SELECT * FROM tbCategory_PDF"

        Select Case DATABASE_NAME
            Case DATABASENAME.AccessDB
                getCategoryPDFList = OleDb.generalOLEDB.FetchData(l_str_SQL)
            Case DATABASENAME.SQLServerDB
                getCategoryPDFList = SQL.generalSQL.FetchData(l_str_SQL)
            Case Else
                Return Nothing
        End Select

        Exit Function
ErrHandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function

End Class
