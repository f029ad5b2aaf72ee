''' <summary>
''' Stores, reads and looks up tbRegistration rows on one of two database backends chosen on each
''' call by DATABASE_NAME: an OLE DB branch and a SQL Server client branch that issue the same
''' statements. Adding takes a new key, checks the object with InsertValidations, computes
''' LicenseCode and inserts the row inside a transaction. Editing runs EditValidations and rewrites
''' every column of the row with the same id. Reads copy the first returned row into a
''' dotbRegistration, and searches turn a caller-written condition into an id before reading. Write
''' paths use the backend modules' shared connection and transaction and roll back on error.
''' </summary>
Public Class dotbRegistrationmanager


    ''' <summary>
    ''' Inserts a new registration and returns the same object with RegistrationIDP and LicenseCode
    ''' filled in. The steps run in a fixed order. The key comes first, because InsertValidations
    ''' reports an id of zero. Validation comes next, before any transaction exists. The
    ''' transaction, the command and the parameters follow. Any error jumps to err_Handler, which
    ''' rolls back only if a transaction handle was obtained.
    ''' </summary>
    Public Function adddotbRegistration(ByVal a_obj_dotbRegistration As dotbRegistration) As dotbRegistration
        Dim l_lng_RegistrationIDP As Long
        ' Stays 0 until BeginTransaction returns, and err_Handler tests for a value above 0 to
        ' decide whether a rollback is owed.
        Dim l_lng_Trans As Long
        On Error GoTo err_Handler
        ' The key comes from the backend's getNextKey for tbRegistration; if DATABASE_NAME matches
        ' neither case, the id stays 0 and InsertValidations then reports it.
        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                l_lng_RegistrationIDP = DORNERIO.OleDb.generalOLEDB.getNextKey("tbRegistration")
            Case DATABASENAME.SQL
                l_lng_RegistrationIDP = DORNERIO.SQL.generalSQL.getNextKey("tbRegistration")
        End Select
        a_obj_dotbRegistration.RegistrationIDP = l_lng_RegistrationIDP
        ' Runs after the id is set and while LicenseCode is still blank, since a non-blank
        ' LicenseCode is reported there; a caller must leave LicenseCode empty and let this method
        ' compute it.
        Call InsertValidations(a_obj_dotbRegistration)
        With a_obj_dotbRegistration
            Dim l_str_insert As String
            Select Case DATABASE_NAME
                Case DATABASENAME.OLEDB
                    ' Column list and placeholder list are in the same order, 29 entries each. The
                    ' OLE DB provider binds parameters by position, not by name, so the
                    ' AddWithValue calls below must keep exactly this order.
                    l_str_insert = "Insert into tbRegistration " _
                                & "([RegistrationIDP], [Type], [Name], [Company], [Add1], [Add2], [City], [State], [PIN], [Country], [Tel], [Fax], [Email], [WWW], [Remarks], [ProductCode], [RegistrationDate], [InstallationDate], [NumberOfUsers], [ExpiryDate], [ComputerName], [ProcessorID], [WindowsSerialNumber], [LicenseCode], [Status], [Subscription], [LiveUpdatePDF], [ApplicationMajor], [ApplicationMinor]) " _
                                & "Values (@RegistrationIDP, @Type, @Name, @Company, @Add1, @Add2, @City, @State, @PIN, @Country, @Tel, @Fax, @Email, @WWW, @Remarks, @ProductCode, @RegistrationDate, @InstallationDate, @NumberOfUsers, @ExpiryDate, @ComputerName, @ProcessorID, @WindowsSerialNumber, @LicenseCode, @Status, @Subscription, @LiveUpdatePDF, @ApplicationMajor, @ApplicationMinor)"

                    ' Begun before the command is built because the command takes whatever
                    ' generalOLEDB.m_trn_Transaction holds at construction, and it must be the
                    ' transaction this handle refers to.
                    l_lng_Trans = DORNERIO.OleDb.generalOLEDB.BeginTransaction
                    Dim m_cmd_insert = New System.Data.OleDb.OleDbCommand(l_str_insert, DORNERIO.OleDb.generalOLEDB.m_cn_OLEDBConnection, DORNERIO.OleDb.generalOLEDB.m_trn_Transaction)
                    m_cmd_insert.Parameters.AddWithValue("@RegistrationIDP", .RegistrationIDP)
                    m_cmd_insert.Parameters.AddWithValue("@Type", .Type)
                    m_cmd_insert.Parameters.AddWithValue("@Name", .Name)
                    ' Appending "" turns a Nothing string into an empty string, so optional text
                    ' fields reach the database as empty text. In this branch Name, City, State,
                    ' PIN and Country are passed as they are; InsertValidations has already
                    ' checked them for blanks.
                    m_cmd_insert.Parameters.AddWithValue("@Company", .Company & "")
                    m_cmd_insert.Parameters.AddWithValue("@Add1", .Add1 & "")
                    m_cmd_insert.Parameters.AddWithValue("@Add2", .Add2 & "")
                    m_cmd_insert.Parameters.AddWithValue("@City", .City)
                    m_cmd_insert.Parameters.AddWithValue("@State", .State)
                    m_cmd_insert.Parameters.AddWithValue("@PIN", .PIN)
                    m_cmd_insert.Parameters.AddWithValue("@Country", .Country)
                    m_cmd_insert.Parameters.AddWithValue("@Tel", .Tel & "")
                    m_cmd_insert.Parameters.AddWithValue("@Fax", .Fax & "")
                    m_cmd_insert.Parameters.AddWithValue("@Email", .Email & "")
                    m_cmd_insert.Parameters.AddWithValue("@WWW", .WWW & "")
                    m_cmd_insert.Parameters.AddWithValue("@Remarks", .Remarks & "")
                    m_cmd_insert.Parameters.AddWithValue("@ProductCode", .ProductCode)
                    m_cmd_insert.Parameters.AddWithValue("@RegistrationDate", .RegistrationDate)
                    m_cmd_insert.Parameters.AddWithValue("@InstallationDate", .InstallationDate)
                    m_cmd_insert.Parameters.AddWithValue("@NumberOfUsers", .NumberOfUsers)
                    m_cmd_insert.Parameters.AddWithValue("@ExpiryDate", .ExpiryDate)
                    m_cmd_insert.Parameters.AddWithValue("@ComputerName", .ComputerName)
                    m_cmd_insert.Parameters.AddWithValue("@ProcessorID", .ProcessorID)
                    m_cmd_insert.Parameters.AddWithValue("@WindowsSerialNumber", .WindowsSerialNumber)
                    ' Computed here, before the @LicenseCode parameter, because AddWithValue takes
                    ' the value at the time of the call. The Encrypt results of seven fields are
                    ' joined in order: ProductCode, InstallationDate, NumberOfUsers as text,
                    ' ExpiryDate, ComputerName, WindowsSerialNumber and ProcessorID. DoMD5Hash is
                    ' applied to the result twice. No other field affects the code. The result is
                    ' also written back to the object, so the caller receives it.
                    .LicenseCode = DoMD5Hash(DoMD5Hash(Encrypt(a_obj_dotbRegistration.ProductCode) & Encrypt(a_obj_dotbRegistration.InstallationDate) & Encrypt(CStr(a_obj_dotbRegistration.NumberOfUsers)) & Encrypt(a_obj_dotbRegistration.ExpiryDate) & Encrypt(a_obj_dotbRegistration.ComputerName) & Encrypt(a_obj_dotbRegistration.WindowsSerialNumber) & Encrypt(a_obj_dotbRegistration.ProcessorID)))
                    m_cmd_insert.Parameters.AddWithValue("@LicenseCode", .LicenseCode)
                    m_cmd_insert.Parameters.AddWithValue("@Status", .Status)
                    m_cmd_insert.Parameters.AddWithValue("@Subscription", .Subscription)
                    m_cmd_insert.Parameters.AddWithValue("@LiveUpdatePDF", .LiveUpdatePDF)
                    m_cmd_insert.Parameters.AddWithValue("@ApplicationMajor", .ApplicationMajor)
                    m_cmd_insert.Parameters.AddWithValue("@ApplicationMinor", .ApplicationMinor)
                    ' The commit only happens if ExecuteNonQuery returns without error; otherwise
                    ' control jumps to err_Handler and the transaction is rolled back.
                    m_cmd_insert.ExecuteNonQuery()
                    Call DORNERIO.OleDb.generalOLEDB.CommitTransaction(l_lng_Trans)

                Case DATABASENAME.SQL
                    ' Same statement text as the OLE DB branch; SqlClient binds these @ names by
                    ' name, and keeping the order identical keeps the two branches comparable line
                    ' for line.
                    l_str_insert = "Insert into tbRegistration " _
                                & "([RegistrationIDP], [Type], [Name], [Company], [Add1], [Add2], [City], [State], [PIN], [Country], [Tel], [Fax], [Email], [WWW], [Remarks], [ProductCode], [RegistrationDate], [InstallationDate], [NumberOfUsers], [ExpiryDate], [ComputerName], [ProcessorID], [WindowsSerialNumber], [LicenseCode], [Status], [Subscription], [LiveUpdatePDF], [ApplicationMajor], [ApplicationMinor]) " _
                                & "Values (@RegistrationIDP, @Type, @Name, @Company, @Add1, @Add2, @City, @State, @PIN, @Country, @Tel, @Fax, @Email, @WWW, @Remarks, @ProductCode, @RegistrationDate, @InstallationDate, @NumberOfUsers, @ExpiryDate, @ComputerName, @ProcessorID, @WindowsSerialNumber, @LicenseCode, @Status, @Subscription, @LiveUpdatePDF, @ApplicationMajor, @ApplicationMinor)"
                    l_lng_Trans = DORNERIO.SQL.generalSQL.BeginTransaction
                    Dim m_cmd_insert = New System.Data.SqlClient.SqlCommand(l_str_insert, DORNERIO.SQL.generalSQL.m_cn_SQLConnection, DORNERIO.SQL.generalSQL.m_trn_Transaction)
                    m_cmd_insert.Parameters.AddWithValue("@RegistrationIDP", .RegistrationIDP)
                    m_cmd_insert.Parameters.AddWithValue("@Type", .Type)
                    ' Unlike the OLE DB branch, every text field here, Name included, gets the ""
                    ' append, so no Nothing string is handed to AddWithValue.
                    m_cmd_insert.Parameters.AddWithValue("@Name", .Name & "")
                    m_cmd_insert.Parameters.AddWithValue("@Company", .Company & "")
                    m_cmd_insert.Parameters.AddWithValue("@Add1", .Add1 & "")
                    m_cmd_insert.Parameters.AddWithValue("@Add2", .Add2 & "")
                    m_cmd_insert.Parameters.AddWithValue("@City", .City & "")
                    m_cmd_insert.Parameters.AddWithValue("@State", .State & "")
                    m_cmd_insert.Parameters.AddWithValue("@PIN", .PIN & "")
                    m_cmd_insert.Parameters.AddWithValue("@Country", .Country & "")
                    m_cmd_insert.Parameters.AddWithValue("@Tel", .Tel & "")
                    m_cmd_insert.Parameters.AddWithValue("@Fax", .Fax & "")
                    m_cmd_insert.Parameters.AddWithValue("@Email", .Email & "")
                    m_cmd_insert.Parameters.AddWithValue("@WWW", .WWW & "")
                    m_cmd_insert.Parameters.AddWithValue("@Remarks", .Remarks & "")
                    m_cmd_insert.Parameters.AddWithValue("@ProductCode", .ProductCode & "")
                    ' This branch stores the current local time as text: two-digit day,
                    ' abbreviated month name, four-digit year and 24-hour time. The object's
                    ' RegistrationDate is not used and is left as it was, so the returned object
                    ' and the stored row can differ in this field. The month abbreviation follows
                    ' the current culture.
                    m_cmd_insert.Parameters.AddWithValue("@RegistrationDate", Now.ToString("dd/MMM/yyyy HH:mm:ss"))
                    m_cmd_insert.Parameters.AddWithValue("@InstallationDate", .InstallationDate)
                    m_cmd_insert.Parameters.AddWithValue("@NumberOfUsers", .NumberOfUsers)
                    m_cmd_insert.Parameters.AddWithValue("@ExpiryDate", .ExpiryDate)
                    m_cmd_insert.Parameters.AddWithValue("@ComputerName", .ComputerName & "")
                    m_cmd_insert.Parameters.AddWithValue("@ProcessorID", .ProcessorID & "")
                    m_cmd_insert.Parameters.AddWithValue("@WindowsSerialNumber", .WindowsSerialNumber & "")
                    ' Same derivation as the OLE DB branch, over the same seven fields in the same
                    ' order, so both backends produce the same LicenseCode for the same input.
                    .LicenseCode = DoMD5Hash(DoMD5Hash(Encrypt(a_obj_dotbRegistration.ProductCode) & Encrypt(a_obj_dotbRegistration.InstallationDate) & Encrypt(CStr(a_obj_dotbRegistration.NumberOfUsers)) & Encrypt(a_obj_dotbRegistration.ExpiryDate) & Encrypt(a_obj_dotbRegistration.ComputerName) & Encrypt(a_obj_dotbRegistration.WindowsSerialNumber) & Encrypt(a_obj_dotbRegistration.ProcessorID)))
                    m_cmd_insert.Parameters.AddWithValue("@LicenseCode", .LicenseCode & "")
                    m_cmd_insert.Parameters.AddWithValue("@Status", .Status)
                    m_cmd_insert.Parameters.AddWithValue("@Subscription", .Subscription)
                    m_cmd_insert.Parameters.AddWithValue("@LiveUpdatePDF", .LiveUpdatePDF)
                    m_cmd_insert.Parameters.AddWithValue("@ApplicationMajor", .ApplicationMajor)
                    m_cmd_insert.Parameters.AddWithValue("@ApplicationMinor", .ApplicationMinor)
                    m_cmd_insert.ExecuteNonQuery()
                    Call DORNERIO.SQL.generalSQL.CommitTransaction(l_lng_Trans)
            End Select
        End With
        ' The return value is the caller's object itself, now carrying its new id and LicenseCode;
        ' clearing the ByVal parameter afterward only drops this method's own reference.
        adddotbRegistration = a_obj_dotbRegistration
        a_obj_dotbRegistration = Nothing
