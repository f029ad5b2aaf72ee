' Stand-in for the Access/Jet database (System.Data.OleDb with Microsoft.Jet.OLEDB.4.0) and for
' SQL Server (System.Data.SqlClient): the part both providers share. Neither can be had here:
' Mono has no OleDb and there is no SQL Server. The classes in OleDb.vb and SqlClient.vb are
' compiled into each assembly that uses them and hand every statement on to SQLite through
' Mono.Data.Sqlite (Mono GAC, Debian libmono-sqlite4.0-cil + libsqlite3-0).
'
' Which file a connection string names:
' - Access: "Provider=...;Data Source=<path>;..." is the SQLite file <path> (backslashes are read
'   as folder separators, the password is not used). A missing file fails like Jet does.
' - SQL Server: "Data Source=<server>;Initial Catalog=<db>;..." is the SQLite file <db>.mdb in the
'   folder named by the environment variable DATASQLITE_SQLSERVER_DIR, or, when it is not set, in
'   the folder "Database" beside the assembly that holds this code (install/Database, where the
'   build makes dbLIM.mdb). Server name and login are not used. A missing file fails like a
'   database the server does not hold.
'
' What the providers do on the way (all in this file):
' - Parameters: OleDb binds by position (the n-th distinct @name or the n-th ? takes the n-th
'   parameter), SqlClient by name (case-insensitive). A missing parameter or a value of Nothing
'   fails as in the real providers.
' - Dates: the code sends dates as text "dd.MM.yyyy" (and "dd/MMM/yyyy HH:mm:ss" in the current
'   culture), which Jet and SQL Server turn into date values. Text parameters of exactly those
'   forms, and Date values, are stored as "yyyy-MM-dd HH:mm:ss", which SQLite sorts and
'   Mono.Data.Sqlite reads back as Date for columns declared datetime.
' - SQL that SQLite cannot run is translated in Translate below, and only there: the Jet DELETE
'   with a table list ("DELETE t.*, u.* FROM <joins> WHERE ..."), INFORMATION_SCHEMA.TABLES and
'   Jet's UCASE(). The table list of GetOleDbSchemaTable comes from sqlite_master (TableList).
' - A transaction belongs to its connection; a command on a connection with a pending transaction
'   must carry it, as in the real providers.
Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.DataSqlite

    Friend Module Bridge

        ''' <summary>The SQLite file of an Access connection string.</summary>
        Friend Function AccessFile(ByVal connectionString As String) As String
            Dim b As New DbConnectionStringBuilder()
            b.ConnectionString = connectionString
            If Not b.ContainsKey("Provider") OrElse CStr(b("Provider")).Trim() = "" Then
                Throw New ArgumentException("An OLE DB Provider was not specified in the ConnectionString.  An example would be, 'Provider=SQLOLEDB;'.")
            End If
            Dim path As String = If(b.ContainsKey("Data Source"), CStr(b("Data Source")), "").Trim()
            path = path.Replace("\"c, "/"c)
            If path = "" OrElse Not File.Exists(path) Then
                Throw New Global.System.Data.OleDb.OleDbException("Could not find file '" & path & "'.", Nothing)
            End If
            Return path
        End Function

        ''' <summary>The SQLite file of a SQL Server connection string (see the rule at the top).</summary>
        Friend Function SqlServerFile(ByVal connectionString As String) As String
            Dim b As New Global.System.Data.SqlClient.SqlConnectionStringBuilder(connectionString)
            Dim db As String = b.InitialCatalog.Trim()
            Dim folder As String = Environment.GetEnvironmentVariable("DATASQLITE_SQLSERVER_DIR")
            If String.IsNullOrEmpty(folder) Then
                folder = Path.Combine(Path.GetDirectoryName(GetType(Bridge).Assembly.Location), "Database")
            End If
            Dim file As String = Path.Combine(folder, db & ".mdb")
            If db = "" OrElse Not IO.File.Exists(file) Then
                Throw New Global.System.Data.SqlClient.SqlException("Cannot open database """ & db & """ requested by the login. The login failed.", Nothing)
            End If
            Return file
        End Function

        ''' <summary>Opens the SQLite file.</summary>
        Friend Function OpenFile(ByVal file As String) As SqliteConnection
            Dim b As New SqliteConnectionStringBuilder()
            b.DataSource = file
            Dim c As New SqliteConnection(b.ConnectionString)
            c.Open()
            Return c
        End Function

#Region "Parameters and values"

        ''' <summary>
        ''' Replaces the placeholders of the statement by @p0, @p1, ... and adds their values to the
        ''' SQLite command. Positional: the n-th distinct @name (or the n-th ?) is parameter n.
        ''' Named: @name is the parameter of that name.
        ''' </summary>
        Friend Function Bind(ByVal sql As String, ByVal params As BridgeParameterCollection, ByVal positional As Boolean,
                             ByVal target As SqliteCommand, ByVal fail As Func(Of String, Exception)) As String
            Dim out As New StringBuilder(sql.Length + 16)
            Dim slots As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            Dim i As Integer = 0
            While i < sql.Length
                Dim c As Char = sql(i)
                Dim close As Char = ControlChars.NullChar
                If c = "'"c Then close = "'"c
                If c = """"c Then close = """"c
                If c = "["c Then close = "]"c
                If close <> ControlChars.NullChar Then
                    Dim j As Integer = sql.IndexOf(close, i + 1)
                    If j < 0 Then j = sql.Length - 1
                    out.Append(sql, i, j - i + 1)
                    i = j + 1
                    Continue While
                End If
                If c = "-"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c Then
                    Dim j As Integer = sql.IndexOf(ControlChars.Lf, i)
                    If j < 0 Then j = sql.Length - 1
                    out.Append(sql, i, j - i + 1)
                    i = j + 1
                    Continue While
                End If
                Dim name As String = Nothing
                If c = "@"c AndAlso i + 1 < sql.Length AndAlso IsNameChar(sql(i + 1)) Then
                    Dim j As Integer = i + 1
                    While j < sql.Length AndAlso IsNameChar(sql(j))
                        j += 1
                    End While
                    name = sql.Substring(i, j - i)
                    i = j
                ElseIf c = "?"c AndAlso positional Then
                    name = "?" & CStr(slots.Count)
                    i += 1
                Else
                    out.Append(c)
                    i += 1
                    Continue While
                End If

                Dim slot As Integer
                If Not slots.TryGetValue(name, slot) Then
                    slot = slots.Count
                    slots.Add(name, slot)
                    Dim p As BridgeParameter
                    If positional Then
                        If slot >= params.Count Then Throw fail("No value given for one or more required parameters.")
                        p = params.Items(slot)
                    Else
                        Dim k As Integer = params.IndexOf(name)
                        If k < 0 Then Throw fail("Must declare the scalar variable """ & name & """.")
                        p = params.Items(k)
                    End If
                    If p.Value Is Nothing Then
                        If positional Then Throw fail("Parameter " & p.ParameterName & " has no default value.")
                        Throw fail("The parameterized query expects the parameter '" & name & "', which was not supplied.")
                    End If
                    target.Parameters.Add(New SqliteParameter("@p" & CStr(slot), ToSqlite(p.Value)))
                End If
                out.Append("@p").Append(slot)
            End While
            Return out.ToString()
        End Function

        Private Function IsNameChar(ByVal c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "$"c
        End Function

        ''' <summary>A parameter value as SQLite stores it (dates: see the top of the file).</summary>
        Friend Function ToSqlite(ByVal value As Object) As Object
            If TypeOf value Is String Then
                Dim d As Date
                If Date.TryParseExact(CStr(value), {"dd.MM.yyyy", "dd.MM.yyyy HH:mm", "dd.MM.yyyy HH:mm:ss"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) _
                   OrElse Date.TryParseExact(CStr(value), "dd/MMM/yyyy HH:mm:ss", CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then
                    Return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                End If
                Return value
            End If
            If TypeOf value Is Date Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            If TypeOf value Is [Enum] Then Return Convert.ToInt64(value)
            If TypeOf value Is Boolean Then Return If(CBool(value), 1L, 0L)
            If TypeOf value Is Single OrElse TypeOf value Is Decimal Then Return Convert.ToDouble(value)
            Return value
        End Function

#End Region

#Region "Translation: the only place where the SQL text is changed"

        Private ReadOnly JetDelete As New Regex("^\s*DELETE\s+(?!FROM\b)(?<targets>\S.*?)\s*\bFROM\b(?<rest>.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private ReadOnly InfoSchemaTables As New Regex("\bINFORMATION_SCHEMA\s*\.\s*TABLES\b", RegexOptions.IgnoreCase)
        Private ReadOnly UCase As New Regex("\bUCASE\s*\(", RegexOptions.IgnoreCase)
        Private Const UserTables As String = "FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite\_%' ESCAPE '\'"

        ''' <summary>The statement in a form SQLite runs.</summary>
        Friend Function Translate(ByVal sql As String, ByVal catalog As String) As String
            Dim m As Match = JetDelete.Match(sql)
            If m.Success Then
                ' Jet deletes the rows of each listed table that take part in the joined rows. The rows
                ' are collected for every table first, then deleted.
                Dim tables As New List(Of String)
                For Each t As String In SplitTargets(m.Groups("targets").Value)
                    If Not tables.Exists(Function(x) String.Equals(x, t, StringComparison.OrdinalIgnoreCase)) Then tables.Add(t)
                Next
                Dim s As New StringBuilder()
                For k As Integer = 0 To tables.Count - 1
                    s.Append("DROP TABLE IF EXISTS temp.jetdelete").Append(k).Append("; ")
                    s.Append("CREATE TEMP TABLE jetdelete").Append(k).Append(" AS SELECT ").Append(tables(k)).Append(".rowid AS r FROM ").Append(m.Groups("rest").Value).Append("; ")
                Next
                For k As Integer = 0 To tables.Count - 1
                    s.Append("DELETE FROM ").Append(tables(k)).Append(" WHERE rowid IN (SELECT r FROM temp.jetdelete").Append(k).Append("); ")
                    s.Append("DROP TABLE temp.jetdelete").Append(k).Append("; ")
                Next
                Return s.ToString()
            End If
            sql = InfoSchemaTables.Replace(sql, "(SELECT '" & catalog.Replace("'", "''") & "' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, 'BASE TABLE' AS TABLE_TYPE " & UserTables & ")")
            sql = UCase.Replace(sql, "UPPER(")
            Return sql
        End Function

        ''' <summary>"t.*, [x|yD].*, u.col" gives t, [x|yD], u.</summary>
        Private Function SplitTargets(ByVal targets As String) As List(Of String)
            Dim result As New List(Of String)
            For Each part As String In Regex.Split(targets, ",(?![^\[]*\])")
                Dim t As Match = Regex.Match(part.Trim(), "^(\[[^\]]+\]|[^.\s]+)")
                If t.Success Then result.Add(t.Value)
            Next
            Return result
        End Function

        ''' <summary>The user tables of the database: TABLE_CATALOG, TABLE_SCHEMA, TABLE_NAME, TABLE_TYPE.</summary>
        Friend Function TableList(ByVal connection As SqliteConnection, ByVal transaction As SqliteTransaction, ByVal tableType As String) As DataTable
            Using cmd As New SqliteCommand("SELECT NULL AS TABLE_CATALOG, NULL AS TABLE_SCHEMA, name AS TABLE_NAME, @type AS TABLE_TYPE " & UserTables & " ORDER BY name", connection, transaction)
                cmd.Parameters.Add(New SqliteParameter("@type", tableType))
                Dim t As New DataTable("Tables")
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    t.Load(r)
                End Using
                Return t
            End Using
        End Function

#End Region

    End Module

#Region "Shared provider classes (the typed OleDb*/Sql* classes derive from these)"

    Friend MustInherit Class BridgeConnection
        Inherits DbConnection

        Private m_str_ConnectionString As String = ""
        Private m_str_File As String = ""
        Friend Inner As SqliteConnection
        Friend Pending As BridgeTransaction

        ''' <summary>The SQLite file the connection string names; fails as the provider does.</summary>
        Protected MustOverride Function DataFile() As String
        ''' <summary>An error of this provider.</summary>
        Friend MustOverride Function Fail(ByVal message As String, ByVal inner As Exception) As Exception
        Protected MustOverride Function NewTransaction(ByVal inner As SqliteTransaction) As BridgeTransaction

        Public Overrides Property ConnectionString As String
            Get
                Return m_str_ConnectionString
            End Get
            Set(ByVal value As String)
                If State = ConnectionState.Open Then Throw New InvalidOperationException("Not allowed to change the 'ConnectionString' property. The connection's current state is open.")
                m_str_ConnectionString = If(value, "")
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return Path.GetFileNameWithoutExtension(m_str_File)
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return m_str_File
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return SqliteConnection.SQLiteVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                If Inner IsNot Nothing AndAlso Inner.State = ConnectionState.Open Then Return ConnectionState.Open
                Return ConnectionState.Closed
            End Get
        End Property

        Public Overrides Sub Open()
            If State = ConnectionState.Open Then Throw New InvalidOperationException("The connection was not closed. The connection's current state is open.")
            m_str_File = DataFile()
            Try
                Inner = Bridge.OpenFile(m_str_File)
            Catch ex As SqliteException
                Throw Fail(ex.Message, ex)
            End Try
        End Sub

        Public Overrides Sub Close()
            ' Closing a connection rolls back its pending transaction.
            If Pending IsNot Nothing Then Pending.Rollback()
            If Inner IsNot Nothing Then
                Inner.Dispose()
                Inner = Nothing
            End If
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            If State <> ConnectionState.Open Then Throw New InvalidOperationException("BeginTransaction requires an open and available Connection. The connection's current state is closed.")
            If Pending IsNot Nothing Then Throw New InvalidOperationException(Me.GetType().Name & " does not support parallel transactions.")
            Try
                Pending = NewTransaction(Inner.BeginTransaction())
            Catch ex As SqliteException
                Throw Fail(ex.Message, ex)
            End Try
            Return Pending
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Friend MustInherit Class BridgeTransaction
        Inherits DbTransaction

        Private m_cn As BridgeConnection
        Friend Inner As SqliteTransaction

        Protected Sub New(ByVal connection As BridgeConnection, ByVal inner As SqliteTransaction)
            m_cn = connection
            Me.Inner = inner
        End Sub

        ''' <summary>The connection, or Nothing once the transaction has completed.</summary>
        Friend ReadOnly Property Owner As BridgeConnection
            Get
                Return m_cn
            End Get
        End Property

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return m_cn
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return If(Inner Is Nothing, IsolationLevel.Unspecified, Inner.IsolationLevel)
            End Get
        End Property

        Public Overrides Sub Commit()
            Complete(True)
        End Sub

        Public Overrides Sub Rollback()
            Complete(False)
        End Sub

        Private Sub Complete(ByVal commit As Boolean)
            If m_cn Is Nothing Then Throw New InvalidOperationException("This " & Me.GetType().Name & " has completed; it is no longer usable.")
            Dim cn As BridgeConnection = m_cn
            Try
                If commit Then Inner.Commit() Else Inner.Rollback()
            Catch ex As SqliteException
                Throw cn.Fail(ex.Message, ex)
            Finally
                Inner.Dispose()
                Inner = Nothing
                cn.Pending = Nothing
                m_cn = Nothing
            End Try
        End Sub
    End Class

    Friend Class BridgeParameter
        Inherits DbParameter

        Public Overrides Property DbType As DbType = DbType.Object
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
            DbType = DbType.Object
        End Sub
    End Class

    Friend MustInherit Class BridgeParameterCollection
        Inherits DbParameterCollection

        Friend ReadOnly Items As New List(Of BridgeParameter)
        Private ReadOnly m_obj_Sync As New Object

        Friend MustOverride Function NewParameter() As BridgeParameter

        Friend Function AddNew(ByVal parameterName As String, ByVal value As Object) As BridgeParameter
            Dim p As BridgeParameter = NewParameter()
            p.ParameterName = parameterName
            p.Value = value
            Items.Add(p)
            Return p
        End Function

        Public Overrides Function Add(ByVal value As Object) As Integer
            Items.Add(CType(value, BridgeParameter))
            Return Items.Count - 1
        End Function

        Public Overrides Sub AddRange(ByVal values As Array)
            For Each v As Object In values
                Add(v)
            Next
        End Sub

        Public Overrides Sub Clear()
            Items.Clear()
        End Sub

        Public Overrides Function Contains(ByVal value As Object) As Boolean
            Return Items.Contains(TryCast(value, BridgeParameter))
        End Function

        Public Overrides Function Contains(ByVal value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
            CType(Items, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Overrides Function GetEnumerator() As IEnumerator
            Return Items.GetEnumerator()
        End Function

        Protected Overrides Function GetParameter(ByVal index As Integer) As DbParameter
            Return Items(index)
        End Function

        Protected Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
            Dim k As Integer = IndexOf(parameterName)
            If k < 0 Then Throw New IndexOutOfRangeException("Invalid parameter name " & parameterName)
            Return Items(k)
        End Function

        Public Overrides Function IndexOf(ByVal value As Object) As Integer
            Return Items.IndexOf(TryCast(value, BridgeParameter))
        End Function

        ''' <summary>By name, case-insensitive, with or without the leading @.</summary>
        Public Overrides Function IndexOf(ByVal parameterName As String) As Integer
            Dim n As String = If(parameterName, "").TrimStart("@"c)
            Return Items.FindIndex(Function(p) String.Equals(p.ParameterName.TrimStart("@"c), n, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            Items.Insert(index, CType(value, BridgeParameter))
        End Sub

        Public Overrides Sub Remove(ByVal value As Object)
            Items.Remove(CType(value, BridgeParameter))
        End Sub

        Public Overrides Sub RemoveAt(ByVal index As Integer)
            Items.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(ByVal parameterName As String)
            Items.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
            Items(index) = CType(value, BridgeParameter)
        End Sub

        Protected Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
            Items(IndexOf(parameterName)) = CType(value, BridgeParameter)
        End Sub

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return m_obj_Sync
            End Get
        End Property
    End Class

    Friend MustInherit Class BridgeCommand
        Inherits DbCommand

        Private m_cn As BridgeConnection
        Private m_trn As BridgeTransaction
        Private ReadOnly m_params As BridgeParameterCollection

        ''' <summary>True: parameters bind by position (OleDb); False: by name (SqlClient).</summary>
        Protected MustOverride ReadOnly Property Positional As Boolean

        Protected Sub New(ByVal parameters As BridgeParameterCollection)
            m_params = parameters
        End Sub

        Public Overrides Property CommandText As String = ""
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.Both

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return m_cn
            End Get
            Set(ByVal value As DbConnection)
                m_cn = CType(value, BridgeConnection)
            End Set
        End Property

        ''' <summary>A completed transaction reads as Nothing, as in the real providers.</summary>
        Protected Overrides Property DbTransaction As DbTransaction
            Get
                If m_trn IsNot Nothing AndAlso m_trn.Owner Is Nothing Then m_trn = Nothing
                Return m_trn
            End Get
            Set(ByVal value As DbTransaction)
                m_trn = CType(value, BridgeTransaction)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return m_params
            End Get
        End Property

        Public Overrides Sub Cancel()
            ' Statements run to their end in the calling thread; there is nothing to cancel.
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return m_params.NewParameter()
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using c As SqliteCommand = MakeInner("ExecuteNonQuery")
                Try
                    Return c.ExecuteNonQuery()
                Catch ex As SqliteException
                    Throw m_cn.Fail(ex.Message, ex)
                End Try
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using c As SqliteCommand = MakeInner("ExecuteScalar")
                Try
                    Return c.ExecuteScalar()
                Catch ex As SqliteException
                    Throw m_cn.Fail(ex.Message, ex)
                End Try
            End Using
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Dim c As SqliteCommand = MakeInner("ExecuteReader")
            Try
                Return c.ExecuteReader(behavior)
            Catch ex As SqliteException
                c.Dispose()
                Throw m_cn.Fail(ex.Message, ex)
            End Try
        End Function

        ''' <summary>The SQLite command of this statement, checked as the real providers check.</summary>
        Private Function MakeInner(ByVal operation As String) As SqliteCommand
            If m_cn Is Nothing Then Throw New InvalidOperationException(operation & ": Connection property has not been initialized.")
            If m_cn.State <> ConnectionState.Open Then Throw New InvalidOperationException(operation & " requires an open and available Connection. The connection's current state is closed.")
            Dim trn As BridgeTransaction = CType(DbTransaction, BridgeTransaction)
            If trn IsNot Nothing AndAlso trn.Owner IsNot m_cn Then Throw New InvalidOperationException("The transaction is either not associated with the current connection or has been completed.")
            If trn Is Nothing AndAlso m_cn.Pending IsNot Nothing Then Throw New InvalidOperationException(operation & " requires the command to have a transaction when the connection assigned to the command is in a pending local transaction.  The Transaction property of the command has not been initialized.")
            Dim c As New SqliteCommand(m_cn.Inner)
            If trn IsNot Nothing Then c.Transaction = trn.Inner
            Dim cn As BridgeConnection = m_cn
            Dim text As String = Bridge.Bind(CommandText, m_params, Positional, c, Function(msg) cn.Fail(msg, Nothing))
            c.CommandText = Bridge.Translate(text, m_cn.Database)
            c.CommandTimeout = CommandTimeout
            Return c
        End Function
    End Class

    Friend MustInherit Class BridgeDataAdapter
        Inherits DbDataAdapter

        ''' <summary>Raised before each row of Update is written; the command builder listens.</summary>
        Friend Event RowUpdating(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)

        Protected Overrides Sub OnRowUpdating(ByVal value As RowUpdatingEventArgs)
            RaiseEvent RowUpdating(Me, value)
        End Sub
    End Class

    Friend MustInherit Class BridgeCommandBuilder
        Inherits DbCommandBuilder

        Protected Sub New(ByVal adapter As BridgeDataAdapter)
            QuotePrefix = "["
            QuoteSuffix = "]"
            DataAdapter = adapter
        End Sub

        Protected Overrides Sub ApplyParameterInfo(ByVal parameter As DbParameter, ByVal row As DataRow, ByVal statementType As StatementType, ByVal whereClause As Boolean)
            ' SQLite takes the type with the value; the schema row adds nothing to the parameter.
        End Sub

        Protected Overrides Function GetParameterName(ByVal parameterOrdinal As Integer) As String
            Return "@p" & CStr(parameterOrdinal)
        End Function

        Protected Overrides Function GetParameterName(ByVal parameterName As String) As String
            Return "@" & parameterName
        End Function

        Protected Overrides Function GetParameterPlaceholder(ByVal parameterOrdinal As Integer) As String
            Return "@p" & CStr(parameterOrdinal)
        End Function

        Protected Overrides Sub SetRowUpdatingHandler(ByVal adapter As DbDataAdapter)
            Dim a As BridgeDataAdapter = CType(adapter, BridgeDataAdapter)
            If adapter Is DataAdapter Then
                RemoveHandler a.RowUpdating, AddressOf OnRowUpdating
            Else
                AddHandler a.RowUpdating, AddressOf OnRowUpdating
            End If
        End Sub

        Private Sub OnRowUpdating(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)
            RowUpdatingHandler(e)
        End Sub
    End Class

#End Region

End Namespace
