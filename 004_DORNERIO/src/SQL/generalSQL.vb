' Runs SQL text against SQL Server through one shared connection and, while one is open, one
' shared transaction. A module-level flag decides each call's path. While BeginTransaction has set
' it, every query, command and key request runs on the open connection inside that transaction.
' Otherwise each call opens a fresh connection, runs, and closes it. Callers pair BeginTransaction
' with CommitTransaction or RollBackTransaction, passing back the ID it returned, and on any error
' the handlers roll back the open transaction, clear the flag, close the connection and re-raise.
Imports System.Data.SqlClient
Namespace SQL
Module generalSQL
    ''' <summary>
    ''' The transaction opened by BeginTransaction; it only has meaning while m_bln_Transaction is
    ''' True.
    ''' </summary>
    Public m_trn_Transaction As SqlTransaction
    ''' <summary>
    ''' Counter raised by one at each BeginTransaction; commit and rollback act only when handed its
    ''' current value.
    ''' </summary>
    Private m_lng_TransactionID As Long
    ''' <summary>
    ''' True from BeginTransaction until a commit, a rollback or an error handler ends the
    ''' transaction; every method reads it to choose its path.
    ''' </summary>
    Private m_bln_Transaction As Boolean

    ''' <summary>
    ''' Shared connection; a call made outside a transaction replaces it with a new instance, so it
    ''' holds the transaction's connection only while the flag is set.
    ''' </summary>
    Public m_cn_SQLConnection As SqlConnection

    Private Const m_str_TableName = "tbAutoID"
    ''' <summary>
    ''' Returns the first column of the first row of the result, as ExecuteScalar gives it.
    ''' </summary>
    Public Function getValue(ByVal a_str_SQL As String) As Object

        On Error GoTo error_

        Dim cmd_Value As SqlCommand
        ' Inside a transaction the open connection is reused and left open for the caller's later
        ' statements.
        If m_bln_Transaction Then
            cmd_Value = New SqlCommand(a_str_SQL, m_cn_SQLConnection, m_trn_Transaction)
            Return cmd_Value.ExecuteScalar
        End If

        m_cn_SQLConnection = New SqlConnection(CONNECTION_STRING)
        cmd_Value = New SqlCommand(a_str_SQL, m_cn_SQLConnection)

        m_cn_SQLConnection.Open()
        getValue = cmd_Value.ExecuteScalar
        m_cn_SQLConnection.Close()

        Exit Function
' Rolling back here ends the caller's transaction, so a later CommitTransaction with its ID finds
' the flag cleared and does nothing.
error_:
        If m_bln_Transaction Then
            m_trn_Transaction.Rollback()
            m_bln_Transaction = False
        End If
        If Not IsNothing(m_cn_SQLConnection) Then m_cn_SQLConnection.Close()
        Err.Raise(Err.Number, "GetNextKey", Err.Description)
    End Function
    ''' <summary>
    ''' Gives out the transaction's open connection while a transaction runs; otherwise it gives a
    ''' newly opened one that the caller must close.
    ''' </summary>
    Public Function set_Connection() As SqlClient.SqlConnection

        If m_bln_Transaction Then
            Return m_cn_SQLConnection
        Else
            m_cn_SQLConnection = New SqlClient.SqlConnection(CONNECTION_STRING)
            m_cn_SQLConnection.Open()
            Return m_cn_SQLConnection
        End If

    End Function
    ''' <summary>
    ''' Fills a new DataSet with the query's result tables, inside the transaction if one is open.
    ''' </summary>
    Public Function FetchData(ByVal a_str_SQL As String) As DataSet
        On Error GoTo error_

        Dim obj_da As SqlClient.SqlDataAdapter
        Dim obj_cmd As SqlClient.SqlCommand
        Dim obj_Dataset As New DataSet

        If m_bln_Transaction Then
            obj_cmd = New SqlClient.SqlCommand(a_str_SQL, m_cn_SQLConnection, m_trn_Transaction)
            obj_da = New SqlClient.SqlDataAdapter(obj_cmd)
            obj_da.Fill(obj_Dataset)

        Else
            m_cn_SQLConnection = New SqlClient.SqlConnection(CONNECTION_STRING)
            obj_cmd = New SqlClient.SqlCommand(a_str_SQL, m_cn_SQLConnection)
            obj_da = New SqlClient.SqlDataAdapter(obj_cmd)
            m_cn_SQLConnection.Open()
            obj_da.Fill(obj_Dataset)
            m_cn_SQLConnection.Close()
        End If

        Return obj_Dataset