Exit Function
err_Handler:
        ' A failure in getNextKey or InsertValidations lands here with l_lng_Trans still 0 and
        ' causes no rollback. A failure while building or executing the command follows
        ' BeginTransaction and is rolled back.
        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                If l_lng_Trans > 0 Then
                    Call DORNERIO.OleDb.generalOLEDB.RollBackTransaction(l_lng_Trans)
                End If
            Case DATABASENAME.SQL
                If l_lng_Trans > 0 Then
                    Call DORNERIO.SQL.generalSQL.RollBackTransaction(l_lng_Trans)
                End If
        End Select
        a_obj_dotbRegistration = Nothing
        adddotbRegistration = Nothing
        ' Raised again with its original number and description but with "tbRegistration" as the
        ' source, so the caller sees the failure rather than a Nothing result.
        Err.Raise(Err.Number, "tbRegistration", Err.Description)
    End Function
    
    ''' <summary>
    ''' Overwrites every column of the row whose RegistrationIDP equals the object's id and returns
    ''' True once committed. LicenseCode is not recomputed here; whatever value the object holds is
    ''' stored. Errors are raised again after rollback, so the function returns False only when
    ''' DATABASE_NAME matches neither case.
    ''' </summary>
    Public Function editddotbRegistration(ByVal a_obj_dotbRegistration As dotbRegistration) As Boolean
        Dim l_lng_Trans As Long
        On Error GoTo err_Handler
        ' Runs before any transaction is begun, so its lookups read outside the transaction, and a
        ' failure in it reaches err_Handler with l_lng_Trans still 0.
        EditValidations(a_obj_dotbRegistration)
        With a_obj_dotbRegistration
            Dim l_str_update As String
            Select Case DATABASE_NAME
                Case DATABASENAME.OLEDB
                ' The id appears twice. As @RegistrationIDP in the Set list it writes the same
                ' value back. It is also concatenated into the Where clause as a number: id 42
                ' gives "... Where RegistrationIDP = 42". The parameters below follow Set-list
                ' order for the positional OLE DB binding.
                l_str_update = "Update tbRegistration " _
                       & "Set" _
                            & " [RegistrationIDP]= @RegistrationIDP, [Type]= @Type, [Name]= @Name, [Company]= @Company, [Add1]= @Add1, [Add2]= @Add2, [City]= @City, [State]= @State, [PIN]= @PIN, [Country]= @Country, [Tel]= @Tel, [Fax]= @Fax, [Email]= @Email, [WWW]= @WWW, [Remarks]= @Remarks, [ProductCode]= @ProductCode, [RegistrationDate]= @RegistrationDate, [InstallationDate]= @InstallationDate, [NumberOfUsers]= @NumberOfUsers, [ExpiryDate]= @ExpiryDate, [ComputerName]= @ComputerName, [ProcessorID]= @ProcessorID, [WindowsSerialNumber]= @WindowsSerialNumber, [LicenseCode]= @LicenseCode, [Status]= @Status, [Subscription]= @Subscription, [LiveUpdatePDF]= @LiveUpdatePDF, [ApplicationMajor]= @ApplicationMajor, [ApplicationMinor]= @ApplicationMinor" _
                   & " Where RegistrationIDP = " & .RegistrationIDP
                l_lng_Trans = DORNERIO.OleDb.generalOLEDB.BeginTransaction
                ' Built after BeginTransaction so that it picks up the shared transaction that
                ' call has just started.
                Dim m_cmd_update = New System.Data.OleDb.OleDbCommand(l_str_update, DORNERIO.OleDb.generalOLEDB.m_cn_OLEDBConnection, DORNERIO.OleDb.generalOLEDB.m_trn_Transaction)
                m_cmd_update.Parameters.AddWithValue("@RegistrationIDP", .RegistrationIDP)
                m_cmd_update.Parameters.AddWithValue("@Type", .Type)
                m_cmd_update.Parameters.AddWithValue("@Name", .Name)
                ' No field in the OLE DB edit branch gets the "" append, so a Nothing string
                ' property is passed to AddWithValue as Nothing.
                m_cmd_update.Parameters.AddWithValue("@Company", .Company)
                m_cmd_update.Parameters.AddWithValue("@Add1", .Add1)
                m_cmd_update.Parameters.AddWithValue("@Add2", .Add2)
                m_cmd_update.Parameters.AddWithValue("@City", .City)
                m_cmd_update.Parameters.AddWithValue("@State", .State)
                m_cmd_update.Parameters.AddWithValue("@PIN", .PIN)
                m_cmd_update.Parameters.AddWithValue("@Country", .Country)
                m_cmd_update.Parameters.AddWithValue("@Tel", .Tel)
                m_cmd_update.Parameters.AddWithValue("@Fax", .Fax)
                m_cmd_update.Parameters.AddWithValue("@Email", .Email)
                m_cmd_update.Parameters.AddWithValue("@WWW", .WWW)
                m_cmd_update.Parameters.AddWithValue("@Remarks", .Remarks)
                m_cmd_update.Parameters.AddWithValue("@ProductCode", .ProductCode)
                m_cmd_update.Parameters.AddWithValue("@RegistrationDate", .RegistrationDate)
                m_cmd_update.Parameters.AddWithValue("@InstallationDate", .InstallationDate)
                m_cmd_update.Parameters.AddWithValue("@NumberOfUsers", .NumberOfUsers)
                m_cmd_update.Parameters.AddWithValue("@ExpiryDate", .ExpiryDate)
                m_cmd_update.Parameters.AddWithValue("@ComputerName", .ComputerName)
                m_cmd_update.Parameters.AddWithValue("@ProcessorID", .ProcessorID)
                m_cmd_update.Parameters.AddWithValue("@WindowsSerialNumber", .WindowsSerialNumber)
                m_cmd_update.Parameters.AddWithValue("@LicenseCode", .LicenseCode)
                m_cmd_update.Parameters.AddWithValue("@Status", .Status)
                m_cmd_update.Parameters.AddWithValue("@Subscription", .Subscription)
                m_cmd_update.Parameters.AddWithValue("@LiveUpdatePDF", .LiveUpdatePDF)
                m_cmd_update.Parameters.AddWithValue("@ApplicationMajor", .ApplicationMajor)
                m_cmd_update.Parameters.AddWithValue("@ApplicationMinor", .ApplicationMinor)
                m_cmd_update.ExecuteNonQuery()
                Call DORNERIO.OleDb.generalOLEDB.CommitTransaction(l_lng_Trans)
                ' Set only after the commit returns; an error anywhere earlier leaves the function
                ' through err_Handler instead.
                editddotbRegistration = True
                Case DATABASENAME.SQL
                ' Same statement as the OLE DB branch, with the id again concatenated into the
                ' Where clause.
                l_str_update = "Update tbRegistration " _
                       & "Set" _
                            & " [RegistrationIDP]= @RegistrationIDP, [Type]= @Type, [Name]= @Name, [Company]= @Company, [Add1]= @Add1, [Add2]= @Add2, [City]= @City, [State]= @State, [PIN]= @PIN, [Country]= @Country, [Tel]= @Tel, [Fax]= @Fax, [Email]= @Email, [WWW]= @WWW, [Remarks]= @Remarks, [ProductCode]= @ProductCode, [RegistrationDate]= @RegistrationDate, [InstallationDate]= @InstallationDate, [NumberOfUsers]= @NumberOfUsers, [ExpiryDate]= @ExpiryDate, [ComputerName]= @ComputerName, [ProcessorID]= @ProcessorID, [WindowsSerialNumber]= @WindowsSerialNumber, [LicenseCode]= @LicenseCode, [Status]= @Status, [Subscription]= @Subscription, [LiveUpdatePDF]= @LiveUpdatePDF, [ApplicationMajor]= @ApplicationMajor, [ApplicationMinor]= @ApplicationMinor" _
                   & " Where RegistrationIDP = " & .RegistrationIDP
                l_lng_Trans = DORNERIO.SQL.generalSQL.BeginTransaction
                Dim m_cmd_update = New System.Data.SqlClient.SqlCommand(l_str_update, DORNERIO.SQL.generalSQL.m_cn_SQLConnection, DORNERIO.SQL.generalSQL.m_trn_Transaction)
                m_cmd_update.Parameters.AddWithValue("@RegistrationIDP", .RegistrationIDP)
                m_cmd_update.Parameters.AddWithValue("@Type", .Type)
                ' Text fields get the "" append in this branch, matching the SQL insert branch.
                m_cmd_update.Parameters.AddWithValue("@Name", .Name & "")
                m_cmd_update.Parameters.AddWithValue("@Company", .Company & "")
                m_cmd_update.Parameters.AddWithValue("@Add1", .Add1 & "")
                m_cmd_update.Parameters.AddWithValue("@Add2", .Add2 & "")
                m_cmd_update.Parameters.AddWithValue("@City", .City & "")
                m_cmd_update.Parameters.AddWithValue("@State", .State & "")
                m_cmd_update.Parameters.AddWithValue("@PIN", .PIN & "")
                m_cmd_update.Parameters.AddWithValue("@Country", .Country & "")
                m_cmd_update.Parameters.AddWithValue("@Tel", .Tel & "")
                m_cmd_update.Parameters.AddWithValue("@Fax", .Fax & "")
                m_cmd_update.Parameters.AddWithValue("@Email", .Email & "")
                m_cmd_update.Parameters.AddWithValue("@WWW", .WWW & "")
                m_cmd_update.Parameters.AddWithValue("@Remarks", .Remarks & "")
                m_cmd_update.Parameters.AddWithValue("@ProductCode", .ProductCode & "")
                ' Unlike the SQL insert, the edit passes the object's own RegistrationDate, so a
                ' value read through getdotbRegistration is written back unchanged.
                m_cmd_update.Parameters.AddWithValue("@RegistrationDate", .RegistrationDate)
                m_cmd_update.Parameters.AddWithValue("@InstallationDate", .InstallationDate)
                m_cmd_update.Parameters.AddWithValue("@NumberOfUsers", .NumberOfUsers)
                m_cmd_update.Parameters.AddWithValue("@ExpiryDate", .ExpiryDate)
                m_cmd_update.Parameters.AddWithValue("@ComputerName", .ComputerName & "")
                m_cmd_update.Parameters.AddWithValue("@ProcessorID", .ProcessorID & "")
                m_cmd_update.Parameters.AddWithValue("@WindowsSerialNumber", .WindowsSerialNumber & "")
                m_cmd_update.Parameters.AddWithValue("@LicenseCode", .LicenseCode & "")
                m_cmd_update.Parameters.AddWithValue("@Status", .Status)
                m_cmd_update.Parameters.AddWithValue("@Subscription", .Subscription)
                m_cmd_update.Parameters.AddWithValue("@LiveUpdatePDF", .LiveUpdatePDF)
                m_cmd_update.Parameters.AddWithValue("@ApplicationMajor", .ApplicationMajor)
                m_cmd_update.Parameters.AddWithValue("@ApplicationMinor", .ApplicationMinor)
                m_cmd_update.ExecuteNonQuery()
                Call DORNERIO.SQL.generalSQL.CommitTransaction(l_lng_Trans)
                editddotbRegistration = True
            End Select
        End With
        Exit Function
