''' <summary>
''' Reads and writes rows of tbDrawingLibrary_PDF, each tying a PDF file name, page number, bookmark
''' and folder to a drawing library record, on whichever backend DATABASE_NAME selects: an OleDb
''' database or a SQL Server database through SqlClient. Each data access method branches on
''' DATABASE_NAME and goes through the shared OleDb.generalOLEDB or SQL.generalSQL helpers, and the
''' write commands bind to that helper's connection and current transaction. Add and edit validate
''' the object, then begin a transaction, execute, and commit; their handlers roll back when a
''' transaction id was obtained and raise the error again. For live updates, getMaxCount_DrawingPDF
''' and getAllPDFList_LiveUpdate read what changed, and addLiveUpdateDrawingPDF replays a received
''' dataset by deleting, editing or adding rows through the single-row methods inside one outer
''' transaction.
''' </summary>
Public Class dotbDrawingLibrary_PDFmanager

    ''' <summary>
    ''' Inserts one row from the object and returns that same object. On the OleDb path no key is
    ''' generated, so the caller must set a non-zero DrawingLibraryPDFIDP or InsertValidations
    ''' rejects it. On failure the local object reference and the result are set to Nothing and the
    ''' error is raised again with source "tbDrawingLibrary_PDF".
    ''' </summary>
    Function adddotbDrawingLibrary_PDF(ByVal a_obj_dotbDrawingLibrary_PDF As dotbDrawingLibrary_PDF) As dotbDrawingLibrary_PDF
        On Error GoTo Err_Handler

        Dim l_lng_PdfID As Long
        Dim l_str_Insert As String
        Dim l_cmd_OLEDBCommand As System.Data.OleDb.OleDbCommand
        Dim l_cmd_SQLCommand As SqlClient.SqlCommand
        Dim l_lng_Transaction As Long

        Select Case DATABASE_NAME

            Case DATABASENAME.mdbUserDatabase

            Case DATABASENAME.sqlUserDatabase
                'generating the primary key
                l_lng_PdfID = SQL.generalSQL.getNextKey("tbDrawingLibrary_PDF")
                ' On SQL Server the generated key replaces whatever key the caller set, including
                ' one copied from a live update row.
                a_obj_dotbDrawingLibrary_PDF.DrawingLibraryPDFIDP = l_lng_PdfID

        End Select

        ' Validation runs after key generation, so the ID check sees the generated key on SQL
        ' Server. It also runs before BeginTransaction, so an error raised while validating leaves
        ' l_lng_Transaction at 0 and the handler skips the rollback.
        Call InsertValidations(a_obj_dotbDrawingLibrary_PDF)

        With a_obj_dotbDrawingLibrary_PDF
            Select Case DATABASE_NAME

                Case DATABASENAME.mdbUserDatabase
                    l_str_Insert = "Insert into tbDrawingLibrary_PDF ([DrawingLibraryPDFIDP], [DrawingLibraryIDF], [PDFFileName], [PageNumber], [BookMark], [Folder], [LastUpdateDate]) Values (@DrawingLibraryPDFIDP, @DrawingLibraryIDF, @PDFFileName, @PageNumber, @BookMark, @Folder, @LastUpdateDate)"
                    l_lng_Transaction = OleDb.generalOLEDB.BeginTransaction
                    ' The command takes the helper's connection and its m_trn_Transaction field as
                    ' they stand after BeginTransaction, so it has to stay below that call.
                    l_cmd_OLEDBCommand = New System.Data.OleDb.OleDbCommand(l_str_Insert, OleDb.generalOLEDB.m_cn_OLEDBConnection, OleDb.generalOLEDB.m_trn_Transaction)

                    ' OleDb binds parameters by the order they are added, not by name, so this
                    ' order must match the placeholder order in the insert text.
                    l_cmd_OLEDBCommand.Parameters.AddWithValue("@DrawingLibraryPDFIDP", .DrawingLibraryPDFIDP)
                    l_cmd_OLEDBCommand.Parameters.AddWithValue("@DrawingLibraryIDF", .DrawingLibraryIDF)
                    ' Appending "" turns a Nothing string into an empty string, so these text
                    ' columns receive "" rather than no value.
                    l_cmd_OLEDBCommand.Parameters.AddWithValue("@PDFFileName", .PDFFileName & "")
                    l_cmd_OLEDBCommand.Parameters.AddWithValue("@PageNumber", .PageNumber)
                    l_cmd_OLEDBCommand.Parameters.AddWithValue("@BookMark", .BookMark & "")
                    l_cmd_OLEDBCommand.Parameters.AddWithValue("@Folder", .Folder & "")
                    ' LastUpdateDate gets an explicit date type instead of AddWithValue, so the
                    ' provider sends it as a date.
                    l_cmd_OLEDBCommand.Parameters.Add("@LastUpdateDate", System.Data.OleDb.OleDbType.Date).Value = .LastUpdateDate
                    l_cmd_OLEDBCommand.ExecuteNonQuery()
                    OleDb.generalOLEDB.CommitTransaction(l_lng_Transaction)

                Case DATABASENAME.sqlUserDatabase
                    l_str_Insert = "Insert into tbDrawingLibrary_PDF ([DrawingLibraryPDFIDP], [DrawingLibraryIDF], [PDFFileName], [PageNumber], [BookMark], [Folder], [LastUpdateDate]) Values (@DrawingLibraryPDFIDP, @DrawingLibraryIDF, @PDFFileName, @PageNumber, @BookMark, @Folder, @LastUpdateDate)"
                    l_lng_Transaction = SQL.generalSQL.BeginTransaction
                    l_cmd_SQLCommand = New SqlClient.SqlCommand(l_str_Insert, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)
                    ' SqlClient binds by name; the same seven values go in as on the OleDb path.
                    l_cmd_SQLCommand.Parameters.AddWithValue("@DrawingLibraryPDFIDP", .DrawingLibraryPDFIDP)
                    l_cmd_SQLCommand.Parameters.AddWithValue("@DrawingLibraryIDF", .DrawingLibraryIDF)
                    l_cmd_SQLCommand.Parameters.AddWithValue("@PDFFileName", .PDFFileName & "")
                    l_cmd_SQLCommand.Parameters.AddWithValue("@PageNumber", .PageNumber)
                    l_cmd_SQLCommand.Parameters.AddWithValue("@BookMark", .BookMark & "")
                    l_cmd_SQLCommand.Parameters.AddWithValue("@Folder", .Folder & "")
                    l_cmd_SQLCommand.Parameters.Add("@LastUpdateDate", SqlDbType.DateTime).Value = .LastUpdateDate
                    l_cmd_SQLCommand.ExecuteNonQuery()
                    SQL.generalSQL.CommitTransaction(l_lng_Transaction)

            End Select
        End With
        ' The caller's own object comes back, now carrying the key used for the insert.
        adddotbDrawingLibrary_PDF = a_obj_dotbDrawingLibrary_PDF

        Exit Function
