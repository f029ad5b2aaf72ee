Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Namespace OleDb

'General module contains all the constants, enumerations, variables and functions that are
'used by more than one class.
Module generalOLEDB
	Private Const m_str_TableName As String = "tbAutoID"
   Private m_lng_TransactionID As Long
	Private m_bln_Transaction As Boolean
    Public m_cn_OLEDBConnection As OleDbConnection
    Public m_trn_Transaction As OleDbTransaction


    Public Function getValue(ByVal a_str_SQL As String) As Object 'Returns the value for a specified SQL
        On Error GoTo errhandler
        Dim l_cmd_Command As OleDbCommand


        If m_bln_Transaction Then
            l_cmd_Command = New OleDbCommand(a_str_SQL, m_cn_OLEDBConnection, m_trn_Transaction)
            Return l_cmd_Command.ExecuteScalar()
        Else
            m_cn_OLEDBConnection = New OleDbConnection(CONNECTION_STRING)
            l_cmd_Command = New OleDbCommand(a_str_SQL, m_cn_OLEDBConnection)
            m_cn_OLEDBConnection.Open()
            getValue = l_cmd_Command.ExecuteScalar()
            m_cn_OLEDBConnection.Close()
        End If


        Exit Function
errhandler:
        If m_bln_Transaction Then m_trn_Transaction.Rollback() : m_bln_Transaction = False
        If m_cn_OLEDBConnection.State = ConnectionState.Open Then m_cn_OLEDBConnection.Close()
        Err.Raise(Err.Number, "getValue", Err.Description)

    End Function
    Public Function set_Connection() As OleDbConnection
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'While using the TParam Class (OLEDB) we need to set the server name and database name
        'So that the connection string gets generated
        'accordingly. Else, it will not know which server or database to connect to.
        '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If m_bln_Transaction Then
            set_Connection = m_cn_OLEDBConnection
        Else
            m_cn_OLEDBConnection = New OleDbConnection(CONNECTION_STRING)
            m_cn_OLEDBConnection.Open()
            set_Connection = m_cn_OLEDBConnection
        End If

    End Function


    Public Function FetchData(ByVal a_str_SQL As String) As DataSet ' Returns entire data of given SQL

        On Error GoTo errhandler

        FetchData = New DataSet
        Dim l_cmd_command As OleDbCommand
        Dim l_adp_DataAdapter As OleDbDataAdapter

        If m_bln_Transaction Then
            l_cmd_command = New OleDbCommand(a_str_SQL, m_cn_OLEDBConnection, m_trn_Transaction)
            l_adp_DataAdapter = New OleDbDataAdapter(l_cmd_command)
            l_adp_DataAdapter.Fill(FetchData)
        Else
            m_cn_OLEDBConnection = New OleDbConnection(CONNECTION_STRING)
            l_cmd_command = New OleDbCommand(a_str_SQL, m_cn_OLEDBConnection)
            l_adp_DataAdapter = New OleDbDataAdapter(l_cmd_command)
            m_cn_OLEDBConnection.Open()
            l_adp_DataAdapter.Fill(FetchData)
            m_cn_OLEDBConnection.Close()
        End If
        Exit Function

errhandler:
        If m_bln_Transaction Then m_trn_Transaction.Rollback() : m_bln_Transaction = False
        If m_cn_OLEDBConnection.State = ConnectionState.Open Then m_cn_OLEDBConnection.Close()
        Err.Raise(Err.Number, "GetNextKey", Err.Description)

    End Function
    Public Function IsRecordExist(ByVal a_str_SQL As String) As Boolean
        '*checks the single record exist or not
        ' Entire table is retrived in the datatabele
        'and checks whether the record want other wise it will return false
        On Error GoTo errhandler
        Dim l_tbl_table As New DataTable
        Dim l_cmd_command As OleDbCommand
        Dim l_adp_DataAdapter As OleDbDataAdapter

        If m_bln_Transaction Then
            l_cmd_command = New OleDbCommand(a_str_SQL, m_cn_OLEDBConnection, m_trn_Transaction)
            l_adp_DataAdapter = New OleDbDataAdapter(l_cmd_command)
            l_adp_DataAdapter.Fill(l_tbl_table)
        Else
            m_cn_OLEDBConnection = New OleDbConnection(CONNECTION_STRING)
            l_cmd_command = New OleDbCommand(a_str_SQL, m_cn_OLEDBConnection)
            l_adp_DataAdapter = New OleDbDataAdapter(l_cmd_command)
            m_cn_OLEDBConnection.Open()
            l_adp_DataAdapter.Fill(l_tbl_table)
            m_cn_OLEDBConnection.Close()
        End If

        If l_tbl_table.Rows.Count > 0 Then
            Return True
        End If

        Exit Function