err_Handler:
        ' Same rollback rule as the insert: only a positive handle from BeginTransaction leads to
        ' a rollback.
        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                If l_lng_Trans > 0 Then
                    Call DORNERIO.OleDb.generalOLEDB.RollBackTransaction(l_lng_Trans)
                End If
            Case DATABASENAME.SQL
                If l_lng_Trans > 0 Then
                    Call DORNERIO.SQL.generalSQL.RollBackTransaction(l_lng_Trans)
                End If
        End Select
        a_obj_dotbRegistration = Nothing
        ' Raised again with the original number and description and "tbRegistration" as the
        ' source.
        Err.Raise(Err.Number, "tbRegistration", Err.Description)
    End Function

    Public Function deletedotbRegistration(ByVal a_lng_RegistrationIDP As Integer) As Boolean
    End Function
    ''' <summary>
    ''' Returns a blank dotbRegistration for a caller to fill before handing it to
    ''' adddotbRegistration.
    ''' </summary>
    Public Function getNewdotbRegistration() As dotbRegistration
        Return New dotbRegistration
    End Function
    
    ''' <summary>
    ''' Reads one registration by id and copies every column into a new dotbRegistration. An id of 0
    ''' or below returns Nothing without touching the database. When no row matches, the function
    ''' also returns Nothing.
    ''' </summary>
    Public Function getdotbRegistration(ByVal a_lng_RegistrationIDP As Integer) As dotbRegistration
        Dim l_dst_Master As DataSet = Nothing
        On Error GoTo err_Handler
        If a_lng_RegistrationIDP <= 0 Then
            Return Nothing
        End If
        Dim l_str_Select As String
        ' The id is concatenated directly: 42 gives "Select * from tbRegistration where
        ' RegistrationIDP=42".
        l_str_Select = "Select * from tbRegistration where RegistrationIDP=" & a_lng_RegistrationIDP
        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                l_dst_Master = DORNERIO.OleDb.generalOLEDB.FetchData(l_str_Select)
            Case DATABASENAME.SQL
                l_dst_Master = DORNERIO.SQL.generalSQL.FetchData(l_str_Select)
        End Select
        ' Only the first row of the first table is used; RegistrationIDP is treated as identifying
        ' one row.
        If l_dst_Master.Tables(0).Rows.Count > 0 Then
            Dim l_dotb_Registration As New dotbRegistration
            With l_dotb_Registration
                ' Numeric columns go through FixNullLong with 0 as its second argument. Text
                ' columns are joined with "", which in Visual Basic turns a DBNull value into an
                ' empty string.
                .RegistrationIDP = FixNullLong(l_dst_Master.Tables(0).Rows(0)("RegistrationIDP"), 0)
                .Type = FixNullLong(l_dst_Master.Tables(0).Rows(0)("Type"), 0)
                .Name = l_dst_Master.Tables(0).Rows(0)("Name") & ""
                .Company = l_dst_Master.Tables(0).Rows(0)("Company") & ""
                .Add1 = l_dst_Master.Tables(0).Rows(0)("Add1") & ""
                .Add2 = l_dst_Master.Tables(0).Rows(0)("Add2") & ""
                .City = l_dst_Master.Tables(0).Rows(0)("City") & ""
                .State = l_dst_Master.Tables(0).Rows(0)("State") & ""
                .PIN = l_dst_Master.Tables(0).Rows(0)("PIN") & ""
                .Country = l_dst_Master.Tables(0).Rows(0)("Country") & ""
                .Tel = l_dst_Master.Tables(0).Rows(0)("Tel") & ""
                .Fax = l_dst_Master.Tables(0).Rows(0)("Fax") & ""
                .Email = l_dst_Master.Tables(0).Rows(0)("Email") & ""
                .WWW = l_dst_Master.Tables(0).Rows(0)("WWW") & ""
                .Remarks = l_dst_Master.Tables(0).Rows(0)("Remarks") & ""
                .ProductCode = l_dst_Master.Tables(0).Rows(0)("ProductCode") & ""
                .RegistrationDate = l_dst_Master.Tables(0).Rows(0)("RegistrationDate")
                .InstallationDate = l_dst_Master.Tables(0).Rows(0)("InstallationDate")
                .NumberOfUsers = FixNullLong(l_dst_Master.Tables(0).Rows(0)("NumberOfUsers"), 0)
                .ExpiryDate = l_dst_Master.Tables(0).Rows(0)("ExpiryDate")
                .ComputerName = l_dst_Master.Tables(0).Rows(0)("ComputerName") & ""
                .ProcessorID = l_dst_Master.Tables(0).Rows(0)("ProcessorID") & ""
                .WindowsSerialNumber = l_dst_Master.Tables(0).Rows(0)("WindowsSerialNumber") & ""
                .LicenseCode = l_dst_Master.Tables(0).Rows(0)("LicenseCode") & ""
                .Status = FixNullLong(l_dst_Master.Tables(0).Rows(0)("Status"), 0)
                .Subscription = FixNullLong(l_dst_Master.Tables(0).Rows(0)("Subscription"), 0)
                .LiveUpdatePDF = FixNullLong(l_dst_Master.Tables(0).Rows(0)("LiveUpdatePDF"), 0)
                .ApplicationMajor = FixNullLong(l_dst_Master.Tables(0).Rows(0)("ApplicationMajor"), 0)
                .ApplicationMinor = FixNullLong(l_dst_Master.Tables(0).Rows(0)("ApplicationMinor"), 0)
            End With
            Return l_dotb_Registration
        Else
            Return Nothing
        End If
Exit Function
err_Handler:
         ' Any error lands here, including the Nothing dataset left when DATABASE_NAME matches
         ' neither backend. It is raised again with its number and description and
         ' "tbRegistration" as the source.
         Err.Raise(Err.Number, "tbRegistration", Err.Description)
    End Function
    
    ''' <summary>
    ''' Finds the first registration matching a raw SQL condition and returns it fully loaded
    ''' through getdotbRegistration, or Nothing when no row matches. The condition is appended as
    ''' written, so the caller supplies valid SQL with its own quoting. For example, "ProductCode =
    ''' 'AB12'" gives "Select RegistrationIDP from tbRegistration where ProductCode = 'AB12'".
    ''' </summary>
    Public Function searchdotbRegistration(ByVal a_str_Condition As String) As dotbRegistration
        Dim l_dst_dotbRegistration As DataSet = Nothing
        On Error GoTo err_Handler
        If Trim(a_str_Condition) = vbNullString Then
        End If
        Dim l_str_Select As String
        l_str_Select = "Select RegistrationIDP from tbRegistration where " & a_str_Condition
        Select Case DATABASE_NAME
            Case DATABASENAME.OLEDB
                l_dst_dotbRegistration = DORNERIO.OleDb.generalOLEDB.FetchData(l_str_Select)
            Case DATABASENAME.SQL
                l_dst_dotbRegistration = DORNERIO.SQL.generalSQL.FetchData(l_str_Select)
        End Select
        If l_dst_dotbRegistration.Tables(0).Rows.Count > 0 Then
            ' Only the id is selected here. The full row is fetched by a second query in
            ' getdotbRegistration, which also returns Nothing for an id of 0 or below.
            Return getdotbRegistration(l_dst_dotbRegistration.Tables(0).Rows(0)("RegistrationIDP"))
        Else
            Return Nothing
        End If
Exit Function
err_Handler:
        searchdotbRegistration = Nothing
        ' The original description is replaced by "Unexpected Error" with "dotbRegistration" as
        ' the source; only the error number survives.
        Err.Raise(Err.Number, "dotbRegistration", "Unexpected Error")
    End Function
   
    
    
    ''' <summary>
    ''' Returns the raw DataSet for any column list and optional condition, both inserted into the
    ''' SQL as written. With the defaults it selects every column of every row. For example, ("Name,
    ''' City", "Status = 1") builds "SELECT Name, City FROM tbRegistration Where Status = 1". A
    ''' condition that is blank or only spaces adds no Where clause.
    ''' </summary>
    Public Function getAlldotbRegistration( _
                            Optional ByVal a_str_FieldList As String = "*", _
                            Optional ByVal a_str_Condition As String = "") As DataSet
        Dim l_str_SQL As String
        l_str_SQL = "SELECT " & a_str_FieldList & " FROM tbRegistration"
        If Trim(a_str_Condition) <> "" Then
            l_str_SQL = l_str_SQL & " Where " & a_str_Condition
        End If
        Try
            ' If DATABASE_NAME matches neither case, no Return runs and the function yields
            ' Nothing.
            Select Case DATABASE_NAME
                Case DATABASENAME.OLEDB
                    Return DORNERIO.OleDb.generalOLEDB.FetchData(l_str_SQL)
                Case DATABASENAME.SQL
                    Return DORNERIO.SQL.generalSQL.FetchData(l_str_SQL)
            End Select
        Catch ex As Exception
            ' Any failure is replaced by a new exception with a fixed message, so the original
            ' exception and its details do not reach the caller.
            Throw New Exception("Can not fetch data")
        End Try
    End Function
    ''' <summary>
    ''' Checks a registration before insertion and reports each problem through errhandler with an
    ''' ErrConst code and, for most checks, a message. The checks run in order: object set, non-zero
    ''' id, required address fields, the four machine and product fields, a blank LicenseCode, then
    ''' two duplicate lookups. There is no error handler here, so anything raised propagates to the
    ''' err_Handler of adddotbRegistration.
    ''' </summary>
    Public Sub InsertValidations(ByVal a_obj_dotbRegistration As dotbRegistration)
        Dim l_str_Select As String = ""
        With a_obj_dotbRegistration
            If a_obj_dotbRegistration Is Nothing Then
                Call errhandler(ErrConst.err_Cate_ObjectNotSet)
            End If
            ' For a numeric id property, comparing with Nothing compares with its default value 0,
            ' so this reports an id of zero.
            If a_obj_dotbRegistration.RegistrationIDP = Nothing Then
                Call errhandler(ErrConst.errNotAllowed, , "IDP Zero not allowed")
            End If
            
            ' Name, City, State and Country must be non-blank after Trim and must not be numeric
            ' text. For example, City "12345" passes the blank test, but IsNumeric returns True
            ' for it, so it is reported.
            If Trim(a_obj_dotbRegistration.Name) = vbNullString Then
                Call errhandler(ErrConst.err_Cate_NameNullNotAllowed)
            Else
                If IsNumeric(a_obj_dotbRegistration.Name) Then
                    Call errhandler(ErrConst.errNotAllowed)
                End If
            End If
            If Trim(a_obj_dotbRegistration.City) = vbNullString Then
                Call errhandler(ErrConst.errNotAllowed, , "City name blank not allowed")
            Else
                If IsNumeric(a_obj_dotbRegistration.City) Then
                    Call errhandler(ErrConst.errNotAllowed, , "City name not proper")
                End If
            End If
            If Trim(a_obj_dotbRegistration.State) = vbNullString Then
                Call errhandler(ErrConst.errNotAllowed, , "State blank not allowed")
            Else
                If IsNumeric(a_obj_dotbRegistration.State) Then
                    Call errhandler(ErrConst.errNotAllowed, , "State not proper")
                End If
            End If
            ' Unlike the other address fields, PIN is only checked for blank, so an all-digit
            ' value passes.
            If Trim(a_obj_dotbRegistration.PIN) = vbNullString Then
                Call errhandler(ErrConst.errNotAllowed, , "PIN balnk not allowed")
            Else
                If IsNumeric(a_obj_dotbRegistration.PIN) Then
                End If
            End If
            If Trim(a_obj_dotbRegistration.Country) = vbNullString Then
                Call errhandler(ErrConst.errNotAllowed, , "Country Blank not allowed")
            Else
                If IsNumeric(a_obj_dotbRegistration.Country) Then
                    Call errhandler(ErrConst.errNotAllowed, , "Country is not proper")
                End If
            End If
            ' ProductCode, ComputerName, ProcessorID and WindowsSerialNumber feed the LicenseCode
            ' computed in adddotbRegistration, and each must be non-blank. All four share one
            ' message, which does not say which field failed.
            If Trim(a_obj_dotbRegistration.ProductCode) = vbNullString Then
                Call errhandler(ErrConst.errNotAllowed, , "Important data is not valid")
            End If
            If Trim(a_obj_dotbRegistration.ComputerName) = vbNullString Then
                Call errhandler(ErrConst.errNotAllowed, , "Important data is not valid")
            End If
            If Trim(a_obj_dotbRegistration.ProcessorID) = vbNullString Then
                Call errhandler(ErrConst.errNotAllowed, , "Important data is not valid")
            End If
            If Trim(a_obj_dotbRegistration.WindowsSerialNumber) = vbNullString Then
                Call errhandler(ErrConst.errNotAllowed, , "Important data is not valid")
            End If
            ' Here the rule is the reverse: LicenseCode must be blank on insert, because
            ' adddotbRegistration fills it after validation.
            If Trim(a_obj_dotbRegistration.LicenseCode) <> vbNullString Then
                Call errhandler(ErrConst.errNotAllowed, , "Important data is not valid")
            End If

            ' Single quotes in the value are doubled before it is placed in the literal, so AB'12
            ' becomes 'AB''12'. Any existing row with this ProductCode is reported as a duplicate,
            ' so each ProductCode can be registered only once.
            l_str_Select = "Select RegistrationIDP from tbRegistration Where ProductCode = '" & Replace(a_obj_dotbRegistration.ProductCode, "'", "''") & "'"
            Select Case DATABASE_NAME
                Case DATABASENAME.OLEDB
                    If DORNERIO.OleDb.generalOLEDB.IsRecordExist(l_str_Select) Then
                        Call errhandler(ErrConst.errNotAllowed, , "Duplicate record found")
                    End If
                Case DATABASENAME.SQL
                    If DORNERIO.SQL.generalSQL.IsRecordExist(l_str_Select) Then
                        Call errhandler(ErrConst.errNotAllowed, , "Duplicate record found")
                    End If
            End Select
            ' Same duplicate lookup for LicenseCode, with the same quote doubling.
            l_str_Select = "Select RegistrationIDP from tbRegistration Where LicenseCode = '" & Replace(a_obj_dotbRegistration.LicenseCode, "'", "''") & "'"
            Select Case DATABASE_NAME
                Case DATABASENAME.OLEDB
                    If DORNERIO.OleDb.generalOLEDB.IsRecordExist(l_str_Select) Then
                        Call errhandler(ErrConst.errNotAllowed, , "Duplicate record found")
                    End If
                Case DATABASENAME.SQL
                    If DORNERIO.SQL.generalSQL.IsRecordExist(l_str_Select) Then
                        Call errhandler(ErrConst.errNotAllowed, , "Duplicate record found")
                    End If
            End Select
        End With
End Sub

''' <summary>
''' Mirrors InsertValidations for an edit. It applies the same field tests and adds lookups tied to
''' the row being changed. One lookup finds the row by its id, and two look for other rows that
''' share its ProductCode or LicenseCode.
''' </summary>
Public Sub EditValidations(ByVal a_obj_dotbRegistration As dotbRegistration)
        Dim l_str_Select As String = ""
        With a_obj_dotbRegistration
            If a_obj_dotbRegistration Is Nothing Then
            End If
            If a_obj_dotbRegistration.RegistrationIDP = Nothing Then
            Else
                ' The existence lookup is built only for a non-zero id; for id 0 no query is
                ' issued.
                l_str_Select = "Select RegistrationIDP from tbRegistration Where RegistrationIDP = " & a_obj_dotbRegistration.RegistrationIDP
                Select Case DATABASE_NAME
                    Case DATABASENAME.OLEDB
                        If Not DORNERIO.OleDb.generalOLEDB.IsRecordExist(l_str_Select) Then
                        End If
                    Case DATABASENAME.SQL
                        If Not DORNERIO.SQL.generalSQL.IsRecordExist(l_str_Select) Then
                        End If
                End Select
            End If
            If Trim(a_obj_dotbRegistration.Name) = vbNullString Then
            Else
                If IsNumeric(a_obj_dotbRegistration.Name) Then
                End If
            End If
            If Trim(a_obj_dotbRegistration.City) = vbNullString Then
            Else
                If IsNumeric(a_obj_dotbRegistration.City) Then
                End If
            End If
            If Trim(a_obj_dotbRegistration.State) = vbNullString Then
            Else
                If IsNumeric(a_obj_dotbRegistration.State) Then
                End If
            End If
            If Trim(a_obj_dotbRegistration.PIN) = vbNullString Then
            Else
                If IsNumeric(a_obj_dotbRegistration.PIN) Then
                End If
            End If
            If Trim(a_obj_dotbRegistration.Country) = vbNullString Then
            Else
                If IsNumeric(a_obj_dotbRegistration.Country) Then
                End If
            End If
            If Trim(a_obj_dotbRegistration.ProductCode) = vbNullString Then
            End If
            If Trim(a_obj_dotbRegistration.ComputerName) = vbNullString Then
            End If
            If Trim(a_obj_dotbRegistration.ProcessorID) = vbNullString Then
            End If
            If Trim(a_obj_dotbRegistration.WindowsSerialNumber) = vbNullString Then
            End If
            If Trim(a_obj_dotbRegistration.LicenseCode) = vbNullString Then
            End If

            ' The extra condition excludes the row being edited, so a record keeping its own
            ' ProductCode does not match itself. For id 42 and code AB'12, the text ends
            ' "ProductCode = 'AB''12' AND RegistrationIDP <>  42".
            l_str_Select = "Select RegistrationIDP from tbRegistration Where ProductCode = '" & Replace(a_obj_dotbRegistration.ProductCode, "'", "''") & "' AND RegistrationIDP <>  " & a_obj_dotbRegistration.RegistrationIDP
            Select Case DATABASE_NAME
                Case DATABASENAME.OLEDB
                    If DORNERIO.OleDb.generalOLEDB.IsRecordExist(l_str_Select) Then
                    End If
                Case DATABASENAME.SQL
                    If DORNERIO.SQL.generalSQL.IsRecordExist(l_str_Select) Then
                    End If
            End Select
            
            ' Same self-exclusion for LicenseCode, with quotes doubled as for ProductCode.
            l_str_Select = "Select RegistrationIDP from tbRegistration Where LicenseCode = '" & Replace(a_obj_dotbRegistration.LicenseCode, "'", "''") & "' AND RegistrationIDP <>  " & a_obj_dotbRegistration.RegistrationIDP
            Select Case DATABASE_NAME
                Case DATABASENAME.OLEDB
                    If DORNERIO.OleDb.generalOLEDB.IsRecordExist(l_str_Select) Then
                    End If
                Case DATABASENAME.SQL
                    If DORNERIO.SQL.generalSQL.IsRecordExist(l_str_Select) Then
                    End If
            End Select
        End With
    End Sub

    Public Sub DeleteValidations(ByVal a_obj_dotbRegistration As dotbRegistration)
    End Sub
End Class
