Imports System.IO

''' <summary>
''' Keeps the tbPDFAlias table and the PDF files on disk in step, and reads related drawing-library
''' data. Every database step branches on DATABASE_NAME: enm_AdminConfig_OLEDB goes through
''' OleDb.generalOLEDB and enm_AdminConfig_SQL goes through SQL.generalSQL. Both paths share the
''' helper's connection and transaction members.
''' </summary>
Public Class dotbPDFAliasmanager
    ''' <summary>
    ''' Walks a_str_Path and every folder below it, depth first. It deletes each file whose bare
    ''' name equals a_str_FileName, ignoring case. On Error Resume Next means a locked or unreadable
    ''' file or folder is skipped and the walk goes on, so the caller never gets an error from here.
    ''' </summary>
    Private Sub DeleteFile(ByVal a_str_FileName As String, ByVal a_str_Path As String)
        On Error Resume Next
        Dim l_str_lib_Directory As String
        Dim l_fileInformation As FileInfo
        Dim l_str_FileToDelete As String

        ' The name is saved first because the next loop reuses a_str_FileName as its loop
        ' variable. Without this copy, the target would be replaced by full paths on the first
        ' pass.
        l_str_FileToDelete = a_str_FileName

        For Each a_str_FileName In Directory.GetFiles(a_str_Path)
            l_fileInformation = New System.IO.FileInfo(a_str_FileName)
            ' Only FileInfo.Name is compared, in upper case. For example, a target of "manual.pdf"
            ' matches "C:\App\Docs\MANUAL.PDF" and also a copy in any subfolder, and all such
            ' copies are deleted.
            If l_fileInformation.Name.ToUpper = l_str_FileToDelete.ToUpper Then l_fileInformation.Delete()
        Next

        For Each l_str_lib_Directory In Directory.GetDirectories(a_str_Path)
            ' Recurses with the saved name, not the parameter, which now holds the last file path
            ' seen.
            DeleteFile(l_str_FileToDelete, l_str_lib_Directory)
        Next
    End Sub
    ''' <summary>
    ''' Applies a batch of incoming alias rows from Tables(0) inside one transaction. A row with
    ''' deleted = 1 is removed from tbPDFAlias and its PDF is deleted under a_str_applicationPath.
    ''' Any other row updates the record with the same PDFAliasIDP if one exists, or is inserted
    ''' with that ID. Any error jumps to the handler, which rolls back and re-raises.
    ''' </summary>
    Public Sub addLiveUpdatePDFAlias(ByVal a_dts_PDFAlias As DataSet, ByVal a_str_applicationPath As String)
        On Error GoTo ErrorHandler
        Dim l_lng_RecordCounter As Long
        Dim l_obj_dotbPDFAlias As dotbPDFAlias
        Dim l_str_SQL As String
        Dim l_Transaction As Long

        ' An empty first table does nothing: no transaction is opened and nothing is committed.
        If a_dts_PDFAlias.Tables(0).Rows.Count > 0 Then
            Select Case DATABASE_NAME
                Case enm_AdminConfig_OLEDB
                    ' If DATABASE_NAME matches neither case, l_Transaction stays 0, and the
                    ' handler below then skips the rollback.
                    l_Transaction = OleDb.generalOLEDB.BeginTransaction
                Case enm_AdminConfig_SQL
                    l_Transaction = SQL.generalSQL.BeginTransaction
            End Select

            For l_lng_RecordCounter = 0 To a_dts_PDFAlias.Tables(0).Rows.Count - 1

                ' FixNullLong turns a DBNull flag into 0, so only a value of exactly 1 deletes. A
                ' row with a null flag, or with 2, goes to the update-or-insert branch.
                If FixNullLong(a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("deleted"), 0) = 1 Then
                    ' The ID goes through CLng before it is joined into the text, so the clause
                    ' holds a plain number. For example, ID 17 gives "DELETE FROM tbPDFAlias WHERE
                    ' tbPDFAlias.PDFAliasIDP=17".
                    l_str_SQL = "DELETE " & _
                                "FROM tbPDFAlias " & _
                                "WHERE tbPDFAlias.PDFAliasIDP=" & CLng(a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("PDFAliasIDP"))
                    Select Case DATABASE_NAME
                        Case enm_AdminConfig_OLEDB
                            OleDb.generalOLEDB.Execute(l_str_SQL)
                        Case enm_AdminConfig_SQL
                            SQL.generalSQL.Execute(l_str_SQL)
                    End Select
                    ' The file is removed after its row's DELETE runs. File deletion is not part
                    ' of the database transaction, and DeleteFile swallows its own errors, so a
                    ' missing file does not stop the batch.
                    DeleteFile(a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("PDFFileName"), a_str_applicationPath)
                Else
                    ' getdotbPDFAlias returns Nothing for an ID of 0 or less and for an ID with no
                    ' row, so both cases fall through to the insert branch below.
                    l_obj_dotbPDFAlias = getdotbPDFAlias(a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("PDFAliasIDP"))

                    If Not IsNothing(l_obj_dotbPDFAlias) Then
                        With l_obj_dotbPDFAlias
                            ' Appending "" turns a DBNull text value into an empty string. The
                            ' date columns are copied as they stand.
                            .AliasName = a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("AliasName") & ""
                            .CRC32 = a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("CRC32") & ""
                            .Deleted = FixNullLong(a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("Deleted"), 0)
                            .FileDate = a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("FileDate")
                            .FileSize = FixNullLong(a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("FileSize"), 0)
                            .LastUpdateDate = a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("LastUpdateDate")
                            .PDFAliasIDP = a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("PDFAliasIDP")
                            .PDFFileName = a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("PDFFileName") & ""
                        End With
                        ' On success this returns True. A failure raises instead, which sends
                        ' control to this method's ErrorHandler and rolls back the whole batch.
                        editddotbPDFAlias(l_obj_dotbPDFAlias)
                    Else
                        ' Same field copy as above, but onto a fresh object. The incoming
                        ' PDFAliasIDP is kept, so the inserted row gets the sender's ID rather
                        ' than a generated one.
                        l_obj_dotbPDFAlias = getNewdotbPDFAlias()
                        With l_obj_dotbPDFAlias
                            .AliasName = a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("AliasName") & ""
                            .CRC32 = a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("CRC32") & ""
                            .Deleted = FixNullLong(a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("Deleted"), 0)
                            .FileDate = a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("FileDate")
                            .FileSize = FixNullLong(a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("FileSize"), 0)
                            .LastUpdateDate = a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("LastUpdateDate")
                            .PDFAliasIDP = a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("PDFAliasIDP")
                            .PDFFileName = a_dts_PDFAlias.Tables(0).Rows(l_lng_RecordCounter).Item("PDFFileName") & ""
                        End With
                        l_obj_dotbPDFAlias = adddotbPDFAlias(l_obj_dotbPDFAlias)
                    End If
                End If


            Next l_lng_RecordCounter
            ' The commit runs once, after every row has been handled, so an error on any row rolls
            ' back the deletes and writes made for earlier rows.
            Select Case DATABASE_NAME
                Case enm_AdminConfig_OLEDB
                    OleDb.generalOLEDB.CommitTransaction(l_Transaction)
                Case enm_AdminConfig_SQL
                    SQL.generalSQL.CommitTransaction(l_Transaction)
            End Select
        End If

        Exit Sub
ErrorHandler:
        ' The rollback runs only when a transaction handle above 0 was obtained. The error is then
        ' raised again with its original number and description, so the caller sees the first
        ' failure.
        Select Case DATABASE_NAME
            Case enm_AdminConfig_OLEDB
                If l_Transaction > 0 Then
                    OleDb.generalOLEDB.RollBackTransaction(l_Transaction)
                End If
            Case enm_AdminConfig_SQL
                If l_Transaction > 0 Then
                    SQL.generalSQL.RollBackTransaction(l_Transaction)
                End If
        End Select
        Err.Raise(Err.Number, "doSubcategory: addLiveUpdateSubCategory", Err.Description)
    End Sub
    ''' <summary>
    ''' Inserts one alias record with all eight columns, including PDFAliasIDP, in its own
    ''' transaction. InsertValidations runs first. On success it returns the same object it was
    ''' given, with no values read back from the database.
    ''' </summary>
    Public Function adddotbPDFAlias(ByVal a_obj_dotbPDFAlias As dotbPDFAlias) As dotbPDFAlias
        On Error GoTo ErrorHandler
        Dim l_str_SQL As String
        Dim l_Transaction As Long
        Dim l_cmmd_oledb_Command As System.Data.OleDb.OleDbCommand
        Dim l_cmmd_SQL_Command As SqlClient.SqlCommand

        Select Case DATABASE_NAME
            Case enm_AdminConfig_OLEDB
            Case enm_AdminConfig_SQL
        End Select

        InsertValidations(a_obj_dotbPDFAlias)

        With a_obj_dotbPDFAlias
            Select Case DATABASE_NAME
                Case enm_AdminConfig_OLEDB
                    ' The OLE DB provider binds parameters by position, not by name. The Add calls
                    ' below must therefore stay in the same order as the column list in VALUES.
                    l_str_SQL = "Insert into tbPDFAlias " & _
                                "([PDFAliasIDP], [PDFFileName], [AliasName], [FileDate], [CRC32], [Deleted], [LastUpdateDate], [FileSize]) " & _
                                "Values (@PDFAliasIDP, @PDFFileName, @AliasName, @FileDate, @CRC32, @Deleted, @LastUpdateDate, @FileSize)"

                    l_Transaction = OleDb.generalOLEDB.BeginTransaction
                    ' The command is built after BeginTransaction and uses the helper's shared
                    ' connection and its m_trn_Transaction member.
                    l_cmmd_oledb_Command = New System.Data.OleDb.OleDbCommand(l_str_SQL, OleDb.generalOLEDB.m_cn_OLEDBConnection, OleDb.generalOLEDB.m_trn_Transaction)
                    l_cmmd_oledb_Command.Parameters.AddWithValue("@PDFAliasIDP", a_obj_dotbPDFAlias.PDFAliasIDP)
                    ' Appending "" turns a Nothing string into an empty one, so the parameter
                    ' always carries a value.
                    l_cmmd_oledb_Command.Parameters.AddWithValue("@PDFFileName", a_obj_dotbPDFAlias.PDFFileName & "")
                    l_cmmd_oledb_Command.Parameters.AddWithValue("@AliasName", a_obj_dotbPDFAlias.AliasName & "")
                    ' The date columns are added with an explicit OleDbType.Date instead of
                    ' AddWithValue, so the provider type is fixed rather than inferred from the
                    ' .NET value.
                    l_cmmd_oledb_Command.Parameters.Add("@FileDate", System.Data.OleDb.OleDbType.Date).Value = a_obj_dotbPDFAlias.FileDate
                    l_cmmd_oledb_Command.Parameters.AddWithValue("@CRC32", a_obj_dotbPDFAlias.CRC32 & "")
                    ' FixNullLong turns a null Deleted value into 0. FileSize is handled the same
                    ' way two lines down.
                    l_cmmd_oledb_Command.Parameters.AddWithValue("@Deleted", FixNullLong(a_obj_dotbPDFAlias.Deleted, 0))
                    l_cmmd_oledb_Command.Parameters.Add("@LastUpdateDate", System.Data.OleDb.OleDbType.Date).Value = a_obj_dotbPDFAlias.LastUpdateDate
                    l_cmmd_oledb_Command.Parameters.AddWithValue("@FileSize", FixNullLong(a_obj_dotbPDFAlias.FileSize, 0))
                    l_cmmd_oledb_Command.ExecuteNonQuery()
                    OleDb.generalOLEDB.CommitTransaction(l_Transaction)

                Case enm_AdminConfig_SQL
                    ' SqlClient matches parameters by name, so in this branch the Add order does
                    ' not have to follow the column list.
                    l_str_SQL = "Insert into tbPDFAlias " & _
                                "([PDFAliasIDP], [PDFFileName], [AliasName], [FileDate], [CRC32], [Deleted], [LastUpdateDate], [FileSize]) " & _
                                "Values (@PDFAliasIDP, @PDFFileName, @AliasName, @FileDate, @CRC32, @Deleted, @LastUpdateDate, @FileSize)"


                    l_Transaction = SQL.generalSQL.BeginTransaction
                    l_cmmd_SQL_Command = New SqlClient.SqlCommand(l_str_SQL, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)
                    l_cmmd_SQL_Command.Parameters.AddWithValue("@PDFAliasIDP", a_obj_dotbPDFAlias.PDFAliasIDP)
                    l_cmmd_SQL_Command.Parameters.AddWithValue("@PDFFileName", a_obj_dotbPDFAlias.PDFFileName)
                    l_cmmd_SQL_Command.Parameters.AddWithValue("@AliasName", a_obj_dotbPDFAlias.AliasName)
                    ' SqlDbType.DateTime is set explicitly for both date parameters.
                    l_cmmd_SQL_Command.Parameters.Add("@FileDate", SqlDbType.DateTime).Value = a_obj_dotbPDFAlias.FileDate
                    l_cmmd_SQL_Command.Parameters.AddWithValue("@CRC32", a_obj_dotbPDFAlias.CRC32)
                    l_cmmd_SQL_Command.Parameters.AddWithValue("@Deleted", a_obj_dotbPDFAlias.Deleted)
                    l_cmmd_SQL_Command.Parameters.Add("@LastUpdateDate", SqlDbType.DateTime).Value = a_obj_dotbPDFAlias.LastUpdateDate
                    l_cmmd_SQL_Command.Parameters.AddWithValue("@FileSize", a_obj_dotbPDFAlias.FileSize)
                    l_cmmd_SQL_Command.ExecuteNonQuery()
                    SQL.generalSQL.CommitTransaction(l_Transaction)

            End Select
        End With

        ' The result is the caller's own object, unchanged.
        adddotbPDFAlias = a_obj_dotbPDFAlias
        Exit Function