' Besides the shared cleanup, this handler shows the error text in a message box before
' re-raising.
error_:
        If m_bln_Transaction Then
            m_trn_Transaction.Rollback()
            m_bln_Transaction = False
        End If
        If m_cn_SQLConnection.State = ConnectionState.Open Then
            m_cn_SQLConnection.Close()
        End If
        MsgBox("Fehler: " & Err.Description, MsgBoxStyle.Critical)
        Err.Raise(Err.Number, "GetNextKey", Err.Description)
    End Function
    ''' <summary>
    ''' Reports whether the query returns at least one row.
    ''' </summary>
    Public Function IsRecordExist(ByVal a_str_SQL As String) As Boolean
        On Error GoTo error_
        Dim obj_da As SqlClient.SqlDataAdapter
        Dim obj_cmd As SqlClient.SqlCommand
        Dim obj_Datatable As New DataTable

        If m_bln_Transaction Then
            obj_cmd = New SqlClient.SqlCommand(a_str_SQL, m_cn_SQLConnection, m_trn_Transaction)
            obj_da = New SqlClient.SqlDataAdapter(obj_cmd)
            obj_da.Fill(obj_Datatable)
        Else
            m_cn_SQLConnection = New SqlClient.SqlConnection(CONNECTION_STRING)
            obj_cmd = New SqlClient.SqlCommand(a_str_SQL, m_cn_SQLConnection)
            obj_da = New SqlClient.SqlDataAdapter(obj_cmd)
            m_cn_SQLConnection.Open()
            obj_da.Fill(obj_Datatable)
            m_cn_SQLConnection.Close()
        End If
        If obj_Datatable.Rows.Count > 0 Then
            Return True
        Else
            ' Nothing converts to False for a Boolean return, so an empty result yields False.
            Return Nothing
        End If

error_:
        If m_bln_Transaction Then
            m_trn_Transaction.Rollback()
            m_bln_Transaction = False
        End If
        If Not IsNothing(m_cn_SQLConnection) Then m_cn_SQLConnection.Close()
        Err.Raise(Err.Number, "IsRecordExist", Err.Description)
    End Function
    ''' <summary>
    ''' Reserves the next number for the named table by incrementing its counter row in tbAutoID and
    ''' reading it back. For example, a stored value of 41 becomes 42, and 42 is returned.
    ''' </summary>
    Public Function getNextKey(ByVal a_str_TableName As String) As Long
        On Error GoTo error_

        Dim str_SQLUpdate As String
        Dim str_SQLKey As String
        Dim lng_TransactionID As Long
        Dim lng_Key As Long
        str_SQLUpdate = "update tbAutoID" & _
                " set [value] = [value]+1" & _
            " where tablename= @tablename"
        str_SQLKey = "Select value from tbAutoID" & _
            " where tablename=@tablename"

        ' Both statements join the caller's transaction, so the increment is undone if that
        ' transaction rolls back.
        If m_bln_Transaction Then
            Dim cmd_upd As New SqlCommand(str_SQLUpdate, m_cn_SQLConnection, m_trn_Transaction)
            Dim cmd_val As New SqlCommand(str_SQLKey, m_cn_SQLConnection, m_trn_Transaction)
            cmd_upd.Parameters.AddWithValue("@tablename", a_str_TableName)
            cmd_val.Parameters.AddWithValue("@tablename", a_str_TableName)

            cmd_upd.ExecuteNonQuery()
            ' If no row matches the table name, the update changes nothing and ExecuteScalar
            ' returns Nothing, which converts to 0.
            lng_Key = cmd_val.ExecuteScalar
        Else
            m_cn_SQLConnection = New SqlClient.SqlConnection(CONNECTION_STRING)
            ' Outside a transaction a private one is started, so the increment and the read run as
            ' one unit and are committed together.
            lng_TransactionID = BeginTransaction()
            Dim cmd_upd As New SqlCommand(str_SQLUpdate, m_cn_SQLConnection, m_trn_Transaction)
            Dim cmd_val As New SqlCommand(str_SQLKey, m_cn_SQLConnection, m_trn_Transaction)
            cmd_upd.Parameters.AddWithValue("@tablename", a_str_TableName)
            cmd_val.Parameters.AddWithValue("@tablename", a_str_TableName)

            cmd_upd.ExecuteNonQuery()
            lng_Key = cmd_val.ExecuteScalar
            CommitTransaction(lng_TransactionID)

        End If
        Return lng_Key

error_:
        If m_bln_Transaction Then
            m_trn_Transaction.Rollback()
            m_bln_Transaction = False
        End If
        If Not IsNothing(m_cn_SQLConnection) Then m_cn_SQLConnection.Close()
        Err.Raise(Err.Number, "GetNextKey", Err.Description)
    End Function
    ''' <summary>
    ''' Opens a new connection and transaction and returns a new ID. If a transaction is already
    ''' open, it opens nothing and returns 0. Because IDs start at 1, passing that 0 to
    ''' CommitTransaction or RollBackTransaction does nothing, which leaves the outer caller in
    ''' charge.
    ''' </summary>
    Public Function BeginTransaction() As Long

        'Wenn noch keine TransAction durchgeführt worden ist
        If m_bln_Transaction = False Then

            m_lng_TransactionID = m_lng_TransactionID + 1
            m_bln_Transaction = True

            m_cn_SQLConnection = New SqlClient.SqlConnection(CONNECTION_STRING)
            m_cn_SQLConnection.Open()
            m_trn_Transaction = m_cn_SQLConnection.BeginTransaction()
            Return m_lng_TransactionID

        Else
            'Es ist bereits eine Transaction offen!

        End If

    End Function
    ''' <summary>
    ''' Commits and closes only when the ID matches the open transaction; a stale or zero ID is
    ''' ignored.
    ''' </summary>
    Public Sub CommitTransaction(ByVal a_lng_TransactionID As Long)

        If m_bln_Transaction Then
            If a_lng_TransactionID = m_lng_TransactionID Then
                m_trn_Transaction.Commit()
                m_bln_Transaction = False
                m_cn_SQLConnection.Close()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Applies the same ID check as CommitTransaction, but undoes the transaction's work.
    ''' </summary>
    Public Sub RollBackTransaction(ByVal a_lng_TransactioID As Long)

        If m_bln_Transaction Then
            If a_lng_TransactioID = m_lng_TransactionID Then
                m_trn_Transaction.Rollback()
                m_bln_Transaction = False
                m_cn_SQLConnection.Close()
            End If


        End If

    End Sub
    ''' <summary>
    ''' Runs a statement that returns no rows. Outside a transaction the statement gets its own
    ''' transaction, committed right after it runs.
    ''' </summary>
    Public Sub Execute(ByVal a_str_SQL As String)
        On Error GoTo error_

        If m_bln_Transaction Then
            Dim cmd_Execute As New SqlCommand(a_str_SQL, m_cn_SQLConnection, m_trn_Transaction)
            cmd_Execute.ExecuteNonQuery()
        Else
            m_cn_SQLConnection = New SqlClient.SqlConnection(CONNECTION_STRING)
            Dim cmd_Execute As New SqlCommand(a_str_SQL, m_cn_SQLConnection)
            cmd_Execute.Connection.Open()
            Dim trn_Transaction As SqlTransaction = cmd_Execute.Connection.BeginTransaction
            cmd_Execute.Transaction = trn_Transaction
            cmd_Execute.ExecuteNonQuery()
            trn_Transaction.Commit()
            m_cn_SQLConnection.Close()

        End If
        Exit Sub

