Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.OleDb

''' -----------------------------------------------------------------------------
''' 
''' Class	: dotbParameterDescriptionLangmanager
''' 
''' -----------------------------------------------------------------------------
Public Class dotbParameterDescriptionLangmanager

#Region "Public Interface"

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Insert a tbParameterDescriptionLang record into the database
	''' </summary>
	''' <param name="a_obj_dotbParameterDescriptionLang">An instance of dotbParameterDescriptionLang class</param>
	''' <returns>An instance of dotbParameterDescriptionLang</returns>
	''' -----------------------------------------------------------------------------
	Public Function adddotbParameterDescriptionLang(ByVal a_obj_dotbParameterDescriptionLang As dotbParameterDescriptionLang) As dotbParameterDescriptionLang
	
		' Holds the handle returned by BeginTransaction; it stays 0 until that call succeeds, and
		' the error handler rolls back only when it is above 0, so errors raised before the
		' transaction starts skip the rollback.
		Dim l_lng_transaction As Long
		
		Dim l_str_Command As String
		Dim p_OleCommand As OleDbCommand
		Dim p_SqlCommand As SqlCommand
		
		' Any runtime error from here on, including one thrown inside InsertValidations, jumps to
		' ErrorHandler, which rolls back if needed and re-raises.
		On Error GoTo ErrorHandler
 
		Select Case DATABASE_NAME
			Case DATABASENAME.Access
			Case DATABASENAME.SQL
		End Select
		
		' Runs before any transaction; a Nothing argument fails here when the validation reads
		' descriptionIDP, and the handler just re-raises with no rollback.
		InsertValidations(a_obj_dotbParameterDescriptionLang)
		
	    With a_obj_dotbParameterDescriptionLang 
		Select Case DATABASE_NAME
			Case DATABASENAME.Access
				' descriptionIDP is inserted as the caller supplies it, not generated; a duplicate
				' key makes ExecuteNonQuery fail, which rolls back and re-raises.
				l_str_Command = "Insert into tbParameterDescriptionLang " & _
				   "([descriptionIDP], [drawingparameterIDF], [German], [English], [French], [Italian], [lastupdatedate]) " & _
				   "Values (@descriptionIDP, @drawingparameterIDF, @German, @English, @French, @Italian, @lastupdatedate)"
				' BeginTransaction is called before the command is built, because the command
				' captures OleDb.m_trn_Transaction as it stands when constructed, so these two
				' calls keep this order.
				l_lng_transaction = OleDb.BeginTransaction()
				p_OleCommand = New OleDbCommand(l_str_Command, OleDb.m_cn_OLEDBConnection, OleDb.m_trn_Transaction)
				' OleDbCommand binds parameters by position, not by name, so these Add calls must
				' stay in the same order as the placeholders in the Values list.
				p_OleCommand.Parameters.AddWithValue("@descriptionIDP", a_obj_dotbParameterDescriptionLang.descriptionIDP)
				p_OleCommand.Parameters.AddWithValue("@drawingparameterIDF", a_obj_dotbParameterDescriptionLang.drawingparameterIDF)
				' Appending "" turns a Nothing string into an empty one, so the column gets ""
				' rather than no value.
				p_OleCommand.Parameters.AddWithValue("@German", a_obj_dotbParameterDescriptionLang.German & "")
				p_OleCommand.Parameters.AddWithValue("@English", a_obj_dotbParameterDescriptionLang.English & "")
				p_OleCommand.Parameters.AddWithValue("@French", a_obj_dotbParameterDescriptionLang.French & "")
				p_OleCommand.Parameters.AddWithValue("@Italian", a_obj_dotbParameterDescriptionLang.Italian & "")
				p_OleCommand.Parameters.Add("@lastupdatedate", OleDbType.Date).Value = a_obj_dotbParameterDescriptionLang.LastUpdateDate
				p_OleCommand.ExecuteNonQuery()
				OleDb.CommitTransaction(l_lng_transaction)
			Case DATABASENAME.SQL
				l_str_Command = "Insert into tbParameterDescriptionLang " & _
				   "([descriptionIDP], [drawingparameterIDF], [German], [English], [French], [Italian], [lastupdatedate]) " & _
				   "Values (@descriptionIDP, @drawingparameterIDF, @German, @English, @French, @Italian, @lastupdatedate)"
				' SqlClient binds by parameter name, so on this path the order of the Add calls
				' below doesn't matter.
				l_lng_transaction = sql.BeginTransaction()
				p_SqlCommand = New SqlCommand(l_str_Command, sql.m_cn_SQLConnection, sql.m_trn_Transaction)
				p_SqlCommand.Parameters.AddWithValue("@descriptionIDP", a_obj_dotbParameterDescriptionLang.descriptionIDP)
				p_SqlCommand.Parameters.AddWithValue("@drawingparameterIDF", a_obj_dotbParameterDescriptionLang.drawingparameterIDF)
				p_SqlCommand.Parameters.AddWithValue("@German", a_obj_dotbParameterDescriptionLang.German & "")
				p_SqlCommand.Parameters.AddWithValue("@English", a_obj_dotbParameterDescriptionLang.English & "")
				p_SqlCommand.Parameters.AddWithValue("@French", a_obj_dotbParameterDescriptionLang.French & "")
				p_SqlCommand.Parameters.AddWithValue("@Italian", a_obj_dotbParameterDescriptionLang.Italian & "")
				' An unset LastUpdateDate is Date.MinValue, which is below SqlDbType.DateTime's
				' lowest value of 1 January 1753, so inserting such an object fails here and is
				' rolled back.
				p_SqlCommand.Parameters.Add("@lastupdatedate", SqlDbType.DateTime).Value = a_obj_dotbParameterDescriptionLang.LastUpdateDate
				p_SqlCommand.ExecuteNonQuery()
				sql.CommitTransaction(l_lng_transaction)
		End Select
		End With		
		' Returns the same instance that was passed in; nothing is read back from the database.
		adddotbParameterDescriptionLang = a_obj_dotbParameterDescriptionLang
		Exit Function
ErrorHandler: 
		Select Case DATABASE_NAME
			Case DATABASENAME.Access
				If l_lng_transaction > 0 Then
					OleDb.RollBackTransaction(l_lng_transaction)
				End If
			Case DATABASENAME.SQL
				If l_lng_transaction > 0 Then
					sql.RollBackTransaction(l_lng_transaction)
				End If
		End Select
		' The parameter is ByVal, so clearing it affects only this local reference; the caller's
		' object is untouched.
		a_obj_dotbParameterDescriptionLang = Nothing
		adddotbParameterDescriptionLang = Nothing
		' Re-raises with the original number and description and the table name as source, so on
		' this path callers get an error rather than the Nothing assigned above.
		Err.Raise(Err.Number, "tbParameterDescriptionLang", Err.Description)
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Edit a tbParameterDescriptionLang record in the database
	''' </summary>
	''' <param name="a_obj_dotbParameterDescriptionLang">An instance of dotbParameterDescriptionLang class</param>
	''' -----------------------------------------------------------------------------
	Public Function editddotbParameterDescriptionLang(ByVal a_obj_dotbParameterDescriptionLang As dotbParameterDescriptionLang) As Boolean

		Dim l_lng_transaction As Long
		
		Dim l_str_Command As String
		Dim p_OleCommand As OleDbCommand
		
		Dim p_SqlCommand As SqlCommand
		
		On Error GoTo ErrorHandler
		' Runs inside the On Error scope but before the transaction; for a key of 0 it returns at
		' once, and otherwise it issues an existence query of its own.
		EditValidations(a_obj_dotbParameterDescriptionLang)

	    With a_obj_dotbParameterDescriptionLang
		Select Case DATABASE_NAME
			Case DATABASENAME.Access
				' The Where value is the same descriptionIDP that Set writes back, so this method
				' can never change a record's key; the id is an Int32, so only digits and a minus
				' sign reach the SQL text.
				l_str_Command = "Update tbParameterDescriptionLang Set " & _
				  "[descriptionIDP]= @descriptionIDP, " & _
				  "[drawingparameterIDF]= @drawingparameterIDF, " & _
				  "[German]= @German,  " & _
				  "[English]= @English, " & _
				  "[French]= @French, " & _
				  "[Italian]= @Italian,  " & _
				   "[lastupdatedate]=@lastupdatedate Where descriptionIDP = " & .descriptionIDP
				l_lng_transaction = OleDb.BeginTransaction()
				p_OleCommand = New OleDbCommand(l_str_Command, OleDb.m_cn_OLEDBConnection, OleDb.m_trn_Transaction)
					' Seven Add calls for the seven placeholders, in Set order; the Where clause
					' uses a literal, so it needs no parameter and the positional order still
					' lines up.
					p_OleCommand.Parameters.AddWithValue("@descriptionIDP", a_obj_dotbParameterDescriptionLang.descriptionIDP)
					p_OleCommand.Parameters.AddWithValue("@drawingparameterIDF", a_obj_dotbParameterDescriptionLang.drawingparameterIDF)
					p_OleCommand.Parameters.AddWithValue("@German", a_obj_dotbParameterDescriptionLang.German & "")
					p_OleCommand.Parameters.AddWithValue("@English", a_obj_dotbParameterDescriptionLang.English & "")
					p_OleCommand.Parameters.AddWithValue("@French", a_obj_dotbParameterDescriptionLang.French & "")
					p_OleCommand.Parameters.AddWithValue("@Italian", a_obj_dotbParameterDescriptionLang.Italian & "")
					p_OleCommand.Parameters.Add("@lastupdatedate", OleDbType.Date).Value = a_obj_dotbParameterDescriptionLang.LastUpdateDate
				p_OleCommand.ExecuteNonQuery()
				OleDb.CommitTransaction(l_lng_transaction)
				' True is set only after commit; the affected-row count isn't checked, so an id
				' with no matching row still returns True.
				editddotbParameterDescriptionLang = True
			Case DATABASENAME.SQL
				l_str_Command = "Update tbParameterDescriptionLang Set " & _
				  "[descriptionIDP]= @descriptionIDP, " & _
				  "[drawingparameterIDF]= @drawingparameterIDF, " & _
				  "[German]= @German,  " & _
				  "[English]= @English, " & _
				  "[French]= @French, " & _
				  "[Italian]= @Italian,  " & _
				   "[lastupdatedate]=@lastupdatedate Where descriptionIDP = " & .descriptionIDP
				l_lng_transaction = sql.BeginTransaction()
				p_SqlCommand = New SqlCommand(l_str_Command, sql.m_cn_SQLConnection, sql.m_trn_Transaction)
					p_SqlCommand.Parameters.AddWithValue("@descriptionIDP", a_obj_dotbParameterDescriptionLang.descriptionIDP)
					p_SqlCommand.Parameters.AddWithValue("@drawingparameterIDF", a_obj_dotbParameterDescriptionLang.drawingparameterIDF)
					p_SqlCommand.Parameters.AddWithValue("@German", a_obj_dotbParameterDescriptionLang.German & "")
					p_SqlCommand.Parameters.AddWithValue("@English", a_obj_dotbParameterDescriptionLang.English & "")
					p_SqlCommand.Parameters.AddWithValue("@French", a_obj_dotbParameterDescriptionLang.French & "")
					p_SqlCommand.Parameters.AddWithValue("@Italian", a_obj_dotbParameterDescriptionLang.Italian & "")
					p_SqlCommand.Parameters.Add("@lastupdatedate", SqlDbType.DateTime).Value = a_obj_dotbParameterDescriptionLang.LastUpdateDate
				p_SqlCommand.ExecuteNonQuery()
				sql.CommitTransaction(l_lng_transaction)
				editddotbParameterDescriptionLang = True
		End Select
		End With
		Exit Function
