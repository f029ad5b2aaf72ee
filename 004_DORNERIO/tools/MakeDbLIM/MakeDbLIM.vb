Imports Mono.Data.Sqlite

''' <summary>
''' Makes the SQLite file of dbLIM from the schema and sample data script:
''' MakeDbLIM.exe &lt;script.sql&gt; &lt;target file&gt;. The file is written anew each time.
''' </summary>
Module MakeDbLIM

    Function Main(ByVal args As String()) As Integer
        If args.Length <> 2 Then
            Console.Error.WriteLine("usage: MakeDbLIM <script.sql> <target file>")
            Return 2
        End If
        Dim target As String = IO.Path.GetFullPath(args(1))
        Dim work As String = target & ".new"
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(target))
        If IO.File.Exists(work) Then IO.File.Delete(work)
        Try
            Using cn As New SqliteConnection("Data Source=" & work)
                cn.Open()
                Using trn As SqliteTransaction = cn.BeginTransaction(), cmd As New SqliteCommand(IO.File.ReadAllText(args(0)), cn, trn)
                    cmd.ExecuteNonQuery()
                    trn.Commit()
                End Using
            End Using
            IO.File.Copy(work, target, True)
        Catch ex As Exception
            Console.Error.WriteLine("MakeDbLIM: " & ex.Message)
            Return 1
        Finally
            If IO.File.Exists(work) Then IO.File.Delete(work)
        End Try
        Return 0
    End Function

End Module