error_:
        If m_bln_Transaction Then
            m_trn_Transaction.Rollback()
            m_bln_Transaction = False
        End If
        If Not IsNothing(m_cn_SQLConnection) Then m_cn_SQLConnection.Close()

        Err.Raise(Err.Number, "Execute", Err.Description)
    End Sub
    Public Function TruncatString() As String
        TruncatString = ""
    End Function

    ''' <summary>
    ''' Checks for an exact name among the base tables listed in INFORMATION_SCHEMA.TABLES, reading
    ''' the list on the shared transaction when one is open.
    ''' </summary>
    Public Function IsTableExist(ByVal a_str_TableName As String) As Boolean
        On Error GoTo error_

        Dim lng_Index As Long

        Const str_SQL = "SELECT * FROM INFORMATION_SCHEMA.TABLES " & _
                            "WHERE TABLE_TYPE = 'BASE TABLE' ORDER BY TABLE_TYPE"

        Dim da_DataAdapter As SqlClient.SqlDataAdapter

        Dim dt_DataTable As New DataTable

        If m_bln_Transaction Then
            da_DataAdapter = New SqlClient.SqlDataAdapter(str_SQL, m_cn_SQLConnection)
            da_DataAdapter.SelectCommand.Transaction = m_trn_Transaction
            da_DataAdapter.Fill(dt_DataTable)
        Else
            m_cn_SQLConnection = New SqlClient.SqlConnection(CONNECTION_STRING)
            m_cn_SQLConnection.Open()
            da_DataAdapter = New SqlClient.SqlDataAdapter(str_SQL, m_cn_SQLConnection)
            da_DataAdapter.Fill(dt_DataTable)
            m_cn_SQLConnection.Close()
        End If

        ' With rows tbA and tbB, asking for tbB returns True at index 1. If no row matches, the
        ' loop ends and Exit Function leaves the default False.
        For lng_Index = 0 To dt_DataTable.Rows.Count - 1
            If dt_DataTable.Rows(lng_Index).Item("TABLE_NAME") = a_str_TableName Then
                Return True
            End If
        Next
        Exit Function