ErrorHandler: 
		Select Case DATABASE_NAME
			Case DATABASENAME.Access
				If l_lng_transaction > 0 Then
					OleDb.RollBackTransaction(l_lng_transaction)
				End If
			Case DATABASENAME.SQL
				If l_lng_transaction > 0 Then
					sql.RollBackTransaction(l_lng_transaction)
				End If
		End Select

		' As in the insert, clearing the ByVal parameter doesn't reach the caller, and the
		' re-raise means the function's False default is never returned.
		a_obj_dotbParameterDescriptionLang = Nothing
		Err.Raise(Err.Number, "tbParameterDescriptionLang", Err.Description)
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Delete a tbParameterDescriptionLang record from the database
	''' </summary>
	''' <param name="a_lng_descriptionIDP">The primary key value of the record which wants to be deleted</param>
	''' <returns>True for success delete; False if the delete code was not run</returns>
	''' -----------------------------------------------------------------------------
	Public Function deletedotbParameterDescriptionLang(ByVal a_lng_descriptionIDP As Int32) As Boolean
		Dim l_lng_transaction As Long
		' One text serves both providers: SqlClient matches @descriptionIDP by name, and OleDb
		' fills the single placeholder by position.
		Dim l_str_Command As String = "Delete from tbParameterDescriptionLang Where descriptionIDP = @descriptionIDP"
		Dim p_OleCommand As OleDbCommand
		Dim p_SqlCommand As SqlCommand

		On Error GoTo ErrorHandler
		Select Case DATABASE_NAME
			Case DATABASENAME.Access
				l_lng_transaction = OleDb.BeginTransaction()
				p_OleCommand = New OleDbCommand(l_str_Command, OleDb.m_cn_OLEDBConnection, OleDb.m_trn_Transaction)
				p_OleCommand.Parameters.AddWithValue("@descriptionIDP", a_lng_descriptionIDP)
				' The affected-row count isn't checked; deleting an id that doesn't exist still
				' commits and returns True.
				p_OleCommand.ExecuteNonQuery()
				OleDb.CommitTransaction(l_lng_transaction)
			Case DATABASENAME.SQL
				l_lng_transaction = sql.BeginTransaction()
				p_SqlCommand = New SqlCommand(l_str_Command, sql.m_cn_SQLConnection, sql.m_trn_Transaction)
				p_SqlCommand.Parameters.AddWithValue("@descriptionIDP", a_lng_descriptionIDP)
				p_SqlCommand.ExecuteNonQuery()
				sql.CommitTransaction(l_lng_transaction)
		End Select
		' Returning here keeps the success path from falling into ErrorHandler below.
		Return True
