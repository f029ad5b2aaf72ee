Imports System.Data.OleDb

Imports DORNERIO.SQL
Imports DORNERIO.OleDb

''' <summary>
''' Manages rows of tbSupplierExclusion, keyed by FirstThreeNumbers, against the backend chosen by
''' the shared DATABASE_NAME setting. Each write opens a transaction through that backend's general
''' helper and builds its command on the helper's connection and m_trn_Transaction. It then commits,
''' or rolls back on error, using the transaction ID the helper returned.
''' </summary>
Public Class dotbSupplierExclusionmanager

   
    ''' <summary>
    ''' Inserts the object's three fields as a new row and returns the same object. On any error the
    ''' transaction is rolled back and the error is re-raised with source "tbSupplierExclusion", so
    ''' a failed insert reaches the caller as an error rather than as a returned Nothing.
    ''' </summary>
    Public Function adddotbSupplierExclusion(ByVal a_obj_dotbSupplierExclusion As dotbSupplierExclusion) As DORNERIO.dotbSupplierExclusion
        'Implements the procedure to add the dotbSupplierExclusion

        On Error GoTo AddErr

        Dim a_lng_Key As Long

        ' For the SQL backend the next key of tbSupplierExclusion is requested from generalSQL
        ' before the insert; the OleDb branch leaves this step out.
        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
            Case DATABASENAME.SQL
                a_lng_Key = DORNERIO.SQL.generalSQL.getNextKey("tbSupplierExclusion")
        End Select

        ' Validation runs before any transaction is opened. An error it throws, such as reading
        ' FirstThreeNumbers on a Nothing object, reaches AddErr with the transaction ID still 0,
        ' so no rollback is attempted.
        InsertValidations(a_obj_dotbSupplierExclusion)

        ' This stays 0 until BeginTransaction returns. The error handlers test for a value above 0
        ' to decide whether there is a transaction to roll back.
        Dim a_lng_TransactionID As Long

        With a_obj_dotbSupplierExclusion
            Dim a_str_SQLString As String
            Dim a_cmm_Insert As OleDbCommand
            Dim a_cmm_SQLInsert As SqlClient.SqlCommand

            Select Case DATABASE_NAME
                Case DATABASENAME.OLEDB
                    a_str_SQLString = "Insert into tbSupplierExclusion " & _
                                        "([FirstThreeNumbers], " & _
                                        "[SupplierNumbers], " & _
                                        "[LastUpdateDate]) " & _
                                        "Values (@FirstThreeNumbers, @SupplierNumbers, @LastUpdateDate)"

                    a_lng_TransactionID = DORNERIO.OleDb.generalOLEDB.BeginTransaction

                    ' The command is created only after BeginTransaction and is bound to the
                    ' helper's shared connection and its m_trn_Transaction.
                    a_cmm_Insert = New OleDbCommand(a_str_SQLString, m_cn_OLEDBConnection, DORNERIO.OleDb.generalOLEDB.m_trn_Transaction)

                    ' Parameters are added in the order their placeholders appear in the SQL text,
                    ' because OleDb binds them by position, not by name. On this path
                    ' FirstThreeNumbers goes through FixNullLong with default 0, and
                    ' SupplierNumbers has "" appended so that Nothing is sent as an empty string.
                    a_cmm_Insert.Parameters.AddWithValue("@FirstThreeNumbers", FixNullLong(a_obj_dotbSupplierExclusion.FirstThreeNumbers, 0))
                    a_cmm_Insert.Parameters.AddWithValue("@SupplierNumbers", a_obj_dotbSupplierExclusion.SupplierNumbers & "")
                    a_cmm_Insert.Parameters.Add("@LastUpdateDate", System.Data.OleDb.OleDbType.Date).Value = a_obj_dotbSupplierExclusion.LastUpdateDate
                    a_cmm_Insert.ExecuteNonQuery()

                    DORNERIO.OleDb.generalOLEDB.CommitTransaction(a_lng_TransactionID)

                Case DATABASENAME.SQL
                    a_str_SQLString = "Insert into tbSupplierExclusion " & _
                                        "([FirstThreeNumbers], " & _
                                        "[SupplierNumbers], " & _
                                        "[LastUpdateDate]) " & _
                                        "Values (@FirstThreeNumbers, @SupplierNumbers, @LastUpdateDate)"

                    a_lng_TransactionID = DORNERIO.SQL.generalSQL.BeginTransaction

                    a_cmm_SQLInsert = New SqlClient.SqlCommand(a_str_SQLString, m_cn_SQLConnection, DORNERIO.SQL.generalSQL.m_trn_Transaction)

                    ' The SQL branch passes FirstThreeNumbers and SupplierNumbers as they are,
                    ' without the conversions used on the OleDb path.
                    a_cmm_SQLInsert.Parameters.AddWithValue("@FirstThreeNumbers", .FirstThreeNumbers)
                    a_cmm_SQLInsert.Parameters.AddWithValue("@SupplierNumbers", .SupplierNumbers)
                    a_cmm_SQLInsert.Parameters.Add("@LastUpdateDate", SqlDbType.DateTime).Value = a_obj_dotbSupplierExclusion.LastUpdateDate
                    a_cmm_SQLInsert.ExecuteNonQuery()

                    DORNERIO.SQL.generalSQL.CommitTransaction(a_lng_TransactionID)
            End Select
        End With

        ' The object is returned unchanged; no key or other value is read back from the database.
        adddotbSupplierExclusion = a_obj_dotbSupplierExclusion
        Exit Function

' A rollback happens only if a transaction was begun (ID above 0). The error is then re-raised
' with its original number and description but with source "tbSupplierExclusion".
AddErr:
        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                If a_lng_TransactionID > 0 Then Call DORNERIO.OleDb.generalOLEDB.RollBackTransaction(a_lng_TransactionID)
            Case DATABASENAME.SQL
                If a_lng_TransactionID > 0 Then Call DORNERIO.SQL.generalSQL.RollBackTransaction(a_lng_TransactionID)
        End Select
        a_obj_dotbSupplierExclusion = Nothing
        adddotbSupplierExclusion = Nothing
        Err.Raise(Err.Number, "tbSupplierExclusion", Err.Description)
    End Function

    ''' <summary>
    ''' Rewrites the row whose FirstThreeNumbers equals the object's value and returns True once the
    ''' update commits. Failures are rolled back and re-raised rather than returned as False.
    ''' </summary>
    Public Function editddotbSupplierExclusion(ByVal a_obj_dotbSupplierExclusion As DORNERIO.dotbSupplierExclusion) As Boolean
        'Implements the procedure to edit the dotbSupplierExclusion
        On Error GoTo EditErr

        ' EditValidations runs before the transaction starts, so its errors reach EditErr with the
        ' ID still 0 and nothing to roll back.
        EditValidations(a_obj_dotbSupplierExclusion)

        Dim a_lng_TransactionID As Long

        With a_obj_dotbSupplierExclusion
            Dim a_str_SQLString As String
            Dim a_cmm_Update As OleDbCommand
            Dim a_cmm_SQLUpdate As SqlClient.SqlCommand

            Select Case DATABASE_NAME
                Case DATABASENAME.OLEDB
                    ' The Where clause embeds the object's own FirstThreeNumbers as literal text,
                    ' while Set writes the same value through the parameter. The key column is
                    ' therefore rewritten with its current value, and this method cannot move a
                    ' row to a new key. For example, 123 gives "Where FirstThreeNumbers = 123".
                    ' The affected-row count is not checked, so an update that matches no row
                    ' still commits and returns True.
                    a_str_SQLString = "Update tbSupplierExclusion " & _
                                        "Set [FirstThreeNumbers]= @FirstThreeNumbers, " & _
                                        "[SupplierNumbers]= @SupplierNumbers, " & _
                                        "[LastUpdateDate]= @LastUpdateDate " & _
                                        "Where FirstThreeNumbers = " & .FirstThreeNumbers

                    a_lng_TransactionID = DORNERIO.OleDb.generalOLEDB.BeginTransaction()
                    a_cmm_Update = New OleDbCommand(a_str_SQLString, m_cn_OLEDBConnection, DORNERIO.OleDb.generalOLEDB.m_trn_Transaction)

                    a_cmm_Update.Parameters.AddWithValue("@FirstThreeNumbers", FixNullLong(a_obj_dotbSupplierExclusion.FirstThreeNumbers, 0))
                    a_cmm_Update.Parameters.AddWithValue("@SupplierNumbers", a_obj_dotbSupplierExclusion.SupplierNumbers & "")
                    a_cmm_Update.Parameters.Add("@LastUpdateDate", OleDbType.Date).Value = a_obj_dotbSupplierExclusion.LastUpdateDate
                    a_cmm_Update.ExecuteNonQuery()
                    DORNERIO.OleDb.generalOLEDB.CommitTransaction(a_lng_TransactionID)
                    editddotbSupplierExclusion = True

                Case DATABASENAME.SQL
                    a_str_SQLString = "Update tbSupplierExclusion " & _
                                        "Set [FirstThreeNumbers]= @FirstThreeNumbers, " & _
                                        "[SupplierNumbers]= @SupplierNumbers, " & _
                                        "[LastUpdateDate]= @LastUpdateDate " & _
                                        "Where FirstThreeNumbers = " & .FirstThreeNumbers

                    a_lng_TransactionID = DORNERIO.SQL.generalSQL.BeginTransaction()
                    a_cmm_SQLUpdate = New SqlClient.SqlCommand(a_str_SQLString, m_cn_SQLConnection, DORNERIO.SQL.generalSQL.m_trn_Transaction)

                    a_cmm_SQLUpdate.Parameters.AddWithValue("@FirstThreeNumbers", a_obj_dotbSupplierExclusion.FirstThreeNumbers)
                    a_cmm_SQLUpdate.Parameters.AddWithValue("@SupplierNumbers", a_obj_dotbSupplierExclusion.SupplierNumbers)
                    a_cmm_SQLUpdate.Parameters.Add("@LastUpdateDate", SqlDbType.DateTime).Value = a_obj_dotbSupplierExclusion.LastUpdateDate
                    a_cmm_SQLUpdate.ExecuteNonQuery()
                    DORNERIO.SQL.generalSQL.CommitTransaction(a_lng_TransactionID)
                    editddotbSupplierExclusion = True

            End Select


        End With

        Exit Function
EditErr:
        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                If a_lng_TransactionID > 0 Then Call DORNERIO.OleDb.generalOLEDB.RollBackTransaction(a_lng_TransactionID)
            Case DATABASENAME.SQL
                If a_lng_TransactionID > 0 Then Call DORNERIO.SQL.generalSQL.RollBackTransaction(a_lng_TransactionID)
        End Select
        a_obj_dotbSupplierExclusion = Nothing
        Err.Raise(Err.Number, "tbSupplierExclusion", Err.Description)
    End Function

    ''' <summary>
    ''' Deletes the row for one key with a parameterised statement and returns True after the
    ''' commit.
    ''' </summary>
    Public Function deletedotbSupplierExclusion(ByVal a_lng_FirstThreeNumbers As Short) As Boolean
        'Implements the procedure to delete the dotbSupplierExclusion
        On Error GoTo DeleteErr

        Dim a_lng_TransactionID As Long
        ' One SQL text serves both providers. Its single @FirstThreeNumbers placeholder matches
        ' both OleDb's positional binding and SqlClient's named binding.
        Dim a_str_SQLString As String = "Delete from tbSupplierExclusion Where FirstThreeNumbers = @FirstThreeNumbers"
        Dim a_cmm_Delete As OleDbCommand
        Dim a_cmm_SQLDelete As SqlClient.SqlCommand

        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                a_lng_TransactionID = DORNERIO.OleDb.generalOLEDB.BeginTransaction()
                a_cmm_Delete = New OleDbCommand(a_str_SQLString, m_cn_OLEDBConnection, DORNERIO.OleDb.generalOLEDB.m_trn_Transaction)
                a_cmm_Delete.Parameters.AddWithValue("@FirstThreeNumbers", a_lng_FirstThreeNumbers)
                a_cmm_Delete.ExecuteNonQuery()
                DORNERIO.OleDb.generalOLEDB.CommitTransaction(a_lng_TransactionID)
            Case DATABASENAME.SQL
                a_lng_TransactionID = DORNERIO.SQL.generalSQL.BeginTransaction()
                a_cmm_SQLDelete = New SqlClient.SqlCommand(a_str_SQLString, m_cn_SQLConnection, DORNERIO.SQL.generalSQL.m_trn_Transaction)
                a_cmm_SQLDelete.Parameters.AddWithValue("@FirstThreeNumbers", a_lng_FirstThreeNumbers)
                a_cmm_SQLDelete.ExecuteNonQuery()
                DORNERIO.SQL.generalSQL.CommitTransaction(a_lng_TransactionID)
        End Select
        ' Return True leaves before the DeleteErr label, so the rollback block runs only when an
        ' error jumps there.
        Return True
DeleteErr:
        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                If a_lng_TransactionID > 0 Then Call DORNERIO.OleDb.generalOLEDB.RollBackTransaction(a_lng_TransactionID)
            Case DATABASENAME.SQL
                If a_lng_TransactionID > 0 Then Call DORNERIO.SQL.generalSQL.RollBackTransaction(a_lng_TransactionID)
        End Select
        ' The False assignment is followed by Err.Raise, so the caller receives the raised error
        ' instead of a False result.
        deletedotbSupplierExclusion = False
        Err.Raise(Err.Number, "tbSupplierExclusion", Err.Description)
    End Function

    ''' <summary>
    ''' Returns an empty object without touching the database; AddSupplierExclusion_LiveUpdate uses
    ''' it for keys not yet in the table.
    ''' </summary>
    Public Function getNewdotbSupplierExclusion() As dotbSupplierExclusion
        'Returns a new dotbSupplierExclusion
        getNewdotbSupplierExclusion = New dotbSupplierExclusion
    End Function

    ''' <summary>
    ''' Loads the row for one key into a new object, or returns Nothing when that key has no row.
    ''' The key is concatenated into the query as a number; for example, 45 gives "where
    ''' FirstThreeNumbers=45".
    ''' </summary>
    Public Function getdotbSupplierExclusion(ByVal a_lng_FirstThreeNumbers As Short) As dotbSupplierExclusion
        'Implements the procedure to get the dotbSupplierExclusion

        Dim a_str_SQLString As String
        Dim a_dts_SupplierExclusion As DataSet = Nothing

        On Error GoTo GetErr

        a_str_SQLString = "Select * from tbSupplierExclusion where FirstThreeNumbers=" & a_lng_FirstThreeNumbers

        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                a_dts_SupplierExclusion = DORNERIO.OleDb.generalOLEDB.FetchData(a_str_SQLString)
            Case DATABASENAME.SQL
                a_dts_SupplierExclusion = DORNERIO.SQL.generalSQL.FetchData(a_str_SQLString)
        End Select

        ' The row count is checked before Rows(0) is read, since reading it from an empty result
        ' would fail. If DATABASE_NAME matched neither case, the DataSet is still Nothing,
        ' Tables(0) throws, and GetErr re-raises the error.
        If a_dts_SupplierExclusion.Tables(0).Rows.Count <= 0 Then
            Return Nothing
        End If

        getdotbSupplierExclusion = New dotbSupplierExclusion
        With getdotbSupplierExclusion
            ' Only the first row is used. Appending "" to SupplierNumbers turns a DBNull into an
            ' empty string.
            .FirstThreeNumbers = FixNullLong(a_dts_SupplierExclusion.Tables(0).Rows(0).Item("FirstThreeNumbers"), 0)
            .SupplierNumbers = a_dts_SupplierExclusion.Tables(0).Rows(0).Item("SupplierNumbers") & ""
            .LastUpdateDate = a_dts_SupplierExclusion.Tables(0).Rows(0).Item("LastUpdateDate")
        End With

        Exit Function