Err_Handler: '

        'Roll back all the change
        Select Case DATABASE_NAME

            Case DATABASENAME.mdbUserDatabase
                ' The transaction id stays 0 until BeginTransaction returns, so a failure during
                ' key generation or validation skips the rollback.
                If l_lng_Transaction > 0 Then
                    Call OleDb.generalOLEDB.RollBackTransaction(l_lng_Transaction)
                End If
            Case DATABASENAME.sqlUserDatabase
                If l_lng_Transaction > 0 Then
                    Call SQL.generalSQL.RollBackTransaction(l_lng_Transaction)
                End If
        End Select
        a_obj_dotbDrawingLibrary_PDF = Nothing
        adddotbDrawingLibrary_PDF = Nothing
        Err.Raise(Err.Number, "tbDrawingLibrary_PDF", Err.Description)
    End Function

    ''' <summary>
    ''' Overwrites every column of the row whose key matches the object's DrawingLibraryPDFIDP and
    ''' returns True after the commit. EditValidations first requires a non-zero key that already
    ''' exists in the table. A failure rolls back the transaction if one was begun and raises the
    ''' error again rather than returning False.
    ''' </summary>
    Function editddotbDrawingLibrary_PDF(ByVal a_obj_dotbDrawingLibrary_PDF As dotbDrawingLibrary_PDF) As Boolean
        On Error GoTo Err_Handler

        Dim l_str_Update As String
        Dim l_lng_Transaction As Long
        Dim l_cmd_OLEDBCommand As System.Data.OleDb.OleDbCommand
        Dim l_cmd_SQLCommand As SqlClient.SqlCommand

        Call EditValidations(a_obj_dotbDrawingLibrary_PDF)

        With a_obj_dotbDrawingLibrary_PDF
            Select Case DATABASE_NAME

                Case DATABASENAME.mdbUserDatabase
                    ' The key appears in the Set list as well as the WHERE clause, where the Set
                    ' assigns it the value it already has. The WHERE value is concatenated into
                    ' the text, not bound, so the seven parameters below line up in order with the
                    ' seven placeholders, as OleDb requires.
                    l_str_Update = "Update tbDrawingLibrary_PDF Set " & "[DrawingLibraryPDFIDP]= @DrawingLibraryPDFIDP," & " [DrawingLibraryIDF]= @DrawingLibraryIDF," & " [PDFFileName]= @PDFFileName," & " [PageNumber]= @PageNumber," & " [BookMark]= @BookMark," & " [Folder]= @Folder," & " [LastUpdateDate]=@LastUpdateDate" & " Where DrawingLibraryPDFIDP = " & .DrawingLibraryPDFIDP

                    l_lng_Transaction = OleDb.generalOLEDB.BeginTransaction
                    l_cmd_OLEDBCommand = New System.Data.OleDb.OleDbCommand(l_str_Update, OleDb.generalOLEDB.m_cn_OLEDBConnection, OleDb.generalOLEDB.m_trn_Transaction)
                    l_cmd_OLEDBCommand.Parameters.AddWithValue("@DrawingLibraryPDFIDP", .DrawingLibraryPDFIDP)
                    l_cmd_OLEDBCommand.Parameters.AddWithValue("@DrawingLibraryIDF", .DrawingLibraryIDF)
                    l_cmd_OLEDBCommand.Parameters.AddWithValue("@PDFFileName", .PDFFileName & "")
                    l_cmd_OLEDBCommand.Parameters.AddWithValue("@PageNumber", .PageNumber)
                    l_cmd_OLEDBCommand.Parameters.AddWithValue("@BookMark", .BookMark & "")
                    l_cmd_OLEDBCommand.Parameters.AddWithValue("@Folder", .Folder & "")
                    l_cmd_OLEDBCommand.Parameters.Add("@LastUpdateDate", System.Data.OleDb.OleDbType.Date).Value = .LastUpdateDate
                    l_cmd_OLEDBCommand.ExecuteNonQuery()
                    OleDb.generalOLEDB.CommitTransaction(l_lng_Transaction)
                    ' This is set only after the commit, so True means the update was committed.
                    editddotbDrawingLibrary_PDF = True


                Case DATABASENAME.sqlUserDatabase
                    l_str_Update = "Update tbDrawingLibrary_PDF Set " & "[DrawingLibraryPDFIDP]= @DrawingLibraryPDFIDP," & " [DrawingLibraryIDF]= @DrawingLibraryIDF," & " [PDFFileName]= @PDFFileName," & " [PageNumber]= @PageNumber," & " [BookMark]= @BookMark," & " [Folder]= @Folder," & " [LastUpdateDate]=@LastUpdateDate" & " Where DrawingLibraryPDFIDP = " & .DrawingLibraryPDFIDP

                    ' The SQL Server branch follows the same steps as the OleDb one: begin, bind
                    ' the seven values by name, execute, commit.
                    l_lng_Transaction = SQL.generalSQL.BeginTransaction
                    l_cmd_SQLCommand = New SqlClient.SqlCommand(l_str_Update, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)
                    l_cmd_SQLCommand.Parameters.AddWithValue("@DrawingLibraryPDFIDP", .DrawingLibraryPDFIDP)
                    l_cmd_SQLCommand.Parameters.AddWithValue("@DrawingLibraryIDF", .DrawingLibraryIDF)
                    l_cmd_SQLCommand.Parameters.AddWithValue("@PDFFileName", .PDFFileName & "")
                    l_cmd_SQLCommand.Parameters.AddWithValue("@PageNumber", .PageNumber)
                    l_cmd_SQLCommand.Parameters.AddWithValue("@BookMark", .BookMark & "")
                    l_cmd_SQLCommand.Parameters.AddWithValue("@Folder", .Folder & "")
                    l_cmd_SQLCommand.Parameters.Add("@LastUpdateDate", SqlDbType.DateTime).Value = .LastUpdateDate
                    l_cmd_SQLCommand.ExecuteNonQuery()
                    SQL.generalSQL.CommitTransaction(l_lng_Transaction)
                    editddotbDrawingLibrary_PDF = True

            End Select
        End With

        Exit Function