error_:
        If m_bln_Transaction Then
            m_trn_Transaction.Rollback()
            m_bln_Transaction = False
        End If
        If Not IsNothing(m_cn_SQLConnection) Then m_cn_SQLConnection.Close()
        Err.Raise(Err.Number, "IsTableExist", Err.Description)

    End Function
    ''' <summary>
    ''' Runs DDL or any other statement text and returns True once it has run; a failure is raised
    ''' rather than returned as False.
    ''' </summary>
    Public Function MakeTable(ByVal a_str_SQL As String) As Boolean
        On Error GoTo error_

        If m_bln_Transaction Then
            Dim cmd_Execute As New SqlCommand(a_str_SQL, m_cn_SQLConnection, m_trn_Transaction)
            cmd_Execute.ExecuteNonQuery()
        Else
            m_cn_SQLConnection = New SqlClient.SqlConnection(CONNECTION_STRING)
            Dim cmd_Execute As New SqlCommand(a_str_SQL, m_cn_SQLConnection)
            m_cn_SQLConnection.Open()
            cmd_Execute.ExecuteNonQuery()
            m_cn_SQLConnection.Close()
        End If

        MakeTable = True
        Exit Function
error_:
        If m_bln_Transaction Then
            m_trn_Transaction.Rollback()
            m_bln_Transaction = False
        End If
        If Not IsNothing(m_cn_SQLConnection) Then m_cn_SQLConnection.Close()
        Err.Raise(Err.Number, "MakeTable", Err.Description)

    End Function
End Module
End Namespace