errhandler:
        If m_bln_Transaction Then m_trn_Transaction.Rollback() : m_bln_Transaction = False
        If m_cn_OLEDBConnection.State = ConnectionState.Open Then m_cn_OLEDBConnection.Close()
        Err.Raise(Err.Number, "IsRecordExist", Err.Description)

    End Function
    Public Function getNextKey(ByVal a_str_TableName As String) As Long

        ' Checks whether the trasaction is established or not.
        'Returns the value from the tbAutoID table for the given a_str_TableName
        ' and returns the number
        On Error GoTo errhandler
        Dim l_cmd_Insert As OleDbCommand
        Dim l_cmd_Value As OleDbCommand
        Dim l_str_Sql As String
        Dim l_str_ValueSQL As String
        Dim l_lng_Autoid As Long
        Dim l_lng_NewTransID As Long


        l_str_Sql = "update " & m_str_TableName & " set [value] = [value]+1 where tablename= '" & RepSingleQt(a_str_TableName) & "'"
        l_str_ValueSQL = "Select value from " & m_str_TableName & " where tablename='" & RepSingleQt(a_str_TableName) & "'"

        If m_bln_Transaction Then
            l_cmd_Insert = New OleDbCommand(l_str_Sql, m_cn_OLEDBConnection, m_trn_Transaction)
            l_cmd_Value = New OleDbCommand(l_str_ValueSQL, m_cn_OLEDBConnection, m_trn_Transaction)
            l_cmd_Insert.ExecuteNonQuery()
            l_lng_Autoid = l_cmd_Value.ExecuteScalar()
        Else
            m_cn_OLEDBConnection = New OleDbConnection(CONNECTION_STRING)
            l_lng_NewTransID = BeginTransaction
            l_cmd_Insert = New OleDbCommand(l_str_Sql, m_cn_OLEDBConnection, m_trn_Transaction)
            l_cmd_Value = New OleDbCommand(l_str_ValueSQL, m_cn_OLEDBConnection, m_trn_Transaction)
            l_cmd_Insert.ExecuteNonQuery()
            l_lng_Autoid = l_cmd_Value.ExecuteScalar()
            CommitTransaction(l_lng_NewTransID)
        End If

        getNextKey = l_lng_Autoid
        Exit Function

errhandler:
        If m_bln_Transaction Then m_trn_Transaction.Rollback() : m_bln_Transaction = False
        If m_cn_OLEDBConnection.State = ConnectionState.Open Then m_cn_OLEDBConnection.Close()
        Err.Raise(Err.Number, "GetNextKey", Err.Description)
    End Function



    Public Function BeginTransaction() As Long
        'If transaction is not started it starts.
        'The connection object is created before the transaction begins.

        If Not m_bln_Transaction Then
            m_lng_TransactionID = m_lng_TransactionID + 1
            m_bln_Transaction = True

            m_cn_OLEDBConnection = New OleDbConnection(CONNECTION_STRING)
            m_cn_OLEDBConnection.Open()
            m_trn_Transaction = m_cn_OLEDBConnection.BeginTransaction()

            BeginTransaction = m_lng_TransactionID
        Else
        End If
    End Function
    Public Sub CommitTransaction(ByVal a_lng_TransactionID As Long) ' No need to return any value
        'the transaction is implimented by module level variables
        ' If the passing transactionid is equal to module level variable, the transaction is enabled.
        ' the transaction id is module level variable

        If m_bln_Transaction Then
            If a_lng_TransactionID = m_lng_TransactionID Then

                m_trn_Transaction.Commit()
                m_bln_Transaction = False
                'Close the connection
                m_cn_OLEDBConnection.Close()
            End If
        End If
    End Sub
    Public Sub RollBackTransaction(ByVal a_lng_TransactioID As Long) ' no need to return any value
        'the transaction is implimented by module level variables
        ' If the passing transactionid is equal to module level variable, the transaction rollback is enabled.
        ' the transaction id is module level variable

        If m_bln_Transaction Then
            If a_lng_TransactioID = m_lng_TransactionID Then
                m_trn_Transaction.Rollback()
                m_bln_Transaction = False
                'Close the connection
                m_cn_OLEDBConnection.Close()
            End If
        End If
    End Sub
    Public Sub Execute(ByVal a_str_SQL As String) 'No need to return value
        ' the passing query and other information is checking
        ' all the condition if satisfied tehn the execute the tsql or tsp or sp

        On Error GoTo errhandler
        Dim l_cmd_Insert As OleDbCommand
        Dim l_tran As OleDbTransaction


        If m_bln_Transaction Then
            l_cmd_Insert = New OleDbCommand(a_str_SQL, m_cn_OLEDBConnection, m_trn_Transaction)
            l_cmd_Insert.ExecuteNonQuery()
        Else
            m_cn_OLEDBConnection = New OleDbConnection(CONNECTION_STRING)
            l_cmd_Insert = New OleDbCommand(a_str_SQL, m_cn_OLEDBConnection)
            l_cmd_Insert.Connection.Open()
            l_tran = l_cmd_Insert.Connection.BeginTransaction
            l_cmd_Insert.Transaction = l_tran
            l_cmd_Insert.ExecuteNonQuery()
            l_tran.Commit()
            m_cn_OLEDBConnection.Close()

        End If
        Exit Sub