Err_Handler: '

        'Roll back all the change
        Select Case DATABASE_NAME

            Case DATABASENAME.mdbUserDatabase
                ' Only a transaction id above 0 is rolled back, so a failure in EditValidations,
                ' before any transaction, just re-raises.
                If l_lng_Transaction > 0 Then
                    Call OleDb.generalOLEDB.RollBackTransaction(l_lng_Transaction)
                End If

            Case DATABASENAME.sqlUserDatabase
                If l_lng_Transaction > 0 Then
                    Call SQL.generalSQL.RollBackTransaction(l_lng_Transaction)
                End If
        End Select
        a_obj_dotbDrawingLibrary_PDF = Nothing
        Err.Raise(Err.Number, "tbDrawingLibrary_PDF", Err.Description)
    End Function


    ''' <summary>
    ''' Deletes the row with the given key inside its own transaction. A key that matches no row
    ''' still returns True, because ExecuteNonQuery raises no error when zero rows are affected.
    ''' </summary>
    Function deletedotbDrawingLibrary_PDF(a_lng_DrawingLibraryPDFIDP As Integer) As Boolean
        On Error GoTo Err_Handler

        Dim l_str_Delete As String = "Delete from tbDrawingLibrary_PDF Where DrawingLibraryPDFIDP = @DrawingLibraryPDFIDP"
        Dim l_lng_Transaction As Long
        Dim l_cmd_OLEDBCommand As System.Data.OleDb.OleDbCommand
        Dim l_cmd_SQLCommand As SqlClient.SqlCommand

        Select Case DATABASE_NAME
            Case DATABASENAME.mdbUserDatabase
                l_lng_Transaction = OleDb.generalOLEDB.BeginTransaction
                l_cmd_OLEDBCommand = New System.Data.OleDb.OleDbCommand(l_str_Delete, OleDb.generalOLEDB.m_cn_OLEDBConnection, OleDb.generalOLEDB.m_trn_Transaction)
                l_cmd_OLEDBCommand.Parameters.AddWithValue("@DrawingLibraryPDFIDP", a_lng_DrawingLibraryPDFIDP)
                l_cmd_OLEDBCommand.ExecuteNonQuery()
                OleDb.generalOLEDB.CommitTransaction(l_lng_Transaction)
            Case DATABASENAME.sqlUserDatabase
                l_lng_Transaction = SQL.generalSQL.BeginTransaction
                l_cmd_SQLCommand = New SqlClient.SqlCommand(l_str_Delete, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)
                l_cmd_SQLCommand.Parameters.AddWithValue("@DrawingLibraryPDFIDP", a_lng_DrawingLibraryPDFIDP)
                l_cmd_SQLCommand.ExecuteNonQuery()
                SQL.generalSQL.CommitTransaction(l_lng_Transaction)
        End Select
        ' Return leaves before the handler label, so the handler runs only when an error jumps to
        ' it.
        Return True
