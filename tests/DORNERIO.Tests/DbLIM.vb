Imports System.Globalization
Imports System.IO
Imports Mono.Data.Sqlite

''' <summary>
''' A fresh copy of the dbLIM file the build makes from the shipped script, and doMD set up on it
''' as the plug-in's dbini does: Access through the Jet connection string of the file, or SQL
''' Server through the SQL connection string (the SQL Server stand-in finds dbLIM in the folder
''' DATASQLITE_SQLSERVER_DIR names). The programs run with German culture; so do the tests.
''' Message boxes the code shows (generalSQL.FetchData shows one before it raises) are read into
''' Dialogs and closed, so no test waits on one.
''' </summary>
Public Class DbLIM
    Implements IDisposable

    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "dblim-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly File As String = Path.Combine(Dir, "dbLIM.mdb")
    Public ReadOnly MD As doMD
    Public ReadOnly Dialogs As New List(Of String)
    Private WithEvents m_tmr_Dialogs As New Windows.Forms.Timer With {.Interval = 200}

    ''' <param name="serverDefault">SQL Server only: keep the connection string doMD sets itself (the
    ''' licence server's database dbLIM, as TelreVia's server side uses it) instead of the plug-in's.</param>
    Public Sub New(ByVal type As doMD.DataBase, Optional ByVal serverDefault As Boolean = False)
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Directory.CreateDirectory(Dir)
        m_tmr_Dialogs.Start()
        IO.File.Copy(Path.Combine(RepoRoot(), "install", "Database", "dbLIM.mdb"), File)
        Environment.SetEnvironmentVariable("DATASQLITE_SQLSERVER_DIR", Dir)
        MD = New doMD
        MD.MD = MD
        MD.DATABASE_TYPE = type
        If type = doMD.DataBase.SQLSERVER Then
            If serverDefault Then Return
            MD.CONNECTIONSTRING = "Data Source=.\sqlexpress;Initial Catalog=dbLIM; user id=SA; password=<sql-password>"
        Else
            ' The plug-in joins the folder and the file name with a backslash.
            MD.CONNECTIONSTRING = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Dir & "\dbLIM.mdb; Jet OLEDB:Database Password=<db-password>"
        End If
    End Sub

    Public Shared Function RepoRoot() As String
        Dim d As String = AppDomain.CurrentDomain.BaseDirectory
        While Not IO.File.Exists(Path.Combine(d, "CALDATEC.slnx"))
            d = Path.GetDirectoryName(d.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return d
    End Function

    ''' <summary>Reads the file directly, past the code under test.</summary>
    Public Function Query(ByVal sql As String) As DataTable
        Using cn As New SqliteConnection("Data Source=" & File)
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn), r As SqliteDataReader = cmd.ExecuteReader()
                Dim t As New DataTable
                t.Load(r)
                Return t
            End Using
        End Using
    End Function

    Public Function Scalar(ByVal sql As String) As Object
        Dim t As DataTable = Query(sql)
        Return If(t.Rows.Count = 0, Nothing, t.Rows(0)(0))
    End Function

    ''' <summary>Closes the open dialogs, keeping their caption and message.</summary>
    Private Sub CloseDialogs(ByVal sender As Object, ByVal e As EventArgs) Handles m_tmr_Dialogs.Tick
        For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList()
            Dim texts As New List(Of String) From {f.Text}
            For Each fld As Reflection.FieldInfo In f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                If fld.FieldType Is GetType(String) AndAlso fld.DeclaringType Is f.GetType() Then texts.Add(CStr(fld.GetValue(f)))
            Next
            Dialogs.Add(String.Join(" | ", texts))
            f.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_tmr_Dialogs.Dispose()
        Try
            Directory.Delete(Dir, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
