''' <summary>
''' Keeps the tbSubCategory table in step with subcategory objects and with incoming DataSets,
''' running every statement against either an Access (OleDb) or a SQL Server connection chosen by
''' DATABASE_NAME. Single-row writes go through adddoSubCategory and editdoSubCategory, which first
''' run insertValidations or editValidations and then execute a parameterised statement inside a
''' transaction from generalOLEDB or generalSQL, rolling back and re-raising on error.
''' addLiveUpdateSubCategory walks a DataSet of rows. It removes drawing data and soft-deletes
''' subcategories flagged as deleted, and sends every other row to edit or add depending on whether
''' getdoSubCategory finds its ID. The read methods build SELECT text, fetch a DataSet through the
''' same two modules, and map rows to doSubCategory objects, while getAllSubcategory_LiveUpdate and
''' getMaxCount_SubCategory expose the ID and LastUpdateDate high-water marks of the table.
''' </summary>
Public Class doSubCategoryManager
    ''' <summary>
    ''' Name, NAME_ASC and Name_Order_ASC all carry the value 2, so they are aliases of ByName and
    ''' CreateOrderString cannot tell them apart; because several names share 2, turning that value
    ''' back into text may yield any of the aliases rather than "ByName".
    ''' </summary>
    Public Enum EnumdoSubCategoryOrder
        NotOrdered = 1
        ByName = 2
        ByIDP = 3
        Name = 2
        NAME_ASC = 2
        Name_Order_ASC = 2
    End Enum
    Public OrderInfo As EnumdoSubCategoryOrder = EnumdoSubCategoryOrder.NotOrdered

    ''' <summary>
    ''' Applies a batch of subcategory rows read from Tables(0) of the DataSet. Each row either
    ''' removes its drawings and soft-deletes the subcategory, or is written over an existing
    ''' record, or is inserted with the ID it carries. The begin and commit calls bracket the whole
    ''' loop, and any error rolls back through the handle and re-raises to the caller.
    ''' </summary>
    Public Sub addLiveUpdateSubCategory(ByVal a_dts_SubCategoryList As DataSet)
        On Error GoTo h
        Dim l_lng_index As Long
        Dim l_lng_trans As Long
        Dim l_str_Query As String
        Dim l_obj_SubCat As doSubCategory
        Dim l_bol_usesql As Boolean = False
        ' Only the SQLSERVERDB value switches to SqlClient; ACCESSDB and any other DATABASE_NAME
        ' value leave l_bol_usesql False, so the OleDb module is used.
        Select Case DATABASE_NAME
            Case general.DATABASENAME.ACCESSDB
                l_bol_usesql = False
            Case general.DATABASENAME.SQLSERVERDB
                l_bol_usesql = True
        End Select
        ' An empty first table skips everything, including opening a transaction, so the method
        ' returns without touching the database.
        If (a_dts_SubCategoryList.Tables(0).Rows.Count > 0) Then
            If l_bol_usesql Then
                ' The handle returned here is the one later passed to CommitTransaction or
                ' RollBackTransaction; l_lng_trans starts at 0, which is how the handler knows
                ' whether a transaction was ever opened.
                l_lng_trans = SQL.generalSQL.BeginTransaction
            Else
                l_lng_trans = OleDb.generalOLEDB.BeginTransaction
            End If
            For l_lng_index = 0 To a_dts_SubCategoryList.Tables(0).Rows.Count - 1
                ' A null "deleted" value is read as 0, so only rows whose flag is exactly 1 take
                ' the removal path; 0, null or any other number is treated as a live row to edit
                ' or add.
                If FixNullLong(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("deleted"), 0) = 1 Then
                    Dim l_lng_SubCatID As Long = FixNullLong(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("SubCategoryIDP"), 0)
                    ' For Access, a single multi-table DELETE uses LEFT JOINs from
                    ' tbDrawingLibrary, so drawings that have no PDF, no parameters or no language
                    ' descriptions are still removed along with whatever child rows they do have.
                    l_str_Query = "DELETE tbDrawingLibrary.*, tbDrawingParameters.*, tbParameterDescriptionLang.*, tbDrawingLibrary_PDF.*, tbDrawingLibrary.SubCategoryIDF FROM (((tbSubCategory INNER JOIN tbDrawingLibrary ON tbSubCategory.SubCategoryIDP = tbDrawingLibrary.SubCategoryIDF) LEFT JOIN tbDrawingLibrary_PDF ON tbDrawingLibrary.DrawingIDP = tbDrawingLibrary_PDF.DrawingLibraryIDF) LEFT JOIN tbDrawingParameters ON tbDrawingLibrary.DrawingIDP = tbDrawingParameters.DrawingLibraryIDF) LEFT JOIN tbParameterDescriptionLang ON tbDrawingParameters.DrawingParametersIDP = tbParameterDescriptionLang.drawingparameterIDF                     WHERE tbDrawingLibrary.SubCategoryIDF=" & l_lng_SubCatID
                    If l_bol_usesql Then
                        ' The SQL Server batch deletes children before parents: language
                        ' descriptions (reached through tbDrawingParameters), then parameters,
                        ' then PDFs, then the drawings themselves. One @SubCategoryIDP parameter
                        ' is reused by all four statements, and the Access text built just above
                        ' is discarded on this path.
                        l_str_Query = "DELETE FROM tbParameterDescriptionLang WHERE drawingparameterIDF IN (SELECT tbDrawingParameters.DrawingParametersIDP FROM tbDrawingParameters INNER JOIN tbDrawingLibrary ON tbDrawingParameters.DrawingLibraryIDF = tbDrawingLibrary.DrawingIDP WHERE tbDrawingLibrary.SubCategoryIDF=@SubCategoryIDP); " & _
                                      "DELETE FROM tbDrawingParameters WHERE DrawingLibraryIDF IN (SELECT DrawingIDP FROM tbDrawingLibrary WHERE SubCategoryIDF=@SubCategoryIDP); " & _
                                      "DELETE FROM tbDrawingLibrary_PDF WHERE DrawingLibraryIDF IN (SELECT DrawingIDP FROM tbDrawingLibrary WHERE SubCategoryIDF=@SubCategoryIDP); " & _
                                      "DELETE FROM tbDrawingLibrary WHERE SubCategoryIDF=@SubCategoryIDP"
                        Dim l_cmd_Delete As New SqlClient.SqlCommand(l_str_Query, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)
                        l_cmd_Delete.Parameters.AddWithValue("@SubCategoryIDP", l_lng_SubCatID)
                        l_cmd_Delete.ExecuteNonQuery()
                    Else
                        DORNERIO.OleDb.generalOLEDB.Execute(l_str_Query)
                    End If
                    ' The subcategory row itself is not removed: deletedoSubCategory only sets
                    ' Deleted=1 after its drawings are gone, so the ID stays taken and
                    ' getdoSubCategory will still find it.
                    deletedoSubCategory(l_lng_SubCatID)
                Else
                    Debug.Print(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("LastUpdateDate"))
                    ' The raw row value goes straight to getdoSubCategory. A found record means
                    ' edit, Nothing means insert, so the local table keeps the same SubCategoryIDP
                    ' values as the source rows.
                    l_obj_SubCat = getdoSubCategory(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("SubCategoryIDP"))
                    If Not IsNothing(l_obj_SubCat) Then
                        With l_obj_SubCat
                            .PropertyChange = False
                            .CategoryIDF = FixNullLong(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("CategoryIDF"), 0)
                            .Deleted = FixNullLong(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("Deleted"), 0)
                            .Name = a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("Name") & ""
                            .Published = FixNullLong(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("Published"), 0)
                            .Remarks = a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("Remarks") & ""
                            .SubCategoryIDF = FixNullLong(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("SubCategoryIDF"), 0)
                            .SubCategoryIDP = FixNullLong(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("SubCategoryIDP"), 0)
                            ' CDate raises on a null or unparsable LastUpdateDate. Control then
                            ' jumps to the handler, which rolls back through l_lng_trans and
                            ' re-raises, so one bad row stops the rest of the batch.
                            .LastUpdateDate = CDate(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("LastUpdateDate"))
                        End With
                        editdoSubCategory(l_obj_SubCat)
                    Else
                        ' The new object takes its SubCategoryIDP from the row rather than from
                        ' the database; insertValidations rejects it if that value is 0.
                        l_obj_SubCat = getNewdoSubCategory
                        With l_obj_SubCat
                            .CategoryIDF = FixNullLong(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("CategoryIDF"), 0)
                            .Deleted = FixNullLong(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("Deleted"), 0)
                            .Name = a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("Name") & ""
                            .Published = FixNullLong(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("Published"), 0)
                            .Remarks = a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("Remarks") & ""
                            .SubCategoryIDF = FixNullLong(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("SubCategoryIDF"), 0)
                            .SubCategoryIDP = FixNullLong(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("SubCategoryIDP"), 0)
                            .LastUpdateDate = CDate(a_dts_SubCategoryList.Tables(0).Rows(l_lng_index).Item("LastUpdateDate"))
                        End With
                        adddoSubCategory(l_obj_SubCat)
                    End If
                End If

            Next l_lng_index

            ' Commit happens once, after the loop has handled every row, using the handle opened
            ' before the loop.
            If l_bol_usesql Then
                SQL.generalSQL.CommitTransaction(l_lng_trans)
            Else
                OleDb.generalOLEDB.CommitTransaction(l_lng_trans)
            End If
        End If
        Exit Sub
' The handler rolls back only when l_lng_trans is positive, that is, only when BeginTransaction
' had already been reached.
h:
        Select Case DATABASE_NAME
            Case general.DATABASENAME.ACCESSDB
                If l_lng_trans > 0 Then
                    OleDb.generalOLEDB.RollBackTransaction(l_lng_trans)
                End If
            Case general.DATABASENAME.SQLSERVERDB
                If l_lng_trans > 0 Then
                    SQL.generalSQL.RollBackTransaction(l_lng_trans)
                End If
        End Select
        ' Re-raises with the original error number and description but a fixed source text, so
        ' callers still receive the failure as an exception.
        Err.Raise(Err.Number, "doSubcategory: addLiveUpdateSubCategory", Err.Description)
    End Sub

    ''' <summary>
    ''' Inserts one subcategory using the ID already set on the object, so the table does not
    ''' generate a key here. On success it returns the same instance unchanged; on any failure it
    ''' raises rather than returning Nothing.
    ''' </summary>
    Public Function adddoSubCategory(ByVal a_obj_doSubCategory As doSubCategory) As doSubCategory

        On Error GoTo ErrHandler
        Select Case DATABASE_NAME
            Case general.DATABASENAME.ACCESSDB
            Case general.DATABASENAME.SQLSERVERDB
        End Select
        ' Validation runs before any transaction is opened, so a rejected object reaches
        ' ErrHandler with l_lng_trans still 0 and nothing needs rolling back.
        insertValidations(a_obj_doSubCategory)
        Dim l_lng_trans As Long
        Dim l_str_Query As String
        Dim l_cmd_OleDbCommand As System.Data.OleDb.OleDbCommand
        Dim l_cmd_Command As SqlClient.SqlCommand
        With a_obj_doSubCategory
            Select Case DATABASE_NAME
                Case general.DATABASENAME.ACCESSDB
                    ' OleDbCommand matches parameters by position, not by name, so the
                    ' AddWithValue calls below must stay in the same order as the columns in the
                    ' VALUES list; renaming or reordering one without the other would put values
                    ' in the wrong columns.
                    l_str_Query = "Insert into tbSubCategory ([SubCategoryIDP], " & _
                                  " [Name], " & _
                                  " [Remarks]," & _
                                  " [CategoryIDF], " & _
                                  " [SubCategoryIDF]" & _
                                  ", [Deleted]" & _
                                  ", [Published]" & _
                                                  ", [LastUpdateDate]" & _
                                  ")" & _
                                  " Values (@SubCategoryIDP" & _
                                  ", @Name" & _
                                  ", @Remarks" & _
                                  ", @CategoryIDF" & _
                                  ", @SubCategoryIDF" & _
                                  ",@Deleted " & _
                                  ",@Published" & _
                                  ", @LastUpdateDate)"
                    l_lng_trans = OleDb.generalOLEDB.BeginTransaction
                    l_cmd_OleDbCommand = New System.Data.OleDb.OleDbCommand(l_str_Query, OleDb.generalOLEDB.m_cn_OLEDBConnection, OleDb.generalOLEDB.m_trn_Transaction)

                    l_cmd_OleDbCommand.Parameters.AddWithValue("@SubCategoryIDP", a_obj_doSubCategory.SubCategoryIDP)
                    l_cmd_OleDbCommand.Parameters.AddWithValue("@Name", a_obj_doSubCategory.Name & "")
                    l_cmd_OleDbCommand.Parameters.AddWithValue("@Remarks", a_obj_doSubCategory.Remarks & "")
                    l_cmd_OleDbCommand.Parameters.AddWithValue("@CategoryIDF", a_obj_doSubCategory.CategoryIDF)
                    l_cmd_OleDbCommand.Parameters.AddWithValue("@SubCategoryIDF", a_obj_doSubCategory.SubCategoryIDF)
                    l_cmd_OleDbCommand.Parameters.AddWithValue("@Deleted", a_obj_doSubCategory.Deleted)
                    l_cmd_OleDbCommand.Parameters.AddWithValue("@Published", a_obj_doSubCategory.Published)
                    ' LastUpdateDate is added with an explicit date type instead of AddWithValue,
                    ' so the provider sends it as a date and not as whatever type would be
                    ' inferred from the value.
                    l_cmd_OleDbCommand.Parameters.Add("@LastUpdateDate", System.Data.OleDb.OleDbType.Date).Value = a_obj_doSubCategory.LastUpdateDate
                    l_cmd_OleDbCommand.ExecuteNonQuery()
                    OleDb.generalOLEDB.CommitTransaction(l_lng_trans)

                Case general.DATABASENAME.SQLSERVERDB
                    l_str_Query = "Insert into tbSubCategory ([SubCategoryIDP], " & _
                                 " [Name], " & _
                                 " [Remarks]," & _
                                 " [CategoryIDF], " & _
                                 " [SubCategoryIDF]" & _
                                 ", [Deleted]" & _
                                 ", [Published]" & _
                                                 ", [LastUpdateDate]" & _
                                 ")" & _
                                 " Values (@SubCategoryIDP" & _
                                 ", @Name" & _
                                 ", @Remarks" & _
                                 ", @CategoryIDF" & _
                                 ", @SubCategoryIDF" & _
                                 ",@Deleted " & _
                                 ",@Published" & _
                                 ", @LastUpdateDate)"
                    l_lng_trans = SQL.generalSQL.BeginTransaction
                    l_cmd_Command = New SqlClient.SqlCommand(l_str_Query, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)

                    l_cmd_Command.Parameters.AddWithValue("@SubCategoryIDP", a_obj_doSubCategory.SubCategoryIDP)
                    l_cmd_Command.Parameters.AddWithValue("@Name", a_obj_doSubCategory.Name & "")
                    l_cmd_Command.Parameters.AddWithValue("@Remarks", a_obj_doSubCategory.Remarks & "")
                    l_cmd_Command.Parameters.AddWithValue("@CategoryIDF", a_obj_doSubCategory.CategoryIDF)
                    l_cmd_Command.Parameters.AddWithValue("@SubCategoryIDF", a_obj_doSubCategory.SubCategoryIDF)
                    l_cmd_Command.Parameters.AddWithValue("@Deleted", a_obj_doSubCategory.Deleted)
                    l_cmd_Command.Parameters.AddWithValue("@Published", a_obj_doSubCategory.Published)
                    l_cmd_Command.Parameters.Add("@LastUpdateDate", System.Data.SqlDbType.DateTime).Value = a_obj_doSubCategory.LastUpdateDate
                    l_cmd_Command.ExecuteNonQuery()
                    SQL.generalSQL.CommitTransaction(l_lng_trans)
            End Select
        End With
        ' Returning here leaves the function before the ErrHandler label, so the cleanup code runs
        ' only after an error.
        Return a_obj_doSubCategory