ErrorHandler:
        ' Rolls back only when a transaction was started, sets the result to Nothing, and
        ' re-raises the error under the source "tbPDFAlias".
        Select Case DATABASE_NAME
            Case enm_AdminConfig_OLEDB
                If l_Transaction > 0 Then
                    OleDb.generalOLEDB.RollBackTransaction(l_Transaction)
                End If
            Case enm_AdminConfig_SQL
                If l_Transaction > 0 Then
                    SQL.generalSQL.RollBackTransaction(l_Transaction)
                End If
        End Select
        a_obj_dotbPDFAlias = Nothing
        adddotbPDFAlias = Nothing
        Err.Raise(Err.Number, "tbPDFAlias", Err.Description)
    End Function
    ''' <summary>
    ''' Overwrites all eight columns of the row whose PDFAliasIDP equals the object's, in its own
    ''' transaction, after EditValidations. It returns True only after the commit. Failures are
    ''' re-raised rather than returned as False.
    ''' </summary>
    Public Function editddotbPDFAlias(ByVal a_obj_dotbPDFAlias As dotbPDFAlias) As Boolean
        On Error GoTo ErrorHandler
        Dim l_str_SQL As String
        Dim l_Transaction As Long
        Dim l_cmmd_oledb_Command As System.Data.OleDb.OleDbCommand
        Dim l_cmmd_SQL_Command As SqlClient.SqlCommand

        EditValidations(a_obj_dotbPDFAlias)
        With a_obj_dotbPDFAlias
            Select Case DATABASE_NAME
                Case enm_AdminConfig_OLEDB
                    ' The SET values are parameters, but the key in the WHERE clause is joined in
                    ' as text. For example, ID 42 ends the statement with "Where PDFAliasIDP =
                    ' 42". PDFAliasIDP is also set to its own value, so the row keeps its key.
                    l_str_SQL = "Update tbPDFAlias Set " & _
                                "[PDFAliasIDP]= @PDFAliasIDP, " & _
                                "[PDFFileName]= @PDFFileName, " & _
                                "[AliasName]= @AliasName, " & _
                                "[FileDate]= @FileDate, " & _
                                "[CRC32]= @CRC32, " & _
                                "[Deleted]= @Deleted, " & _
                                "[LastUpdateDate]= @LastUpdateDate, " & _
                                "[FileSize]=@FileSize " & _
                                "Where PDFAliasIDP = " & .PDFAliasIDP

                    l_Transaction = OleDb.generalOLEDB.BeginTransaction
                    l_cmmd_oledb_Command = New System.Data.OleDb.OleDbCommand(l_str_SQL, OleDb.generalOLEDB.m_cn_OLEDBConnection, OleDb.generalOLEDB.m_trn_Transaction)
                    ' In OLE DB these eight values bind in order to the eight placeholders in the
                    ' SET list, so this order must match that list.
                    l_cmmd_oledb_Command.Parameters.AddWithValue("@PDFAliasIDP", a_obj_dotbPDFAlias.PDFAliasIDP)
                    l_cmmd_oledb_Command.Parameters.AddWithValue("@PDFFileName", a_obj_dotbPDFAlias.PDFFileName & "")
                    l_cmmd_oledb_Command.Parameters.AddWithValue("@AliasName", a_obj_dotbPDFAlias.AliasName & "")
                    l_cmmd_oledb_Command.Parameters.Add("@FileDate", System.Data.OleDb.OleDbType.Date).Value = a_obj_dotbPDFAlias.FileDate
                    l_cmmd_oledb_Command.Parameters.AddWithValue("@CRC32", a_obj_dotbPDFAlias.CRC32 & "")
                    l_cmmd_oledb_Command.Parameters.AddWithValue("@Deleted", a_obj_dotbPDFAlias.Deleted)
                    l_cmmd_oledb_Command.Parameters.Add("@LastUpdateDate", System.Data.OleDb.OleDbType.Date).Value = a_obj_dotbPDFAlias.LastUpdateDate
                    l_cmmd_oledb_Command.Parameters.AddWithValue("@FileSize", a_obj_dotbPDFAlias.FileSize)
                    l_cmmd_oledb_Command.ExecuteNonQuery()
                    OleDb.generalOLEDB.CommitTransaction(l_Transaction)
                    ' Reached only after the commit succeeds. If DATABASE_NAME matches neither
                    ' case, no update runs and the function returns False.
                    editddotbPDFAlias = True


                Case enm_AdminConfig_SQL
                    l_str_SQL = "Update tbPDFAlias Set " & _
                                "[PDFAliasIDP]= @PDFAliasIDP, " & _
                                "[PDFFileName]= @PDFFileName, " & _
                                "[AliasName]= @AliasName, " & _
                                "[FileDate]= @FileDate, " & _
                                "[CRC32]= @CRC32, " & _
                                "[Deleted]= @Deleted, " & _
                                "[LastUpdateDate]= @LastUpdateDate, " & _
                                "[FileSize]=@FileSize " & _
                                "Where PDFAliasIDP = " & .PDFAliasIDP


                    l_Transaction = SQL.generalSQL.BeginTransaction
                    l_cmmd_SQL_Command = New SqlClient.SqlCommand(l_str_SQL, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)
                    l_cmmd_SQL_Command.Parameters.AddWithValue("@PDFAliasIDP", a_obj_dotbPDFAlias.PDFAliasIDP)
                    l_cmmd_SQL_Command.Parameters.AddWithValue("@PDFFileName", a_obj_dotbPDFAlias.PDFFileName)
                    l_cmmd_SQL_Command.Parameters.AddWithValue("@AliasName", a_obj_dotbPDFAlias.AliasName)
                    l_cmmd_SQL_Command.Parameters.Add("@FileDate", SqlDbType.DateTime).Value = a_obj_dotbPDFAlias.FileDate
                    l_cmmd_SQL_Command.Parameters.AddWithValue("@CRC32", a_obj_dotbPDFAlias.CRC32)
                    l_cmmd_SQL_Command.Parameters.AddWithValue("@Deleted", a_obj_dotbPDFAlias.Deleted)
                    l_cmmd_SQL_Command.Parameters.Add("@LastUpdateDate", SqlDbType.DateTime).Value = a_obj_dotbPDFAlias.LastUpdateDate
                    l_cmmd_SQL_Command.Parameters.AddWithValue("@FileSize", a_obj_dotbPDFAlias.FileSize)
                    l_cmmd_SQL_Command.ExecuteNonQuery()
                    SQL.generalSQL.CommitTransaction(l_Transaction)
                    editddotbPDFAlias = True

            End Select
        End With

        Exit Function
ErrorHandler:
        ' The same rollback-then-re-raise pattern as in adddotbPDFAlias.
        Select Case DATABASE_NAME
            Case enm_AdminConfig_OLEDB
                If l_Transaction > 0 Then
                    OleDb.generalOLEDB.RollBackTransaction(l_Transaction)
                End If
            Case enm_AdminConfig_SQL
                If l_Transaction > 0 Then
                    SQL.generalSQL.RollBackTransaction(l_Transaction)
                End If
        End Select
        a_obj_dotbPDFAlias = Nothing
        Err.Raise(Err.Number, "tbPDFAlias", Err.Description)
    End Function
    ''' <summary>
    ''' Deletes one row by key in its own transaction. Only the table row is touched; no file is
    ''' removed. Return True leaves before the ErrorHandler label, so the handler runs only when an
    ''' error occurs.
    ''' </summary>
    Public Function deletedotbPDFAlias(ByVal a_lng_PDFAliasIDP As Integer) As Boolean
        On Error GoTo ErrorHandler
        ' The single @PDFAliasIDP placeholder is bound the same way by both providers, so there is
        ' no ordering concern here.
        Dim l_str_SQL As String = "Delete from tbPDFAlias Where PDFAliasIDP = @PDFAliasIDP"
        Dim l_Transaction As Long
        Dim l_cmmd_oledb_Command As System.Data.OleDb.OleDbCommand
        Dim l_cmmd_SQL_Command As SqlClient.SqlCommand

        Select Case DATABASE_NAME
            Case enm_AdminConfig_OLEDB
                l_Transaction = OleDb.generalOLEDB.BeginTransaction
                l_cmmd_oledb_Command = New System.Data.OleDb.OleDbCommand(l_str_SQL, OleDb.generalOLEDB.m_cn_OLEDBConnection, OleDb.generalOLEDB.m_trn_Transaction)
                l_cmmd_oledb_Command.Parameters.AddWithValue("@PDFAliasIDP", a_lng_PDFAliasIDP)
                l_cmmd_oledb_Command.ExecuteNonQuery()
                OleDb.generalOLEDB.CommitTransaction(l_Transaction)
            Case enm_AdminConfig_SQL
                l_Transaction = SQL.generalSQL.BeginTransaction
                l_cmmd_SQL_Command = New SqlClient.SqlCommand(l_str_SQL, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)
                l_cmmd_SQL_Command.Parameters.AddWithValue("@PDFAliasIDP", a_lng_PDFAliasIDP)
                l_cmmd_SQL_Command.ExecuteNonQuery()
                SQL.generalSQL.CommitTransaction(l_Transaction)
        End Select
        Return True
