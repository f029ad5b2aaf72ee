' Applies a batch of drawing data, delivered as a DataSet, to the database through either the
' SqlClient helpers in SQL.generalSQL or the OLE DB helpers in OleDb.generalOLEDB, chosen by
' general.DATABASE_NAME (2 for SqlClient, 1 for OLE DB). addDrawingData is the entry point. It
' opens one transaction and walks drawings, drawing parameters and parameter descriptions in that
' order. Each row is deleted, edited or inserted depending on its Deleted flag and on whether the
' matching manager on g_obj_MD already returns a record. Drawing rows are written by the private
' EditdoDrawingLibrary and AdddoDrawingLibrary, which first run EditValidations or
' InsertValidations and then execute a parameterised statement in a transaction of their own taken
' from the same helper, while deleteDBCleaner_Delete drops a per-category data table and
' unpublishes its drawings.
Option Explicit On

Imports System.Data.SqlClient
Imports DORNERIO.SQL
Imports System.Data.OleDb
Imports DORNERIO.OleDb

''' <summary>
''' Holds no fields; each method reads the provider choice and the shared connection and transaction
''' from general, SQL.generalSQL and OleDb.generalOLEDB every time it runs.
''' </summary>
Public Class LiveUpdate
    ''' <summary>
    ''' Overwrites the tbDrawingLibrary row whose DrawingIDP matches the object with the object's
    ''' other eleven column values. Validation runs before any transaction is opened, so an error
    ''' raised there reaches ErrHandler with lng_Transaction still 0 and nothing is rolled back.
    ''' </summary>
    Private Sub EditdoDrawingLibrary(ByVal a_obj_DrawingLibrary As doDrawingLibrary)
        ' Any runtime error, including one raised inside EditValidations, jumps to ErrHandler
        ' below.
        On Error GoTo ErrHandler

        ' A Long starts at 0, which ErrHandler reads as "no transaction begun yet".
        Dim lng_Transaction As Long
        Dim blnIsSQL As Boolean
        blnIsSQL = False
        ' A DATABASE_NAME of 1, or any value other than 2, leaves blnIsSQL False, so this method
        ' then takes the OLE DB branch.
        Select Case general.DATABASE_NAME
            Case 1 : blnIsSQL = False
            Case 2 : blnIsSQL = True
        End Select

        'validations for Edit

        '###############################################################################################################
        EditValidations(a_obj_DrawingLibrary)

        Dim strSQL As String

        ' Only DrawingIDP is concatenated into the statement text; for example DrawingIDP 42
        ' produces "... where DrawingIDP=42", while every other column goes in as a parameter.
        strSQL = "Update tbDrawingLibrary set " & _
                    "[SubCategoryIDF]=@SubCategoryIDF, " & _
                    "[CategoryIDF]=@CategoryIDF, " & _
                    "[NameOfDrawing]=@NameOfDrawing, " & _
                    "[Remarks]=@Remarks, " & _
                    "[Published]=@Published, " & _
                    "[DrawingSize]=@DrawingSize, " & _
                    "[extra2]=@extra2, " & _
                    "[sortorder]=@sortorder, " & _
                    "[Deleted]=@Deleted, " & _
                    "[Extra1]=@Extra1, " & _
                    "[LastUpdateDate]=@LastUpdateDate" & _
                    " where DrawingIDP=" & a_obj_DrawingLibrary.DrawingIDP

        If blnIsSQL Then
            ' The command below is bound to the helper's shared m_trn_Transaction, so
            ' BeginTransaction has to run before the command is built.
            lng_Transaction = SQL.generalSQL.BeginTransaction
            Dim SQLcom As New Data.SqlClient.SqlCommand(strSQL, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)

            With a_obj_DrawingLibrary
                SQLcom.Parameters.AddWithValue("@SubCategoryIDF", .SubCategoryIDF)
                SQLcom.Parameters.AddWithValue("@CategoryIDF", .CategoryIDF)
                ' Appending an empty string turns a Nothing string property into empty text, so
                ' the parameter always carries a value.
                SQLcom.Parameters.AddWithValue("@NameOfDrawing", .NameOfDrawing & "")
                SQLcom.Parameters.AddWithValue("@Remarks", .Remarks & "")
                SQLcom.Parameters.AddWithValue("@Published", .Published)
                SQLcom.Parameters.AddWithValue("@DrawingSize", .DrawingSize)
                SQLcom.Parameters.AddWithValue("@extra2", .Extra2 & "")
                SQLcom.Parameters.AddWithValue("@SortOrder", .SortOrder)
                SQLcom.Parameters.AddWithValue("@Deleted", .Deleted)
                SQLcom.Parameters.AddWithValue("@Extra1", .Extra1 & "")
                ' The value sent is LastUpdateDate as a Date value with its time, not text.
                SQLcom.Parameters.Add("@LastUpdateDate", Data.SqlDbType.DateTime).Value = .LastUpdateDate
            End With

            ' The affected-row count is ignored: if no row has this DrawingIDP the update changes
            ' nothing and no error is raised.
            SQLcom.ExecuteNonQuery()
            SQL.generalSQL.CommitTransaction(lng_Transaction)

        Else
            ' OLE DB binds parameters by position rather than by name, so the Add calls below have
            ' to follow the order of the placeholders in strSQL.
            lng_Transaction = OleDb.generalOLEDB.BeginTransaction()
            Dim oledbcom As New Data.OleDb.OleDbCommand(strSQL, OleDb.generalOLEDB.m_cn_OLEDBConnection, OleDb.generalOLEDB.m_trn_Transaction)

            With a_obj_DrawingLibrary
                oledbcom.Parameters.AddWithValue("@SubCategoryIDF", .SubCategoryIDF)
                oledbcom.Parameters.AddWithValue("@CategoryIDF", .CategoryIDF)
                oledbcom.Parameters.AddWithValue("@NameOfDrawing", .NameOfDrawing & "")
                oledbcom.Parameters.AddWithValue("@Remarks", .Remarks & "")
                oledbcom.Parameters.AddWithValue("@Published", .Published)
                oledbcom.Parameters.AddWithValue("@DrawingSize", .DrawingSize)
                oledbcom.Parameters.AddWithValue("@extra2", .Extra2 & "")
                oledbcom.Parameters.AddWithValue("@SortOrder", .SortOrder)
                oledbcom.Parameters.AddWithValue("@Deleted", .Deleted)
                oledbcom.Parameters.AddWithValue("@Extra1", .Extra1 & "")
                ' Add with an explicit OleDbType fixes the parameter type instead of leaving
                ' AddWithValue to infer it from the property.
                oledbcom.Parameters.Add("@LastUpdateDate", Data.OleDb.OleDbType.Date).Value = .LastUpdateDate
            End With

            oledbcom.ExecuteNonQuery()
            OleDb.generalOLEDB.CommitTransaction(lng_Transaction)
        End If

        ' Keeps the success path from falling into ErrHandler.
        Exit Sub
ErrHandler:
        ' lng_Transaction is still 0 when the error came before BeginTransaction returned, for
        ' instance from EditValidations, and then there is nothing to roll back.
        If lng_Transaction > 0 Then
            If blnIsSQL Then
                SQL.generalSQL.RollBackTransaction(lng_Transaction)
            Else
                OleDb.generalOLEDB.RollBackTransaction(lng_Transaction)
            End If
        End If
        ' Re-raises with the original number, source and description, so a caller such as
        ' addDrawingData lands in its own ErrHandler and rolls back its outer transaction.
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub
    ''' <summary>
    ''' Inserts a new tbDrawingLibrary row using the DrawingIDP already set on the object, because
    ''' this statement does not generate a key. It runs InsertValidations first, then takes a
    ''' transaction from the provider chosen by general.DATABASE_NAME.
    ''' </summary>
    Private Sub AdddoDrawingLibrary(ByVal a_obj_DrawingLibrary As doDrawingLibrary)
        On Error GoTo ErrHandler

        Dim lng_Transaction As Long
        Dim strSQL As String
        '###############################################################################################################
        ' validations to call before add

        InsertValidations(a_obj_DrawingLibrary)

        ' The column list and the placeholder list both name the same twelve columns in the same
        ' order, which the OLE DB branch depends on because it binds by position.
        strSQL = "Insert into tbDrawingLibrary ([DrawingIDP], [SubCategoryIDF], [CategoryIDF], [NameOfDrawing], [Remarks], [Published], [DrawingSize], [extra2], [sortorder], [Deleted], [Extra1], [LastUpdateDate]) " & _
                    "Values(@DrawingIDP, @SubCategoryIDF, @CategoryIDF, @NameOfDrawing, @Remarks, @Published, @DrawingSize, @extra2, @sortorder, @Deleted, @Extra1, @LastUpdateDate)"

        ' Only 1 (OLE DB) and 2 (SqlClient) are handled; any other value skips the insert and the
        ' method returns without an error.
        Select Case general.DATABASE_NAME
            Case 1
                lng_Transaction = OleDb.generalOLEDB.BeginTransaction()
                Dim oledbcom As New Data.OleDb.OleDbCommand(strSQL, OleDb.generalOLEDB.m_cn_OLEDBConnection, OleDb.generalOLEDB.m_trn_Transaction)

                With a_obj_DrawingLibrary
                    ' DrawingIDP is added first to match its first place in the column list.
                    oledbcom.Parameters.AddWithValue("@DrawingIDP", .DrawingIDP)
                    oledbcom.Parameters.AddWithValue("@SubCategoryIDF", .SubCategoryIDF)
                    oledbcom.Parameters.AddWithValue("@CategoryIDF", .CategoryIDF)
                    oledbcom.Parameters.AddWithValue("@NameOfDrawing", .NameOfDrawing & "")
                    oledbcom.Parameters.AddWithValue("@Remarks", .Remarks & "")
                    oledbcom.Parameters.AddWithValue("@Published", .Published)
                    oledbcom.Parameters.AddWithValue("@DrawingSize", .DrawingSize)
                    oledbcom.Parameters.AddWithValue("@extra2", .Extra2 & "")
                    oledbcom.Parameters.AddWithValue("@SortOrder", .SortOrder)
                    oledbcom.Parameters.AddWithValue("@Deleted", .Deleted)
                    oledbcom.Parameters.AddWithValue("@Extra1", .Extra1 & "")
                    oledbcom.Parameters.Add("@LastUpdateDate", Data.OleDb.OleDbType.Date).Value = .LastUpdateDate
                End With
                oledbcom.ExecuteNonQuery()
                OleDb.generalOLEDB.CommitTransaction(lng_Transaction)
            Case 2
                lng_Transaction = SQL.generalSQL.BeginTransaction()
                Dim SQLcom As New Data.SqlClient.SqlCommand(strSQL, SQL.generalSQL.m_cn_SQLConnection, SQL.generalSQL.m_trn_Transaction)

                With a_obj_DrawingLibrary
                    SQLcom.Parameters.AddWithValue("@DrawingIDP", .DrawingIDP)
                    SQLcom.Parameters.AddWithValue("@SubCategoryIDF", .SubCategoryIDF)
                    SQLcom.Parameters.AddWithValue("@CategoryIDF", .CategoryIDF)
                    SQLcom.Parameters.AddWithValue("@NameOfDrawing", .NameOfDrawing & "")
                    SQLcom.Parameters.AddWithValue("@Remarks", .Remarks & "")
                    SQLcom.Parameters.AddWithValue("@Published", .Published)
                    SQLcom.Parameters.AddWithValue("@DrawingSize", .DrawingSize)
                    SQLcom.Parameters.AddWithValue("@extra2", .Extra2 & "")
                    SQLcom.Parameters.AddWithValue("@SortOrder", .SortOrder)
                    SQLcom.Parameters.AddWithValue("@Deleted", .Deleted)
                    SQLcom.Parameters.AddWithValue("@Extra1", .Extra1 & "")
                    SQLcom.Parameters.Add("@LastUpdateDate", Data.SqlDbType.DateTime).Value = .LastUpdateDate
                End With
                SQLcom.ExecuteNonQuery()
                SQL.generalSQL.CommitTransaction(lng_Transaction)
        End Select
        Exit Sub