' Both the argument and the return value are cleared, but Err.Raise then throws, so a caller only
' ever sees a returned object when the insert succeeded.
ErrHandler:
        Select Case DATABASE_NAME
            Case general.DATABASENAME.ACCESSDB
                If l_lng_trans > 0 Then
                    OleDb.generalOLEDB.RollBackTransaction(l_lng_trans)
                End If
            Case general.DATABASENAME.SQLSERVERDB
                If l_lng_trans > 0 Then
                    SQL.generalSQL.RollBackTransaction(l_lng_trans)
                End If
        End Select
        a_obj_doSubCategory = Nothing
        adddoSubCategory = Nothing
        Err.Raise(Err.Number, "doSubCategory", Err.Description)

    End Function


    ''' <summary>
    ''' Overwrites every column of the row whose SubCategoryIDP matches the object, after
    ''' editValidations confirms that row exists. It returns True on success and raises on failure.
    ''' </summary>
    Public Function editdoSubCategory(ByVal a_obj_doSubCategory As doSubCategory) As Boolean

        On Error GoTo ErrHandler
        editValidations(a_obj_doSubCategory)
        Dim l_lng_trans As Long
        Dim l_str_Query As String
        Dim l_cmd_OleDbCommand As System.Data.OleDb.OleDbCommand
        Dim l_cmd_Command As SqlClient.SqlCommand
        With a_obj_doSubCategory
            Select Case DATABASE_NAME
                Case general.DATABASENAME.ACCESSDB
                    ' The key in the WHERE clause is concatenated as a number, while the SET
                    ' values are parameters. On the OleDb path the parameters added below must
                    ' follow the order of the SET list, because OleDb binds them by position.
                    l_str_Query = "Update tbSubCategory set [Name] = @Name" & _
                                       ", [Remarks] = @Remarks" & _
                                       ", [CategoryIDF]= @CategoryIDF" & _
                                       ", [SubCategoryIDF] = @SubCategoryIDF" & _
                                       ", [Deleted]=@Deleted" & _
                                       ", [Published]=@Published" & _
                                       ", [LastUpdateDate]= @LastUpdateDate" & _
                                       " Where SubCategoryIDP =" & a_obj_doSubCategory.SubCategoryIDP
                    l_lng_trans = OleDb.generalOLEDB.BeginTransaction
                    l_cmd_OleDbCommand = New System.Data.OleDb.OleDbCommand(l_str_Query, OleDb.generalOLEDB.m_cn_OLEDBConnection, OleDb.generalOLEDB.m_trn_Transaction)
                    l_cmd_OleDbCommand.Parameters.AddWithValue("@Name", a_obj_doSubCategory.Name & "")
                    l_cmd_OleDbCommand.Parameters.AddWithValue("@Remarks", a_obj_doSubCategory.Remarks & " ")
                    l_cmd_OleDbCommand.Parameters.AddWithValue("@CategoryIDF", general.RepSingleQt(a_obj_doSubCategory.CategoryIDF))
                    l_cmd_OleDbCommand.Parameters.AddWithValue("@SubCategoryIDF", general.RepSingleQt(a_obj_doSubCategory.SubCategoryIDF))
                    l_cmd_OleDbCommand.Parameters.AddWithValue("@Deleted", general.RepSingleQt(a_obj_doSubCategory.Deleted))
                    l_cmd_OleDbCommand.Parameters.AddWithValue("@Published", general.RepSingleQt(a_obj_doSubCategory.Published))
                    l_cmd_OleDbCommand.Parameters.Add("@LastUpdateDate", System.Data.OleDb.OleDbType.Date).Value = a_obj_doSubCategory.LastUpdateDate
                    l_cmd_OleDbCommand.ExecuteNonQuery()
                    OleDb.generalOLEDB.CommitTransaction(l_lng_trans)
                    ' True is set only after the commit, so a failure anywhere earlier leaves the
                    ' default False until the handler raises.
                    editdoSubCategory = True

                Case general.DATABASENAME.SQLSERVERDB
                    l_str_Query = "Update tbSubCategory set [Name] = @Name" & _
                                       ", [Remarks] = @Remarks" & _
                                       ", [CategoryIDF]= @CategoryIDF" & _
                                       ", [SubCategoryIDF] = @SubCategoryIDF" & _
                                       ", [Deleted]=@Deleted" & _
                                       ", [Published]=@Published" & _
                                       ", [LastUpdateDate]= @LastUpdateDate" & _
                                       " Where SubCategoryIDP =" & a_obj_doSubCategory.SubCategoryIDP
                    l_lng_trans = SQL.generalSQL.BeginTransaction
                    l_cmd_Command = New SqlClient.SqlCommand(l_str_Query, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)
                    l_cmd_Command.Parameters.AddWithValue("@Name", a_obj_doSubCategory.Name & "")
                    l_cmd_Command.Parameters.AddWithValue("@Remarks", a_obj_doSubCategory.Remarks & "")
                    l_cmd_Command.Parameters.AddWithValue("@CategoryIDF", general.RepSingleQt(a_obj_doSubCategory.CategoryIDF))
                    l_cmd_Command.Parameters.AddWithValue("@SubCategoryIDF", general.RepSingleQt(a_obj_doSubCategory.SubCategoryIDF))
                    l_cmd_Command.Parameters.AddWithValue("@Deleted", general.RepSingleQt(a_obj_doSubCategory.Deleted))
                    l_cmd_Command.Parameters.AddWithValue("@Published", general.RepSingleQt(a_obj_doSubCategory.Published))
                    l_cmd_Command.Parameters.Add("@LastUpdateDate", System.Data.SqlDbType.DateTime).Value = a_obj_doSubCategory.LastUpdateDate
                    l_cmd_Command.ExecuteNonQuery()
                    SQL.generalSQL.CommitTransaction(l_lng_trans)
                    editdoSubCategory = True
            End Select
        End With
        Exit Function
