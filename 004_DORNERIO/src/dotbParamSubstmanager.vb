' Reads and writes tbParamSubst rows, keyed by ParamNr, ParamValue and SubValue, through whichever
' backend DATABASE_NAME selects: the SQL client helpers or the OLE DB helpers.
' addLiveUpdateParamSubst merges an incoming data set row by row. It looks each key up with
' searchdotbParamSubst, which reloads the full record through getdotbParamSubst, then updates with
' editddotbParamSubst or inserts with adddotbParamSubst. Each write opens, commits or rolls back
' its own transaction on the helper's shared connection and m_trn_Transaction, even while
' addLiveUpdateParamSubst's outer transaction is open. After any rollback, errors are re-raised
' with Err.Raise.
Imports DORNERIO.basGeneralServer
Imports DORNERIO.OleDb
Imports DORNERIO.SQL
Imports System.Data.DataSet


Public Class dotbParamSubstmanager

    ''' <summary>
    ''' Only Tables(0) of the data set is read. Rows whose Deleted column is 1 are passed over, so
    ''' this method never removes anything. A null Deleted goes through FixNullLong with 0 as its
    ''' fallback argument.
    ''' </summary>
    Public Sub addLiveUpdateParamSubst(ByVal a_dts_ParamSubst As DataSet)
        On Error GoTo errHandler
        Dim i As Long
        Dim lng_transactionID As Long

        If a_dts_ParamSubst.Tables(0).Rows.Count > 0 Then
            ' The transaction is opened only when there are rows, so an empty data set touches
            ' nothing. This outer transaction goes through the helper that matches
            ' DATABASE_NAME.
            If DATABASE_NAME = general.DATABASENAME.dbSQL Then
                lng_transactionID = DORNERIO.SQL.generalSQL.BeginTransaction()
            Else
                lng_transactionID = DORNERIO.OleDb.generalOLEDB.BeginTransaction()
            End If

            Dim objParamSubst As dotbParamSubst
            For i = 0 To a_dts_ParamSubst.Tables(0).Rows.Count - 1
                ' The empty Then branch is what skips rows flagged Deleted = 1.
                If FixNullLong(a_dts_ParamSubst.Tables(0).Rows(i).Item("Deleted"), 0) = 1 Then

                Else
                    ' Builds the search condition as text, doubling single quotes so a value such
                    ' as O'Brien becomes 'O''Brien'. For ParamNr 5, ParamValue "A" and SubValue
                    ' "x" it yields ParamNr=5 AND ParamValue='A' AND SubValue='x'.
                    objParamSubst = searchdotbParamSubst("ParamNr=" & CStr(FixNullLong(a_dts_ParamSubst.Tables(0).Rows(i).Item("ParamNr"), 0)) & " AND ParamValue='" & Replace(a_dts_ParamSubst.Tables(0).Rows(i).Item("ParamValue") & "", "'", "''") & "' AND SubValue='" _
                                                & Replace(a_dts_ParamSubst.Tables(0).Rows(i).Item("SubValue") & "", "'", "''") & "'")
                    ' When a match is found, every column is overwritten from the incoming row.
                    ' The key columns are rewritten with the same values they were matched on.
                    If Not IsNothing(objParamSubst) Then
                        With objParamSubst

                            .ParamNr = FixNullLong(a_dts_ParamSubst.Tables(0).Rows(i).Item("ParamNr"), 0)
                            .ParamValue = a_dts_ParamSubst.Tables(0).Rows(i).Item("ParamValue") & ""
                            .SubValue = a_dts_ParamSubst.Tables(0).Rows(i).Item("SubValue") & ""
                            .SV_French = a_dts_ParamSubst.Tables(0).Rows(i).Item("SV_French") & ""
                            .SV_German = a_dts_ParamSubst.Tables(0).Rows(i).Item("SV_German") & ""
                            .SV_Italian = a_dts_ParamSubst.Tables(0).Rows(i).Item("SV_Italian") & ""
                            .LastUpdateDate = a_dts_ParamSubst.Tables(0).Rows(i).Item("LastUpdateDate")
                        End With
                        ' editddotbParamSubst filters its UPDATE on the object's own key values.
                        ' Here those equal the search key, so the row that was found is the row
                        ' that gets updated.
                        editddotbParamSubst(objParamSubst)
                    Else
                        objParamSubst = getNewdotbParamSubst()
                        With objParamSubst

                            .ParamNr = FixNullLong(a_dts_ParamSubst.Tables(0).Rows(i).Item("ParamNr"), 0)
                            .ParamValue = a_dts_ParamSubst.Tables(0).Rows(i).Item("ParamValue") & ""
                            .SubValue = a_dts_ParamSubst.Tables(0).Rows(i).Item("SubValue") & ""
                            .SV_French = a_dts_ParamSubst.Tables(0).Rows(i).Item("SV_French") & ""
                            .SV_German = a_dts_ParamSubst.Tables(0).Rows(i).Item("SV_German") & ""
                            .SV_Italian = a_dts_ParamSubst.Tables(0).Rows(i).Item("SV_Italian") & ""
                            .LastUpdateDate = a_dts_ParamSubst.Tables(0).Rows(i).Item("LastUpdateDate")
                        End With
                        adddotbParamSubst(objParamSubst)
                    End If
                End If
            Next i
            ' The outer transaction is committed only after every row has been handled, so an
            ' error partway through reaches the handler without committing.
            If DATABASE_NAME = general.DATABASENAME.dbSQL Then
                DORNERIO.SQL.generalSQL.CommitTransaction(lng_transactionID)
            Else
                DORNERIO.OleDb.generalOLEDB.CommitTransaction(lng_transactionID)
            End If
        End If

        Exit Sub
errHandler:
        ' A rollback is attempted only if BeginTransaction returned an id above 0. The original
        ' error number, source and description are then re-raised to the caller.
        If lng_transactionID > 0 Then
            If DATABASE_NAME = general.DATABASENAME.dbSQL Then
                DORNERIO.SQL.generalSQL.RollBackTransaction(lng_transactionID)
            Else
                DORNERIO.OleDb.generalOLEDB.RollBackTransaction(lng_transactionID)
            End If
        End If
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub


    ''' <summary>
    ''' Inserts one row inside its own transaction and returns the same object it was given. On
    ''' failure it rolls back and re-raises the error with the source set to "tbParamSubst".
    ''' </summary>
    Public Function adddotbParamSubst(ByVal a_obj_dotbParamSubst As dotbParamSubst) As dotbParamSubst
        On Error GoTo errHandler

        Dim lng_transactionID As Long
        Dim strSql As String
        Dim cmd_SQLCommand As System.Data.SqlClient.SqlCommand
        Dim cmd_OLEDBCommand As System.Data.OleDb.OleDbCommand

        Select Case DATABASE_NAME
            Case general.DATABASENAME.dbOLEDB

            Case general.DATABASENAME.dbSQL

        End Select

        ' This runs before any transaction is opened, so a Nothing object raises through
        ' errhandler without touching the database.
        InsertValidations(a_obj_dotbParamSubst)

        With a_obj_dotbParamSubst

            Select Case DATABASE_NAME

                Case general.DATABASENAME.dbOLEDB

                    ' OleDbCommand binds parameters by position, not by name, so the Add calls
                    ' below must stay in the same order as the placeholders in this statement.
                    strSql = "Insert into tbParamSubst ([ParamNr], [ParamValue], [SubValue], [SV_German], [SV_French], [SV_Italian], [LastUpdateDate]) " & _
                                        "Values (@ParamNr, @ParamValue, @SubValue, @SV_German, @SV_French, @SV_Italian, @LastUpdateDate)"

                    lng_transactionID = DORNERIO.OleDb.generalOLEDB.BeginTransaction

                    ' The command is bound to the helper's shared connection and its
                    ' m_trn_Transaction field, so it is built only after BeginTransaction.
                    cmd_OLEDBCommand = New System.Data.OleDb.OleDbCommand(strSql, DORNERIO.OleDb.generalOLEDB.m_cn_OLEDBConnection, DORNERIO.OleDb.generalOLEDB.m_trn_Transaction)


                    cmd_OLEDBCommand.Parameters.AddWithValue("@ParamNr", a_obj_dotbParamSubst.ParamNr)


                    ' Appending "" turns a Nothing string into an empty string, so each parameter
                    ' is given a value.
                    cmd_OLEDBCommand.Parameters.AddWithValue("@ParamValue", a_obj_dotbParamSubst.ParamValue & "")


                    cmd_OLEDBCommand.Parameters.AddWithValue("@SubValue", a_obj_dotbParamSubst.SubValue & "")


                    cmd_OLEDBCommand.Parameters.AddWithValue("@SV_German", a_obj_dotbParamSubst.SV_German & "")


                    cmd_OLEDBCommand.Parameters.AddWithValue("@SV_French", a_obj_dotbParamSubst.SV_French & "")


                    cmd_OLEDBCommand.Parameters.AddWithValue("@SV_Italian", a_obj_dotbParamSubst.SV_Italian & "")


                    ' The parameter is typed explicitly as a date rather than being inferred by
                    ' AddWithValue.
                    cmd_OLEDBCommand.Parameters.Add("@LastUpdateDate", System.Data.OleDb.OleDbType.Date).Value = a_obj_dotbParamSubst.LastUpdateDate

                    cmd_OLEDBCommand.ExecuteNonQuery()


                    DORNERIO.OleDb.generalOLEDB.CommitTransaction(lng_transactionID)


                Case general.DATABASENAME.dbSQL

                    strSql = "Insert into tbParamSubst ([ParamNr], [ParamValue], [SubValue], [SV_German], [SV_French], [SV_Italian], [LastUpdateDate]) " & _
                                        "Values (@ParamNr, @ParamValue, @SubValue, @SV_German, @SV_French, @SV_Italian, @LastUpdateDate)"

                    lng_transactionID = DORNERIO.SQL.generalSQL.BeginTransaction

                    ' SqlCommand binds by parameter name, but the order is kept the same as the
                    ' OLE DB branch.
                    cmd_SQLCommand = New System.Data.SqlClient.SqlCommand(strSql, DORNERIO.SQL.generalSQL.m_cn_SQLConnection, DORNERIO.SQL.generalSQL.m_trn_Transaction)


                    cmd_SQLCommand.Parameters.AddWithValue("@ParamNr", a_obj_dotbParamSubst.ParamNr)


                    cmd_SQLCommand.Parameters.AddWithValue("@ParamValue", a_obj_dotbParamSubst.ParamValue & "")


                    cmd_SQLCommand.Parameters.AddWithValue("@SubValue", a_obj_dotbParamSubst.SubValue & "")


                    cmd_SQLCommand.Parameters.AddWithValue("@SV_German", a_obj_dotbParamSubst.SV_German & "")


                    cmd_SQLCommand.Parameters.AddWithValue("@SV_French", a_obj_dotbParamSubst.SV_French & "")


                    cmd_SQLCommand.Parameters.AddWithValue("@SV_Italian", a_obj_dotbParamSubst.SV_Italian & "")


                    cmd_SQLCommand.Parameters.Add("@LastUpdateDate", SqlDbType.DateTime).Value = a_obj_dotbParamSubst.LastUpdateDate

                    cmd_SQLCommand.ExecuteNonQuery()


                    DORNERIO.SQL.generalSQL.CommitTransaction(lng_transactionID)


                ' For any other backend nothing is inserted, and the object is still returned
                ' unchanged.
                Case Else

            End Select

        End With

        ' Returns before the handler, which is reached only through On Error.
        Return a_obj_dotbParamSubst

errHandler:

        Select Case DATABASE_NAME
            Case general.DATABASENAME.dbOLEDB
                If lng_transactionID > 0 Then DORNERIO.OleDb.generalOLEDB.RollBackTransaction(lng_transactionID)
            Case general.DATABASENAME.dbSQL
                If lng_transactionID > 0 Then DORNERIO.SQL.generalSQL.RollBackTransaction(lng_transactionID)
        End Select
        ' The parameter is ByVal, so clearing it affects only the local reference and not the
        ' caller's object.
        a_obj_dotbParamSubst = Nothing
        adddotbParamSubst = Nothing

        ' The description is kept, but the source is replaced with the table name.
        Err.Raise(Err.Number, "tbParamSubst", Err.Description)
    End Function


    ''' <summary>
    ''' Updates the row whose key equals the object's current ParamNr, ParamValue and SubValue. SET
    ''' and WHERE take the same values, so only SV_German, SV_French, SV_Italian and LastUpdateDate
    ''' actually change. A key changed on the object before the call therefore targets a different
    ''' row.
    ''' </summary>
    Public Function editddotbParamSubst(ByVal a_obj_dotbParamSubst As dotbParamSubst) As Boolean
        On Error GoTo errHandler

        Dim lng_transactionID As Long
        Dim strSql As String
        Dim cmd_SQLCommand As System.Data.SqlClient.SqlCommand
        Dim cmd_OLEDBCommand As System.Data.OleDb.OleDbCommand

        EditValidations(a_obj_dotbParamSubst)

        With a_obj_dotbParamSubst


            Select Case DATABASE_NAME

                Case general.DATABASENAME.dbOLEDB

                    strSql = "Update tbParamSubst Set" & _
                                        " [ParamNr]= @ParamNr, [ParamValue]= @ParamValue, [SubValue]= @SubValue, [SV_German]= @SV_German, [SV_French]= @SV_French, [SV_Italian]= @SV_Italian, [LastUpdateDate]=@LastUpdateDate" & _
                                        " Where ParamNr = @WhereParamNr AND ParamValue = @WhereParamValue AND SubValue = @WhereSubValue"

                    lng_transactionID = DORNERIO.OleDb.generalOLEDB.BeginTransaction

                    cmd_OLEDBCommand = New System.Data.OleDb.OleDbCommand(strSql, DORNERIO.OleDb.generalOLEDB.m_cn_OLEDBConnection, DORNERIO.OleDb.generalOLEDB.m_trn_Transaction)


                    cmd_OLEDBCommand.Parameters.AddWithValue("@ParamNr", a_obj_dotbParamSubst.ParamNr)


                    cmd_OLEDBCommand.Parameters.AddWithValue("@ParamValue", a_obj_dotbParamSubst.ParamValue & "")


                    cmd_OLEDBCommand.Parameters.AddWithValue("@SubValue", a_obj_dotbParamSubst.SubValue & "")


                    cmd_OLEDBCommand.Parameters.AddWithValue("@SV_German", a_obj_dotbParamSubst.SV_German & "")


                    cmd_OLEDBCommand.Parameters.AddWithValue("@SV_French", a_obj_dotbParamSubst.SV_French & "")


                    cmd_OLEDBCommand.Parameters.AddWithValue("@SV_Italian", a_obj_dotbParamSubst.SV_Italian & "")


                    cmd_OLEDBCommand.Parameters.Add("@LastUpdateDate", System.Data.OleDb.OleDbType.Date).Value = a_obj_dotbParamSubst.LastUpdateDate

                    ' The WHERE parameters come after the seven SET parameters, matching the
                    ' placeholder order that OLE DB's positional binding relies on.
                    cmd_OLEDBCommand.Parameters.AddWithValue("@WhereParamNr", .ParamNr)

                    cmd_OLEDBCommand.Parameters.AddWithValue("@WhereParamValue", .ParamValue & "")

                    cmd_OLEDBCommand.Parameters.AddWithValue("@WhereSubValue", .SubValue & "")

                    ' The affected-row count is not read, so an update that matches no row still
                    ' commits and returns True.
                    cmd_OLEDBCommand.ExecuteNonQuery()


                    DORNERIO.OleDb.generalOLEDB.CommitTransaction(lng_transactionID)

                    Return True

                Case general.DATABASENAME.dbSQL

                    strSql = "Update tbParamSubst Set" & _
                                        " [ParamNr]= @ParamNr, [ParamValue]= @ParamValue, [SubValue]= @SubValue, [SV_German]= @SV_German, [SV_French]= @SV_French, [SV_Italian]= @SV_Italian, [LastUpdateDate]=@LastUpdateDate" & _
                                        " Where ParamNr = @WhereParamNr AND ParamValue = @WhereParamValue AND SubValue = @WhereSubValue"

                    lng_transactionID = DORNERIO.SQL.generalSQL.BeginTransaction

                    cmd_SQLCommand = New System.Data.SqlClient.SqlCommand(strSql, DORNERIO.SQL.generalSQL.m_cn_SQLConnection, DORNERIO.SQL.generalSQL.m_trn_Transaction)


                    cmd_SQLCommand.Parameters.AddWithValue("@ParamNr", a_obj_dotbParamSubst.ParamNr)


                    cmd_SQLCommand.Parameters.AddWithValue("@ParamValue", a_obj_dotbParamSubst.ParamValue & "")


                    cmd_SQLCommand.Parameters.AddWithValue("@SubValue", a_obj_dotbParamSubst.SubValue & "")


                    cmd_SQLCommand.Parameters.AddWithValue("@SV_German", a_obj_dotbParamSubst.SV_German & "")


                    cmd_SQLCommand.Parameters.AddWithValue("@SV_French", a_obj_dotbParamSubst.SV_French & "")


                    cmd_SQLCommand.Parameters.AddWithValue("@SV_Italian", a_obj_dotbParamSubst.SV_Italian & "")


                    cmd_SQLCommand.Parameters.Add("@LastUpdateDate", SqlDbType.DateTime).Value = a_obj_dotbParamSubst.LastUpdateDate

                    cmd_SQLCommand.Parameters.AddWithValue("@WhereParamNr", .ParamNr)

                    cmd_SQLCommand.Parameters.AddWithValue("@WhereParamValue", .ParamValue & "")

                    cmd_SQLCommand.Parameters.AddWithValue("@WhereSubValue", .SubValue & "")

                    cmd_SQLCommand.ExecuteNonQuery()


                    DORNERIO.SQL.generalSQL.CommitTransaction(lng_transactionID)

                    Return True


                ' Any other backend falls through to Exit Function and returns the default False.
                Case Else

            End Select


        End With

        Exit Function
errHandler:
        Select Case DATABASE_NAME
            Case general.DATABASENAME.dbOLEDB
                If lng_transactionID > 0 Then DORNERIO.OleDb.generalOLEDB.RollBackTransaction(lng_transactionID)
            Case general.DATABASENAME.dbSQL
                If lng_transactionID > 0 Then DORNERIO.SQL.generalSQL.RollBackTransaction(lng_transactionID)
        End Select
        a_obj_dotbParamSubst = Nothing

        Err.Raise(Err.Number, "tbParamSubst", Err.Description)
    End Function
    ''' <summary>
    ''' Deletes every row with this ParamNr, whatever its ParamValue and SubValue, in a single
    ''' transaction.
    ''' </summary>
    Public Function deletedotbParamSubst(ByVal a_lng_ParamNr As Short) As Boolean
        On Error GoTo errHandler

        Dim lng_transactionID As Long
        Dim strSql As String = "Delete from tbParamSubst Where ParamNr = @ParamNr"
        Dim cmd_SQLCommand As System.Data.SqlClient.SqlCommand
        Dim cmd_OLEDBCommand As System.Data.OleDb.OleDbCommand

        Select Case DATABASE_NAME
            Case general.DATABASENAME.dbOLEDB
                lng_transactionID = DORNERIO.OleDb.generalOLEDB.BeginTransaction
                cmd_OLEDBCommand = New System.Data.OleDb.OleDbCommand(strSql, DORNERIO.OleDb.generalOLEDB.m_cn_OLEDBConnection, DORNERIO.OleDb.generalOLEDB.m_trn_Transaction)
                cmd_OLEDBCommand.Parameters.AddWithValue("@ParamNr", a_lng_ParamNr)
                cmd_OLEDBCommand.ExecuteNonQuery()
                DORNERIO.OleDb.generalOLEDB.CommitTransaction(lng_transactionID)
            Case general.DATABASENAME.dbSQL
                lng_transactionID = DORNERIO.SQL.generalSQL.BeginTransaction
                cmd_SQLCommand = New System.Data.SqlClient.SqlCommand(strSql, DORNERIO.SQL.generalSQL.m_cn_SQLConnection, DORNERIO.SQL.generalSQL.m_trn_Transaction)
                cmd_SQLCommand.Parameters.AddWithValue("@ParamNr", a_lng_ParamNr)
                cmd_SQLCommand.ExecuteNonQuery()
                DORNERIO.SQL.generalSQL.CommitTransaction(lng_transactionID)
        End Select
        ' True is returned on every path that reaches here, including a DATABASE_NAME that matches
        ' neither backend, where nothing runs.
        Return True
errHandler:
        Select Case DATABASE_NAME
            Case general.DATABASENAME.dbOLEDB
                If lng_transactionID > 0 Then DORNERIO.OleDb.generalOLEDB.RollBackTransaction(lng_transactionID)
            Case general.DATABASENAME.dbSQL
                If lng_transactionID > 0 Then DORNERIO.SQL.generalSQL.RollBackTransaction(lng_transactionID)
        End Select
        ' The False assignment is overridden by the Err.Raise that follows, so callers see an
        ' error rather than a False result.
        deletedotbParamSubst = False
        Err.Raise(Err.Number, "tbParamSubst", Err.Description)
    End Function


    ''' <summary>
    ''' Returns an empty object that is not yet stored; it reaches the table only through
    ''' adddotbParamSubst.
    ''' </summary>
    Public Function getNewdotbParamSubst() As dotbParamSubst
        Return New dotbParamSubst
    End Function

    ''' <summary>
    ''' Loads the full record for a key. A ParamNr of 0 or below returns Nothing without querying.
    ''' </summary>
    Public Function getdotbParamSubst(ByVal a_lng_ParamNr As Short, ByVal a_str_ParamValue As String, ByVal a_str_SubValue As String) As dotbParamSubst
        Dim ds As DataSet = Nothing
        On Error GoTo errHandler

        Dim objParamSubst As dotbParamSubst
        Dim strSql As String

        If (a_lng_ParamNr <= 0) Then
            Return Nothing
        End If

        ' Quotes are doubled as in the search condition. For example, (3, "it's", "x") gives
        ' ParamNr=3 and ParamValue='it''s' and SubValue='x'.
        strSql = "Select * from tbParamSubst where ParamNr=" & a_lng_ParamNr & " and ParamValue='" & Replace(a_str_ParamValue, "'", "''") & "' and SubValue='" & Replace(a_str_SubValue, "'", "''") & "'"

        Select Case DATABASE_NAME
            Case general.DATABASENAME.dbOLEDB
                ds = DORNERIO.OleDb.generalOLEDB.FetchData(strSql)
            Case general.DATABASENAME.dbSQL
                ds = DORNERIO.SQL.generalSQL.FetchData(strSql)
            Case Else

        End Select

        ' No matching row yields Nothing. Otherwise only the first row is used.
        If ds.Tables(0).Rows.Count <= 0 Then
            Return Nothing
        End If

        objParamSubst = New dotbParamSubst

        With objParamSubst

            .ParamNr = FixNullLong(ds.Tables(0).Rows(0).Item("ParamNr"), 0)

            .ParamValue = ds.Tables(0).Rows(0).Item("ParamValue") & ""


            .SubValue = ds.Tables(0).Rows(0).Item("SubValue") & ""


            .SV_German = ds.Tables(0).Rows(0).Item("SV_German") & ""


            .SV_French = ds.Tables(0).Rows(0).Item("SV_French") & ""


            .SV_Italian = ds.Tables(0).Rows(0).Item("SV_Italian") & ""


            ' A null date becomes 1900-01-01, the same floor value getMaxCount_ParamSubst returns
            ' for an empty table.
            If IsDBNull(ds.Tables(0).Rows(0).Item("LastUpdateDate")) Then
                .LastUpdateDate = New Date(1900, 1, 1)
            Else
                .LastUpdateDate = CDate(ds.Tables(0).Rows(0).Item("LastUpdateDate"))
            End If

        End With

        getdotbParamSubst = objParamSubst

        Exit Function