ErrHandler:

        ' The provider is read again here rather than stored, so DATABASE_NAME must not change
        ' between BeginTransaction and this rollback.
        If lng_Transaction > 0 Then
            Select Case general.DATABASE_NAME
                Case 1 : OleDb.generalOLEDB.RollBackTransaction(lng_Transaction)
                Case 2 : SQL.generalSQL.RollBackTransaction(lng_Transaction)
            End Select
        End If
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub
    ''' <summary>
    ''' The DataSet must hold at least three tables: 0 with drawing rows, 1 with drawing-parameter
    ''' rows and 2 with parameter-description rows. Each needs a Deleted column and the ID and value
    ''' columns read below. One transaction spans the whole batch and is committed only after all
    ''' three tables are processed; an error on any row rolls it back and re-raises.
    ''' </summary>
    Public Sub addDrawingData(ByVal a_dts_DrawingData As DataSet)
        On Error GoTo ErrHandler

        Dim lng_count As Long
        Dim lngTransactionhandler As Long
        Dim blnIsSQL As Boolean
        blnIsSQL = False
        Select Case general.DATABASE_NAME
            Case 1 : blnIsSQL = False
            Case 2 : blnIsSQL = True
        End Select
        ' The transaction is opened before the Nothing check, so a call with a Nothing DataSet
        ' skips all three sections but still begins and commits a transaction.
        If blnIsSQL Then
            lngTransactionhandler = SQL.generalSQL.BeginTransaction
        Else
            lngTransactionhandler = OleDb.generalOLEDB.BeginTransaction()
        End If
        Dim obj_DrawingLib As doDrawingLibrary
        Dim obj_DrawingParam As doDrawingParameters
        Dim obj_ParamDescLang As dotbParameterDescriptionLang
        Dim strSQL As String
        Dim dbl_ID As Double
        Dim str_TableName As String

        '/////////////////////////////////////////////////////////////////////////////
        '/////       DrawingLibrary DataGroup
        '/////////////////////////////////////////////////////////////////////////////
        If Not IsNothing(a_dts_DrawingData) Then
            ' Drawings come first so that parameter rows in Tables(1) can refer to drawings
            ' inserted earlier in the same call, and parameters come before descriptions for the
            ' same reason.
            If a_dts_DrawingData.Tables(0).Rows.Count > 0 Then
                a_dts_DrawingData.Tables(0).Select("1=1", "DrawingIDP")
                For lng_count = 0 To a_dts_DrawingData.Tables(0).Rows.Count - 1
                    ' A Deleted value of 1 removes the drawing and everything attached to it; any
                    ' other value, with 0 passed as FixNullLong's fallback, leads to an edit or an
                    ' insert.
                    If basGeneralServer.FixNullLong(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("Deleted"), 0) = 1 Then
                        ' DrawingIDP is read as Double and concatenated into each delete below, so
                        ' a key of 15 gives "... = 15".
                        dbl_ID = CDbl(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("DrawingIDP"))
                        ' Builds the per-category data table name from the row, e.g. CategoryIDF 3
                        ' and SubCategoryIDF 7 give "3|7D"; deleteDBCleaner_Delete drops a table
                        ' named by the same pattern.
                        str_TableName = CStr(CLng(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("CategoryIDF"))) & "|" & CStr(CLng(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("SubCategoryIDF"))) & "D"
                        If blnIsSQL Then
                            ' The table is checked first because a DELETE against a missing table
                            ' raises, which would roll back the whole batch.
                            If SQL.generalSQL.IsTableExist(str_TableName) Then
                                strSQL = "Delete from [" & str_TableName & "] where DrawingID=" & dbl_ID
                                SQL.generalSQL.Execute(strSQL)
                            End If
                            ' Deletion runs from the outermost dependants inward: the descriptions
                            ' of this drawing's parameters (found through the join), then the
                            ' parameters, the PDF rows and finally the drawing itself. This order
                            ' means no remaining row refers to one already removed.
                            strSQL = "Delete FROM tbParameterDescriptionLang WHERE tbParameterDescriptionLang.descriptionIDP IN (SELECT tbParameterDescriptionLang.descriptionIDP FROM tbDrawingParameters INNER JOIN tbParameterDescriptionLang ON tbDrawingParameters.DrawingParametersIDP = tbParameterDescriptionLang.drawingparameterIDF WHERE tbDrawingParameters.DrawingLibraryIDF=" & dbl_ID & ")"
                            SQL.generalSQL.Execute(strSQL)
                            strSQL = "DELETE FROM tbDrawingParameters WHERE tbDrawingParameters.DrawingLibraryIDF =" & dbl_ID
                            SQL.generalSQL.Execute(strSQL)
                            strSQL = "DELETE FROM tbDrawingLibrary_PDF WHERE tbDrawingLibrary_PDF.DrawingLibraryIDF= " & dbl_ID
                            SQL.generalSQL.Execute(strSQL)
                            strSQL = "delete from tbDrawingLibrary where tbDrawingLibrary.DrawingIDP = " & dbl_ID
                            SQL.generalSQL.Execute(strSQL)

                        Else
                            If OleDb.generalOLEDB.IsTableExist(str_TableName) Then
                                ' The OLE DB branch issues the same five deletes in the DELETE
                                ' table.* FROM form; both branches have to be kept in step when
                                ' either is changed.
                                strSQL = "Delete [" & str_TableName & "].* from [" & str_TableName & "] where DrawingID=" & dbl_ID
                                OleDb.generalOLEDB.Execute(strSQL)
                            End If
                            strSQL = "Delete tbParameterDescriptionLang.* FROM tbParameterDescriptionLang WHERE tbParameterDescriptionLang.descriptionIDP IN (SELECT tbParameterDescriptionLang.descriptionIDP FROM tbDrawingParameters INNER JOIN tbParameterDescriptionLang ON tbDrawingParameters.DrawingParametersIDP = tbParameterDescriptionLang.drawingparameterIDF WHERE tbDrawingParameters.DrawingLibraryIDF=" & dbl_ID & ")"
                            OleDb.generalOLEDB.Execute(strSQL)
                            strSQL = "DELETE tbDrawingParameters.* FROM tbDrawingParameters WHERE tbDrawingParameters.DrawingLibraryIDF =" & dbl_ID
                            OleDb.generalOLEDB.Execute(strSQL)
                            strSQL = "DELETE tbDrawingLibrary_PDF.* FROM tbDrawingLibrary_PDF WHERE tbDrawingLibrary_PDF.DrawingLibraryIDF= " & dbl_ID
                            OleDb.generalOLEDB.Execute(strSQL)
                            strSQL = "delete tbDrawingLibrary.* from tbDrawingLibrary where tbDrawingLibrary.DrawingIDP = " & dbl_ID
                            OleDb.generalOLEDB.Execute(strSQL)

                        End If
                    Else
                        ' A record returned by DrawingLIBManager leads to an update, and a Nothing
                        ' result leads to an insert. Published and Extra1 are not read from the
                        ' row, so an edit keeps the values the manager returned and an insert
                        ' keeps those of the new object.
                        obj_DrawingLib = g_obj_MD.DrawingLIBManager.getdoDrawingLibrary(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("DrawingIDP"))
                        If Not IsNothing(obj_DrawingLib) Then
                            With obj_DrawingLib
                                ' CLng, CDbl, CInt and CDate raise on a DBNull, so CategoryIDF,
                                ' DrawingIDP, DrawingSize and LastUpdateDate must be present.
                                ' SubCategoryIDF, Deleted and SortOrder go through FixNullLong
                                ' with a fallback of 0, and the text columns use & "", which turns
                                ' a DBNull into empty text.
                                .CategoryIDF = CLng(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("CategoryIDF"))
                                .Deleted = basGeneralServer.FixNullLong(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("Deleted"), 0)
                                .DrawingIDP = CDbl(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("DrawingIDP"))
                                .DrawingSize = CInt(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("DrawingSize"))
                                .Extra2 = a_dts_DrawingData.Tables(0).Rows(lng_count).Item("Extra2") & ""
                                .NameOfDrawing = a_dts_DrawingData.Tables(0).Rows(lng_count).Item("NameOfDrawing") & ""
                                .Remarks = a_dts_DrawingData.Tables(0).Rows(lng_count).Item("Remarks") & ""
                                .SubCategoryIDF = basGeneralServer.FixNullLong(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("SubCategoryIDF"), 0)
                                .LastUpdateDate = CDate(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("LastUpdateDate"))
                                .SortOrder = basGeneralServer.FixNullLong(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("SortOrder"), 0)

                            End With
                            ' EditdoDrawingLibrary opens and commits its own transaction through
                            ' the same helper while this method's transaction is still open.
                            EditdoDrawingLibrary(obj_DrawingLib)
                        Else

                            ' getNewdoDrawingLibrary supplies the blank object and DrawingIDP is
                            ' then copied from the row, so the inserted drawing keeps the key used
                            ' in the DataSet and parameter rows that point at it still match.
                            obj_DrawingLib = g_obj_MD.DrawingLIBManager.getNewdoDrawingLibrary()
                            With obj_DrawingLib
                                .CategoryIDF = CLng(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("CategoryIDF"))
                                .Deleted = basGeneralServer.FixNullLong(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("Deleted"), 0)
                                .DrawingIDP = CDbl(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("DrawingIDP"))
                                .DrawingSize = CInt(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("DrawingSize"))
                                .Extra2 = a_dts_DrawingData.Tables(0).Rows(lng_count).Item("Extra2") & ""
                                .NameOfDrawing = a_dts_DrawingData.Tables(0).Rows(lng_count).Item("NameOfDrawing") & ""
                                .Remarks = a_dts_DrawingData.Tables(0).Rows(lng_count).Item("Remarks") & ""
                                .SubCategoryIDF = basGeneralServer.FixNullLong(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("SubCategoryIDF"), 0)
                                .LastUpdateDate = CDate(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("LastUpdateDate"))
                                .SortOrder = basGeneralServer.FixNullLong(a_dts_DrawingData.Tables(0).Rows(lng_count).Item("SortOrder"), 0)
                            End With

                            ' A name already used in the same category and subcategory, or a
                            ' missing category or subcategory, is caught by InsertValidations here
                            ' and ends the whole batch through ErrHandler.
                            AdddoDrawingLibrary(obj_DrawingLib)
                        End If
                    End If
                Next
            End If
        End If
        '/////////////////////////////////////////////////////////////////////////////
        '/////       DrawingParameters DataGroup
        '/////////////////////////////////////////////////////////////////////////////
        If Not IsNothing(a_dts_DrawingData) Then
            If a_dts_DrawingData.Tables(1).Rows.Count > 0 Then
                For lng_count = 0 To a_dts_DrawingData.Tables(1).Rows.Count - 1
                    ' A deleted parameter takes its description rows with it before the parameter
                    ' row itself is removed.
                    If basGeneralServer.FixNullLong(a_dts_DrawingData.Tables(1).Rows(lng_count).Item("Deleted"), 0) = 1 Then
                        dbl_ID = CDbl(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("DrawingParametersIDP"))
                        If blnIsSQL Then
                            strSQL = "DELETE FROM tbParameterDescriptionLang WHERE tbParameterDescriptionLang.drawingparameterIDF=" & dbl_ID
                            SQL.generalSQL.Execute(strSQL)
                            strSQL = "DELETE FROM tbDrawingParameters WHERE tbDrawingParameters.DrawingParametersIDP=" & dbl_ID
                            SQL.generalSQL.Execute(strSQL)
                        Else
                            strSQL = "DELETE tbParameterDescriptionLang.* FROM tbParameterDescriptionLang WHERE tbParameterDescriptionLang.drawingparameterIDF=" & dbl_ID
                            OleDb.generalOLEDB.Execute(strSQL)
                            strSQL = "DELETE tbDrawingParameters.* FROM tbDrawingParameters WHERE tbDrawingParameters.DrawingParametersIDP=" & dbl_ID
                            OleDb.generalOLEDB.Execute(strSQL)
                        End If
                    Else
                        ' Update versus insert is decided as in the drawing section, keyed on
                        ' DrawingParametersIDP and the parameter manager's lookup.
                        obj_DrawingParam = g_obj_MD.DrawingParameterManager.getdoDrawingParameters(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("DrawingParametersIDP"))
                        If Not IsNothing(obj_DrawingParam) Then
                            With obj_DrawingParam
                                ' DrawingLibraryIDF and DrawingParametersIDP are assigned straight
                                ' from the row, so any conversion depends on the property types of
                                ' doDrawingParameters.
                                .DrawingLibraryIDF = a_dts_drawingdata.Tables(1).Rows(lng_count).Item("DrawingLibraryIDF")
                                .DrawingParametersIDP = a_dts_drawingdata.Tables(1).Rows(lng_count).Item("DrawingParametersIDP")
                                ' Param1, Param3, Param9 and Param21 are text and go through & "",
                                ' while the other seventeen ParamN values are numbers passed
                                ' through FixNullDouble with a fallback of 0.
                                .Param1 = a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param1") & ""
                                .Param2 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param2"), 0)
                                .Param3 = a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param3") & ""
                                .Param4 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param4"), 0)
                                .Param5 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param5"), 0)
                                .Param6 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param6"), 0)
                                .Param7 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param7"), 0)
                                .Param8 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param8"), 0)
                                .Param9 = a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param9") & ""
                                .Param10 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param10"), 0)
                                .LastUpdateDate = CDate(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("LastUpdateDate"))
                                .Param11 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param11"), 0)
                                .Param12 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param12"), 0)
                                .Param13 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param13"), 0)
                                .Param14 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param14"), 0)
                                .Param15 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param15"), 0)
                                .Param16 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param16"), 0)
                                .Param17 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param17"), 0)
                                .Param18 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param18"), 0)
                                .Param19 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param19"), 0)
                                .Param20 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param20"), 0)
                                .Param21 = a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param21") & ""

                            End With
                            g_obj_MD.DrawingParameterManager.editdoDrawingParameters(obj_DrawingParam)
                        Else
                            obj_DrawingParam = g_obj_MD.DrawingParameterManager.getNewdoDrawingParameter()
                            With obj_DrawingParam
                                .DrawingLibraryIDF = a_dts_drawingdata.Tables(1).Rows(lng_count).Item("DrawingLibraryIDF")
                                .DrawingParametersIDP = a_dts_drawingdata.Tables(1).Rows(lng_count).Item("DrawingParametersIDP")
                                .Param1 = a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param1") & ""
                                .Param2 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param2"), 0)
                                .Param3 = a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param3") & ""
                                .Param4 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param4"), 0)
                                .Param5 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param5"), 0)
                                .Param6 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param6"), 0)
                                .Param7 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param7"), 0)
                                .Param8 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param8"), 0)
                                .Param9 = a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param9") & ""
                                .Param10 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param10"), 0)
                                ' Here LastUpdateDate is assigned without CDate, unlike the edit
                                ' branch, so the conversion is left to the property's type.
                                .LastUpdateDate = a_dts_drawingdata.Tables(1).Rows(lng_count).Item("LastUpdateDate")
                                .Param11 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param11"), 0)
                                .Param12 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param12"), 0)
                                .Param13 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param13"), 0)
                                .Param14 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param14"), 0)
                                .Param15 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param15"), 0)
                                .Param16 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param16"), 0)
                                .Param17 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param17"), 0)
                                .Param18 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param18"), 0)
                                .Param19 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param19"), 0)
                                .Param20 = basGeneralServer.FixNullDouble(a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param20"), 0)
                                .Param21 = a_dts_drawingdata.Tables(1).Rows(lng_count).Item("Param21") & ""
                            End With
                            obj_DrawingParam = g_obj_MD.DrawingParameterManager.adddoDrawingParameters(obj_DrawingParam)
                        End If
                    End If
                Next
            End If
        End If

        '/////////////////////////////////////////////////////////////////////////////
        '/////       ParameterDescriptionLang
        '/////////////////////////////////////////////////////////////////////////////
        If Not IsNothing(a_dts_drawingdata) Then
            ' Descriptions are processed last, after any parameter they point at has been added or
            ' edited above.
            If a_dts_drawingdata.Tables(2).Rows.Count > 0 Then
                For lng_count = 0 To a_dts_drawingdata.Tables(2).Rows.Count - 1
                    If basGeneralServer.FixNullLong(a_dts_drawingdata.Tables(2).Rows(lng_count).Item("Deleted"), 0) = 1 Then
                        dbl_ID = CDbl(a_dts_drawingdata.Tables(2).Rows(lng_count).Item("descriptionIDP"))
                        ' The same plain DELETE FROM text serves both providers here, unlike the
                        ' drawing and parameter deletes above.
                        strSQL = "DELETE FROM tbParameterDescriptionLang WHERE tbParameterDescriptionLang.descriptionIDP = " & dbl_ID
                        If blnIsSQL Then
                            SQL.generalSQL.Execute(strSQL)
                        Else
                            OleDb.generalOLEDB.Execute(strSQL)
                        End If
                    Else
                        ' Existing descriptions keep their own descriptionIDP and only have the
                        ' parent key, the four language texts and the date refreshed; new ones
                        ' take descriptionIDP from the row.
                        obj_ParamDescLang = g_obj_MD.ParameterDesciptionLang.getdotbParameterDescriptionLang(a_dts_drawingdata.Tables(2).Rows(lng_count).Item("descriptionIDP"))
                        If Not IsNothing(obj_ParamDescLang) Then
                            With obj_ParamDescLang
                                .drawingparameterIDF = a_dts_drawingdata.Tables(2).Rows(lng_count).Item("drawingparameterIDF")
                                .English = a_dts_drawingdata.Tables(2).Rows(lng_count).Item("English") & ""
                                .French = a_dts_drawingdata.Tables(2).Rows(lng_count).Item("French") & ""
                                .German = a_dts_drawingdata.Tables(2).Rows(lng_count).Item("German") & ""
                                .Italian = a_dts_drawingdata.Tables(2).Rows(lng_count).Item("Italian") & ""
                                .LastUpdateDate = CDate(a_dts_drawingdata.Tables(2).Rows(lng_count).Item("LastUpdateDate"))
                            End With
                            g_obj_MD.ParameterDesciptionLang.editddotbParameterDescriptionLang(obj_ParamDescLang)
                        Else
                            obj_ParamDescLang = g_obj_MD.ParameterDesciptionLang.getNewdotbParameterDescriptionLang()
                            With obj_ParamDescLang
                                ' CInt raises on a DBNull or on a key above 2,147,483,647, which
                                ' ends the batch and rolls it back.
                                .descriptionIDP = CInt(a_dts_drawingdata.Tables(2).Rows(lng_count).Item("descriptionIDP"))
                                .drawingparameterIDF = a_dts_drawingdata.Tables(2).Rows(lng_count).Item("drawingparameterIDF")
                                .English = a_dts_drawingdata.Tables(2).Rows(lng_count).Item("English") & ""
                                .French = a_dts_drawingdata.Tables(2).Rows(lng_count).Item("French") & ""
                                .German = a_dts_drawingdata.Tables(2).Rows(lng_count).Item("German") & ""
                                .Italian = a_dts_drawingdata.Tables(2).Rows(lng_count).Item("Italian") & ""
                                .LastUpdateDate = CDate(a_dts_drawingdata.Tables(2).Rows(lng_count).Item("LastUpdateDate"))
                            End With
                            obj_ParamDescLang = g_obj_MD.ParameterDesciptionLang.adddotbParameterDescriptionLang(obj_ParamDescLang)

                        End If
                    End If

                Next
            End If

        End If

        ' Reached only when every row of all three tables succeeded; this single commit ends the
        ' outer transaction begun at the top.
        If blnIsSQL Then
            SQL.generalSQL.CommitTransaction(lngTransactionhandler)
        Else
            OleDb.generalOLEDB.CommitTransaction(lngTransactionhandler)
        End If

        Exit Sub
ErrHandler:
        ' A handle of 0 means BeginTransaction never returned, for example when the provider call
        ' itself failed.
        If lngTransactionhandler > 0 Then
            If blnIsSQL Then
                SQL.generalSQL.RollBackTransaction(lngTransactionhandler)
            Else
                OleDb.generalOLEDB.RollBackTransaction(lngTransactionhandler)
            End If
        End If
        ' The error is passed on unchanged after the rollback.
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Sub
    ''' <summary>
    ''' Removes the data table for one category/subcategory pair and clears the published flag on
    ''' every drawing in that pair, both in one transaction. For category 3 and subcategory 7 it
    ''' runs DROP table [3|7D] and then sets published to 0 where categoryIDF=3 AND
    ''' subCategoryIDF=7.
    ''' </summary>
    Public Sub deleteDBCleaner_Delete(ByVal a_lng_CategoryID As Long, ByVal a_lng_SubcategoryID As Long)
        On Error GoTo ErrHandler
        Dim strSQL As String
        Dim lng_Steps As Long
        Dim Tbname As String
        ' Values other than 1 and 2 do nothing and return without an error.
        Select Case general.DATABASE_NAME
            Case 1
                lng_Steps = OleDb.generalOLEDB.BeginTransaction
                ' The + operator concatenates here because CStr makes both operands strings.
                Tbname = CStr(a_lng_CategoryID) + "|" + CStr(a_lng_SubcategoryID)
                ' Unlike addDrawingData, the table's existence is not checked. If the table is
                ' absent the DROP raises, the handler rolls back, and the drawings keep their
                ' published value.
                strSQL = "DROP table [" & Tbname & "D]"
                OleDb.generalOLEDB.Execute(strSQL)
                strSQL = "update tbDrawingLibrary set [published]=0 where categoryIDF=" & a_lng_CategoryID & " AND subCategoryIDF=" & a_lng_SubcategoryID
                OleDb.generalOLEDB.Execute(strSQL)
                OleDb.generalOLEDB.CommitTransaction(lng_Steps)
            Case 2
                lng_Steps = SQL.generalSQL.BeginTransaction
                Tbname = CStr(a_lng_CategoryID) + "|" + CStr(a_lng_SubcategoryID)
                strSQL = "DROP table [" & Tbname & "D]"
                SQL.generalSQL.Execute(strSQL)
                strSQL = "update tbDrawingLibrary set [published]=0 where categoryIDF=" & a_lng_CategoryID & " AND subCategoryIDF=" & a_lng_SubcategoryID
                SQL.generalSQL.Execute(strSQL)
                SQL.generalSQL.CommitTransaction(lng_Steps)
        End Select
        Exit Sub
ErrHandler:
        If lng_Steps > 0 Then
            Select Case general.DATABASE_NAME
                Case 1 : OleDb.generalOLEDB.RollBackTransaction(lng_Steps)
                Case 2 : SQL.generalSQL.RollBackTransaction(lng_Steps)
            End Select
        End If
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub
    Public Sub addCategory()

    End Sub
    Public Sub addSubCategory()

    End Sub
#Region "Validation Functions"
    ''' <summary>
    ''' Checks a drawing before an update, in this order: the object is set, the name is neither
    ''' blank nor a bare number, the category and subcategory rows exist, and no other drawing in
    ''' the same category and subcategory has the same name. Each failure is reported through
    ''' basGeneralServer.errhandler with its own ErrConst value.
    ''' </summary>
    Private Sub EditValidations(ByVal a_obj_doDrawingLibrary As doDrawingLibrary)
        Dim strSQL As String
        If a_obj_doDrawingLibrary Is Nothing Then basGeneralServer.errhandler(basGeneralServer.ErrConst.err_DrLib_ObjectNotSet, Nothing, "DrawingLibrary Object Not Set", 0)
        ' Trim makes a name of only spaces count as blank; IsNumeric rejects names such as "123"
        ' or "12.5" but accepts "123A".
        If Trim(a_obj_doDrawingLibrary.NameOfDrawing) = vbNullString Then
            basGeneralServer.errhandler(basGeneralServer.ErrConst.err_DrLib_NameNullNotAllowed, Nothing, "Name Of Drawing Null not Allowed.", 0)
        ElseIf IsNumeric(a_obj_doDrawingLibrary.NameOfDrawing) Then
            basGeneralServer.errhandler(basGeneralServer.ErrConst.err_DrLib_NameOnlyNumNotAllowed, Nothing, "Name Of Drawing Only Number Not Allowed.", 0)
        End If

        ' The category check reports err_DrLib_SuuplierDataRefShouldExist and the subcategory
        ' check reports err_DrLib_CategoryRefShouldExist; code that reacts to these constants has
        ' to follow that pairing.
        strSQL = "Select CategoryIDP from tbCategory Where CategoryIDP = " & CStr(a_obj_doDrawingLibrary.CategoryIDF)
        Select Case general.DATABASE_NAME
            Case 1 : If Not OleDb.generalOLEDB.IsRecordExist(strSQL) Then basGeneralServer.errhandler(basGeneralServer.ErrConst.err_DrLib_SuuplierDataRefShouldExist, Nothing, "Category Data reference should Exists...", 0)
            Case 2 : If Not SQL.generalSQL.IsRecordExist(strSQL) Then basGeneralServer.errhandler(basGeneralServer.ErrConst.err_DrLib_SuuplierDataRefShouldExist, Nothing, "Category Data reference should Exists...", 0)
        End Select

        Select Case general.DATABASE_NAME
            Case 1 : strSQL = "Select SubCategoryIDP from tbSubCategory Where SubCategoryIDP = " & CStr(a_obj_doDrawingLibrary.SubCategoryIDF)
                If Not OleDb.generalOLEDB.IsRecordExist(strSQL) Then basGeneralServer.errhandler(basGeneralServer.ErrConst.err_DrLib_CategoryRefShouldExist, Nothing, "SubCategory reference should Exists...", 0)
            Case 2 : strSQL = "Select SubCategoryIDP from tbSubCategory Where SubCategoryIDP = " & CStr(a_obj_doDrawingLibrary.SubCategoryIDF)
                If Not SQL.generalSQL.IsRecordExist(strSQL) Then basGeneralServer.errhandler(basGeneralServer.ErrConst.err_DrLib_CategoryRefShouldExist, Nothing, "SubCategory reference should Exists...", 0)
        End Select

        Select Case general.DATABASE_NAME
            Case 1
                ' Single quotes in the name are doubled for the SQL literal, so Bolt 'A' is
                ' searched as 'Bolt ''A'''. The DrawingIDP <> clause leaves out the drawing being
                ' edited, so saving it under its own unchanged name is not a duplicate.
                strSQL = "select DrawingIDP from tbDrawingLibrary where NameOfDrawing='" & Replace(a_obj_doDrawingLibrary.NameOfDrawing, "'", "''") & "' AND CategoryIDF=" & CStr(a_obj_doDrawingLibrary.CategoryIDF) & " AND subCategoryIDF = " & CStr(a_obj_doDrawingLibrary.SubCategoryIDF) & " AND DrawingIDP <> " & CStr(a_obj_doDrawingLibrary.DrawingIDP)
                If OleDb.generalOLEDB.IsRecordExist(strSQL) Then basGeneralServer.errhandler(basGeneralServer.ErrConst.errDuplicateRecord, "DrawingDO", "Duplicate Drawing in one category", 0)
            Case 2
                strSQL = "select DrawingIDP from tbDrawingLibrary where NameOfDrawing='" & Replace(a_obj_doDrawingLibrary.NameOfDrawing, "'", "''") & "' AND CategoryIDF=" & CStr(a_obj_doDrawingLibrary.CategoryIDF) & " AND SubCategoryIDF = " & CStr(a_obj_doDrawingLibrary.SubCategoryIDF) & " AND DrawingIDP <>" & CStr(a_obj_doDrawingLibrary.DrawingIDP)
                If SQL.generalSQL.IsRecordExist(strSQL) Then basGeneralServer.errhandler(basGeneralServer.ErrConst.errDuplicateRecord, "DrawingDO", "Duplicate Drawing in one category", 0)
        End Select

    End Sub
    ''' <summary>
    ''' Runs the same checks as EditValidations for a new drawing, except that the duplicate search
    ''' does not leave out the drawing's own ID.
    ''' </summary>
    Private Sub InsertValidations(ByVal a_obj_doDrawingLibrary As doDrawingLibrary)
        Dim strSQL As String

        If a_obj_doDrawingLibrary Is Nothing Then basGeneralServer.errhandler(basGeneralServer.ErrConst.err_DrLib_ObjectNotSet, Nothing, "DrawingLibrary Object Not Set", 0)
        If Trim(a_obj_doDrawingLibrary.NameOfDrawing) = vbNullString Then
            basGeneralServer.errhandler(basGeneralServer.ErrConst.err_DrLib_NameNullNotAllowed, Nothing, "Name Of Drawing Null not Allowed.", 0)
        ElseIf IsNumeric(a_obj_doDrawingLibrary.NameOfDrawing) Then
            basGeneralServer.errhandler(basGeneralServer.ErrConst.err_DrLib_NameOnlyNumNotAllowed, Nothing, "Name Of Drawing Only Number Not Allowed.", 0)
        End If

        strSQL = "Select CategoryIDP from tbCategory Where CategoryIDP = " & CStr(a_obj_doDrawingLibrary.CategoryIDF)
        Select Case general.DATABASE_NAME
            Case 1 : If Not OleDb.generalOLEDB.IsRecordExist(strSQL) Then basGeneralServer.errhandler(basGeneralServer.ErrConst.err_DrLib_SuuplierDataRefShouldExist, Nothing, "Category Data reference should Exists...", 0)
            Case 2 : If Not SQL.generalSQL.IsRecordExist(strSQL) Then basGeneralServer.errhandler(basGeneralServer.ErrConst.err_DrLib_SuuplierDataRefShouldExist, Nothing, "Category Data reference should Exists...", 0)
        End Select


        Select Case general.DATABASE_NAME
            Case 1 : strSQL = "Select SubCategoryIDP from tbSubCategory Where SubCategoryIDP = " & CStr(a_obj_doDrawingLibrary.SubCategoryIDF)
                If Not OleDb.generalOLEDB.IsRecordExist(strSQL) Then basGeneralServer.errhandler(basGeneralServer.ErrConst.err_DrLib_CategoryRefShouldExist, Nothing, "SubCategory reference should Exists...", 0)
            Case 2 : strSQL = "Select SubCategoryIDP from tbSubCategory Where SubCategoryIDP = " & CStr(a_obj_doDrawingLibrary.SubCategoryIDF)
                If Not SQL.generalSQL.IsRecordExist(strSQL) Then basGeneralServer.errhandler(basGeneralServer.ErrConst.err_DrLib_CategoryRefShouldExist, Nothing, "SubCategory reference should Exists...", 0)
        End Select


        ' The OLE DB duplicate check matches any row with this name, including ones flagged
        ' deleted, while the SqlClient check adds deleted =0. On SqlClient a name held only by
        ' deleted drawings can therefore be reused.
        Select Case general.DATABASE_NAME
            Case 1
                strSQL = "select DrawingIDP from tbDrawingLibrary where NameOfDrawing='" & Replace(a_obj_doDrawingLibrary.NameOfDrawing, "'", "''") & "' AND CategoryIDF=" & CStr(a_obj_doDrawingLibrary.CategoryIDF) & " AND subCategoryIDF = " & CStr(a_obj_doDrawingLibrary.SubCategoryIDF)
                If OleDb.generalOLEDB.IsRecordExist(strSQL) Then basGeneralServer.errhandler(basGeneralServer.ErrConst.errDuplicateRecord, "DrawingDO", "Duplicate Drawing in one category", 0)
            Case 2
                strSQL = "select DrawingIDP from tbDrawingLibrary where NameOfDrawing='" & Replace(a_obj_doDrawingLibrary.NameOfDrawing, "'", "''") & "' AND CategoryIDF=" & CStr(a_obj_doDrawingLibrary.CategoryIDF) & " AND SubCategoryIDF = " & CStr(a_obj_doDrawingLibrary.SubCategoryIDF) & " AND deleted =0"
                If SQL.generalSQL.IsRecordExist(strSQL) Then basGeneralServer.errhandler(basGeneralServer.ErrConst.errDuplicateRecord, "DrawingDO", "Duplicate Drawing in one category", 0)
        End Select
    End Sub
#End Region

End Class