Err_Handler:
        Select Case DATABASE_NAME
            Case DATABASENAME.mdbUserDatabase
                If l_lng_Transaction > 0 Then Call OleDb.generalOLEDB.RollBackTransaction(l_lng_Transaction)
            Case DATABASENAME.sqlUserDatabase
                If l_lng_Transaction > 0 Then Call SQL.generalSQL.RollBackTransaction(l_lng_Transaction)
        End Select
        ' The result is set to False, but Err.Raise below still passes the error to the caller.
        deletedotbDrawingLibrary_PDF = False
        Err.Raise(Err.Number, "tbDrawingLibrary_PDF", Err.Description)
    End Function

    'This function allocate memory for the object.
    Function getNewdotbDrawingLibrary_PDF() As dotbDrawingLibrary_PDF
        ' Hands callers an empty object to fill before adddotbDrawingLibrary_PDF, as
        ' addLiveUpdateDrawingPDF does.
        getNewdotbDrawingLibrary_PDF = New dotbDrawingLibrary_PDF
    End Function

    ''' <summary>
    ''' Loads one row by key into a new object, or returns Nothing. A key of zero or less returns
    ''' Nothing without querying, and a key with no matching row also returns Nothing. Only the
    ''' first row of the result is read.
    ''' </summary>
    Function getdotbDrawingLibrary_PDF(a_lng_DrawingLibraryPDFIDP As Integer) As dotbDrawingLibrary_PDF
        On Error GoTo Err_Handler

        'function's variables
        Dim l_dts_PDF As DataSet
        Dim l_str_Select As String


        l_dts_PDF = Nothing

        ' Leaving here returns the function's default value, Nothing, since no result has been
        ' assigned.
        If a_lng_DrawingLibraryPDFIDP <= 0 Then
            Exit Function
        End If

        'select the query
        l_str_Select = "Select * from tbDrawingLibrary_PDF where DrawingLibraryPDFIDP=" & a_lng_DrawingLibraryPDFIDP

        'execute query
        Select Case DATABASE_NAME

            Case DATABASENAME.mdbUserDatabase
                l_dts_PDF = OleDb.generalOLEDB.FetchData(l_str_Select)

            Case DATABASENAME.sqlUserDatabase
                l_dts_PDF = SQL.generalSQL.FetchData(l_str_Select)

        End Select

        'If e.o.f. the return nothing
        If l_dts_PDF.Tables(0).Rows.Count <= 0 Then
            Exit Function
        End If

        'Retrive all data
        getdotbDrawingLibrary_PDF = New dotbDrawingLibrary_PDF

        With getdotbDrawingLibrary_PDF
            ' Numeric columns go through FixNullLong with 0 as the fallback, and text columns get
            ' "" appended so a null reads as an empty string. LastUpdateDate is copied without a
            ' fallback, so that column must hold a date for the load to succeed.
            .DrawingLibraryPDFIDP = FixNullLong(l_dts_PDF.Tables(0).Rows(0).Item("DrawingLibraryPDFIDP"), 0)
            .DrawingLibraryIDF = FixNullLong(l_dts_PDF.Tables(0).Rows(0).Item("DrawingLibraryIDF"), 0)
            .PDFFileName = l_dts_PDF.Tables(0).Rows(0).Item("PDFFileName") & ""
            .PageNumber = FixNullLong(l_dts_PDF.Tables(0).Rows(0).Item("PageNumber"), 0)
            .BookMark = l_dts_PDF.Tables(0).Rows(0).Item("BookMark") & ""
            .Folder = l_dts_PDF.Tables(0).Rows(0).Item("Folder") & ""
            .LastUpdateDate = l_dts_PDF.Tables(0).Rows(0).Item("LastUpdateDate")

        End With

        Exit Function
Err_Handler: '

        Err.Raise(Err.Number, "tbDrawingLibrary_PDF", Err.Description)
    End Function
    ''' <summary>
    ''' Returns the full record for the first row that matches a caller-supplied condition, or
    ''' Nothing when none does. The condition goes into the SQL text unchanged, e.g. "PDFFileName =
    ''' 'a.pdf'" gives "... where PDFFileName = 'a.pdf'", so it must be valid SQL for the active
    ''' backend. Only the key is selected here, and getdotbDrawingLibrary_PDF then reloads that row.
    ''' </summary>
    Function searchdotbDrawingLibrary_PDF(a_str_Condition As String) As dotbDrawingLibrary_PDF
        On Error GoTo Err_Handler

        Dim l_str_Select As String
        Dim l_dts_PDF As DataSet
        Dim l_obj_PDF As dotbDrawingLibrary_PDF

        l_str_Select = "Select DrawingLibraryPDFIDP from tbDrawingLibrary_PDF where " & a_str_Condition

        Select Case DATABASE_NAME

            Case DATABASENAME.mdbUserDatabase
                l_dts_PDF = OleDb.generalOLEDB.FetchData(l_str_Select)

            Case DATABASENAME.sqlUserDatabase
                l_dts_PDF = SQL.generalSQL.FetchData(l_str_Select)

        End Select

        'data found
        If l_dts_PDF.Tables(0).Rows.Count > 0 Then
            ' No ORDER BY is given, so the database decides which row counts as first when several
            ' match.
            l_obj_PDF = getdotbDrawingLibrary_PDF(l_dts_PDF.Tables(0).Rows(0).Item("DrawingLibraryPDFIDP"))
            searchdotbDrawingLibrary_PDF = l_obj_PDF
            Exit Function
        Else
            searchdotbDrawingLibrary_PDF = Nothing
            Exit Function
        End If


        Exit Function
Err_Handler:
        searchdotbDrawingLibrary_PDF = Nothing
        ' The error number is kept, but the original description is replaced with a fixed message.
        Err.Raise(Err.Number, "dotbDrawingLibrary_PDF", "Unexpected Error")
    End Function

    ''' <summary>
    ''' Returns distinct upper-cased PDF file names with the category name of their drawing. The
    ''' RIGHT JOIN keeps drawings whose CategoryIDF matches no category, giving a null CategoryName,
    ''' and the INNER JOIN keeps only drawings with at least one PDF row. Upper-casing merges names
    ''' that differ only in case into one row when they share a category.
    ''' </summary>
    Function getAllPDFLibrary_Download(Optional a_lng_CategoryID As Long = 0, Optional a_lng_SubCategoryID As Long = 0) As DataSet
        On Error GoTo Err_Handler

        Dim l_str_Select As String

        ' SQL Server names the upper-case function UPPER and Access names it UCASE, so the choice
        ' follows DATABASE_NAME.
        l_str_Select = "SELECT DISTINCT (" & If(DATABASE_NAME = DATABASENAME.sqlUserDatabase, "UPPER", "UCASE") & "(tbDrawingLibrary_PDF.PDFFileName)) , tbCategory.CategoryName " _
                     & "FROM (tbCategory RIGHT JOIN tbDrawingLibrary ON tbCategory.CategoryIDP = tbDrawingLibrary.CategoryIDF) INNER JOIN tbDrawingLibrary_PDF ON tbDrawingLibrary.DrawingIDP = tbDrawingLibrary_PDF.DrawingLibraryIDF"

        ' Only positive IDs filter. (5, 3) filters on both IDs, (5, 0) on category 5 alone, and
        ' (0, 3) adds no filter, because a sub-category without a category is ignored.
        If a_lng_CategoryID > 0 And a_lng_SubCategoryID > 0 Then

            l_str_Select = l_str_Select & " where tbDrawingLibrary.CategoryIDF=" & a_lng_CategoryID & " AND tbDrawingLibrary.SubCategoryIDF=" & a_lng_SubCategoryID

        Else

            If a_lng_CategoryID > 0 Then
                l_str_Select = l_str_Select & " where tbDrawingLibrary.CategoryIDF=" & a_lng_CategoryID
            End If
        End If

        Select Case DATABASE_NAME

            Case DATABASENAME.mdbUserDatabase
                getAllPDFLibrary_Download = OleDb.generalOLEDB.FetchData(l_str_Select)

            Case DATABASENAME.sqlUserDatabase
                getAllPDFLibrary_Download = SQL.generalSQL.FetchData(l_str_Select)

        End Select

        Exit Function
Err_Handler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function

    ''' <summary>
    ''' Returns a dataset of the given columns, with an optional raw WHERE condition; both strings
    ''' go into the SQL text unchanged. A condition that is empty or only spaces adds no WHERE
    ''' clause. For example, ("PDFFileName", "PageNumber &gt; 2") gives "SELECT PDFFileName FROM
    ''' tbDrawingLibrary_PDF Where PageNumber &gt; 2".
    ''' </summary>
    Function getAlldotbDrawingLibrary_PDF(Optional a_str_FieldList As String = "*", Optional a_str_Condition As String = "") As DataSet

        Dim l_str_Select As String

        l_str_Select = "SELECT " & a_str_FieldList & " FROM tbDrawingLibrary_PDF"

        If Trim(a_str_Condition) <> "" Then
            l_str_Select = l_str_Select & " Where " & a_str_Condition
        End If
        ' Only the fetch is inside the Try; building the string above cannot reach the Catch.
        Try

            Select Case DATABASE_NAME

                Case DATABASENAME.mdbUserDatabase
                    getAlldotbDrawingLibrary_PDF = OleDb.generalOLEDB.FetchData(l_str_Select)
                Case DATABASENAME.sqlUserDatabase
                    getAlldotbDrawingLibrary_PDF = SQL.generalSQL.FetchData(l_str_Select)
            End Select
        Catch ex As Exception
            ' Any fetch error is replaced by a generic exception, so the caller loses the original
            ' message and exception type.
            Throw New Exception("Can not fetch data")
        End Try
    End Function
    ''' <summary>
    ''' Checks an object before insert: it must be set, have a non-zero key, and have a file name
    ''' that is neither blank nor numeric. Each failed check calls errhandler with its own error
    ''' constant and message.
    ''' </summary>
    Public Sub InsertValidations(ByVal a_obj_dotbDrawingLibrary_PDF As dotbDrawingLibrary_PDF)

        Dim l_str_Action As String
        l_str_Action = ""

        If a_obj_dotbDrawingLibrary_PDF Is Nothing Then errhandler(ErrConst.err_Cate_ObjectNotSet, "", "Object is not set", 0)
        If a_obj_dotbDrawingLibrary_PDF.DrawingLibraryPDFIDP = 0 Then errhandler(ErrConst.err_Cate_NotNewObject, "", "ID not set", 0)

        'AlphaNumaric code start
        If Trim(a_obj_dotbDrawingLibrary_PDF.PDFFileName) = vbNullString Then
            errhandler(ErrConst.err_Cate_NameNullNotAllowed, "", "File name is not proper", 0)
        Else
            ' IsNumeric rejects names such as "123" or "12.5", while "123.pdf" passes because it
            ' is not a number.
            If IsNumeric(a_obj_dotbDrawingLibrary_PDF.PDFFileName) = True Then errhandler(ErrConst.errNotAllowed, "", "File name numbers not allowed", 0)
        End If
        'AlphaNumaric code End

    End Sub

    ''' <summary>
    ''' Runs the same checks as InsertValidations, and also confirms through IsRecordExist on the
    ''' active backend that the key already exists in the table. The existence query runs only for a
    ''' non-zero key.
    ''' </summary>
    Public Sub EditValidations(ByVal a_obj_dotbDrawingLibrary_PDF As dotbDrawingLibrary_PDF)

        Dim l_str_Select As String

        If a_obj_dotbDrawingLibrary_PDF Is Nothing Then errhandler(ErrConst.err_Cate_ObjectNotSet, "", "Object is not set", 0)
        If a_obj_dotbDrawingLibrary_PDF.DrawingLibraryPDFIDP = 0 Then
            errhandler(ErrConst.err_Cate_NotNewObject, "", "ID not set", 0)
        Else
            l_str_Select = "Select DrawingLibraryPDFIDP from tbDrawingLibrary_PDF Where DrawingLibraryPDFIDP = " & a_obj_dotbDrawingLibrary_PDF.DrawingLibraryPDFIDP
            Select Case DATABASE_NAME
                Case DATABASENAME.mdbUserDatabase
                    If Not OleDb.generalOLEDB.IsRecordExist(l_str_Select) Then errhandler(ErrConst.err_Cate_NotExistingObject, "", "Object not found", 0)

                Case DATABASENAME.sqlUserDatabase
                    If Not SQL.generalSQL.IsRecordExist(l_str_Select) Then errhandler(ErrConst.err_Cate_NotExistingObject, "", "Object not found", 0)
            End Select
        End If

        'AlphaNumaric code start
        If Trim(a_obj_dotbDrawingLibrary_PDF.PDFFileName) = vbNullString Then
            errhandler(ErrConst.err_Cate_NameNullNotAllowed, "", "File name is not proper", 0)
        Else
            If IsNumeric(a_obj_dotbDrawingLibrary_PDF.PDFFileName) = True Then errhandler(ErrConst.errNotAllowed, "", "File name numbers not allowed", 0)
        End If
        'AlphaNumaric code End

    End Sub


    '* Description:This Function will return the last updated Date from the table tbDrawingLibrary_PDF while doing the live update
    '               for the every 5 mins interval chechking
    '* Parameter:
    '* Returns   : Maximum Count from the table(Date from the field LastUpdateDate)
    Function getMaxCount_DrawingPDF() As Date
        On Error GoTo Err_Handler

        Dim l_str_Select As String

        l_str_Select = "SELECT MAX(LastUpdateDate) FROM tbDrawingLibrary_PDF"

        Select Case DATABASE_NAME

            Case DATABASENAME.mdbUserDatabase
                ' An empty table makes MAX return a null, which is replaced by the fixed early
                ' date literal, so the caller gets a date it can compare against. When the value
                ' is not null, getValue runs the query a second time to read it.
                If IsDBNull(OleDb.generalOLEDB.getValue(l_str_Select)) = True Then
                    getMaxCount_DrawingPDF = #1/1/1900 00:00:00#
                Else
                    getMaxCount_DrawingPDF = OleDb.generalOLEDB.getValue(l_str_Select)
                End If
            Case DATABASENAME.sqlUserDatabase
                If IsDBNull(SQL.generalSQL.getValue(l_str_Select)) = True Then
                    getMaxCount_DrawingPDF = #1/1/1900 00:00:00#
                Else
                    getMaxCount_DrawingPDF = SQL.generalSQL.getValue(l_str_Select)
                End If
        End Select

        Exit Function
Err_Handler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function

    '* Description:This function will get all the Drawing PDF list after the given DrawingLibraryPDFIDP from the table tbDrawingLibrary_PDF
    '               This function will be used in case  of live update
    '* Parameter: Takes the Drawing PDF ID
    '* Returns   : DataSet with all the Items,Files which are greater than a_lng_DrawingPDFID
    Function getAllPDFList_LiveUpdate(ByVal a_lng_DrawingPDFID As Long) As DataSet
        On Error GoTo Err_Handler

        Dim l_str_Select As String

        ' Rows come back in ascending key order with keys above the given one. For example, 40
        ' returns rows 41, 42 and so on, and 0 returns every row with a positive key.
        l_str_Select = "Select * from tbDrawingLibrary_PDF where DrawingLibraryPDFIDP >" & a_lng_DrawingPDFID & " order by DrawingLibraryPDFIDP"

        Select Case DATABASE_NAME

            Case DATABASENAME.mdbUserDatabase
                getAllPDFList_LiveUpdate = OleDb.generalOLEDB.FetchData(l_str_Select)

            Case DATABASENAME.sqlUserDatabase
                getAllPDFList_LiveUpdate = SQL.generalSQL.FetchData(l_str_Select)

        End Select

        Exit Function
Err_Handler:
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Function

    '* Description:This function is used to save the live updates to the database table tbDrawingLibrary_PDF.
    '               This function will be used in case  of live update
    '* Parameter: Takes the Drawing  PDF list
    '* Returns   : Save or update the Drawing PDF database table list with help of getAllPDFList_LiveUpdate() function.
    Sub addLiveUpdateDrawingPDF(ByVal a_dts_DrawingPDFList As DataSet)
        On Error GoTo Err_Handler

        Dim l_lng_loopCounter As Long
        Dim l_obj_DrawingPDF As dotbDrawingLibrary_PDF
        Dim l_lng_Transaction As Long
        Dim l_str_delete As String

        ' Make sure the dataset is not nothing
        If IsNothing(a_dts_DrawingPDFList) = False Then
            ' A Nothing dataset, or one with no rows, returns without beginning a transaction.
            If a_dts_DrawingPDFList.Tables(0).Rows.Count > 0 Then
                If DATABASE_NAME = DATABASENAME.sqlUserDatabase Then
                    ' One transaction wraps the whole batch. The add and edit calls for each row
                    ' also begin and commit transactions through the same helper, so how those
                    ' nest is up to that helper.
                    l_lng_Transaction = SQL.generalSQL.BeginTransaction
                Else
                    l_lng_Transaction = OleDb.generalOLEDB.BeginTransaction
                End If

                For l_lng_loopCounter = 0 To a_dts_DrawingPDFList.Tables(0).Rows.Count - 1
                    ' The dataset must carry a "deleted" column. Rows where it reads as 1 are
                    ' removed by key, and every other row goes to the edit-or-add branch.
                    If FixNullLong(a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("deleted"), 0) = 1 Then  'this means to delete the item from the table
                        l_str_delete = "DELETE FROM tbDrawingLibrary_PDF WHERE tbDrawingLibrary_PDF.DrawingLibraryPDFIDP=" & CLng(a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("DrawingLibraryPDFIDP"))
                        If DATABASE_NAME = DATABASENAME.sqlUserDatabase Then
                            SQL.generalSQL.Execute(l_str_delete)
                        Else
                            OleDb.generalOLEDB.Execute(l_str_delete) 'Execut the query
                        End If
                    Else
                        ' A row is edited when its key already exists locally and added otherwise.
                        ' On SQL Server, adddotbDrawingLibrary_PDF replaces the incoming key with
                        ' one from getNextKey, while the OleDb path keeps the incoming key.
                        l_obj_DrawingPDF = getdotbDrawingLibrary_PDF(a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("DrawingLibraryPDFIDP"))

                        If Not IsNothing(l_obj_DrawingPDF) Then  'This is to check whether the record exist or not
                            'set the item property values from the live update dataset(a_dts_DrawingPDFList)
                            With l_obj_DrawingPDF
                                ' Every field is copied from the incoming row, so the edit
                                ' overwrites the local row completely rather than merging.
                                .BookMark = a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("BookMark") & ""
                                .DrawingLibraryIDF = FixNullLong(a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("DrawingLibraryIDF"), 0)
                                .DrawingLibraryPDFIDP = FixNullLong(a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("DrawingLibraryPDFIDP"), 0)
                                .Folder = a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("Folder") & ""
                                .PageNumber = FixNullLong(a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("PageNumber"), 0)
                                .PDFFileName = a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("PDFFileName") & ""
                                .LastUpdateDate = a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("LastUpdateDate")
                            End With
                            Call editddotbDrawingLibrary_PDF(l_obj_DrawingPDF)
                        Else
                            l_obj_DrawingPDF = getNewdotbDrawingLibrary_PDF()
                            'set the item property values from the live update dataset(a_dts_DrawingPDFList)
                            With l_obj_DrawingPDF
                                .BookMark = a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("BookMark") & ""
                                .DrawingLibraryIDF = FixNullLong(a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("DrawingLibraryIDF"), 0)
                                .DrawingLibraryPDFIDP = FixNullLong(a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("DrawingLibraryPDFIDP"), 0)
                                .Folder = a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("Folder") & ""
                                .PageNumber = FixNullLong(a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("PageNumber"), 0)
                                .PDFFileName = a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("PDFFileName") & ""
                                .LastUpdateDate = a_dts_DrawingPDFList.Tables(0).Rows(l_lng_loopCounter).Item("LastUpdateDate")
                            End With
                            Call adddotbDrawingLibrary_PDF(l_obj_DrawingPDF)
                        End If

                    End If

                Next l_lng_loopCounter

                ' The commit runs only after every row succeeds. Any failure jumps to the handler,
                ' which rolls back the outer transaction and raises the error again.
                If DATABASE_NAME = DATABASENAME.sqlUserDatabase Then
                    SQL.generalSQL.CommitTransaction(l_lng_Transaction)
                Else
                    OleDb.generalOLEDB.CommitTransaction(l_lng_Transaction)
                End If
            End If
        End If

        Exit Sub
Err_Handler:
        Select Case DATABASE_NAME

            Case DATABASENAME.mdbUserDatabase
                If l_lng_Transaction > 0 Then
                    OleDb.generalOLEDB.RollBackTransaction(l_lng_Transaction)
                End If

            Case DATABASENAME.sqlUserDatabase
                If l_lng_Transaction > 0 Then
                    SQL.generalSQL.RollBackTransaction(l_lng_Transaction)
                End If

        End Select

        Err.Raise(Err.Number, "doSubcategory: addLiveUpdateSubCategory", Err.Description)
    End Sub
End Class