' Same rollback rule as the other writers: only a positive handle is rolled back, then the error
' is re-raised with source "doSubCategory".
ErrHandler:
        Select Case DATABASE_NAME
            Case general.DATABASENAME.ACCESSDB
                If l_lng_trans > 0 Then
                    OleDb.generalOLEDB.RollBackTransaction(l_lng_trans)
                End If
            Case general.DATABASENAME.SQLSERVERDB
                If l_lng_trans > 0 Then
                    SQL.generalSQL.RollBackTransaction(l_lng_trans)
                End If
        End Select
        a_obj_doSubCategory = Nothing
        editdoSubCategory = Nothing
        Err.Raise(Err.Number, "doSubCategory", Err.Description)

    End Function

    ''' <summary>
    ''' Marks a subcategory as deleted instead of removing the row; addLiveUpdateSubCategory calls
    ''' it only after deleting the drawings that point at this ID.
    ''' </summary>
    Private Function deletedoSubCategory(ByVal l_lng_doSubCategoryID As Long) As Boolean

        On Error GoTo ErrHandler
        deleteValidations(l_lng_doSubCategoryID)
        Dim l_lng_trans As Long
        Dim l_str_Query As String
        Dim l_cmd_OleDbCommand As System.Data.OleDb.OleDbCommand
        Dim l_cmd_Command As SqlClient.SqlCommand
        ' The ID is a Long concatenated into the text; an ID with no matching row updates nothing
        ' and still returns True.
        l_str_Query = "update tbSubCategory set Deleted=1 where SubcategoryIDP=" & l_lng_doSubCategoryID
        Select Case DATABASE_NAME
            Case general.DATABASENAME.ACCESSDB
                l_lng_trans = OleDb.generalOLEDB.BeginTransaction
                l_cmd_OleDbCommand = New System.Data.OleDb.OleDbCommand(l_str_Query, OleDb.generalOLEDB.m_cn_OLEDBConnection, OleDb.generalOLEDB.m_trn_Transaction)
                l_cmd_OleDbCommand.ExecuteNonQuery()
                OleDb.generalOLEDB.CommitTransaction(l_lng_trans)
                deletedoSubCategory = True

            Case general.DATABASENAME.SQLSERVERDB
                l_lng_trans = SQL.generalSQL.BeginTransaction
                l_cmd_Command = New SqlClient.SqlCommand(l_str_Query, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)
                l_cmd_Command.ExecuteNonQuery()
                SQL.generalSQL.CommitTransaction(l_lng_trans)
                deletedoSubCategory = True

        End Select

        Exit Function
