Imports DORNERIO.OleDb
Imports DORNERIO.SQL

''' <summary>
''' Data-access manager for the tbDrawingParameters table that turns rows into doDrawingParameters
''' objects and back. Every operation branches on the global DATABASE_NAME: DATABASENAME.Access goes
''' through the generalOLEDB helpers and DATABASENAME.SQLServer through the generalSQL helpers. Add,
''' edit and delete each open a transaction on the shared helper connection, run one command inside
''' it, then commit. On error they roll back by the returned transaction ID and re-raise.
''' </summary>
Public Class doDrawingParametersManager

   ''' <summary>
   ''' Sort orders understood by CreateOrderString; NotOrdered is the only member and still sorts by
   ''' the primary key.
   ''' </summary>
   Public Enum EnumdoDrawingParametersOrder
      NotOrdered = 1
   End Enum
   ''' <summary>
   ''' Read by CreateOrderString each time getAlldoDrawingParameterss builds its query; the
   ''' constructor sets it to NotOrdered, and any value outside the enum leaves the query without an
   ''' ORDER BY.
   ''' </summary>
   Public OrderInfo As EnumdoDrawingParametersOrder
#Region "CRUD Operations"

#Region "    // Add Method    "
   ''' <summary>
   ''' Inserts one row with all 24 columns, including DrawingParametersIDP, which the caller must
   ''' already have set because nothing here generates the key. On success it returns the same
   ''' object it was given. On failure the transaction is rolled back and the error is raised again
   ''' to the caller.
   ''' </summary>
   Public Function adddoDrawingParameters(ByVal a_obj_doDrawingParameters As doDrawingParameters) As doDrawingParameters

      ' Any runtime error in the body jumps to Error_Renamed below, which is the only place where
      ' the transaction is rolled back.
      On Error GoTo Error_Renamed

      ' Runs before any transaction is opened, so if validation fails, the transaction ID is still
      ' 0 and the handler skips the rollback.
      insertValidations(a_obj_doDrawingParameters)

      Select Case DATABASE_NAME
         Case DATABASENAME.Access
         Case DATABASENAME.SQLServer
      End Select

      Dim l_str_Insert As String
      ' Stays 0 until BeginTransaction returns; the handler tests for a value above 0 so it only
      ' rolls back a transaction this call actually opened.
      Dim l_lng_TransactionID As Long

      'Get the new code for adding the new record to the database table
      Select Case DATABASE_NAME
         Case DATABASENAME.Access
            Dim l_cmd_Command As System.Data.OleDb.OleDbCommand

            ' The column list and the placeholder list must stay in the same order. OleDb binds
            ' parameters by position, not by name, so the AddWithValue calls below must also
            ' follow this exact sequence, or values land in the wrong columns.
            l_str_Insert = "Insert into tbDrawingParameters (" & _
                           "[DrawingParametersIDP], " & _
                           " [DrawingLibraryIDF], " & _
                           " [Param1], " & _
                           "[Param2], " & _
                           " [Param3], " & _
                           " [Param4]," & _
                           "[Param5], " & _
                           " [Param6], " & _
                           " [Param7], " & _
                           "[Param8], " & _
                           " [Param9], " & _
                           " [Param10], " & _
                           "[lastupdatedate], " & _
                           "[Param11], " & _
                           "[Param12], " & _
                           "[Param13], " & _
                           "[Param14], " & _
                           "[Param15], " & _
                           "[Param16], " & _
                           "[Param17], " & _
                           "[Param18], " & _
                           "[Param19], " & _
                           "[Param20], " & _
                           "[Param21])" & _
                           " Values(" & _
                           "@DrawingParametersIDP, " & _
                           "@DrawingLibraryIDF, " & _
                           "@Param1, " & _
                           "@Param2, " & _
                           "@Param3, " & _
                           "@Param4, " & _
                           "@Param5, " & _
                           "@Param6, " & _
                           "@Param7, " & _
                           "@Param8, " & _
                           "@Param9, " & _
                           "@Param10, " & _
                           "@lastupdatedate, " & _
                           "@Param11, " & _
                           "@Param12, " & _
                           "@Param13, " & _
                           "@Param14, " & _
                           "@Param15, " & _
                           "@Param16, " & _
                           "@Param17, " & _
                           "@Param18, " & _
                           "@Param19, " & _
                           "@Param20, " & _
                           "@Param21)"

            ' The transaction must be started before the command is built, because the command
            ' picks up generalOLEDB.m_trn_Transaction at construction and would otherwise run
            ' outside it.
            l_lng_TransactionID = generalOLEDB.BeginTransaction()

            l_cmd_Command = New System.Data.OleDb.OleDbCommand(l_str_Insert, generalOLEDB.m_cn_OLEDBConnection, generalOLEDB.m_trn_Transaction)
            l_cmd_Command.Parameters.AddWithValue("@DrawingParametersIDP", a_obj_doDrawingParameters.DrawingParametersIDP)
            l_cmd_Command.Parameters.AddWithValue("@DrawingLibraryIDF", a_obj_doDrawingParameters.DrawingLibraryIDF)
            ' Concatenating with an empty string turns a Nothing string into "", so Param1,
            ' Param3, Param8, Param9, Param10 and Param21 are always sent as text. Param2 and
            ' Param4 to Param7 are passed as they stand on this insert path.
            l_cmd_Command.Parameters.AddWithValue("@Param1", a_obj_doDrawingParameters.Param1 & "")
            l_cmd_Command.Parameters.AddWithValue("@Param2", a_obj_doDrawingParameters.Param2)
            l_cmd_Command.Parameters.AddWithValue("@Param3", a_obj_doDrawingParameters.Param3 & "")
            l_cmd_Command.Parameters.AddWithValue("@Param4", a_obj_doDrawingParameters.Param4)
            l_cmd_Command.Parameters.AddWithValue("@Param5", a_obj_doDrawingParameters.Param5)
            l_cmd_Command.Parameters.AddWithValue("@Param6", a_obj_doDrawingParameters.Param6)
            l_cmd_Command.Parameters.AddWithValue("@Param7", a_obj_doDrawingParameters.Param7)
            l_cmd_Command.Parameters.AddWithValue("@Param8", a_obj_doDrawingParameters.Param8 & "")
            l_cmd_Command.Parameters.AddWithValue("@Param9", a_obj_doDrawingParameters.Param9 & "")
            l_cmd_Command.Parameters.AddWithValue("@Param10", a_obj_doDrawingParameters.Param10 & "")
            ' LastUpdateDate is bound with an explicit OleDbType.Date instead of AddWithValue, so
            ' the provider gets a date type whatever the property holds.
            l_cmd_Command.Parameters.Add("@lastupdatedate", System.Data.OleDb.OleDbType.Date).Value = a_obj_doDrawingParameters.LastUpdateDate

            ' Param11 to Param20 go through FixNullDouble with a 0R default before binding; this
            ' is the numeric group of columns.
            l_cmd_Command.Parameters.AddWithValue("@Param11", FixNullDouble(a_obj_doDrawingParameters.Param11, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param12", FixNullDouble(a_obj_doDrawingParameters.Param12, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param13", FixNullDouble(a_obj_doDrawingParameters.Param13, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param14", FixNullDouble(a_obj_doDrawingParameters.Param14, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param15", FixNullDouble(a_obj_doDrawingParameters.Param15, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param16", FixNullDouble(a_obj_doDrawingParameters.Param16, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param17", FixNullDouble(a_obj_doDrawingParameters.Param17, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param18", FixNullDouble(a_obj_doDrawingParameters.Param18, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param19", FixNullDouble(a_obj_doDrawingParameters.Param19, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param20", FixNullDouble(a_obj_doDrawingParameters.Param20, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param21", a_obj_doDrawingParameters.Param21 & "")

            ' If execution throws, control jumps to the handler before CommitTransaction, so the
            ' insert is never committed.
            l_cmd_Command.ExecuteNonQuery()

            generalOLEDB.CommitTransaction(l_lng_TransactionID)

         Case DATABASENAME.SQLServer

            Dim l_cmd_Command As SqlClient.SqlCommand

            ' Same statement text as the Access branch. SqlClient binds by name, but keeping both
            ' branches identical means a column change only has to be made the same way twice.
            l_str_Insert = "Insert into tbDrawingParameters (" & _
                           "[DrawingParametersIDP], " & _
                           " [DrawingLibraryIDF], " & _
                           " [Param1], " & _
                           "[Param2], " & _
                           " [Param3], " & _
                           " [Param4]," & _
                           "[Param5], " & _
                           " [Param6], " & _
                           " [Param7], " & _
                           "[Param8], " & _
                           " [Param9], " & _
                           " [Param10], " & _
                           "[lastupdatedate], " & _
                           "[Param11], " & _
                           "[Param12], " & _
                           "[Param13], " & _
                           "[Param14], " & _
                           "[Param15], " & _
                           "[Param16], " & _
                           "[Param17], " & _
                           "[Param18], " & _
                           "[Param19], " & _
                           "[Param20], " & _
                           "[Param21])" & _
                           " Values(" & _
                           "@DrawingParametersIDP, " & _
                           "@DrawingLibraryIDF, " & _
                           "@Param1, " & _
                           "@Param2, " & _
                           "@Param3, " & _
                           "@Param4, " & _
                           "@Param5, " & _
                           "@Param6, " & _
                           "@Param7, " & _
                           "@Param8, " & _
                           "@Param9, " & _
                           "@Param10, " & _
                           "@lastupdatedate, " & _
                           "@Param11, " & _
                           "@Param12, " & _
                           "@Param13, " & _
                           "@Param14, " & _
                           "@Param15, " & _
                           "@Param16, " & _
                           "@Param17, " & _
                           "@Param18, " & _
                           "@Param19, " & _
                           "@Param20, " & _
                           "@Param21)"

            ' The SQL Server path uses the separate generalSQL connection and transaction; the ID
            ' it returns is what the handler rolls back.
            l_lng_TransactionID = generalSQL.BeginTransaction()

            l_cmd_Command = New SqlClient.SqlCommand(l_str_Insert, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
            l_cmd_Command.Parameters.AddWithValue("@DrawingParametersIDP", a_obj_doDrawingParameters.DrawingParametersIDP)
            l_cmd_Command.Parameters.AddWithValue("@DrawingLibraryIDF", a_obj_doDrawingParameters.DrawingLibraryIDF)
            l_cmd_Command.Parameters.AddWithValue("@Param1", a_obj_doDrawingParameters.Param1 & "")
            l_cmd_Command.Parameters.AddWithValue("@Param2", a_obj_doDrawingParameters.Param2)
            l_cmd_Command.Parameters.AddWithValue("@Param3", a_obj_doDrawingParameters.Param3 & "")
            l_cmd_Command.Parameters.AddWithValue("@Param4", a_obj_doDrawingParameters.Param4)
            l_cmd_Command.Parameters.AddWithValue("@Param5", a_obj_doDrawingParameters.Param5)
            l_cmd_Command.Parameters.AddWithValue("@Param6", a_obj_doDrawingParameters.Param6)
            l_cmd_Command.Parameters.AddWithValue("@Param7", a_obj_doDrawingParameters.Param7)
            l_cmd_Command.Parameters.AddWithValue("@Param8", a_obj_doDrawingParameters.Param8 & "")
            l_cmd_Command.Parameters.AddWithValue("@Param9", a_obj_doDrawingParameters.Param9 & "")
            l_cmd_Command.Parameters.AddWithValue("@Param10", a_obj_doDrawingParameters.Param10 & "")
            ' Explicit SqlDbType.DateTime for the timestamp, matching the typed binding used on
            ' the Access path.
            l_cmd_Command.Parameters.Add("@lastupdatedate", SqlDbType.DateTime).Value = a_obj_doDrawingParameters.LastUpdateDate

            l_cmd_Command.Parameters.AddWithValue("@Param11", FixNullDouble(a_obj_doDrawingParameters.Param11, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param12", FixNullDouble(a_obj_doDrawingParameters.Param12, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param13", FixNullDouble(a_obj_doDrawingParameters.Param13, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param14", FixNullDouble(a_obj_doDrawingParameters.Param14, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param15", FixNullDouble(a_obj_doDrawingParameters.Param15, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param16", FixNullDouble(a_obj_doDrawingParameters.Param16, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param17", FixNullDouble(a_obj_doDrawingParameters.Param17, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param18", FixNullDouble(a_obj_doDrawingParameters.Param18, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param19", FixNullDouble(a_obj_doDrawingParameters.Param19, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param20", FixNullDouble(a_obj_doDrawingParameters.Param20, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param21", a_obj_doDrawingParameters.Param21 & "")

            l_cmd_Command.ExecuteNonQuery()

            generalSQL.CommitTransaction(l_lng_TransactionID)

      End Select

      Return a_obj_doDrawingParameters

      Exit Function
' Error path shared by both providers. It rolls back only if a transaction was opened, then
' re-raises with the original number and description and source "doDrawingParameters". Callers
' therefore get an exception rather than a Nothing result.
Error_Renamed:
      ' Rollback The Transaction
      Select Case DATABASE_NAME
         Case DATABASENAME.Access
            If l_lng_TransactionID > 0 Then generalOLEDB.RollBackTransaction(l_lng_TransactionID)
         Case DATABASENAME.SQLServer
            If l_lng_TransactionID > 0 Then generalSQL.RollBackTransaction(l_lng_TransactionID)
      End Select

      adddoDrawingParameters = Nothing
      Err.Raise(Err.Number, "doDrawingParameters", Err.Description)
   End Function
#End Region

#Region "    // Edit  / Update Method    "

   ''' <summary>
   ''' Updates every column except the DrawingParametersIDP key and DrawingLibraryIDF, matching on
   ''' DrawingParametersIDP. It returns True once the command runs. The number of affected rows is
   ''' not checked, so an ID with no row still yields True.
   ''' </summary>
   Public Function editdoDrawingParameters(ByVal a_obj_doDrawingParameters As doDrawingParameters) As Boolean
      On Error GoTo Error_Renamed

      ' Runs before the transaction opens, so any check added to editValidations can stop the
      ' update without needing a rollback.
      editValidations(a_obj_doDrawingParameters)

      Dim l_str_SQL As String
      Dim l_lng_TransactionID As Long

      Select Case DATABASE_NAME
         Case DATABASENAME.Access
            Dim l_cmd_Command As System.Data.OleDb.OleDbCommand

            ' The key is concatenated into the text instead of being bound as a parameter. For
            ' example, ID 42 gives "Where DrawingParametersIDP = 42". As a result, only the 22 SET
            ' placeholders are bound, positionally and in SET order.
            l_str_SQL = "Update tbDrawingParameters set " & _
                        "[Param1] = @Param1, " & _
                        "[Param2] = @Param2, " & _
                        "[Param3] = @Param3, " & _
                        "[Param4] = @Param4, " & _
                        "[Param5] = @Param5, " & _
                        "[Param6] = @Param6, " & _
                        "[Param7] = @Param7, " & _
                        "[Param8] = @Param8 , " & _
                        "[Param9] = @Param9, " & _
                        "[Param10] = @Param10, " & _
                        "[lastupdatedate]=@lastupdatedate, " & _
                        "[Param11]=@Param11, " & _
                        "[Param12]=@Param12, " & _
                        "[Param13]=@Param13, " & _
                        "[Param14]=@Param14, " & _
                        "[Param15]=@Param15, " & _
                        "[Param16]=@Param16, " & _
                        "[Param17]=@Param17, " & _
                        "[Param18]=@Param18, " & _
                        "[Param19]=@Param19, " & _
                        "[Param20]=@Param20, " & _
                        "[Param21]=@Param21 " & _
                        "Where DrawingParametersIDP = " & a_obj_doDrawingParameters.DrawingParametersIDP

            l_lng_TransactionID = generalOLEDB.BeginTransaction()

            l_cmd_Command = New System.Data.OleDb.OleDbCommand(l_str_SQL, generalOLEDB.m_cn_OLEDBConnection, generalOLEDB.m_trn_Transaction)
            l_cmd_Command.Parameters.AddWithValue("@Param1", a_obj_doDrawingParameters.Param1 & "")
            ' On this update path, Param2 and Param4 to Param7 also pass through FixNullDouble
            ' with a 0R default, unlike on the insert path.
            l_cmd_Command.Parameters.AddWithValue("@Param2", FixNullDouble(a_obj_doDrawingParameters.Param2, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param3", a_obj_doDrawingParameters.Param3 & "")
            l_cmd_Command.Parameters.AddWithValue("@Param4", FixNullDouble(a_obj_doDrawingParameters.Param4, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param5", FixNullDouble(a_obj_doDrawingParameters.Param5, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param6", FixNullDouble(a_obj_doDrawingParameters.Param6, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param7", FixNullDouble(a_obj_doDrawingParameters.Param7, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param8", a_obj_doDrawingParameters.Param8 & "")
            l_cmd_Command.Parameters.AddWithValue("@Param9", a_obj_doDrawingParameters.Param9 & "")
            l_cmd_Command.Parameters.AddWithValue("@Param10", a_obj_doDrawingParameters.Param10 & "")
            ' Typed date binding placed between Param10 and Param11 to match the position of
            ' @lastupdatedate in the SET list.
            l_cmd_Command.Parameters.Add("@lastupdatedate", System.Data.OleDb.OleDbType.Date).Value = a_obj_doDrawingParameters.LastUpdateDate
            l_cmd_Command.Parameters.AddWithValue("@Param11", FixNullDouble(a_obj_doDrawingParameters.Param11, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param12", FixNullDouble(a_obj_doDrawingParameters.Param12, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param13", FixNullDouble(a_obj_doDrawingParameters.Param13, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param14", FixNullDouble(a_obj_doDrawingParameters.Param14, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param15", FixNullDouble(a_obj_doDrawingParameters.Param15, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param16", FixNullDouble(a_obj_doDrawingParameters.Param16, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param17", FixNullDouble(a_obj_doDrawingParameters.Param17, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param18", FixNullDouble(a_obj_doDrawingParameters.Param18, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param19", FixNullDouble(a_obj_doDrawingParameters.Param19, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param20", FixNullDouble(a_obj_doDrawingParameters.Param20, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param21", a_obj_doDrawingParameters.Param21 & "")

            l_cmd_Command.ExecuteNonQuery()

            generalOLEDB.CommitTransaction(l_lng_TransactionID)

         Case DATABASENAME.SQLServer

            Dim l_cmd_Command As SqlClient.SqlCommand

            l_str_SQL = "Update tbDrawingParameters set " & _
                        "[Param1] = @Param1, " & _
                        "[Param2] = @Param2, " & _
                        "[Param3] = @Param3, " & _
                        "[Param4] = @Param4, " & _
                        "[Param5] = @Param5, " & _
                        "[Param6] = @Param6, " & _
                        "[Param7] = @Param7, " & _
                        "[Param8] = @Param8 , " & _
                        "[Param9] = @Param9, " & _
                        "[Param10] = @Param10, " & _
                        "[lastupdatedate]=@lastupdatedate, " & _
                        "[Param11]=@Param11, " & _
                        "[Param12]=@Param12, " & _
                        "[Param13]=@Param13, " & _
                        "[Param14]=@Param14, " & _
                        "[Param15]=@Param15, " & _
                        "[Param16]=@Param16, " & _
                        "[Param17]=@Param17, " & _
                        "[Param18]=@Param18, " & _
                        "[Param19]=@Param19, " & _
                        "[Param20]=@Param20, " & _
                        "[Param21]=@Param21 " & _
                        "Where DrawingParametersIDP = " & a_obj_doDrawingParameters.DrawingParametersIDP

            ' The SQL Server branch opens its own transaction on generalSQL before building the
            ' command that is bound to it.
            l_lng_TransactionID = generalSQL.BeginTransaction()

            l_cmd_Command = New SqlClient.SqlCommand(l_str_SQL, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
            l_cmd_Command.Parameters.AddWithValue("@Param1", a_obj_doDrawingParameters.Param1 & "")
            l_cmd_Command.Parameters.AddWithValue("@Param2", FixNullDouble(a_obj_doDrawingParameters.Param2, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param3", a_obj_doDrawingParameters.Param3 & "")
            l_cmd_Command.Parameters.AddWithValue("@Param4", FixNullDouble(a_obj_doDrawingParameters.Param4, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param5", FixNullDouble(a_obj_doDrawingParameters.Param5, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param6", FixNullDouble(a_obj_doDrawingParameters.Param6, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param7", FixNullDouble(a_obj_doDrawingParameters.Param7, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param8", a_obj_doDrawingParameters.Param8 & "")
            l_cmd_Command.Parameters.AddWithValue("@Param9", a_obj_doDrawingParameters.Param9 & "")
            l_cmd_Command.Parameters.AddWithValue("@Param10", a_obj_doDrawingParameters.Param10 & "")
            ' Same typed DateTime binding as the insert, keeping the timestamp column's type
            ' fixed.
            l_cmd_Command.Parameters.Add("@lastupdatedate", SqlDbType.DateTime).Value = a_obj_doDrawingParameters.LastUpdateDate
            l_cmd_Command.Parameters.AddWithValue("@Param11", FixNullDouble(a_obj_doDrawingParameters.Param11, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param12", FixNullDouble(a_obj_doDrawingParameters.Param12, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param13", FixNullDouble(a_obj_doDrawingParameters.Param13, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param14", FixNullDouble(a_obj_doDrawingParameters.Param14, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param15", FixNullDouble(a_obj_doDrawingParameters.Param15, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param16", FixNullDouble(a_obj_doDrawingParameters.Param16, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param17", FixNullDouble(a_obj_doDrawingParameters.Param17, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param18", FixNullDouble(a_obj_doDrawingParameters.Param18, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param19", FixNullDouble(a_obj_doDrawingParameters.Param19, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param20", FixNullDouble(a_obj_doDrawingParameters.Param20, 0R))
            l_cmd_Command.Parameters.AddWithValue("@Param21", a_obj_doDrawingParameters.Param21 & "")

            l_cmd_Command.ExecuteNonQuery()

            generalSQL.CommitTransaction(l_lng_TransactionID)

      End Select
      Return True

      Exit Function
' Same rollback-then-re-raise handling as the insert; the False assignment is followed immediately
' by the re-raise.
Error_Renamed:
      ' Rollback The Transaction
      Select Case DATABASE_NAME
         Case DATABASENAME.Access
            If l_lng_TransactionID > 0 Then generalOLEDB.RollBackTransaction(l_lng_TransactionID)
         Case DATABASENAME.SQLServer
            If l_lng_TransactionID > 0 Then generalSQL.RollBackTransaction(l_lng_TransactionID)
      End Select
      editdoDrawingParameters = False
      Err.Raise(Err.Number, "doDrawingParameters", Err.Description)
   End Function
#End Region

#Region "    // Delete Method    "

   ''' <summary>
   ''' Deletes the row whose DrawingParametersIDP equals the argument and returns True once the
   ''' command runs, whether or not a row matched. Errors roll back and are re-raised like the other
   ''' writes.
   ''' </summary>
   Public Function deletedoDrawingParameters(ByVal l_lng_doDrawingParametersID As Long) As Boolean

      On Error GoTo Error_Renamed

      'Business Validations. 

      ' call Delete Validations

      deleteValidations(l_lng_doDrawingParametersID)

      Dim l_str_SQL As String
      Dim l_lng_TransactionID As Long

      ' Built once before the provider branch because there are no parameters; ID 7 gives "Delete
      ' from tbDrawingParameters Where DrawingParametersIDP = 7".
      l_str_SQL = "Delete from tbDrawingParameters Where DrawingParametersIDP = " & l_lng_doDrawingParametersID
      Select Case DATABASE_NAME
         Case DATABASENAME.Access
            Dim l_cmd_Command As System.Data.OleDb.OleDbCommand
            ' Begin, build the command on the helper's connection and transaction, execute, then
            ' commit: this order is needed so the delete is part of the transaction.
            l_lng_TransactionID = generalOLEDB.BeginTransaction()
            l_cmd_Command = New System.Data.OleDb.OleDbCommand(l_str_SQL, generalOLEDB.m_cn_OLEDBConnection, generalOLEDB.m_trn_Transaction)
            l_cmd_Command.ExecuteNonQuery()
            generalOLEDB.CommitTransaction(l_lng_TransactionID)
         Case DATABASENAME.SQLServer
            Dim l_cmd_Command As SqlClient.SqlCommand

            l_lng_TransactionID = generalSQL.BeginTransaction()
            l_cmd_Command = New SqlClient.SqlCommand(l_str_SQL, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
            l_cmd_Command.ExecuteNonQuery()
            generalSQL.CommitTransaction(l_lng_TransactionID)

      End Select
      Return True

      Exit Function
' Rolls back only a transaction opened by this call, then re-raises the original error with source
' "doDrawingParameters".
Error_Renamed:
      ' Rollback The Transaction
      Select Case DATABASE_NAME
         Case DATABASENAME.Access
            If l_lng_TransactionID > 0 Then generalOLEDB.RollBackTransaction(l_lng_TransactionID)
         Case DATABASENAME.SQLServer
            If l_lng_TransactionID > 0 Then generalSQL.RollBackTransaction(l_lng_TransactionID)
      End Select
      deletedoDrawingParameters = False
      Err.Raise(Err.Number, "doDrawingParameters", Err.Description)
   End Function
#End Region

#End Region

#Region "    // New Object    "
   ''' <summary>
   ''' Returns a new, unsaved doDrawingParameters; nothing is written to the database until it is
   ''' passed to adddoDrawingParameters.
   ''' </summary>
   Public Function getNewdoDrawingParameter() As doDrawingParameters
      getNewdoDrawingParameter = New doDrawingParameters
   End Function
#End Region

#Region "    // Helper Functions    "

#Region "        // Delete Helper Functions    "
   ''' <summary>
   ''' Hook called by deletedoDrawingParameters before its transaction begins; its body holds no
   ''' statements.
   ''' </summary>
   Private Sub deleteValidations(ByVal l_lng_doDrawingParametersID As Long)

   End Sub
#End Region

#Region "        // Add helper Functions    "
   ''' <summary>
   ''' Pre-insert checks: the object must be set, and its DrawingLibraryIDF must match a DrawingIDP
   ''' row in tbDrawingLibrary. Failures are reported through errhandler with errObjectNotSet or
   ''' errInvalidFind.
   ''' </summary>
   Private Sub insertValidations(ByVal a_obj_doDrawingParameters As doDrawingParameters)
      '1 - Check if the object is good
      Dim l_str_SQL As String

      If a_obj_doDrawingParameters Is Nothing Then
         errhandler(ErrConst.errObjectNotSet, Nothing, "Drawing Parameters Object Not Set", 0)
      End If

      ' For example, DrawingLibraryIDF 15 gives "Select DrawingIDP from tbDrawingLibrary Where
      ' DrawingIDP = 15"; IsRecordExist then decides whether the reference exists.
      l_str_SQL = "Select DrawingIDP from tbDrawingLibrary Where DrawingIDP = " & a_obj_doDrawingParameters.DrawingLibraryIDF

      Select Case DATABASE_NAME
         Case DATABASENAME.Access
            ' The existence check runs on the same provider the insert will use, so both read the
            ' same database.
            If Not generalOLEDB.IsRecordExist(l_str_SQL) Then
               errhandler(ErrConst.errInvalidFind, Nothing, "Drawing Library reference should Exists in the Drawing Library table", 0)
            End If
         Case DATABASENAME.SQLServer
            If Not generalSQL.IsRecordExist(l_str_SQL) Then
               errhandler(ErrConst.errInvalidFind, Nothing, "Drawing Library reference should Exists in the Drawing Library table", 0)
            End If
      End Select

   End Sub
#End Region

#Region "        // Update Helper functions"
   ''' <summary>
   ''' Hook called by editdoDrawingParameters before its transaction opens; its body holds no
   ''' statements.
   ''' </summary>
   Private Sub editValidations(ByVal a_obj_doDrawingParameters As doDrawingParameters)
   End Sub
#End Region

#End Region

#Region "    // Search Finction    "
   ''' <summary>
   ''' Finds the first row matching a caller-supplied WHERE fragment and loads it in full through
   ''' getdoDrawingParameters, including its language descriptions. It returns Nothing when no row
   ''' matches. With several matches, only the first returned row is used, and no ORDER BY is
   ''' applied.
   ''' </summary>
   Public Function SearchdoDrawingParameters(ByVal a_str_Condition As String) As doDrawingParameters
      Dim l_dst_Result As DataSet = Nothing

      On Error GoTo Error_Renamed

      ' In VB, Trim of Nothing gives "", and "" compares equal to Nothing. So a Nothing, empty or
      ' whitespace-only condition all reach errhandler here.
      If Trim(a_str_Condition) = Nothing Then
         errhandler(ErrConst.errInvalidArguments, "", "Invalid Search Condition", 0)
      End If

      Dim l_str_SQL As String

      ' The condition is inserted verbatim; "DrawingLibraryIDF = 3" becomes "Select
      ' DrawingParametersIDP from tbDrawingParameters where DrawingLibraryIDF = 3".
      l_str_SQL = "Select DrawingParametersIDP from tbDrawingParameters where " & a_str_Condition

      Select Case DATABASE_NAME
         Case DATABASENAME.Access
            l_dst_Result = generalOLEDB.FetchData(l_str_SQL)
         Case DATABASENAME.SQLServer
            l_dst_Result = generalSQL.FetchData(l_str_SQL)
      End Select

      ' Check If No Record Found

      If (l_dst_Result.Tables(0).Rows.Count > 0) Then
         ' Only the key is read here; a second query in getdoDrawingParameters fetches the full
         ' row.
         SearchdoDrawingParameters = getdoDrawingParameters(CLng(l_dst_Result.Tables(0).Rows(0).Item("DrawingParametersIDP")))

      Else
         SearchdoDrawingParameters = Nothing
      End If
      Exit Function
' Any failure, including an unknown DATABASE_NAME that leaves l_dst_Result as Nothing, ends here.
' The original error is replaced by errOtherErrors with a generic message.
Error_Renamed:
      SearchdoDrawingParameters = Nothing
      errhandler(ErrConst.errOtherErrors, "doDrawingParameters", "Unexpected Error", 0)
   End Function
#End Region

#Region "    // Get Method    "
   ''' <summary>
   ''' Loads one row by primary key into a new doDrawingParameters. It returns Nothing for an ID of
   ''' 0 or below, when no row matches, and on error. The loaded object is marked unchanged and gets
   ''' its language descriptions attached.
   ''' </summary>
   Public Function getdoDrawingParameters(ByVal l_lng_doDrawingParametersIDP As Long) As doDrawingParameters

      Dim l_obj_doDrawingParameters As doDrawingParameters
      Dim l_dst_Result As DataSet = Nothing

      On Error GoTo Error_Renamed

      ' Exit Function leaves the return value unassigned, so a non-positive ID yields Nothing
      ' without any query being run.
      If l_lng_doDrawingParametersIDP <= 0 Then
         Exit Function
      End If

      Dim l_str_SQL As String

      ' Trim applied to the Long converts it to text, so 42 gives "... where DrawingParametersIDP
      ' = 42".
      l_str_SQL = "Select * from tbDrawingParameters where DrawingParametersIDP = " & Trim(l_lng_doDrawingParametersIDP)


      Select Case DATABASE_NAME
         Case DATABASENAME.Access
            l_dst_Result = generalOLEDB.FetchData(l_str_SQL)
         Case DATABASENAME.SQLServer
            l_dst_Result = generalSQL.FetchData(l_str_SQL)
      End Select

      ' An empty result returns Nothing before any object is created.
      If (l_dst_Result.Tables(0).Rows.Count <= 0) Then
         Return Nothing
      End If

      'Create New Object
      l_obj_doDrawingParameters = New doDrawingParameters

      With l_obj_doDrawingParameters
         .DrawingLibraryIDF = FixNullLong(l_dst_Result.Tables(0).Rows(0).Item("DrawingLibraryIDF"), 0)
         .DrawingParametersIDP = FixNullLong(l_dst_Result.Tables(0).Rows(0).Item("DrawingParametersIDP"), 0)
         ' Concatenating with "" turns a NULL text column into an empty string. Numeric columns go
         ' through FixNullDouble or FixNullLong with a default of 0.
         .Param1 = l_dst_Result.Tables(0).Rows(0).Item("Param1") & ""
         .Param2 = FixNullDouble(l_dst_Result.Tables(0).Rows(0).Item("Param2"), 0)
         .Param3 = l_dst_Result.Tables(0).Rows(0).Item("Param3") & ""
         .Param4 = l_dst_Result.Tables(0).Rows(0).Item("Param4") & ""
         .Param5 = FixNullDouble(l_dst_Result.Tables(0).Rows(0).Item("Param5"), 0)
         .Param6 = FixNullDouble(l_dst_Result.Tables(0).Rows(0).Item("Param6"), 0)
         .Param7 = FixNullDouble(l_dst_Result.Tables(0).Rows(0).Item("Param7"), 0)
         .Param8 = l_dst_Result.Tables(0).Rows(0).Item("Param8") & ""
         .Param9 = l_dst_Result.Tables(0).Rows(0).Item("Param9") & ""
         .Param10 = l_dst_Result.Tables(0).Rows(0).Item("Param10") & ""
         .Param11 = FixNullDouble(l_dst_Result.Tables(0).Rows(0).Item("Param11"), 0)
         .Param12 = FixNullDouble(l_dst_Result.Tables(0).Rows(0).Item("Param12"), 0)
         .Param13 = FixNullDouble(l_dst_Result.Tables(0).Rows(0).Item("Param13"), 0)
         .Param14 = FixNullDouble(l_dst_Result.Tables(0).Rows(0).Item("Param14"), 0)
         .Param15 = FixNullDouble(l_dst_Result.Tables(0).Rows(0).Item("Param15"), 0)
         .Param16 = FixNullDouble(l_dst_Result.Tables(0).Rows(0).Item("Param16"), 0)
         .Param17 = FixNullDouble(l_dst_Result.Tables(0).Rows(0).Item("Param17"), 0)
         .Param18 = FixNullDouble(l_dst_Result.Tables(0).Rows(0).Item("Param18"), 0)
         .Param19 = FixNullDouble(l_dst_Result.Tables(0).Rows(0).Item("Param19"), 0)
         .Param20 = FixNullDouble(l_dst_Result.Tables(0).Rows(0).Item("Param20"), 0)
         .Param21 = l_dst_Result.Tables(0).Rows(0).Item("Param21") & ""
         ' A NULL timestamp is skipped, so LastUpdateDate keeps whatever value a new
         ' doDrawingParameters starts with.
         If Not IsDBNull(l_dst_Result.Tables(0).Rows(0).Item("lastupdatedate")) Then .LastUpdateDate = CDate(l_dst_Result.Tables(0).Rows(0).Item("lastupdatedate"))
         ' Marks the freshly loaded object as having no pending edits.
         .Mode = EnumColEditMode.None
         ' A separate manager loads child language rows, using the condition
         ' "DrawingParameterIDF=" plus the key; ID 42 gives "DrawingParameterIDF=42".
         Dim l_mng_dotbParameterDescriptionLang As New dotbParameterDescriptionLangmanager
         .m_obj_ParameterDescriptionLang = l_mng_dotbParameterDescriptionLang.searchdotbParameterDescriptionLang("DrawingParameterIDF=" & l_obj_doDrawingParameters.DrawingParametersIDP)
      End With

      getdoDrawingParameters = l_obj_doDrawingParameters

      Exit Function
' Reports a generic errOtherErrors through errhandler and returns Nothing; the source text passed
' here is "doCategory".
Error_Renamed:
      getdoDrawingParameters = Nothing
      errhandler(ErrConst.errOtherErrors, "doCategory", "Unexpected Error", 0)
   End Function
#End Region

#Region "    // Get All Records Functions    "
   ''' <summary>
   ''' Returns a raw DataSet rather than objects. Both arguments are SQL fragments inserted as text.
   ''' For example, fields "DrawingParametersIDP, Param1" and condition "DrawingLibraryIDF = 3"
   ''' produce "Select DrawingParametersIDP, Param1 from tbDrawingParameters  Where
   ''' DrawingLibraryIDF = 3 Order By DrawingParametersIDP".
   ''' </summary>
   Public Function getAlldoDrawingParameterss(Optional ByVal a_str_FieldList As String = "*", Optional ByVal a_str_Condition As String = Nothing) As DataSet

      On Error GoTo Error_Renamed

      Dim l_str_SQL As String

      l_str_SQL = "Select " & a_str_FieldList & " from tbDrawingParameters "
      ' A Nothing or blank condition compares equal to Nothing, so no WHERE clause is added and
      ' all rows are returned.
      If Trim(a_str_Condition) <> Nothing Then
         l_str_SQL = l_str_SQL & " Where " & a_str_Condition
      End If
      ' CreateOrderString supplies its own leading space, so the ORDER BY appends cleanly after
      ' either the table name or the condition.
      l_str_SQL = l_str_SQL & CreateOrderString()

      Select Case DATABASE_NAME
         Case DATABASENAME.Access
            Return generalOLEDB.FetchData(l_str_SQL)
         Case DATABASENAME.SQLServer
            Return generalSQL.FetchData(l_str_SQL)
         ' Any DATABASE_NAME other than the two handled values returns Nothing, without an error.
         Case Else
            Return Nothing
      End Select

      Exit Function
' Unlike the search and get methods, this handler passes the original error description through
' with errInvalidSearch.
Error_Renamed:
      getAlldoDrawingParameterss = Nothing
      errhandler(ErrConst.errInvalidSearch, "doDrawingParameters", Err.Description, 0)
   End Function

   ''' <summary>
   ''' Maps OrderInfo to " Order By &lt;column&gt;". For any unrecognised value, Exit Function
   ''' returns Nothing, which concatenates as an empty string, so the query stays unordered.
   ''' </summary>
   Private Function CreateOrderString() As String

      Dim l_str_Order As String

      Select Case OrderInfo
         Case EnumdoDrawingParametersOrder.NotOrdered
            l_str_Order = "DrawingParametersIDP"
         Case Else
            Exit Function
      End Select

      CreateOrderString = " Order By " & l_str_Order
   End Function
#End Region

   ''' <summary>
   ''' Sets the default sort so getAlldoDrawingParameterss orders by DrawingParametersIDP unless a
   ''' caller changes OrderInfo.
   ''' </summary>
   Public Sub New()
      OrderInfo = EnumdoDrawingParametersOrder.NotOrdered
   End Sub
   ''' <summary>
   ''' Returns the newest LastUpdateDate in the table. When MAX yields NULL, as on an empty table,
   ''' it returns a fixed fallback date instead. On the non-NULL path, getValue runs the query a
   ''' second time to read the value.
   ''' </summary>
   Public Function getMaxCount_DrawingParameter() As Date
      On Error GoTo Err_getMaxCount
      '1. Define a variable to read in the custom field.
      Dim l_str_SQL As String
      Dim l_date_Recordset As Date

      '2. Create the sql statement to reterive the record from the table.
      l_str_SQL = "SELECT MAX(LastUpdateDate) FROM tbDrawingParameters"

      ' 3. Execute the query
      '4. Read the value and put it in the Variable from step 1.
      '6. Return the value.
      Select Case DATABASE_NAME
         Case DATABASENAME.Access
            If IsDBNull(generalOLEDB.getValue(l_str_SQL)) Then
               ' Fallback date returned when no row has a timestamp, so callers always receive a
               ' Date rather than DBNull.
               l_date_Recordset = New Date(1900, 1, 1, 0, 0, 0)
               Return l_date_Recordset
            Else
               Return CDate(generalOLEDB.getValue(l_str_SQL))
            End If
         Case DATABASENAME.SQLServer
            If IsDBNull(generalSQL.getValue(l_str_SQL)) Then
               l_date_Recordset = New Date(1900, 1, 1, 0, 0, 0)
               Return l_date_Recordset
            Else
               Return CDate(generalSQL.getValue(l_str_SQL))
            End If
      End Select
      Exit Function
' Re-raises with the original number, source and description, so the caller sees the underlying
' provider error.
Err_getMaxCount:
      Err.Raise(Err.Number, Err.Source, Err.Description)
   End Function
End Class