errhandler:
        If m_bln_Transaction Then m_trn_Transaction.Rollback() : m_bln_Transaction = False
        If m_cn_OLEDBConnection.State = ConnectionState.Open Then m_cn_OLEDBConnection.Close()
        Err.Raise(Err.Number, "Execute", Err.Description)
    End Sub
    Public Function TruncatString() As String
        'There is a difference between truncat step in ACCESS and SQLSERVER
        'so there are two types of step in table trunc step.
        '1. ACCESS 2. SQLSERVER
        'ACES- Delete from table
        'SQLSERVER- Truncat table
        Return ""
    End Function
    Function IsTableExist(ByVal a_str_TableName As String) As Boolean
        On Error GoTo errhandler
        Dim i As Long
        Dim l_tbl_Table As DataTable

        Dim l_Query_SQL As String = "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE' ORDER BY TABLE_TYPE"
        l_tbl_Table = New DataTable()
        If m_bln_Transaction Then
            l_tbl_Table = m_cn_OLEDBConnection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "Table"})
        Else
            Dim l_cn_OleDbConnection As New OleDbConnection(CONNECTION_STRING)
            m_cn_OLEDBConnection = l_cn_OleDbConnection
            l_cn_OleDbConnection.Open()
            l_tbl_Table = l_cn_OleDbConnection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "Table"})
            l_cn_OleDbConnection.Close()
            Debug.Print("Else in IsTableExist durchlaufen")
        End If
        For i = 0 To l_tbl_Table.Rows.Count - 1
            If l_tbl_Table.Rows(i).Item("TABLE_NAME") = a_str_TableName Then
                Return True
            End If
        Next i
        Exit Function
errhandler:
        If m_bln_Transaction Then m_trn_Transaction.Rollback() : m_bln_Transaction = False
        If m_cn_OLEDBConnection.State = ConnectionState.Open Then m_cn_OLEDBConnection.Close()
        Err.Raise(Err.Number, "IsTableExist", Err.Description)
        Return False
    End Function
    Public Function MakeTable(ByVal a_str_SQL As String) As Boolean

        'DATABASE_NAME should have the DataBase Name variable for the project.
        On Error GoTo errhandler
        Dim l_cmd_Command As OleDbCommand
        If m_bln_Transaction Then
            l_cmd_Command = New OleDbCommand(a_str_SQL, m_cn_OLEDBConnection, m_trn_Transaction)
            l_cmd_Command.ExecuteNonQuery()
        Else
            m_cn_OLEDBConnection = New OleDbConnection(CONNECTION_STRING)
            l_cmd_Command = New OleDbCommand(a_str_SQL, m_cn_OLEDBConnection)
            m_cn_OLEDBConnection.Open()
            l_cmd_Command.ExecuteNonQuery()
            m_cn_OLEDBConnection.Close()
        End If
        MakeTable = True
        Exit Function
errhandler:
        If m_bln_Transaction Then m_trn_Transaction.Rollback() : m_bln_Transaction = False
        If m_cn_OLEDBConnection.State = ConnectionState.Open Then m_cn_OLEDBConnection.Close()
        Err.Raise(Err.Number, "MakeTable", Err.Description)
    End Function


End Module
End Namespace