GetErr:
        Err.Raise(Err.Number, "tbSupplierExclusion", Err.Description)
    End Function

    ''' <summary>
    ''' Takes a raw SQL condition and finds the first matching key. It returns the full object
    ''' loaded by getdotbSupplierExclusion, or Nothing when no row matches.
    ''' </summary>
    Public Function searchdotbSupplierExclusion(ByVal a_str_Condition As String) As dotbSupplierExclusion
        'checks whether the condition exists in the databse

        Dim a_str_SQLString As String
        Dim a_dts_SupplierExclusion As DataSet = Nothing

        On Error GoTo SearchErr

        If Trim(a_str_Condition) = Nothing Then
        End If

        ' The condition is appended verbatim after "where", so it must be valid SQL for the active
        ' backend, for example "SupplierNumbers = '12'".
        a_str_SQLString = "Select FirstThreeNumbers from tbSupplierExclusion where " & a_str_Condition

        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                a_dts_SupplierExclusion = DORNERIO.OleDb.generalOLEDB.FetchData(a_str_SQLString)
            Case DATABASENAME.SQL
                a_dts_SupplierExclusion = DORNERIO.SQL.generalSQL.FetchData(a_str_SQLString)
        End Select

        If a_dts_SupplierExclusion.Tables(0).Rows.Count <= 0 Then
            Return Nothing
        End If

        ' The key read back is an Object and is converted to the Short parameter of
        ' getdotbSupplierExclusion, which then runs a second query to load all columns.
        searchdotbSupplierExclusion = getdotbSupplierExclusion(a_dts_SupplierExclusion.Tables(0).Rows(0).Item("FirstThreeNumbers"))

        Exit Function