ErrHandler:
        Select Case DATABASE_NAME
            Case general.DATABASENAME.ACCESSDB
                If l_lng_trans > 0 Then
                    OleDb.generalOLEDB.RollBackTransaction(l_lng_trans)
                End If
            Case general.DATABASENAME.SQLSERVERDB
                If l_lng_trans > 0 Then
                    SQL.generalSQL.RollBackTransaction(l_lng_trans)
                End If
        End Select
        deletedoSubCategory = False
        Err.Raise(Err.Number, "doSubCategory", Err.Description)

    End Function

    ''' <summary>
    ''' Loads one subcategory by primary key into a new doSubCategory. It returns Nothing when no
    ''' row matches and reports, rather than re-raises, any error.
    ''' </summary>
    Public Function getdoSubCategory(ByVal l_lng_doSubCategoryID As Long) As doSubCategory

        On Error GoTo ErrHandler
        Dim l_dst_Temp As DataSet = Nothing
        ' IDs of 0 or below are refused before any query runs: errhandler reports errNotAllowed
        ' and the function returns Nothing.
        If l_lng_doSubCategoryID <= 0 Then
            errhandler(ErrConst.errNotAllowed, "", "", 0)
            getdoSubCategory = Nothing
            Exit Function
        End If

        Dim l_str_Sql As String
        Dim l_obj_SubCat As doSubCategory

        ' Trim turns the Long into text, so ID 15 produces "Select * from tbSubCategory where
        ' SubCategoryIDP = 15".
        l_str_Sql = "Select * from tbSubCategory where SubCategoryIDP = " & Trim(l_lng_doSubCategoryID)
        Select Case DATABASE_NAME
            Case general.DATABASENAME.ACCESSDB
                l_dst_Temp = OleDb.generalOLEDB.FetchData(l_str_Sql)
            Case general.DATABASENAME.SQLSERVERDB
                l_dst_Temp = SQL.generalSQL.FetchData(l_str_Sql)
        End Select

        ' Only the first row is read; since the filter is on the primary key, at most one row is
        ' expected.
        If l_dst_Temp.Tables(0).Rows.Count > 0 Then
            l_obj_SubCat = New doSubCategory
            With l_obj_SubCat
                .SubCategoryIDP = FixNullLong(l_dst_Temp.Tables(0).Rows(0).Item("SubCategoryIDP"), 0)
                .Name = l_dst_Temp.Tables(0).Rows(0).Item("Name") & ""
                .Remarks = l_dst_Temp.Tables(0).Rows(0).Item("Remarks") & ""
                .CategoryIDF = FixNullLong(l_dst_Temp.Tables(0).Rows(0).Item("CategoryIDF"), 0)
                .SubCategoryIDF = FixNullLong(l_dst_Temp.Tables(0).Rows(0).Item("SubCategoryIDF"), 0)
                ' Null Deleted or Published values become 0, so a loaded object reports "not
                ' deleted" and "not published" for such rows.
                .Deleted = IIf(IsDBNull(l_dst_Temp.Tables(0).Rows(0).Item("Deleted")), 0, l_dst_Temp.Tables(0).Rows(0).Item("Deleted"))
                .Published = IIf(IsDBNull(l_dst_Temp.Tables(0).Rows(0).Item("Published")), 0, l_dst_Temp.Tables(0).Rows(0).Item("Published"))
                .LastUpdateDate = (l_dst_Temp.Tables(0).Rows(0).Item("LastUpdateDate"))

            End With
            getdoSubCategory = l_obj_SubCat
            Exit Function
        Else
            getdoSubCategory = Nothing
            Exit Function
        End If


        Exit Function