ErrorHandler: 
		Select Case DATABASE_NAME
			Case DATABASENAME.Access
				If l_lng_transaction > 0 Then OleDb.RollBackTransaction(l_lng_transaction)
			Case DATABASENAME.SQL
				If l_lng_transaction > 0 Then sql.RollBackTransaction(l_lng_transaction)
		End Select
		' Err.Raise follows, so callers see an exception, not this False.
		deletedotbParameterDescriptionLang = False
		Err.Raise(Err.Number, "tbParameterDescriptionLang", Err.Description)
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Return an empty dotbParameterDescriptionLang object with nothing value
	''' </summary>
	''' <returns>A dotbParameterDescriptionLang instance</returns>
	''' -----------------------------------------------------------------------------
	Public Function getNewdotbParameterDescriptionLang() As dotbParameterDescriptionLang

		' The new object has ids of 0, Nothing strings and Date.MinValue as LastUpdateDate;
		' nothing is written to the database.
		getNewdotbParameterDescriptionLang = New dotbParameterDescriptionLang
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Retrieve a dotbParameterDescriptionLang from database
	''' </summary>
	''' <param name="a_lng_descriptionIDP">descriptionIDP</param>
	''' <returns>A dotbParameterDescriptionLang instance</returns>
	''' -----------------------------------------------------------------------------
	Public Function getdotbParameterDescriptionLang(ByVal a_lng_descriptionIDP As Int32) As dotbParameterDescriptionLang

		Dim l_ds As DataSet = Nothing
		Dim l_str_Command As String
		
		On Error GoTo ErrorHandler

		' 0 and negative ids return Nothing without a query, for example the 0 held by a default
		' object.
		If a_lng_descriptionIDP <= 0 Then
			getdotbParameterDescriptionLang = Nothing
			Exit Function
		End If
		
		l_str_Command = "Select * from tbParameterDescriptionLang where descriptionIDP=" & a_lng_descriptionIDP
		
		Select Case DATABASE_NAME
			Case DATABASENAME.Access
				' If DATABASE_NAME matches neither case, l_ds stays Nothing and the Rows check
				' below fails into ErrorHandler.
				l_ds = OleDb.FetchData(l_str_Command)
			Case DATABASENAME.SQL
				l_ds = sql.FetchData(l_str_Command)
		End Select
		
		' No row yields Nothing, not an error; if several rows share the id, only the first is
		' used.
		If l_ds.Tables(0).Rows.Count = 0 Then
			getdotbParameterDescriptionLang = Nothing
			Exit function
		End If
		
		getdotbParameterDescriptionLang = New dotbParameterDescriptionLang
		With getdotbParameterDescriptionLang
			.descriptionIDP = basGeneralServer.FixNullLong(l_ds.Tables(0).Rows(0)("descriptionIDP"), 0)
			.drawingparameterIDF = basGeneralServer.FixNullLong(l_ds.Tables(0).Rows(0)("drawingparameterIDF"), 0)
			' Appending "" turns a DBNull column into an empty string. LastUpdateDate is not read,
			' so it keeps Date.MinValue.
			.German = l_ds.Tables(0).Rows(0)("German") & ""
			.English = l_ds.Tables(0).Rows(0)("English") & ""
			.French = l_ds.Tables(0).Rows(0)("French") & ""
			.Italian = l_ds.Tables(0).Rows(0)("Italian") & ""
		End With
		
		Exit Function
		
ErrorHandler: 
		' Re-raises with the table name as source; this path returns nothing.
		Err.Raise(Err.Number, "tbParameterDescriptionLang", Err.Description)
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Search for a tbParameterDescriptionLang 
	''' </summary>
	''' <param name="a_str_Condition">The condition string</param>
	''' <returns>A dotbParameterDescriptionLang object</returns>
	''' -----------------------------------------------------------------------------
	Public Function searchdotbParameterDescriptionLang(ByVal a_str_Condition As String) As dotbParameterDescriptionLang

		Dim l_ds As DataSet = Nothing
		Dim l_str_Command As String
		
		On Error GoTo ErrorHandler

		If Trim(a_str_Condition) = vbNullString Then
		End If
		
		' The condition is pasted after where unchanged, so it must be a complete SQL expression;
		' a blank one leaves a bare where, the fetch errors, and the handler raises.
		l_str_Command = "Select descriptionIDP from tbParameterDescriptionLang where " & a_str_Condition
		
		Select Case DATABASE_NAME
			Case DATABASENAME.Access
				l_ds = OleDb.FetchData(l_str_Command)
			Case DATABASENAME.SQL
				l_ds = sql.FetchData(l_str_Command)
		End Select
		
		If l_ds.Tables(0).Rows.Count = 0 Then
			searchdotbParameterDescriptionLang = Nothing
			Exit function
		End If
		
		' Works in two steps: it fetches only the key of the first matching row, then loads the
		' full record through getdotbParameterDescriptionLang, which returns Nothing for a key of
		' 0 or less.
		searchdotbParameterDescriptionLang = getdotbParameterDescriptionLang(l_ds.Tables(0).Rows(0)("descriptionIDP"))
		
		Exit Function
		
ErrorHandler: 
		searchdotbParameterDescriptionLang = Nothing
		' The original description is replaced with a fixed message and the source with the class
		' name, so the underlying cause doesn't reach the caller.
		Err.Raise(Err.Number, "dotbParameterDescriptionLang", "Unexpected Error")
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Return a dataset to load the list or combo box
	''' </summary>
	''' <param name="a_str_FieldList">Fieldlist for select</param>
	''' <param name="a_str_Condition">condition string</param>
	''' <returns>dataset</returns>
	''' -----------------------------------------------------------------------------
	Public Function getAlldotbParameterDescriptionLang(Optional ByVal a_str_FieldList As String = "*", Optional ByVal a_str_Condition As String = "") As DataSet

		Dim l_str_Command As String
		
		' The field list and condition are inserted as raw SQL; with the defaults this is SELECT *
		' FROM tbParameterDescriptionLang.
		l_str_Command = "SELECT " & a_str_FieldList & " FROM tbParameterDescriptionLang"
		' A blank or whitespace-only condition adds no Where clause, so every row is returned.
		If Trim(a_str_Condition) <> "" Then
			l_str_Command = l_str_Command & " Where " & a_str_Condition
		End If
		
		Try
			Select Case DATABASE_NAME
				Case DATABASENAME.Access
					getAlldotbParameterDescriptionLang = OleDb.FetchData(l_str_Command)
				Case DATABASENAME.SQL
					getAlldotbParameterDescriptionLang = sql.FetchData(l_str_Command)
			End Select
		Catch ex As Exception
			' Any failure becomes a new exception with a fixed message; the original isn't
			' attached as its inner exception.
			Throw New Exception("Can not fetch data")
		End Try
		
	End Function