' Any error here, including one from the nested lookup, is re-raised with its original number but
' the fixed description "Unexpected Error", which hides the underlying message.
SearchErr:
        searchdotbSupplierExclusion = Nothing
        Err.Raise(Err.Number, "dotbSupplierExclusion", "Unexpected Error")
    End Function

    ''' <summary>
    ''' Returns a DataSet of the given columns (all by default), optionally filtered by a raw
    ''' condition. For example, ("FirstThreeNumbers", "FirstThreeNumbers &gt; 100") builds "SELECT
    ''' FirstThreeNumbers FROM tbSupplierExclusion Where FirstThreeNumbers &gt; 100".
    ''' </summary>
    Public Function getAlldotbSupplierExclusion(Optional ByVal a_str_FieldList As String = "*", Optional ByVal a_str_Condition As String = "") As DataSet
        'Get all the dotbSupplierExclusion

        Dim a_str_SQLString As String

        a_str_SQLString = "SELECT " & a_str_FieldList & " FROM tbSupplierExclusion"

        ' A blank or whitespace-only condition adds no Where clause, so the whole table is read.
        If Trim(a_str_Condition) <> "" Then
            a_str_SQLString = a_str_SQLString & " Where " & a_str_Condition
        End If

        Try
            Select Case DATABASE_NAME
                Case DATABASENAME.OLEDB
                    Return DORNERIO.OleDb.generalOLEDB.FetchData(a_str_SQLString)
                Case DATABASENAME.SQL
                    Return DORNERIO.SQL.generalSQL.FetchData(a_str_SQLString)
            End Select

        Catch ex As Exception

            ' Any fetch failure is replaced by a new exception with a fixed message, and the
            ' original exception is not kept as its inner exception. If DATABASE_NAME matches
            ' neither case, the function falls through and returns Nothing.
            Throw New Exception("Can not fetch data")

        End Try

    End Function

    ''' <summary>
    ''' Called by adddotbSupplierExclusion before it opens its transaction. Passing Nothing makes
    ''' the FirstThreeNumbers read throw, and the caller's handler re-raises that error.
    ''' </summary>
    Public Sub InsertValidations(ByVal a_obj_dotbSupplierExclusion As dotbSupplierExclusion)
        Dim ErrorString As String = ""

        If a_obj_dotbSupplierExclusion Is Nothing Then
        End If
        If a_obj_dotbSupplierExclusion.FirstThreeNumbers = 0 Then
        End If

    End Sub

    ''' <summary>
    ''' Called by editddotbSupplierExclusion before its transaction. A key of 0 ends the check at
    ''' once; otherwise an existence query for the key is built and run through the backend's
    ''' IsRecordExist.
    ''' </summary>
    Public Sub EditValidations(ByVal a_obj_dotbSupplierExclusion As dotbSupplierExclusion)

        Dim ErrorString As String = ""

        If a_obj_dotbSupplierExclusion Is Nothing Then
        End If
        If a_obj_dotbSupplierExclusion.FirstThreeNumbers = 0 Then Exit Sub

        ' ErrorString holds a SELECT for the key here; for example, 123 gives "... Where
        ' FirstThreeNumbers = 123".
        ErrorString = "Select FirstThreeNumbers from tbSupplierExclusion Where FirstThreeNumbers = " & a_obj_dotbSupplierExclusion.FirstThreeNumbers

        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                If Not OleDb.generalOLEDB.IsRecordExist(ErrorString) Then
                End If
            Case DATABASENAME.SQL
                If Not SQL.generalSQL.IsRecordExist(ErrorString) Then
                End If
        End Select

    End Sub

    Public Sub DeleteValidations(ByVal a_obj_dotbSupplierExclusion As dotbSupplierExclusion)
    End Sub

    ''' <summary>
    ''' Returns every column and row of tbSupplierExclusion, with no filter or sort order.
    ''' </summary>
    Public Function getAllSupplierExclusion() As DataSet
        On Error GoTo GetErr

        Dim a_str_SQLQuery As String

        a_str_SQLQuery = "Select * from tbSupplierExclusion"

        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                Return DORNERIO.OleDb.generalOLEDB.FetchData(a_str_SQLQuery)
            Case DATABASENAME.SQL
                Return DORNERIO.SQL.generalSQL.FetchData(a_str_SQLQuery)
        End Select

        Exit Function
GetErr:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function

    ''' <summary>
    ''' Returns the latest LastUpdateDate in the table, or 1 January 1900 when MAX yields NULL, as
    ''' it does on an empty table.
    ''' </summary>
    Public Function getMaxCount_SupplierExclusion() As Date
        On Error GoTo GetErr

        Dim a_str_SQLString As String

        a_str_SQLString = "SELECT MAX(lastupdatedate) FROM tbSupplierExclusion"

        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                ' getValue runs the query once for the null test and again for the conversion, so
                ' the returned date comes from the second run.
                If IsDBNull(OleDb.generalOLEDB.getValue(a_str_SQLString)) Then
                    getMaxCount_SupplierExclusion = #1/1/1900#
                    Exit Function
                Else
                    Return CDate(OleDb.generalOLEDB.getValue(a_str_SQLString))
                End If
            Case DATABASENAME.SQL
                If IsDBNull(SQL.generalSQL.getValue(a_str_SQLString)) Then
                    getMaxCount_SupplierExclusion = #1/1/1900#
                    Exit Function
                Else
                    Return CDate(SQL.generalSQL.getValue(a_str_SQLString))
                End If
        End Select

        Exit Function
GetErr:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function

    ''' <summary>
    ''' Merges a DataSet into the table row by row. A key that already exists is updated through
    ''' editddotbSupplierExclusion, and a missing key is inserted through adddotbSupplierExclusion,
    ''' all between one outer BeginTransaction and CommitTransaction.
    ''' </summary>
    Public Sub AddSupplierExclusion_LiveUpdate(ByVal a_dts_SupplierExclusion As DataSet)
        On Error GoTo GetErr

        Dim a_lng_Counter As Long
        Dim a_lng_TransactionID As Long 

        ' An empty first table skips everything, including opening a transaction. The DataSet's
        ' first table must have FirstThreeNumbers, LastUpdateDate and SupplierNumbers columns.
        If a_dts_SupplierExclusion.Tables(0).Rows.Count > 0 Then

            Select Case DATABASE_NAME
                Case DATABASENAME.OLEDB
                    a_lng_TransactionID = DORNERIO.OleDb.generalOLEDB.BeginTransaction
                Case DATABASENAME.SQL
                    a_lng_TransactionID = DORNERIO.SQL.generalSQL.BeginTransaction
            End Select

            ' Rows are processed in DataSet order. Each row costs a lookup query plus an update or
            ' insert, and those nested calls begin and commit their own transactions by ID inside
            ' the outer one.
            For a_lng_Counter = 0 To a_dts_SupplierExclusion.Tables(0).Rows.Count - 1

                Dim a_obj_dotbSupplierExclusion As DORNERIO.dotbSupplierExclusion

                ' The lookup chooses the branch: key 123 present in the table means edit, absent
                ' means add.
                a_obj_dotbSupplierExclusion = getdotbSupplierExclusion(a_dts_SupplierExclusion.Tables(0).Rows(a_lng_Counter).Item("FirstThreeNumbers"))

                If Not IsNothing(a_obj_dotbSupplierExclusion) Then

                    With a_obj_dotbSupplierExclusion

                        ' Reassigning FirstThreeNumbers from the row keeps the same key, since the
                        ' row was found by that value.
                        .FirstThreeNumbers = FixNullLong(a_dts_SupplierExclusion.Tables(0).Rows(a_lng_Counter).Item("FirstThreeNumbers"), 0)
                        .LastUpdateDate = a_dts_SupplierExclusion.Tables(0).Rows(a_lng_Counter).Item("LastUpdateDate")
                        .SupplierNumbers = a_dts_SupplierExclusion.Tables(0).Rows(a_lng_Counter).Item("SupplierNumbers") & ""

                        Call editddotbSupplierExclusion(a_obj_dotbSupplierExclusion)

                    End With

                Else
                    ' A fresh object is filled from the source row; SupplierNumbers gets ""
                    ' appended so a DBNull becomes an empty string.
                    a_obj_dotbSupplierExclusion = getNewdotbSupplierExclusion()

                    With a_obj_dotbSupplierExclusion

                        .FirstThreeNumbers = FixNullLong(a_dts_SupplierExclusion.Tables(0).Rows(a_lng_Counter).Item("FirstThreeNumbers"), 0)
                        .LastUpdateDate = a_dts_SupplierExclusion.Tables(0).Rows(a_lng_Counter).Item("LastUpdateDate")
                        .SupplierNumbers = a_dts_SupplierExclusion.Tables(0).Rows(a_lng_Counter).Item("SupplierNumbers") & ""

                        Call adddotbSupplierExclusion(a_obj_dotbSupplierExclusion)

                    End With

                End If

            Next

            Select Case DATABASE_NAME
                Case DATABASENAME.OLEDB
                    DORNERIO.OleDb.generalOLEDB.CommitTransaction(a_lng_TransactionID)
                Case DATABASENAME.SQL
                    DORNERIO.SQL.generalSQL.CommitTransaction(a_lng_TransactionID)
            End Select

        End If

        Exit Sub
' Any error inside the loop lands here, including one re-raised from a nested add or edit. The
' outer transaction is rolled back if it was begun, and the error is re-raised unchanged.
GetErr:
        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                If a_lng_TransactionID > 0 Then Call DORNERIO.OleDb.generalOLEDB.RollBackTransaction(a_lng_TransactionID)
            Case DATABASENAME.SQL
                If a_lng_TransactionID > 0 Then Call DORNERIO.SQL.generalSQL.RollBackTransaction(a_lng_TransactionID)
        End Select

        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Sub

End Class
