' Stand-in for System.Data.OleDb as the code uses it against Access/Jet (Microsoft.Jet.OLEDB.4.0):
' OleDbConnection, OleDbTransaction, OleDbCommand, OleDbParameter(Collection), OleDbDataAdapter,
' OleDbCommandBuilder, OleDbType, OleDbSchemaGuid, OleDbException. Mono has no OleDb (even
' constructing Mono's OleDbConnection kills the process from its finalizer), so these classes are
' compiled into each assembly that uses them (Friend, so assemblies do not clash) and hand on to
' SQLite: the .mdb file the connection string names is an SQLite file. How connection strings,
' parameters, dates and Jet SQL are mapped is described in SqliteBridge.vb.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class OleDbConnection
        Inherits Global.DataSqlite.BridgeConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return CType(MyBase.BeginTransaction(), OleDbTransaction)
        End Function

        ''' <summary>Schema rowsets; the stand-in knows the table list (restrictions: catalog, schema, name, type).</summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            ' Only the Tables rowset is served, where the real OleDb provider also serves others
            ' such as Columns and Indexes.
            If schema <> OleDbSchemaGuid.Tables Then Throw New ArgumentException("The schema rowset is not supported by this provider.")
            If State <> ConnectionState.Open Then Throw New InvalidOperationException("GetOleDbSchemaTable requires an open and available Connection. The connection's current state is closed.")
            Dim t As DataTable = Global.DataSqlite.Bridge.TableList(Inner, If(Pending Is Nothing, Nothing, Pending.Inner), "TABLE")
            For Each row As DataRow In t.Select()
                ' Only the table name and type restrictions (indexes 2 and 3) filter rows, and
                ' catalog and schema restrictions are ignored. Each row has only the four columns,
                ' whereas the real Tables rowset also has columns such as TABLE_GUID and
                ' DATE_CREATED.
                For k As Integer = 2 To 3
                    If restrictions IsNot Nothing AndAlso k < restrictions.Length AndAlso restrictions(k) IsNot Nothing Then
                        If Not String.Equals(CStr(row(k)), CStr(restrictions(k)), StringComparison.OrdinalIgnoreCase) Then row.Delete()
                    End If
                    If row.RowState = DataRowState.Deleted Then Exit For
                Next
            Next
            t.AcceptChanges()
            Return t
        End Function

        Protected Overrides Function DataFile() As String
            Return Global.DataSqlite.Bridge.AccessFile(ConnectionString)
        End Function

        Friend Overrides Function Fail(ByVal message As String, ByVal inner As Exception) As Exception
            Return New OleDbException(message, inner)
        End Function

        Protected Overrides Function NewTransaction(ByVal inner As SqliteTransaction) As Global.DataSqlite.BridgeTransaction
            Return New OleDbTransaction(Me, inner)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand(Nothing, Me)
        End Function
    End Class

    Friend NotInheritable Class OleDbTransaction
        Inherits Global.DataSqlite.BridgeTransaction

        Friend Sub New(ByVal connection As OleDbConnection, ByVal inner As SqliteTransaction)
            MyBase.New(connection, inner)
        End Sub
    End Class

    Friend NotInheritable Class OleDbCommand
        Inherits Global.DataSqlite.BridgeCommand

        Public Sub New()
            MyBase.New(New OleDbParameterCollection())
        End Sub

        Public Sub New(ByVal cmdText As String)
            Me.New()
            CommandText = cmdText
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            Me.New(cmdText)
            Me.Connection = connection
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection, ByVal transaction As OleDbTransaction)
            Me.New(cmdText, connection)
            Me.Transaction = transaction
        End Sub

        Protected Overrides ReadOnly Property Positional As Boolean
            Get
                Return True
            End Get
        End Property

        Public Shadows Property Connection As OleDbConnection
            Get
                Return CType(MyBase.Connection, OleDbConnection)
            End Get
            Set(ByVal value As OleDbConnection)
                MyBase.Connection = value
            End Set
        End Property

        Public Shadows Property Transaction As OleDbTransaction
            Get
                Return CType(MyBase.Transaction, OleDbTransaction)
            End Get
            Set(ByVal value As OleDbTransaction)
                MyBase.Transaction = value
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return CType(MyBase.Parameters, OleDbParameterCollection)
            End Get
        End Property
    End Class

    Friend NotInheritable Class OleDbParameter
        Inherits Global.DataSqlite.BridgeParameter
    End Class

    Friend NotInheritable Class OleDbParameterCollection
        Inherits Global.DataSqlite.BridgeParameterCollection

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Return CType(AddNew(parameterName, value), OleDbParameter)
        End Function

        Public Overloads Function Add(ByVal parameterName As String, ByVal type As OleDbType) As OleDbParameter
            ' The OleDbType argument is ignored and the value stays Nothing, whereas the real Add
            ' sets the parameter's OleDbType.
            Return CType(AddNew(parameterName, Nothing), OleDbParameter)
        End Function

        Friend Overrides Function NewParameter() As Global.DataSqlite.BridgeParameter
            Return New OleDbParameter()
        End Function
    End Class

    Friend NotInheritable Class OleDbDataAdapter
        Inherits Global.DataSqlite.BridgeDataAdapter

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            Me.SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub
    End Class

    Friend NotInheritable Class OleDbCommandBuilder
        Inherits Global.DataSqlite.BridgeCommandBuilder

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            MyBase.New(adapter)
        End Sub
    End Class

    Friend Enum OleDbType
        [Date] = 7
        Binary = 128
    End Enum

    Friend NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

    ''' <summary>
    ''' Carries only a message and an inner exception, without the Errors collection of the real
    ''' OleDbException.
    ''' </summary>
    Friend NotInheritable Class OleDbException
        Inherits DbException

        Friend Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

End Namespace