errHandler:
        Err.Raise(Err.Number, "tbParamSubst", Err.Description)
    End Function

    ''' <summary>
    ''' Returns the latest LastUpdateDate in the table, or 1900-01-01 00:00:00 when MAX yields null,
    ''' which happens for an empty table or when every date is null.
    ''' </summary>
    Public Function getMaxCount_ParamSubst() As Date
        On Error GoTo errHandler

        Dim strSql As String

        strSql = "SELECT max(LastUpdateDate) FROM tbParamSubst"

        Select Case DATABASE_NAME
            Case general.DATABASENAME.dbOLEDB
                ' getValue is called twice, once for the null check and once for the value, so the
                ' query runs twice.
                If IsDBNull(DORNERIO.OleDb.generalOLEDB.getValue(strSql)) Then
                    Return New Date(1900, 1, 1, 0, 0, 0)
                End If
                Return CDate(DORNERIO.OleDb.generalOLEDB.getValue(strSql))
            Case general.DATABASENAME.dbSQL
                If IsDBNull(DORNERIO.SQL.generalSQL.getValue(strSql)) Then
                    Return New Date(1900, 1, 1, 0, 0, 0)
                End If
                Return CDate(DORNERIO.SQL.generalSQL.getValue(strSql))
            ' Any other backend falls through to Exit Function, which returns Date's default
            ' value.
            Case Else

        End Select

        Exit Function
errHandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function

    'Retrieve the first dotbParamSubst matching the condition from the DB
    Public Function searchdotbParamSubst(ByVal a_str_Condition As String) As dotbParamSubst
        ' The condition is appended to the WHERE exactly as given, so callers must quote and
        ' escape values themselves, as addLiveUpdateParamSubst does. Only the key columns are
        ' fetched, and the first row's key is passed to getdotbParamSubst, which issues a second
        ' query to load the full record.
        Dim ds As DataSet = Nothing
        On Error GoTo errHandler


        Dim strSql As String

        If Trim(a_str_Condition) = vbNullString Then

        End If

        'build SQL string
        strSql = "Select ParamNr, ParamValue, SubValue from tbParamSubst where " & a_str_Condition

        'Get data from the Database
        Select Case DATABASE_NAME
            Case general.DATABASENAME.dbOLEDB
                ds = DORNERIO.OleDb.generalOLEDB.FetchData(strSql)

            Case general.DATABASENAME.dbSQL
                ds = DORNERIO.SQL.generalSQL.FetchData(strSql)

            Case Else
        End Select


        If ds.Tables(0).Rows.Count <= 0 Then
            Return Nothing
        End If

        ' The row items are passed as Object and converted implicitly. If the matched ParamNr is 0
        ' or below, getdotbParamSubst returns Nothing even though a row exists.
        Return getdotbParamSubst(ds.Tables(0).Rows(0).Item("ParamNr"), ds.Tables(0).Rows(0).Item("ParamValue"), ds.Tables(0).Rows(0).Item("SubValue"))