#End Region

#Region "Validations"
	
	' Validating for Insertion
Public Sub InsertValidations(ByVal a_obj_dotbParameterDescriptionLang As dotbParameterDescriptionLang)

	Dim l_txt_ErrorText As String
	
	l_txt_ErrorText = ""
	
	If a_obj_dotbParameterDescriptionLang Is Nothing Then
	End If
	' For an Int32, comparing with Nothing is the same as comparing with 0; reading the property
	' of a Nothing object throws, and that ends in the caller's ErrorHandler.
	If a_obj_dotbParameterDescriptionLang.descriptionIDP = Nothing Then
	End If
	
End Sub

	' Validating for Edition
Public Sub EditValidations(ByVal a_obj_dotbParameterDescriptionLang As dotbParameterDescriptionLang)

	Dim l_str_Condition As String
	
	If a_obj_dotbParameterDescriptionLang Is Nothing Then
	End If
	' An id of 0 returns before the existence query is built.
	If a_obj_dotbParameterDescriptionLang.descriptionIDP = 0 Then
		Exit Sub
	End If
	l_str_Condition = "Select descriptionIDP from tbParameterDescriptionLang Where descriptionIDP = " & a_obj_dotbParameterDescriptionLang.descriptionIDP
	Select Case DATABASE_NAME
		Case DATABASENAME.Access
			If Not OleDb.IsRecordExist(l_str_Condition) Then
			End If
		Case DATABASENAME.SQL
			If Not sql.IsRecordExist(l_str_Condition) Then
			End If
	End Select