ErrorHandler:
        Select Case DATABASE_NAME
            Case enm_AdminConfig_OLEDB
                If l_Transaction > 0 Then OleDb.generalOLEDB.RollBackTransaction(l_Transaction)
            Case enm_AdminConfig_SQL
                If l_Transaction > 0 Then SQL.generalSQL.RollBackTransaction(l_Transaction)
        End Select
        ' The result is set to False, but Err.Raise on the next line still ends the call with an
        ' error.
        deletedotbPDFAlias = False
        Err.Raise(Err.Number, "tbPDFAlias", Err.Description)
    End Function
    ''' <summary>
    ''' Returns a fresh, empty object. Nothing is written to the database until adddotbPDFAlias is
    ''' called with it.
    ''' </summary>
    Public Function getNewdotbPDFAlias() As dotbPDFAlias
        getNewdotbPDFAlias = New dotbPDFAlias
    End Function
    ''' <summary>
    ''' Loads one alias by key. An ID of 0 or less returns Nothing without querying, and an ID with
    ''' no matching row also returns Nothing. Otherwise the first returned row is copied into a new
    ''' object.
    ''' </summary>
    Public Function getdotbPDFAlias(ByVal a_lng_PDFAliasIDP As Integer) As dotbPDFAlias
        Dim l_dat_Temp As DataSet = Nothing
        On Error GoTo ErrorHandler

        If a_lng_PDFAliasIDP <= 0 Then
            getdotbPDFAlias = Nothing
            Exit Function
        End If

        Dim l_str_SQL As String

        ' The parameter is an Integer, so only digits reach the text. For example, 7 gives "Select
        ' * from tbPDFAlias where PDFAliasIDP=7".
        l_str_SQL = "Select * from tbPDFAlias where PDFAliasIDP=" & a_lng_PDFAliasIDP
        Select Case DATABASE_NAME
            Case enm_AdminConfig_OLEDB
                l_dat_Temp = OleDb.generalOLEDB.FetchData(l_str_SQL)

            Case enm_AdminConfig_SQL
                l_dat_Temp = SQL.generalSQL.FetchData(l_str_SQL)

        End Select

        ' If DATABASE_NAME matches neither case, l_dat_Temp is still Nothing here. Reading Tables
        ' then raises an error, which the handler re-raises.
        If l_dat_Temp.Tables(0).Rows.Count <= 0 Then
            getdotbPDFAlias = Nothing
            Exit Function
        End If


        Dim l_obj_dotbPDFAlias As dotbPDFAlias

        l_obj_dotbPDFAlias = New dotbPDFAlias

        With l_obj_dotbPDFAlias
            ' Null ID and Deleted values become 0 through FixNullLong, FileSize uses
            ' FixNullDouble, and the text columns become empty strings. The date columns get no
            ' null handling.
            .PDFAliasIDP = FixNullLong(l_dat_Temp.Tables(0).Rows(0).Item("PDFAliasIDP"), 0)
            .PDFFileName = l_dat_Temp.Tables(0).Rows(0).Item("PDFFileName") & ""
            .AliasName = l_dat_Temp.Tables(0).Rows(0).Item("AliasName") & ""
            .FileDate = l_dat_Temp.Tables(0).Rows(0).Item("FileDate")
            .CRC32 = l_dat_Temp.Tables(0).Rows(0).Item("CRC32") & ""
            .Deleted = FixNullLong(l_dat_Temp.Tables(0).Rows(0).Item("Deleted"), 0)
            .LastUpdateDate = l_dat_Temp.Tables(0).Rows(0).Item("LastUpdateDate")
            .FileSize = FixNullDouble(l_dat_Temp.Tables(0).Rows(0).Item("FileSize"), 0)
        End With

        getdotbPDFAlias = l_obj_dotbPDFAlias
        Exit Function
ErrorHandler:
        Err.Raise(Err.Number, "tbPDFAlias", Err.Description)
    End Function
    ''' <summary>
    ''' Finds the first alias matching a raw WHERE condition and returns it fully loaded through
    ''' getdotbPDFAlias. It returns Nothing when no row matches. The caller must quote and escape
    ''' any literal values in a_str_Condition.
    ''' </summary>
    Public Function searchdotbPDFAlias(ByVal a_str_Condition As String) As dotbPDFAlias
        Dim l_dat_Temp As DataSet = Nothing
        On Error GoTo ErrorHandler
        If Trim(a_str_Condition) = vbNullString Then

        End If
        Dim l_str_sql As String

        ' For example, a condition of "AliasName = 'Pump'" gives "Select PDFAliasIDP from
        ' tbPDFAlias where AliasName = 'Pump'".
        l_str_sql = "Select PDFAliasIDP from tbPDFAlias where " & a_str_Condition
        Select Case DATABASE_NAME
            Case enm_AdminConfig_OLEDB
                l_dat_Temp = OleDb.generalOLEDB.FetchData(l_str_sql)

            Case enm_AdminConfig_SQL
                l_dat_Temp = SQL.generalSQL.FetchData(l_str_sql)

        End Select


        If l_dat_Temp.Tables(0).Rows.Count <= 0 Then
            searchdotbPDFAlias = Nothing
            Exit Function
        End If

        ' When several rows match, only the first one returned is used. There is no ORDER BY, so
        ' the database decides which row that is.
        searchdotbPDFAlias = getdotbPDFAlias(l_dat_Temp.Tables(0).Rows(0).Item("PDFAliasIDP"))


        Exit Function