errHandler:
        ' The original description is discarded, and callers receive "Unexpected Error" with the
        ' source "dotbParamSubst".
        searchdotbParamSubst = Nothing
        Err.Raise(Err.Number, "dotbParamSubst", "Unexpected Error")
    End Function

    'Retrieve a group of dotbParamSubst from the DB
    Public Function getAlldotbParamSubst(Optional ByVal a_str_FieldList As String = "*", Optional ByVal a_str_Condition As String = "") As DataSet
        ' Both the field list and the condition are pasted into the SQL as given. With the
        ' defaults, "*" and no condition, the whole table is returned.
        Dim strSql As String

        strSql = "SELECT " & a_str_FieldList & " FROM tbParamSubst"

        ' A condition containing only spaces counts as empty, so no WHERE is added.
        If Not Trim(a_str_Condition) = "" Then
            strSql = strSql & " Where " & a_str_Condition
        End If

        Try
            Select Case DATABASE_NAME
                Case general.DATABASENAME.dbOLEDB
                    Return DORNERIO.OleDb.generalOLEDB.FetchData(strSql)
                Case general.DATABASENAME.dbSQL
                    Return DORNERIO.SQL.generalSQL.FetchData(strSql)
                ' Any other backend returns Nothing.
                Case Else

            End Select
        Catch ex As Exception
            ' Any underlying exception is replaced by this generic one, so its original message is
            ' not passed on.
            Throw New Exception("Can not fetch data")
        End Try
    End Function

    ''' <summary>
    ''' The only check is for a Nothing object, which is reported through errhandler with
    ''' errNotAllowed.
    ''' </summary>
    Public Sub InsertValidations(ByVal a_obj_dotbParamSubst As dotbParamSubst)
        Dim strModelList As String = ""

        If a_obj_dotbParamSubst Is Nothing Then
            errhandler(ErrConst.errNotAllowed, "", "", 0)
        End If


    End Sub


    Public Sub EditValidations(ByVal a_obj_dotbParamSubst As dotbParamSubst)
        Dim strModelList As String = ""

        If a_obj_dotbParamSubst Is Nothing Then
            errhandler(ErrConst.errNotAllowed, "", "", 0)
        End If


    End Sub

    ''' <summary>
    ''' This performs no checks, and deletedotbParamSubst does not call it.
    ''' </summary>
    Public Sub DeleteValidations(ByVal a_obj_dotbParamSubst As dotbParamSubst)


    End Sub
End Class