End Sub

#End Region

#Region "Diagnostic Function"

	''' <summary>
	''' Returns the newest LastUpdateDate in the table as a Date, or 1 January 1900 when there is
	''' none.
	''' </summary>
	Public Function getMaxCount_ParameterDescriptionLang() As Date

		Dim l_str_SQL As String
		
		On Error GoTo Err_Renamed
		
		' MAX yields NULL when the table is empty or every LastUpdateDate is NULL, and the checks
		' below catch that case.
		l_str_SQL = "SELECT MAX(LastUpdateDate) FROM tbParameterDescriptionLang"
		
		' If DATABASE_NAME matches neither case, no query runs and the result is Date.MinValue.
		Select Case DATABASE_NAME
			Case DATABASENAME.Access
				' On the non-null path getValue runs the query twice, once for the DBNull test and
				' again for the result. For example, an empty table gives DBNull, so #1/1/1900# is
				' returned.
				If IsDbNull(OleDb.getValue(l_str_SQL)) Then
					getMaxCount_ParameterDescriptionLang = #1/1/1900#
					Exit Function
				End If
				getMaxCount_ParameterDescriptionLang = OleDb.getValue(l_str_SQL)
			Case DATABASENAME.SQL
				If IsDbNull(sql.getValue(l_str_SQL)) Then
					getMaxCount_ParameterDescriptionLang = #1/1/1900#
					Exit Function
				End If
				getMaxCount_ParameterDescriptionLang = sql.getValue(l_str_SQL)
		End Select
		
		Exit Function
' Re-raises with the original number, source and description unchanged.
Err_Renamed: 
		Err.Raise(Err.Number, Err.Source, Err.Description)
	End Function

#End Region
	
End Class