ErrorHandler:
        Dim l_obj_dotbPDFAlias As dotbPDFAlias = Nothing
        ' The re-raised error keeps its number, but its description is replaced with "Unexpected
        ' Error".
        Err.Raise(Err.Number, "dotbPDFAlias", "Unexpected Error")
    End Function
    ''' <summary>
    ''' Returns the latest LastUpdateDate stored in tbPDFAlias.
    ''' </summary>
    Public Function getMaxCount_PDFAlias() As Date
        On Error GoTo ErrorHandler
        Dim l_str_SQL As String

        l_str_SQL = "SELECT max(LastUpdateDate) FROM tbPDFAlias"
        Select Case DATABASE_NAME
            Case enm_AdminConfig_OLEDB
                ' MAX returns NULL for an empty table or an all-null column. That case is reported
                ' as #1/1/1900#, so callers always get a real Date.
                If IsDBNull(OleDb.generalOLEDB.getValue(l_str_SQL)) = True Then
                    getMaxCount_PDFAlias = #1/1/1900#
                Else
                    getMaxCount_PDFAlias = OleDb.generalOLEDB.getValue(l_str_SQL)
                End If
            Case enm_AdminConfig_SQL
                If IsDBNull(SQL.generalSQL.getValue(l_str_SQL)) = True Then
                    getMaxCount_PDFAlias = #1/1/1900#
                Else
                    getMaxCount_PDFAlias = SQL.generalSQL.getValue(l_str_SQL)
                End If
        End Select



        Exit Function
ErrorHandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function
    ''' <summary>
    ''' Despite its name, this reads tbDrawingLibrary_PDF rows together with each parent drawing's
    ''' CategoryIDF and SubCategoryIDF, ordered by DrawingLibraryPDFIDP. The inner join drops PDF
    ''' rows that have no matching drawing. If DATABASE_NAME matches neither case, it returns
    ''' Nothing.
    ''' </summary>
    Public Function getAllPDFAlias_LiveUpdate() As DataSet
        On Error GoTo ErrorHandler
        Dim l_str_SQL As String
        l_str_SQL = "SELECT tbDrawingLibrary_PDF.DrawingLibraryPDFIDP, tbDrawingLibrary_PDF.DrawingLibraryIDF, tbDrawingLibrary_PDF.PDFFileName, tbDrawingLibrary_PDF.PageNumber, tbDrawingLibrary_PDF.BookMark, tbDrawingLibrary.CategoryIDF, tbDrawingLibrary.SubCategoryIDF FROM tbDrawingLibrary INNER JOIN tbDrawingLibrary_PDF ON tbDrawingLibrary.DrawingIDP = tbDrawingLibrary_PDF.DrawingLibraryIDF order by DrawingLibraryPDFIDP"

        Select Case DATABASE_NAME
            Case enm_AdminConfig_OLEDB
                getAllPDFAlias_LiveUpdate = OleDb.generalOLEDB.FetchData(l_str_SQL)

            Case enm_AdminConfig_SQL

                getAllPDFAlias_LiveUpdate = SQL.generalSQL.FetchData(l_str_SQL)

            Case Else
                getAllPDFAlias_LiveUpdate = Nothing
        End Select


        Exit Function
ErrorHandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function
    ''' <summary>
    ''' Lists the PDF files linked to drawings, with each file's alias, size and date taken from
    ''' tbPDFAlias. A category ID above 0 limits the list to that category, for example "WHERE
    ''' tbDrawingLibrary.CategoryIDF=3". An ID of 0 or less returns every category. Both joins are
    ''' inner joins, so a file appears only if it is linked to a drawing and also has a tbPDFAlias
    ''' row with the same name.
    ''' </summary>
    Public Function getAllPDFAlias_CategoryWise(ByVal a_lng_CategoryID As Long) As DataSet
        Dim l_str_SQL As String
        If a_lng_CategoryID > 0 Then
            ' DISTINCT applies to the whole selected row, not just to the file name in
            ' parentheses. A file appears once for each distinct alias, size and date combination.
            l_str_SQL = "SELECT DISTINCT (tbDrawingLibrary_PDF.PDFFileName) AS FileName, tbPDFAlias.AliasName as Alias, tbPDFAlias.FileSize as filesize, tbPDFAlias.FileDate as FileDate FROM (tbDrawingLibrary INNER JOIN tbDrawingLibrary_PDF ON tbDrawingLibrary.DrawingIDP = tbDrawingLibrary_PDF.DrawingLibraryIDF) INNER JOIN tbPDFAlias ON tbDrawingLibrary_PDF.PDFFileName = tbPDFAlias.PDFFileName WHERE tbDrawingLibrary.CategoryIDF=" & a_lng_CategoryID
        Else
            l_str_SQL = "SELECT DISTINCT (tbDrawingLibrary_PDF.PDFFileName) AS FileName, tbPDFAlias.AliasName as Alias, tbPDFAlias.FileSize as filesize, tbPDFAlias.FileDate as FileDate FROM (tbDrawingLibrary INNER JOIN tbDrawingLibrary_PDF ON tbDrawingLibrary.DrawingIDP = tbDrawingLibrary_PDF.DrawingLibraryIDF) INNER JOIN tbPDFAlias ON tbDrawingLibrary_PDF.PDFFileName = tbPDFAlias.PDFFileName"
        End If

        Try

            Select Case DATABASE_NAME
                Case enm_AdminConfig_OLEDB
                    getAllPDFAlias_CategoryWise = OleDb.generalOLEDB.FetchData(l_str_SQL)

                Case enm_AdminConfig_SQL
                    getAllPDFAlias_CategoryWise = SQL.generalSQL.FetchData(l_str_SQL)

                Case Else
                    getAllPDFAlias_CategoryWise = Nothing


            End Select


        Catch ex As Exception
            ' Any fetch failure is replaced by a generic exception, and the original exception is
            ' not attached.
            Throw (New System.Exception("Can not fetch data"))
        End Try
    End Function
    ''' <summary>
    ''' Builds a SELECT from a raw field list and an optional raw condition. For example,
    ''' ("AliasName, FileSize", "Deleted = 0") gives "SELECT AliasName, FileSize FROM tbPDFAlias
    ''' Where Deleted = 0". A blank or all-space condition adds no WHERE clause, so every row is
    ''' returned.
    ''' </summary>
    Public Function getAlldotbPDFAlias(Optional ByVal a_str_FieldList As String = "*", Optional ByVal a_str_Condition As String = "") As DataSet
        Dim l_str_SQL As String

        l_str_SQL = "SELECT " & a_str_FieldList & " FROM tbPDFAlias"
        If Trim(a_str_Condition) <> "" Then l_str_SQL = l_str_SQL & " Where " & a_str_Condition

        Try

            Select Case DATABASE_NAME
                Case enm_AdminConfig_OLEDB
                    getAlldotbPDFAlias = OleDb.generalOLEDB.FetchData(l_str_SQL)

                Case enm_AdminConfig_SQL
                    getAlldotbPDFAlias = SQL.generalSQL.FetchData(l_str_SQL)

                Case Else
                    getAlldotbPDFAlias = Nothing


            End Select


        Catch ex As Exception
            Throw (New System.Exception("Can not fetch data"))
        End Try


    End Function
    ''' <summary>
    ''' Called by adddotbPDFAlias before each insert.
    ''' </summary>
    Public Sub InsertValidations(ByVal a_obj_dotbPDFAlias As dotbPDFAlias)
        Dim l_bol_Exists As Boolean
        Dim l_str_SQL As String
        If a_obj_dotbPDFAlias Is Nothing Then
        End If

        With a_obj_dotbPDFAlias
            If .PDFAliasIDP = 0 Then
            End If
            If Trim(.PDFFileName) = vbNullString Then
            Else
                If IsNumeric(.PDFFileName) = True Then
                End If
            End If
            If Trim(.AliasName) = vbNullString Then
            Else
                If IsNumeric(.AliasName) = True Then
                End If
            End If

            ' Single quotes in the alias are doubled so the name can sit inside the quoted
            ' literal. For example, Pump's becomes 'Pump''s'. The query then looks for any
            ' existing row with the same alias.
            l_str_SQL = "Select PDFAliasIDP from tbPDFAlias Where AliasName = '" & Replace(.AliasName, "'", "''") & "'"
            Select Case DATABASE_NAME
                Case enm_AdminConfig_OLEDB
                    l_bol_Exists = OleDb.generalOLEDB.IsRecordExist(l_str_SQL)
                    If l_bol_Exists = True Then
                    End If

                Case enm_AdminConfig_SQL
                    l_bol_Exists = SQL.generalSQL.IsRecordExist(l_str_SQL)
                    If l_bol_Exists = True Then
                    End If

            End Select


        End With
    End Sub
    ''' <summary>
    ''' Called by editddotbPDFAlias before each update.
    ''' </summary>
    Public Sub EditValidations(ByVal a_obj_dotbPDFAlias As dotbPDFAlias)
        Dim l_bol_Exists As Boolean
        Dim l_str_SQL As String
        If a_obj_dotbPDFAlias Is Nothing Then
        End If

        With a_obj_dotbPDFAlias
            If .PDFAliasIDP = 0 Then
            Else
                ' Looks for a stored row with this key. This check runs only for a non-zero ID.
                l_str_SQL = "Select PDFAliasIDP from tbPDFAlias Where PDFAliasIDP = " & .PDFAliasIDP
                Select Case DATABASE_NAME
                    Case enm_AdminConfig_OLEDB
                        l_bol_Exists = OleDb.generalOLEDB.IsRecordExist(l_str_SQL)
                        If l_bol_Exists = False Then
                        End If

                    Case enm_AdminConfig_SQL
                        l_bol_Exists = SQL.generalSQL.IsRecordExist(l_str_SQL)
                        If l_bol_Exists = False Then
                        End If
                End Select

            End If
            If Trim(.PDFFileName) = vbNullString Then
            Else
                If IsNumeric(.PDFFileName) = True Then
                End If
            End If
            If Trim(.AliasName) = vbNullString Then
            Else
                If IsNumeric(.AliasName) = True Then
                End If
            End If

            ' Looks for a different row that already uses this alias by leaving out the record's
            ' own key. For example, alias Valve with ID 5 gives "AliasName = 'Valve' AND
            ' PDFAliasIDP <>  5".
            l_str_SQL = "Select PDFAliasIDP from tbPDFAlias Where AliasName = '" & Replace(.AliasName, "'", "''") & "' AND PDFAliasIDP <>  " & .PDFAliasIDP
            Select Case DATABASE_NAME
                Case enm_AdminConfig_OLEDB
                    l_bol_Exists = OleDb.generalOLEDB.IsRecordExist(l_str_SQL)
                    If l_bol_Exists = True Then
                    End If

                Case enm_AdminConfig_SQL
                    l_bol_Exists = SQL.generalSQL.IsRecordExist(l_str_SQL)
                    If l_bol_Exists = True Then
                    End If

            End Select
        End With
    End Sub
    Public Sub DeleteValidations(ByVal a_obj_dotbPDFAlias As dotbPDFAlias)

    End Sub
End Class