' Errors are passed to errhandler as errOtherErrors with a fixed message, so the original error
' number and description do not reach that call.
ErrHandler:
        getdoSubCategory = Nothing
        errhandler(ErrConst.errOtherErrors, "doSubCategory", "Unexpected Error", 0)

    End Function

    ''' <summary>
    ''' Finds the first subcategory matching a caller-written WHERE fragment and loads it through
    ''' getdoSubCategory, so the result carries every column, not just the ID selected here.
    ''' </summary>
    Public Function searchdoSubCategory( _
               ByVal a_str_Condition As String) As doSubCategory


        Dim l_dts_doSubCategorys As DataSet = Nothing
        Dim l_str_Sql As String

        On Error GoTo ErrHandler
        ' A blank condition is reported as errInvalidArguments; if errhandler returns, execution
        ' continues and the query is built with an empty WHERE clause.
        If Trim(a_str_Condition) = vbNullString Then
            errhandler(ErrConst.errInvalidArguments, "", "Invalid Search Condition", 0)
        End If

        ' The condition is appended verbatim, so it must be valid SQL for the active database,
        ' with any text values already quoted and escaped by the caller.
        l_str_Sql = "Select SubCategoryIDP from tbSubCategory where " & a_str_Condition
        Select Case DATABASE_NAME
            Case general.DATABASENAME.ACCESSDB
                l_dts_doSubCategorys = OleDb.generalOLEDB.FetchData(l_str_Sql)
            Case general.DATABASENAME.SQLSERVERDB
                l_dts_doSubCategorys = SQL.generalSQL.FetchData(l_str_Sql)

        End Select

        If l_dts_doSubCategorys.Tables(0).Rows.Count > 0 Then
            ' With no ORDER BY, which row counts as "first" when several match is up to the
            ' database.
            searchdoSubCategory = getdoSubCategory(l_dts_doSubCategorys.Tables(0).Rows(0).Item("SubCategoryIDP"))
            Exit Function
        Else
            searchdoSubCategory = Nothing
            Exit Function
        End If


        Exit Function
