' Stand-in for System.Data.SqlClient as the code uses it against SQL Server (DATABASE_TYPE SQL):
' SqlConnection, SqlTransaction, SqlCommand, SqlParameter(Collection), SqlDataAdapter,
' SqlCommandBuilder, SqlException. There is no SQL Server here, so these classes are compiled
' into each assembly that uses them (Friend, so assemblies do not clash) and hand on to SQLite:
' the database of "Initial Catalog=<db>" is the SQLite file <db>.mdb in the folder named by
' DATASQLITE_SQLSERVER_DIR, else in "Database" beside the assembly. How connection strings,
' parameters, dates and SQL are mapped is described in SqliteBridge.vb.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    Friend NotInheritable Class SqlConnection
        Inherits Global.DataSqlite.BridgeConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Shadows Function BeginTransaction() As SqlTransaction
            Return CType(MyBase.BeginTransaction(), SqlTransaction)
        End Function

        Protected Overrides Function DataFile() As String
            Return Global.DataSqlite.Bridge.SqlServerFile(ConnectionString)
        End Function

        Friend Overrides Function Fail(ByVal message As String, ByVal inner As Exception) As Exception
            Return New SqlException(message, inner)
        End Function

        Protected Overrides Function NewTransaction(ByVal inner As SqliteTransaction) As Global.DataSqlite.BridgeTransaction
            Return New SqlTransaction(Me, inner)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New SqlCommand(Nothing, Me)
        End Function
    End Class

    Friend NotInheritable Class SqlTransaction
        Inherits Global.DataSqlite.BridgeTransaction

        Friend Sub New(ByVal connection As SqlConnection, ByVal inner As SqliteTransaction)
            MyBase.New(connection, inner)
        End Sub
    End Class

    Friend NotInheritable Class SqlCommand
        Inherits Global.DataSqlite.BridgeCommand

        Public Sub New()
            MyBase.New(New SqlParameterCollection())
        End Sub

        Public Sub New(ByVal cmdText As String)
            Me.New()
            CommandText = cmdText
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As SqlConnection)
            Me.New(cmdText)
            Me.Connection = connection
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As SqlConnection, ByVal transaction As SqlTransaction)
            Me.New(cmdText, connection)
            Me.Transaction = transaction
        End Sub

        Protected Overrides ReadOnly Property Positional As Boolean
            Get
                Return False
            End Get
        End Property

        Public Shadows Property Connection As SqlConnection
            Get
                Return CType(MyBase.Connection, SqlConnection)
            End Get
            Set(ByVal value As SqlConnection)
                MyBase.Connection = value
            End Set
        End Property

        Public Shadows Property Transaction As SqlTransaction
            Get
                Return CType(MyBase.Transaction, SqlTransaction)
            End Get
            Set(ByVal value As SqlTransaction)
                MyBase.Transaction = value
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As SqlParameterCollection
            Get
                Return CType(MyBase.Parameters, SqlParameterCollection)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Has no SqlDbType property, unlike the real SqlParameter.
    ''' </summary>
    Friend NotInheritable Class SqlParameter
        Inherits Global.DataSqlite.BridgeParameter
    End Class

    Friend NotInheritable Class SqlParameterCollection
        Inherits Global.DataSqlite.BridgeParameterCollection

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As SqlParameter
            Return CType(AddNew(parameterName, value), SqlParameter)
        End Function

        ''' <summary>
        ''' The SqlDbType argument is ignored and the value stays Nothing, whereas the real Add sets
        ''' the parameter's SqlDbType.
        ''' </summary>
        Public Overloads Function Add(ByVal parameterName As String, ByVal type As SqlDbType) As SqlParameter
            Return CType(AddNew(parameterName, Nothing), SqlParameter)
        End Function

        Friend Overrides Function NewParameter() As Global.DataSqlite.BridgeParameter
            Return New SqlParameter()
        End Function
    End Class

    Friend NotInheritable Class SqlDataAdapter
        Inherits Global.DataSqlite.BridgeDataAdapter

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommand As SqlCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As SqlConnection)
            Me.SelectCommand = New SqlCommand(selectCommandText, selectConnection)
        End Sub
    End Class

    Friend NotInheritable Class SqlCommandBuilder
        Inherits Global.DataSqlite.BridgeCommandBuilder

        Public Sub New(ByVal adapter As SqlDataAdapter)
            MyBase.New(adapter)
        End Sub
    End Class

    ''' <summary>
    ''' Carries only a message and an inner exception, without the Number, Errors and Class of the
    ''' real SqlException.
    ''' </summary>
    Friend NotInheritable Class SqlException
        Inherits DbException

        Friend Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

End Namespace