ErrHandler:
        searchdoSubCategory = Nothing
        errhandler(ErrConst.errOtherErrors, "doSubCategory", "Unexpected Error", 0)

    End Function

    ''' <summary>
    ''' Returns every subcategory whose ID is above the given one, in ascending ID order, including
    ''' rows marked Deleted; errors are re-raised unchanged.
    ''' </summary>
    Public Function getAllSubcategory_LiveUpdate(ByVal a_lng_SubcategoryID As Long) As DataSet
        On Error GoTo ErrHandler
        Dim l_str_Sql As String
        ' For example, passing 40 returns rows 41, 42 and so on; passing 0 returns every row with
        ' a positive ID.
        l_str_Sql = "Select * from tbSubcategory" & _
        " where SubcategoryIDP >" & a_lng_SubcategoryID & _
        " order by subcategoryIDP"
        Select Case DATABASE_NAME
            Case general.DATABASENAME.ACCESSDB
                getAllSubcategory_LiveUpdate = OleDb.generalOLEDB.FetchData(l_str_Sql)
            Case general.DATABASENAME.SQLSERVERDB
                getAllSubcategory_LiveUpdate = SQL.generalSQL.FetchData(l_str_Sql)
        End Select
        Exit Function
ErrHandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function
    ''' <summary>
    ''' Builds and runs "Select &lt;fields&gt; from tbSubCategory [Where &lt;condition&gt;] Order By
    ''' &lt;field&gt;" and returns the DataSet. Both the field list and the condition are inserted
    ''' as raw SQL text.
    ''' </summary>
    Public Function getAlldoSubCategorys( _
    Optional a_str_FieldList As String = "*", _
    Optional ByVal a_str_Condition As String = Nothing, _
    Optional ByVal orderBy As EnumdoSubCategoryOrder = EnumdoSubCategoryOrder.NotOrdered) As DataSet

        Dim l_dst_doSubCategoryList As DataSet
        Dim l_str_Sql As String

        On Error GoTo ErrHandler
        l_str_Sql = "Select " & a_str_FieldList & " from tbSubCategory"
        ' Trim of Nothing gives an empty string, so the default condition leaves the WHERE clause
        ' out entirely.
        If Trim(a_str_Condition) <> vbNullString Then
            l_str_Sql = l_str_Sql & " Where " & a_str_Condition
        End If

        ' Because CreateOrderString maps NotOrdered to Name, the default call still sorts by Name.
        l_str_Sql = l_str_Sql & CreateOrderString(orderBy)

        Select Case DATABASE_NAME
            Case general.DATABASENAME.ACCESSDB
                l_dst_doSubCategoryList = OleDb.generalOLEDB.FetchData(l_str_Sql)
            Case general.DATABASENAME.SQLSERVERDB
                l_dst_doSubCategoryList = SQL.generalSQL.FetchData(l_str_Sql)
        End Select

        getAlldoSubCategorys = l_dst_doSubCategoryList

        Exit Function
ErrHandler:
        getAlldoSubCategorys = Nothing
        ' Any failure is reported as errInvalidSearch with the underlying description, and the
        ' function returns Nothing if errhandler does not raise.
        errhandler(ErrConst.errInvalidSearch, "doSubCategory", Err.Description, 0)
    End Function
    ''' <summary>
    ''' Turns an order choice into an ORDER BY suffix with a leading space, ready to append to a
    ''' SELECT.
    ''' </summary>
    Private Function CreateOrderString(Optional ByVal a_enum_OrderBy As EnumdoSubCategoryOrder = EnumdoSubCategoryOrder.NotOrdered) As String
        Dim ls_field As String
        Dim str_OrderString As String

        Select Case a_enum_OrderBy
            ' NotOrdered and ByName both sort by Name, and so do the aliases of ByName, since they
            ' share its value.
            Case EnumdoSubCategoryOrder.NotOrdered, EnumdoSubCategoryOrder.ByName
                ls_field = " Name"
            Case EnumdoSubCategoryOrder.ByIDP
                ls_field = " SubCategoryIDP"
            ' A value outside 1 to 3 returns Nothing; appending Nothing to the query adds no text,
            ' so no ORDER BY is emitted.
            Case Else ' do nothing
                Return Nothing
        End Select
        ' For ByIDP the result is " Order By  SubCategoryIDP", with two spaces because the field
        ' name already starts with one.
        str_OrderString = " Order By " & ls_field
        Return str_OrderString
    End Function
    Public Function getNewdoSubCategory() As doSubCategory
        Return New doSubCategory
    End Function
    ''' <summary>
    ''' Checks a new subcategory before insert. Each failed check goes to errhandler; there is no
    ''' early return, so if errhandler returns instead of raising, later checks still run.
    ''' </summary>
    Private Sub insertValidations(ByVal a_obj_doSubCategory As doSubCategory)

        If a_obj_doSubCategory Is Nothing Then
            errhandler(ErrConst.errObjectNotSet, Nothing, "SubCategory Object Not Set", 0)
        End If

        ' A new object must already carry a non-zero SubCategoryIDP, because adddoSubCategory
        ' inserts that value as the key.
        If a_obj_doSubCategory.SubCategoryIDP = 0 Then
            errhandler(ErrConst.errInvalidArguments, Nothing, "InsertValidationsSubC: Not a New Object", 0)
        End If

        ' Blank or whitespace-only names are refused, and so are names that IsNumeric accepts:
        ' "12" and "3.5" fail, while "12a" passes.
        If Trim(a_obj_doSubCategory.Name) = vbNullString Then
            errhandler(ErrConst.errNullNotAllowed, Nothing, "Name Null not Allowed.", 0)
        ElseIf IsNumeric(a_obj_doSubCategory.Name) Then
            errhandler(ErrConst.errNullNotAllowed, Nothing, "Name Only Number Not Allowed.", 0)
        End If
        Dim l_str_Condition As String
        ' SubCategoryIDF points at another row of tbSubCategory; 0 or less means "no parent
        ' subcategory" and is not looked up.
        If a_obj_doSubCategory.SubCategoryIDF > 0 Then
            l_str_Condition = "Select SubCategoryIDP from tbSubCategory Where SubCategoryIDP = " & a_obj_doSubCategory.SubCategoryIDF
            Select Case DATABASE_NAME
                Case general.DATABASENAME.ACCESSDB
                    If Not OleDb.generalOLEDB.IsRecordExist(l_str_Condition) Then
                        errhandler(ErrConst.errInvalidFind, Nothing, "Sub Category reference should Exists...", 0)
                    End If
                Case general.DATABASENAME.SQLSERVERDB
                    If Not SQL.generalSQL.IsRecordExist(l_str_Condition) Then
                        errhandler(ErrConst.errInvalidFind, Nothing, "Sub Category reference should Exists...", 0)
                    End If
            End Select


        End If
        ' CategoryIDF must name an existing tbCategory row when positive; 0 or less skips the
        ' check.
        If a_obj_doSubCategory.CategoryIDF > 0 Then
            l_str_Condition = "Select CategoryIDP from tbCategory Where CategoryIDP = " & a_obj_doSubCategory.CategoryIDF
            Select Case DATABASE_NAME
                Case general.DATABASENAME.ACCESSDB
                    If Not OleDb.generalOLEDB.IsRecordExist(l_str_Condition) Then
                        errhandler(ErrConst.errInvalidFind, Nothing, "Parent reference should Exists...", 0)
                    End If
                Case general.DATABASENAME.SQLSERVERDB
                    If Not SQL.generalSQL.IsRecordExist(l_str_Condition) Then
                        errhandler(ErrConst.errInvalidFind, Nothing, "Parent reference should Exists...", 0)
                    End If
            End Select


        End If
        ' Names must be unique among siblings with the same SubCategoryIDF and CategoryIDF. Single
        ' quotes are doubled, so the name O'Neil becomes 'O''Neil' in the query text.
        l_str_Condition = "Select SubCategoryIDP from tbSubCategory Where Name = '" & Replace(a_obj_doSubCategory.Name, "'", "''") & "' AND SubCategoryIDF=" & a_obj_doSubCategory.SubCategoryIDF & " AND CategoryIDF=" & a_obj_doSubCategory.CategoryIDF
        Select Case DATABASE_NAME
            Case general.DATABASENAME.ACCESSDB
                If OleDb.generalOLEDB.IsRecordExist(l_str_Condition) Then
                    errhandler(ErrConst.errInvalidFind, Nothing, "Name Already Exist", 0)
                End If
            Case general.DATABASENAME.SQLSERVERDB
                If SQL.generalSQL.IsRecordExist(l_str_Condition) Then
                    errhandler(ErrConst.errInvalidFind, Nothing, "Name Already Exist", 0)
                End If
        End Select


    End Sub

    ''' <summary>
    ''' Checks an existing subcategory before update, using the same name and parent rules as
    ''' insertValidations.
    ''' </summary>
    Private Sub editValidations(ByVal a_obj_doSubCategory As doSubCategory)

        If a_obj_doSubCategory Is Nothing Then
            errhandler(ErrConst.errObjectNotSet, Nothing, "SubCategory Object Not Set", 0)
        End If

        Dim l_str_Condition As String
        ' The object must have a non-zero ID and that ID must already be present in tbSubCategory;
        ' otherwise both cases are reported as "Not an Existing Object".
        If a_obj_doSubCategory.SubCategoryIDP = 0 Then
            errhandler(ErrConst.errInvalidArguments, Nothing, "Not an Existing Object", 0)
        Else
            l_str_Condition = "Select SubCategoryIDP from tbSubCategory Where SubCategoryIDP = " & a_obj_doSubCategory.SubCategoryIDP
            Select Case DATABASE_NAME
                Case general.DATABASENAME.ACCESSDB
                    If Not OleDb.generalOLEDB.IsRecordExist(l_str_Condition) Then
                        errhandler(ErrConst.errInvalidArguments, Nothing, "Not an Existing Object", 0)
                    End If
                Case general.DATABASENAME.SQLSERVERDB
                    If Not SQL.generalSQL.IsRecordExist(l_str_Condition) Then
                        errhandler(ErrConst.errInvalidArguments, Nothing, "Not an Existing Object", 0)
                    End If
            End Select
        End If

        If Trim(a_obj_doSubCategory.Name) = vbNullString Then
            errhandler(ErrConst.errNullNotAllowed, Nothing, "Name Null not Allowed.", 0)
        ElseIf IsNumeric(a_obj_doSubCategory.Name) Then
            errhandler(ErrConst.errNullNotAllowed, Nothing, "Name Only Number Not Allowed.", 0)
        End If
        If a_obj_doSubCategory.SubCategoryIDF > 0 Then
            l_str_Condition = "Select SubCategoryIDP from tbSubCategory Where SubCategoryIDP = " & a_obj_doSubCategory.SubCategoryIDF
            Select Case DATABASE_NAME
                Case general.DATABASENAME.ACCESSDB
                    If Not OleDb.generalOLEDB.IsRecordExist(l_str_Condition) Then
                        errhandler(ErrConst.errInvalidFind, Nothing, "SubCategory reference should Exists...", 0)
                    End If
                Case general.DATABASENAME.SQLSERVERDB
                    If Not SQL.generalSQL.IsRecordExist(l_str_Condition) Then
                        errhandler(ErrConst.errInvalidFind, Nothing, "SubCategory reference should Exists...", 0)
                    End If
            End Select

        End If
        If a_obj_doSubCategory.CategoryIDF > 0 Then
            l_str_Condition = "Select CategoryIDP from tbCategory Where CategoryIDP = " & a_obj_doSubCategory.CategoryIDF
            Select Case DATABASE_NAME
                Case general.DATABASENAME.ACCESSDB
                    If Not OleDb.generalOLEDB.IsRecordExist(l_str_Condition) Then
                        errhandler(ErrConst.errInvalidFind, Nothing, "Parent reference should Exists...", 0)
                    End If
                Case general.DATABASENAME.SQLSERVERDB
                    If Not SQL.generalSQL.IsRecordExist(l_str_Condition) Then
                        errhandler(ErrConst.errInvalidFind, Nothing, "Parent reference should Exists...", 0)
                    End If
            End Select

        End If
        ' The uniqueness check leaves out the row being edited (SubCategoryIDP <>), so saving a
        ' record with its own unchanged name is not reported as a duplicate.
        l_str_Condition = "Select SubCategoryIDP from tbSubCategory Where Name = '" & Replace(a_obj_doSubCategory.Name, "'", "''") & "' and SubCategoryIDP <> " & a_obj_doSubCategory.SubCategoryIDP & " AND SubcategoryIDF = " & a_obj_doSubCategory.SubCategoryIDF & " AND CategoryIDF= " & a_obj_doSubCategory.CategoryIDF
        Select Case DATABASE_NAME
            Case general.DATABASENAME.ACCESSDB
                If OleDb.generalOLEDB.IsRecordExist(l_str_Condition) Then
                    errhandler(ErrConst.errInvalidFind, Nothing, "Name Already Exist", 0)
                End If

            Case general.DATABASENAME.SQLSERVERDB
                If SQL.generalSQL.IsRecordExist(l_str_Condition) Then
                    errhandler(ErrConst.errInvalidFind, Nothing, "Name Already Exist", 0)
                End If
        End Select

    End Sub

    Private Sub deleteValidations(ByVal l_lng_doSubCategoryID As Long)

    End Sub
    ''' <summary>
    ''' Returns the latest LastUpdateDate in tbSubCategory, or 1 January 1900 when there is none;
    ''' despite its name it returns a date, not a count.
    ''' </summary>
    Public Function getMaxCount_SubCategory() As Date
        On Error GoTo ErrHandler

        Dim l_str_SQL As String
        l_str_SQL = "SELECT MAX(LastUpdateDate) FROM tbSubCategory"
        Select Case DATABASE_NAME

            Case general.DATABASENAME.ACCESSDB
                ' MAX over an empty table, or over only null dates, yields a database null, which
                ' maps to the 1900 date rather than being converted to Date.
                If IsDBNull(OleDb.generalOLEDB.getValue(l_str_SQL)) Then
                    Return New Date(1900, 1, 1)
                End If
                ' The same query runs a second time to fetch the value that is returned; the null
                ' check above used a separate call.
                Return OleDb.generalOLEDB.getValue(l_str_SQL)

            Case general.DATABASENAME.SQLSERVERDB
                If IsDBNull(SQL.generalSQL.getValue(l_str_SQL)) Then
                    Return New Date(1900, 1, 1)
                End If
                Return SQL.generalSQL.getValue(l_str_SQL)

        End Select

        Exit Function


ErrHandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Function
End Class
