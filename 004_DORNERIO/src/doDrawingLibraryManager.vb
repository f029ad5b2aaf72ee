Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports DORNERIO.OleDb
Imports DORNERIO.SQL

''' <summary>
''' Manages drawing library records on two database back ends. Every method picks the OleDb or SQL
''' helper from the global DATABASE_NAME. A drawing has a row in tbDrawingLibrary and parameters in
''' tbDrawingParameters linked by DrawingLibraryIDF. Its binary content sits in tables named from
''' its category and subcategory IDs: category 3 with subcategory 17 gives "3|17D" for DWG data and
''' "3|17B" for bitmaps. Writes run inside the helper's transaction and roll back in each error
''' handler. Reads build query text and return DataSets whose table names callers look up.
''' </summary>
Public Class doDrawingLibraryManager

    ''' <summary>
    ''' Chooses the ORDER BY that CreateOrderString appends in getAlldoDrawingLibrarys. As an enum
    ''' field it starts at 0, which matches no member, so no ordering clause is added until a caller
    ''' sets it to NotOrdered.
    ''' </summary>
    Public OrderInfo As EnumdoDrawingLibraryOrder

    ''' <summary>
    ''' Only the member with value 1 maps to an ordering clause; every other value produces none in
    ''' CreateOrderString.
    ''' </summary>
    Public Enum EnumdoDrawingLibraryOrder
        NotOrdered = 1
    End Enum

#Region "DrawingLibrary"

    ''' <summary>
    ''' Copies DWG rows from the first table of a_dts_DWGBMP into the
    ''' "&lt;category&gt;|&lt;subcategory&gt;D" table, creating that table when it is missing. Each
    ''' newly copied drawing is then marked Published = 1 in tbDrawingLibrary. A row whose DrawingID
    ''' already exists in the target is skipped entirely, so it is neither rewritten nor
    ''' republished. Example: incoming IDs 10 and 11, with 10 already stored, insert and publish
    ''' only 11. The incoming table must carry DrawingID, CategoryID, SubCategoryID and the binary
    ''' in its first four columns.
    ''' </summary>
    Public Sub addDWGBMP(ByVal a_lng_CategoryID As Long, ByVal a_lng_SubCategory As Long, ByVal a_dts_DWGBMP As DataSet)
        On Error GoTo errhandler

        ' Table creation runs before this method's own BeginTransaction call, so the SELECT
        ' further down always has a table to read, even when no row is inserted later.
        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                If Not generalOLEDB.IsTableExist(a_lng_CategoryID & "|" & a_lng_SubCategory & "D") Then
                    'If the table is not existing then create the new table.
                    generalOLEDB.MakeTable("Create Table [" & a_lng_CategoryID & "|" & a_lng_SubCategory & "D] (DrawingID int, CategoryID int, SubCategoryID int, BinaryDrawingDWG image)")
                End If
            Case DATABASENAME.SQL
                If Not generalSQL.IsTableExist(a_lng_CategoryID & "|" & a_lng_SubCategory & "D") Then
                    'If the table is not existing then create the new table.
                    generalSQL.MakeTable("Create Table [" & a_lng_CategoryID & "|" & a_lng_SubCategory & "D] (DrawingID int, CategoryID int, SubCategoryID int, BinaryDrawingDWG image)")
                End If
        End Select

        Dim l_dst_DWGBMP As New DataSet

        Dim l_str_Select As String
        Dim l_str_Insert As String
        Dim l_str_Update As String
        Dim l_trn_Transaction As Long

        l_str_Select = ""
        l_str_Insert = ""
        l_str_Update = ""

        ' The whole target table is read for two reasons: the in-memory copy can be searched for
        ' DrawingIDs already present, and the command builders can derive an INSERT from its
        ' schema.
        l_str_Select = "select * from [" & a_lng_CategoryID & "|" & a_lng_SubCategory & "D]"

        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                Dim l_lng_Counter As Long
                Dim l_str_Select1, l_str_insert1, l_str_update1 As String
                Dim l_dtr_VBROW As DataRow()
                Dim l_cmd_InsertCommand As OleDbCommand
                Dim l_cmd_SelectCommand As OleDbCommand
                Dim l_cmd_UpdateCommand As OleDbCommand
                Dim l_row_dwgrow As DataRow

                ' The handler checks the returned ID. It stays 0 when an error happens before this
                ' call, and in that case no rollback is tried.
                l_trn_Transaction = generalOLEDB.BeginTransaction()

                ' ADO.NET rejects a command on a connection with a pending local transaction
                ' unless the command carries that transaction, so every command here is built with
                ' m_trn_Transaction.
                l_cmd_SelectCommand = New OleDbCommand(l_str_Select, generalOLEDB.set_Connection, generalOLEDB.m_trn_Transaction)
                Dim Adapter_Library As New OleDbDataAdapter(l_cmd_SelectCommand)
                Dim builder_Library As New OleDbCommandBuilder(Adapter_Library)
                ' Bracket quoting lets the builder generate statements for a table name containing
                ' "|", such as "3|17D", which would not parse unquoted.
                builder_Library.QuotePrefix = "["
                builder_Library.QuoteSuffix = "]"

                ' Both adapters share one select command, so both builders target the same table.
                ' This adapter only fills the DataSet; Adapter_Library sends the inserts.
                Dim Adapter_DWG As New OleDbDataAdapter(l_cmd_SelectCommand)
                Dim builder_DWG As New OleDbCommandBuilder(Adapter_DWG)
                builder_DWG.QuotePrefix = "["
                builder_DWG.QuoteSuffix = "]"
                Adapter_DWG.Fill(l_dst_DWGBMP, "DWG")

                For l_lng_Counter = 0 To a_dts_DWGBMP.Tables(0).Rows.Count - 1
                    ' Looks up the incoming DrawingID in the local copy; an empty result means the
                    ' drawing is not stored yet. The filter text is built from the raw
                    ' first-column value, so that column must hold a number for the expression to
                    ' parse.
                    l_dtr_VBROW = l_dst_DWGBMP.Tables("DWG").Select("DrawingID = " & a_dts_DWGBMP.Tables(0).Rows(l_lng_Counter)(0))
                    ' Builds the publish statement for this drawing. It runs only in the insert
                    ' branch, so skipped drawings keep their current Published value.
                    l_str_update1 = "update tbDrawingLibrary set published=1 where drawingIDP =" & a_dts_DWGBMP.Tables(0).Rows(l_lng_Counter)(0)

                    l_cmd_UpdateCommand = New OleDbCommand(l_str_update1, generalOLEDB.set_Connection, generalOLEDB.m_trn_Transaction)
                    If l_dtr_VBROW.Length <= 0 Then
                        'If the data does not exist then insert it into the table.
                        l_row_dwgrow = l_dst_DWGBMP.Tables("DWG").NewRow
                        ' Columns are copied by position, so the source table's first four columns
                        ' must line up with DrawingID, CategoryID, SubCategoryID and
                        ' BinaryDrawingDWG as created above.
                        l_row_dwgrow(0) = a_dts_DWGBMP.Tables(0).Rows(l_lng_Counter)(0)
                        l_row_dwgrow(1) = a_dts_DWGBMP.Tables(0).Rows(l_lng_Counter)(1)
                        l_row_dwgrow(2) = a_dts_DWGBMP.Tables(0).Rows(l_lng_Counter)(2)
                        l_row_dwgrow(3) = a_dts_DWGBMP.Tables(0).Rows(l_lng_Counter)(3)
                        l_dst_DWGBMP.Tables("DWG").Rows.Add(l_row_dwgrow)
                        l_dtr_VBROW = Nothing
                        ' Update sends only rows still marked Added. A successful Update accepts
                        ' its changes, so each pass inserts just the row added in that pass and
                        ' never resends earlier rows.
                        Adapter_Library.Update(l_dst_DWGBMP, "DWG")

                        ' The publish update runs after the binary row is written and inside the
                        ' same transaction, so both commit or roll back together.
                        l_cmd_UpdateCommand.ExecuteNonQuery()
                        l_cmd_UpdateCommand.Dispose()

                    End If
                Next
                ' Commits only after every incoming row is processed. A failure in any pass jumps
                ' to the handler, which rolls back all inserts and publish updates made by this
                ' call.
                generalOLEDB.CommitTransaction(l_trn_Transaction)

            ' The SQL branch mirrors the OleDb one: same lookup by DrawingID, positional copy of
            ' four columns, insert through Adapter_Library and a publish update for each newly
            ' added drawing.
            Case DATABASENAME.SQL
                Dim l_lng_Counter As Long
                Dim l_str_Select1, l_str_insert1, l_str_update1 As String
                Dim l_dtr_VBROW As DataRow()
                Dim l_cmd_InsertCommand As SqlCommand
                Dim l_cmd_SelectCommand As SqlCommand
                Dim l_cmd_UpdateCommand As SqlCommand
                Dim l_row_dwgrow As DataRow

                l_trn_Transaction = generalSQL.BeginTransaction()

                ' All commands on this connection carry the helper's open transaction, for the
                ' same ADO.NET rule as in the OleDb branch.
                l_cmd_SelectCommand = New SqlCommand(l_str_Select, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
                l_cmd_InsertCommand = New SqlCommand(l_str_Select1, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
                l_cmd_UpdateCommand = New SqlCommand(l_str_update, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)

                Dim Adapter_Library As New SqlDataAdapter(l_cmd_SelectCommand)
                Dim Adapter_DWG As New SqlDataAdapter(l_cmd_InsertCommand)
                Dim builder_Library As New SqlCommandBuilder(Adapter_Library)
                Dim builder_DWG As New SqlCommandBuilder(Adapter_DWG)
                builder_Library.QuotePrefix = "["
                builder_Library.QuoteSuffix = "]"
                builder_DWG.QuotePrefix = "["
                builder_DWG.QuoteSuffix = "]"

                ' Here the fill goes through Adapter_Library, the same adapter whose builder
                ' issues the inserts below.
                Adapter_Library.Fill(l_dst_DWGBMP, "DWG")

                For l_lng_Counter = 0 To a_dts_DWGBMP.Tables(0).Rows.Count - 1
                    l_dtr_VBROW = l_dst_DWGBMP.Tables("DWG").Select("DrawingID = " & a_dts_DWGBMP.Tables(0).Rows(l_lng_Counter)(0))
                    l_str_update1 = "update tbDrawingLibrary set published=1 where drawingIDP =" & a_dts_DWGBMP.Tables(0).Rows(l_lng_Counter)(0)

                    l_cmd_UpdateCommand = New SqlCommand(l_str_update1, generalSQL.set_Connection, generalSQL.m_trn_Transaction)
                    ' As on OleDb, only DrawingIDs missing from the target table are inserted and
                    ' then published.
                    If l_dtr_VBROW.Length <= 0 Then
                        'If the data does not exist then insert it into the table.
                        l_row_dwgrow = l_dst_DWGBMP.Tables("DWG").NewRow
                        l_row_dwgrow(0) = a_dts_DWGBMP.Tables(0).Rows(l_lng_Counter)(0)
                        l_row_dwgrow(1) = a_dts_DWGBMP.Tables(0).Rows(l_lng_Counter)(1)
                        l_row_dwgrow(2) = a_dts_DWGBMP.Tables(0).Rows(l_lng_Counter)(2)
                        l_row_dwgrow(3) = a_dts_DWGBMP.Tables(0).Rows(l_lng_Counter)(3)
                        l_dst_DWGBMP.Tables("DWG").Rows.Add(l_row_dwgrow)
                        l_dtr_VBROW = Nothing
                        ' Each Update inserts only the row added in this pass, because rows
                        ' accepted by earlier Updates are no longer marked Added.
                        Adapter_Library.Update(l_dst_DWGBMP, "DWG")

                        l_cmd_UpdateCommand.ExecuteNonQuery()
                        l_cmd_UpdateCommand.Dispose()

                    End If
                Next
                ' The commit follows the whole loop, so an error in any pass rolls back every pass
                ' of this call.
                generalSQL.CommitTransaction(l_trn_Transaction)

        End Select
        Exit Sub

errhandler:
        ' Rolls back only when a transaction ID was obtained; an error before BeginTransaction
        ' leaves the ID at 0 and skips the rollback.
        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB

                If l_trn_Transaction > 0 Then
                    generalOLEDB.RollBackTransaction(l_trn_Transaction)
                End If
            Case DATABASENAME.SQL
                If l_trn_Transaction > 0 Then
                    generalSQL.RollBackTransaction(l_trn_Transaction)
                End If
        End Select


        ' Re-raises with the original number, source and description, so callers see the same
        ' failure after the rollback.
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Dispatches each doDrawingLibrary in the collection by its Mode. Add goes to
    ''' adddoDrawingLibrary and Delete to deletedoDrawingLibrary; Edit and None change nothing here.
    ''' Each call opens and commits its own transaction, so items saved before a failing one stay
    ''' saved. The error is re-raised with " : SaveData:DLL" appended to its source.
    ''' </summary>
    Public Sub SaveData(ByVal a_obj_DataCollection As CollectionBase)
        On Error GoTo errhandler

        Dim l_obj_drawingLibrary As doDrawingLibrary

        ' For Each casts every element of the untyped CollectionBase to doDrawingLibrary. An
        ' element of another type raises here and goes to the handler.
        For Each l_obj_drawingLibrary In a_obj_DataCollection
            Select Case l_obj_drawingLibrary.Mode
                Case EnumColEditMode.Add

                    adddoDrawingLibrary(l_obj_drawingLibrary)

                Case EnumColEditMode.Delete

                    ' Arguments follow the callee's order: drawing ID, then subcategory, then
                    ' category. Swapping the last two would point the binary cleanup at a
                    ' different "<category>|<subcategory>" table.
                    deletedoDrawingLibrary(l_obj_drawingLibrary.DrawingIDP, l_obj_drawingLibrary.SubCategoryIDF, l_obj_drawingLibrary.CategoryIDF)

                Case EnumColEditMode.Edit

                Case EnumColEditMode.None
                    'Do Nothing
            End Select
        Next

        Exit Sub

errhandler:
        ' Items processed before the failing one are already committed by their own calls; only
        ' the failing item's transaction is rolled back inside its callee.
        Err.Raise(Err.Number, Err.Source & " : SaveData:DLL", Err.Description, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Validates the object, then writes three things inside one helper transaction: the
    ''' tbDrawingLibrary row, the binary content, and the attached parameter object according to its
    ''' Mode. On SQL the drawing ID comes from getNextKey and is written back to the object; on
    ''' OleDb the DrawingIDP already on the object is used. On any failure the transaction is rolled
    ''' back, DrawingIDP is reset to 0 and the error is re-raised with source "doDrawingLibrary".
    ''' </summary>
    Public Sub adddoDrawingLibrary(ByVal a_obj_doDrawingLibrary As doDrawingLibrary)
        On Error GoTo errhandler
        Dim l_lng_DrawingID As Long
        ' Validation runs before any transaction is opened, so a rejected object leaves the
        ' database untouched and the handler sees a transaction ID of 0.
        insertValidations(a_obj_doDrawingLibrary)

        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                ' Do nothing
            Case DATABASENAME.SQL
                ' The key is taken before the transaction starts and stored on the object, so the
                ' inserts, the parameter link and the caller all use the same value.
                l_lng_DrawingID = generalSQL.getNextKey("tbDrawingLibrary")
                a_obj_doDrawingLibrary.DrawingIDP = l_lng_DrawingID
        End Select

        Dim l_str_insert As String
        Dim l_row_DWGrow As DataRow
        Dim l_row_BMProw As DataRow
        Dim l_lng_TransactionID As Long


        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                ' The OleDb provider binds these placeholders by position, so the AddWithValue
                ' calls below must keep exactly the column order of the VALUES list; the names
                ' serve only as labels.
                l_str_insert = "Insert into tbDrawingLibrary ([DrawingIDP], [SubCategoryIDF], [CategoryIDF], [NameOfDrawing]," & _
                    " [Remarks], [Published], [DrawingSize], [extra2], [sortorder]) Values(@DrawingIDP, @SubCategoryIDF, @CategoryIDF," & _
                    " @NameOfDrawing, @Remarks, @Published, @DrawingSize, @extra2, @sortorder)"


                ' The transaction begins after validation and key assignment, so only the database
                ' writes fall inside it.
                l_lng_TransactionID = generalOLEDB.BeginTransaction()

                ' Every command takes m_trn_Transaction because a command on a connection with an
                ' open local transaction must carry it.
                Dim cmd_doDrawingLibrary1 As New OleDbCommand(l_str_insert, generalOLEDB.m_cn_OLEDBConnection, generalOLEDB.m_trn_Transaction)
                With a_obj_doDrawingLibrary
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@DrawingIDP", .DrawingIDP)
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@SubCategoryIDF", .SubCategoryIDF)
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@CategoryIDF", .CategoryIDF)

                    ' Appending "" turns a Nothing string into an empty string, so the parameter
                    ' always carries a value instead of being left unset.
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@NameOfDrawing", .NameOfDrawing & "")
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@Remarks", .Remarks & "")
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@Published", .Published)
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@DrawingSize", .DrawingSize)
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@extra2", .Extra2)
                    ' sortorder is derived from the ID: DrawingIDP 42 is stored with sortorder
                    ' 4200, which leaves gaps between neighbouring drawings.
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@sortorder", .DrawingIDP * 100)

                End With

                'Insert the values in the Database.
                cmd_doDrawingLibrary1.ExecuteNonQuery()
                ' Both binary tables for this category and subcategory are created on demand. The
                ' first drawing in a new pair creates them and later drawings reuse them.
                If Not generalOLEDB.IsTableExist(a_obj_doDrawingLibrary.CategoryIDF & "|" & a_obj_doDrawingLibrary.SubCategoryIDF & "B") Then
                    'If the table is not existing then create the new table.
                    generalOLEDB.MakeTable("Create Table [" & a_obj_doDrawingLibrary.CategoryIDF & "|" & a_obj_doDrawingLibrary.SubCategoryIDF & _
                    "B] (DrawingID int, CategoryID int, SubCategoryID int, BinaryDrawingBMP image)")
                End If
                If Not generalOLEDB.IsTableExist(a_obj_doDrawingLibrary.CategoryIDF & "|" & a_obj_doDrawingLibrary.SubCategoryIDF & "D") Then
                    'If the table is not existing then create the new table.
                    generalOLEDB.MakeTable("Create Table [" & a_obj_doDrawingLibrary.CategoryIDF & "|" & a_obj_doDrawingLibrary.SubCategoryIDF & _
                    "D] (DrawingID int, CategoryID int, SubCategoryID int, BinaryDrawingDWG image)")
                End If

                ' The table name is built from the numeric category and subcategory IDs and
                ' bracketed because it contains "|".
                l_str_insert = "INSERT INTO [" & a_obj_doDrawingLibrary.CategoryIDF & "|" & a_obj_doDrawingLibrary.SubCategoryIDF & "D]" & _
                    " ([DrawingID], [CategoryID], [SubCategoryID], [BinaryDrawingDWG]) Values(@DrawingID, @CategoryID, @SubCategoryID," & _
                    "@BinaryDrawingDWG )"
                'Insert into table

                Dim cmd_doDrawingLibrary2 As New OleDbCommand(l_str_insert, generalOLEDB.m_cn_OLEDBConnection, generalOLEDB.m_trn_Transaction)

                With a_obj_doDrawingLibrary
                    cmd_doDrawingLibrary2.Parameters.AddWithValue("@DrawingID", .DrawingIDP)
                    cmd_doDrawingLibrary2.Parameters.AddWithValue("@CategoryID", .CategoryIDF)
                    cmd_doDrawingLibrary2.Parameters.AddWithValue("@SubCategoryID", .SubCategoryIDF)
                    cmd_doDrawingLibrary2.Parameters.AddWithValue("@BinaryDrawingDWG", .DWG)

                End With

                ' The DWG row is written before the bitmap row. Both go to tables named from the
                ' same category and subcategory and use the drawing's ID as DrawingID.
                cmd_doDrawingLibrary2.ExecuteNonQuery()

                l_str_insert = "INSERT INTO [" & a_obj_doDrawingLibrary.CategoryIDF & "|" & a_obj_doDrawingLibrary.SubCategoryIDF & "B]" & _
                    " ([DrawingID], [CategoryID], [SubCategoryID], [BinaryDrawingBMP]) Values(@DrawingID, @CategoryID, @SubCategoryID," & _
                    " @BinaryDrawingBMP )"
                'Insert into table

                Dim cmd_doDrawingLibrary3 As New OleDbCommand(l_str_insert, generalOLEDB.m_cn_OLEDBConnection, generalOLEDB.m_trn_Transaction)
                With a_obj_doDrawingLibrary
                    cmd_doDrawingLibrary3.Parameters.AddWithValue("@DrawingID", .DrawingIDP)
                    cmd_doDrawingLibrary3.Parameters.AddWithValue("@CategoryID", .CategoryIDF)
                    cmd_doDrawingLibrary3.Parameters.AddWithValue("@SubCategoryID", .SubCategoryIDF)


                    ' A missing bitmap is stored as DBNull, so the B row still exists for the
                    ' drawing. The IsNothing test is needed because a Nothing value would leave
                    ' the parameter unset.
                    If IsNothing(.BMP) Then
                        cmd_doDrawingLibrary3.Parameters.AddWithValue("@BinaryDrawingBMP", DBNull.Value)
                    Else
                        cmd_doDrawingLibrary3.Parameters.AddWithValue("@BinaryDrawingBMP", .BMP)
                    End If

                End With

                cmd_doDrawingLibrary3.ExecuteNonQuery()

                Dim l_mgr_drawingParam As New doDrawingParametersManager


                ' Handles the parameter object by its own Mode. On Add it is first linked to this
                ' drawing through DrawingLibraryIDF; Edit and Delete go to the parameter manager;
                ' None leaves it alone. m_obj_DrawingParameter must be set, because its Mode is
                ' read unconditionally.
                Select Case a_obj_doDrawingLibrary.m_obj_DrawingParameter.Mode
                    Case EnumColEditMode.Add
                        a_obj_doDrawingLibrary.m_obj_DrawingParameter.DrawingLibraryIDF = a_obj_doDrawingLibrary.DrawingIDP
                        ' DrawingLibraryIDF has to be set before the add so the new parameter row
                        ' points at this drawing.
                        l_mgr_drawingParam.adddoDrawingParameters(a_obj_doDrawingLibrary.m_obj_DrawingParameter)
                    Case EnumColEditMode.Edit
                        l_mgr_drawingParam.editdoDrawingParameters(a_obj_doDrawingLibrary.m_obj_DrawingParameter)
                    Case EnumColEditMode.Delete
                        l_mgr_drawingParam.deletedoDrawingParameters(a_obj_doDrawingLibrary.m_obj_DrawingParameter.DrawingParametersIDP)
                    Case EnumColEditMode.None

                End Select

                ' The commit comes last, after the main row, both binary rows and the parameter
                ' change, so a failure in any of these steps rolls back the others made in this
                ' transaction.
                generalOLEDB.CommitTransaction(l_lng_TransactionID)

            ' The SQL branch writes the main row, creates only the D table if needed, writes the
            ' DWG row and applies the parameter object; no bitmap row is written on this path.
            Case DATABASENAME.SQL

                l_str_insert = "Insert into tbDrawingLibrary ([DrawingIDP], [SubCategoryIDF], [CategoryIDF], [NameOfDrawing]," & _
                    " [Remarks], [Published], [DrawingSize], [extra2], [sortorder]) Values(@DrawingIDP, @SubCategoryIDF, @CategoryIDF," & _
                    " @NameOfDrawing, @Remarks, @Published, @DrawingSize, @extra2, @sortorder)"


                l_lng_TransactionID = generalSQL.BeginTransaction()

                ' SqlClient binds parameters by name, so the order of these calls may differ from
                ' the VALUES list.
                Dim cmd_doDrawingLibrary1 As New SqlCommand(l_str_insert, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
                With a_obj_doDrawingLibrary
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@DrawingIDP", .DrawingIDP)
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@CategoryIDF", .CategoryIDF)
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@SubCategoryIDF", .SubCategoryIDF)

                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@DrawingSize", .DrawingSize)
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@NameOfDrawing", .NameOfDrawing & "")
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@Remarks", .Remarks & "")
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@Published", .Published)
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@extra2", .Extra2)
                    cmd_doDrawingLibrary1.Parameters.AddWithValue("@sortorder", .DrawingIDP * 100)

                End With

                'Insert the values in the Database.
                cmd_doDrawingLibrary1.ExecuteNonQuery()

                If Not generalSQL.IsTableExist(a_obj_doDrawingLibrary.CategoryIDF & "|" & a_obj_doDrawingLibrary.SubCategoryIDF & "D") Then
                    'If the table is not existing then create the new table.
                    generalSQL.MakeTable("Create Table [" & a_obj_doDrawingLibrary.CategoryIDF & "|" & a_obj_doDrawingLibrary.SubCategoryIDF & _
                    "D] (DrawingID int, CategoryID int, SubCategoryID int, BinaryDrawingDWG image)")
                End If

                l_str_insert = "INSERT INTO [" & a_obj_doDrawingLibrary.CategoryIDF & "|" & a_obj_doDrawingLibrary.SubCategoryIDF & "D]" & _
                    " ([DrawingID], [CategoryID], [SubCategoryID], [BinaryDrawingDWG]) Values(@DrawingID, @CategoryIDF, @SubCategoryID," & _
                    "@BinaryDrawingDWG )"
                'Insert into table

                Dim cmd_doDrawingLibraryDWG As New SqlCommand(l_str_insert, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
                With a_obj_doDrawingLibrary
                    cmd_doDrawingLibraryDWG.Parameters.AddWithValue("@DrawingID", .DrawingIDP)
                    cmd_doDrawingLibraryDWG.Parameters.AddWithValue("@CategoryIDF", .CategoryIDF)
                    cmd_doDrawingLibraryDWG.Parameters.AddWithValue("@SubCategoryID", .SubCategoryIDF)
                    cmd_doDrawingLibraryDWG.Parameters.AddWithValue("@BinaryDrawingDWG", SqlDbType.Image).Value = .DWG
                End With

                cmd_doDrawingLibraryDWG.ExecuteNonQuery()

                Dim l_mgr_drawingParam As New doDrawingParametersManager


                Select Case a_obj_doDrawingLibrary.m_obj_DrawingParameter.Mode
                    Case EnumColEditMode.Add
                        ' l_lng_DrawingID holds the key taken from getNextKey, the same value
                        ' already written to DrawingIDP.
                        a_obj_doDrawingLibrary.m_obj_DrawingParameter.DrawingLibraryIDF = l_lng_DrawingID
                        l_mgr_drawingParam.adddoDrawingParameters(a_obj_doDrawingLibrary.m_obj_DrawingParameter)
                    Case EnumColEditMode.Edit
                        l_mgr_drawingParam.editdoDrawingParameters(a_obj_doDrawingLibrary.m_obj_DrawingParameter)
                    Case EnumColEditMode.Delete
                        l_mgr_drawingParam.deletedoDrawingParameters(a_obj_doDrawingLibrary.m_obj_DrawingParameter.DrawingParametersIDP)
                    Case EnumColEditMode.None

                End Select

                ' The commit covers the main row, the DWG row and the parameter change together.
                generalSQL.CommitTransaction(l_lng_TransactionID)

        End Select


        Exit Sub
errhandler:
        ' Added Handling for Checking the Transaction ID.
        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB

                If l_lng_TransactionID > 0 Then
                    generalOLEDB.RollBackTransaction(l_lng_TransactionID)
                End If
            Case DATABASENAME.SQL
                If l_lng_TransactionID > 0 Then
                    generalSQL.RollBackTransaction(l_lng_TransactionID)
                End If

        End Select
        ' The key is cleared so the object does not keep an ID whose rows were rolled back.
        a_obj_doDrawingLibrary.DrawingIDP = 0

        Err.Raise(Err.Number, "doDrawingLibrary", Err.Description, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' On SQL, updates Remarks, Published and DrawingSize of the drawing, then stores its DWG
    ''' content by inserting or updating the row in the "&lt;category&gt;|&lt;subcategory&gt;D"
    ''' table. On OleDb it makes no change. All writes share one transaction, which is rolled back
    ''' before the error is re-raised. NameOfDrawing, category and subcategory stay unchanged in
    ''' tbDrawingLibrary.
    ''' </summary>
    Public Sub EditdoDrawingLibrary(ByVal a_obj_drawingLibrary As doDrawingLibrary)
        On Error GoTo errhandler
        editValidations(a_obj_drawingLibrary)
        Dim l_str_Update As String
        Dim l_lng_TransactionID As Long

        With a_obj_drawingLibrary
            Select Case DATABASE_NAME
                Case DATABASENAME.OleDB
                    ' Do nothing
                Case DATABASENAME.SQL
                    ' The drawing ID is concatenated into the WHERE clause, while the edited
                    ' values go in as named parameters.
                    l_str_Update = "Update tbDrawingLibrary set [Remarks] = @Remarks, [Published]=@Published, " & _
                   "[DrawingSize]=@DrawingSize where DrawingIDP=" & a_obj_drawingLibrary.DrawingIDP
                    ' A transaction opens only on the SQL path, so on OleDb the handler finds ID 0
                    ' and skips the rollback.
                    l_lng_TransactionID = generalSQL.BeginTransaction()

                    Dim cmd_doDrawingLibrary1 As New SqlCommand(l_str_Update, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
                    With a_obj_drawingLibrary
                        cmd_doDrawingLibrary1.Parameters.AddWithValue("@Remarks", .Remarks & "")
                        cmd_doDrawingLibrary1.Parameters.AddWithValue("@Published", .Published)
                        cmd_doDrawingLibrary1.Parameters.AddWithValue("@DrawingSize", .DrawingSize)
                    End With
                    'Insert the values in the Database.
                    cmd_doDrawingLibrary1.ExecuteNonQuery()

                    ' If the table is not existing then create the new table.

                    If Not generalSQL.IsTableExist(a_obj_drawingLibrary.CategoryIDF & "|" & a_obj_drawingLibrary.SubCategoryIDF & "D") Then
                        ' When the table does not exist there can be no row for the drawing yet,
                        ' so the table is created and the DWG row inserted without a lookup.
                        generalSQL.MakeTable("Create Table [" & a_obj_drawingLibrary.CategoryIDF & "|" & a_obj_drawingLibrary.SubCategoryIDF & "D] (DrawingID int, CategoryID int, SubCategoryID int, BinaryDrawingDWG image)")
                        ' The insert uses the same column layout as adddoDrawingLibrary, with
                        ' DrawingID taken from DrawingIDP.
                        l_str_Update = "INSERT INTO [" & a_obj_drawingLibrary.CategoryIDF & "|" & a_obj_drawingLibrary.SubCategoryIDF & "D] ([DrawingID], [CategoryID], [SubCategoryID], [BinaryDrawingDWG]) Values(@DrawingID, @CategoryIDF, @SubCategoryID,@BinaryDrawingDWG )"
                        Dim cmd_doDrawingLibraryDWG1 As New SqlCommand(l_str_Update, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
                        With a_obj_drawingLibrary
                            cmd_doDrawingLibraryDWG1.Parameters.AddWithValue("@DrawingID", .DrawingIDP)
                            cmd_doDrawingLibraryDWG1.Parameters.AddWithValue("@CategoryIDF", .CategoryIDF)
                            cmd_doDrawingLibraryDWG1.Parameters.AddWithValue("@SubCategoryID", .SubCategoryIDF)
                            cmd_doDrawingLibraryDWG1.Parameters.AddWithValue("@BinaryDrawingDWG", SqlDbType.Image).Value = .DWG
                        End With

                        cmd_doDrawingLibraryDWG1.ExecuteNonQuery()


                    Else
                        Dim l_ds_Data As DataSet

                        ' Checks whether the drawing already has a DWG row, to choose between
                        ' updating that row and inserting a new one.
                        l_str_Update = "Select DrawingID from [" & a_obj_drawingLibrary.CategoryIDF & "|" & a_obj_drawingLibrary.SubCategoryIDF & "D] where DrawingID = " & a_obj_drawingLibrary.DrawingIDP

                        l_ds_Data = generalSQL.FetchData(l_str_Update)

                        ' A Nothing result from FetchData is treated like a missing row and leads
                        ' to an insert below.
                        If Not IsNothing(l_ds_Data) Then
                            If l_ds_Data.Tables(0).Rows.Count > 0 Then
                                ' Rewrites the whole DWG row, key columns included, with the
                                ' object's current values.
                                l_str_Update = "Update [" & a_obj_drawingLibrary.CategoryIDF & "|" & a_obj_drawingLibrary.SubCategoryIDF & "D]  set " & _
                                    "CategoryID=@categoryID ,  SubCategoryID=@SubCategoryID, DrawingID= @DrawingID, BinaryDrawingDWG=@BinaryDrawingDWG" & _
                                    " where DrawingID=" & a_obj_drawingLibrary.DrawingIDP


                                Dim cmd_update_doDrawingLibraryDWG As New SqlCommand(l_str_Update, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
                                With a_obj_drawingLibrary
                                    cmd_update_doDrawingLibraryDWG.Parameters.AddWithValue("@DrawingID", .DrawingIDP)
                                    cmd_update_doDrawingLibraryDWG.Parameters.AddWithValue("@categoryID", .CategoryIDF)
                                    cmd_update_doDrawingLibraryDWG.Parameters.AddWithValue("@SubCategoryID", .SubCategoryIDF)
                                    cmd_update_doDrawingLibraryDWG.Parameters.AddWithValue("@BinaryDrawingDWG", SqlDbType.Image).Value = .DWG
                                End With

                                cmd_update_doDrawingLibraryDWG.ExecuteNonQuery()
                            Else
                                ' No existing row for this drawing, so one is inserted, as in the
                                ' new-table case.
                                l_str_Update = "INSERT INTO [" & a_obj_drawingLibrary.CategoryIDF & "|" & a_obj_drawingLibrary.SubCategoryIDF & "D] ([DrawingID], [CategoryID], [SubCategoryID], [BinaryDrawingDWG]) Values(@DrawingID, @CategoryIDF, @SubCategoryID,@BinaryDrawingDWG )"
                                Dim cmd_doDrawingLibraryDWG As New SqlCommand(l_str_Update, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
                                With a_obj_drawingLibrary
                                    cmd_doDrawingLibraryDWG.Parameters.AddWithValue("@DrawingID", .DrawingIDP)
                                    cmd_doDrawingLibraryDWG.Parameters.AddWithValue("@CategoryIDF", .CategoryIDF)
                                    cmd_doDrawingLibraryDWG.Parameters.AddWithValue("@SubCategoryID", .SubCategoryIDF)
                                    cmd_doDrawingLibraryDWG.Parameters.AddWithValue("@BinaryDrawingDWG", SqlDbType.Image).Value = .DWG
                                End With
                                cmd_doDrawingLibraryDWG.ExecuteNonQuery()
                            End If
                        Else
                            l_str_Update = "INSERT INTO [" & a_obj_drawingLibrary.CategoryIDF & "|" & a_obj_drawingLibrary.SubCategoryIDF & "D] ([DrawingID], [CategoryID], [SubCategoryID], [BinaryDrawingDWG]) Values(@DrawingID, @CategoryIDF, @SubCategoryID,@BinaryDrawingDWG )"
                            Dim cmd_doDrawingLibraryDWG As New SqlCommand(l_str_Update, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
                            With a_obj_drawingLibrary
                                cmd_doDrawingLibraryDWG.Parameters.AddWithValue("@DrawingID", .DrawingIDP)
                                cmd_doDrawingLibraryDWG.Parameters.AddWithValue("@CategoryIDF", .CategoryIDF)
                                cmd_doDrawingLibraryDWG.Parameters.AddWithValue("@SubCategoryID", .SubCategoryIDF)
                                cmd_doDrawingLibraryDWG.Parameters.AddWithValue("@BinaryDrawingDWG", SqlDbType.Image).Value = .DWG
                            End With
                            cmd_doDrawingLibraryDWG.ExecuteNonQuery()
                        End If

                    End If
                    ' The commit covers the tbDrawingLibrary update and the DWG insert or update
                    ' together.
                    generalSQL.CommitTransaction(l_lng_TransactionID)
            End Select


        End With

        Exit Sub

errhandler:
        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                If l_lng_TransactionID > 0 Then
                    generalOLEDB.RollBackTransaction(l_lng_TransactionID)
                End If
            Case DATABASENAME.SQL
                If l_lng_TransactionID > 0 Then
                    generalSQL.RollBackTransaction(l_lng_TransactionID)
                End If
        End Select

        a_obj_drawingLibrary = Nothing
        Err.Raise(Err.Number, "doSubCategory", Err.Description, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Deletes softly in tbDrawingLibrary by setting Published to 0 and Deleted to 1. It also
    ''' deletes the drawing's rows from the B and D binary tables where those tables exist. The
    ''' library row stays, so queries filtering on Deleted = 0 or Published = 1 stop returning it.
    ''' Returns True on success; on error it rolls back and re-raises, so callers get an exception
    ''' rather than False.
    ''' </summary>
    Private Function deletedoDrawingLibrary(ByVal l_lng_doDrawingLibraryID As Long, ByVal a_lng_SubCategoryIDF As Long, ByVal a_lng_CategoryIDF As Long) As Boolean
        On Error GoTo errhandler


        deleteValidations(l_lng_doDrawingLibraryID)
        Dim l_str_delete As String
        Dim l_lng_TransactionID As Long
        ' One statement text serves both back ends. Its single placeholder is bound by position on
        ' OleDb and by name on SQL.
        l_str_delete = "update tbDrawingLibrary set [published]=0, [Deleted]=1 " & " Where DrawingIDP = @DrawingIDP"

        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                l_lng_TransactionID = generalOLEDB.BeginTransaction()

                Dim cmd_doDrawingLibrary As New OleDbCommand(l_str_delete, generalOLEDB.m_cn_OLEDBConnection, generalOLEDB.m_trn_Transaction)
                ' OleDb binds by position, so this one value fills the only placeholder whatever
                ' name is passed here.
                cmd_doDrawingLibrary.Parameters.AddWithValue("@DrawingID", l_lng_doDrawingLibraryID)
                cmd_doDrawingLibrary.ExecuteNonQuery()

                ' The existence checks skip the cleanup for a pair whose table was never created,
                ' because a DELETE on a missing table would raise inside the transaction.
                If generalOLEDB.IsTableExist(a_lng_CategoryIDF & "|" & a_lng_SubCategoryIDF & "B") Then
                    l_str_delete = "Delete from [" & a_lng_CategoryIDF & "|" & a_lng_SubCategoryIDF & "B] where DrawingID=" & l_lng_doDrawingLibraryID
                    Dim cmd_doDrawingLibraryB As New OleDbCommand(l_str_delete, generalOLEDB.m_cn_OLEDBConnection, generalOLEDB.m_trn_Transaction)
                    cmd_doDrawingLibraryB.ExecuteNonQuery()
                End If

                If generalOLEDB.IsTableExist(a_lng_CategoryIDF & "|" & a_lng_SubCategoryIDF & "D") Then
                    l_str_delete = "Delete  from [" & a_lng_CategoryIDF & "|" & a_lng_SubCategoryIDF & "D] where DrawingID=" & l_lng_doDrawingLibraryID
                    Dim cmd_doDrawingLibraryD As New OleDbCommand(l_str_delete, generalOLEDB.m_cn_OLEDBConnection, generalOLEDB.m_trn_Transaction)
                    cmd_doDrawingLibraryD.ExecuteNonQuery()
                End If

                ' The soft delete and both binary deletes commit together.
                generalOLEDB.CommitTransaction(l_lng_TransactionID)

            Case DATABASENAME.SQL


                l_lng_TransactionID = generalSQL.BeginTransaction()

                Dim cmd_doDrawingLibrary As New SqlCommand(l_str_delete, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
                cmd_doDrawingLibrary.Parameters.AddWithValue("@DrawingIDP", l_lng_doDrawingLibraryID)
                cmd_doDrawingLibrary.ExecuteNonQuery()

                ' The SQL branch runs the same three steps in the same order through generalSQL.
                If generalSQL.IsTableExist(a_lng_CategoryIDF & "|" & a_lng_SubCategoryIDF & "B") Then
                    l_str_delete = "Delete from [" & a_lng_CategoryIDF & "|" & a_lng_SubCategoryIDF & "B] where DrawingID=" & l_lng_doDrawingLibraryID
                    Dim cmd_doDrawingLibraryB As New SqlCommand(l_str_delete, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
                    cmd_doDrawingLibraryB.ExecuteNonQuery()
                End If

                If generalSQL.IsTableExist(a_lng_CategoryIDF & "|" & a_lng_SubCategoryIDF & "D") Then
                    l_str_delete = "Delete  from [" & a_lng_CategoryIDF & "|" & a_lng_SubCategoryIDF & "D] where DrawingID=" & l_lng_doDrawingLibraryID
                    Dim cmd_doDrawingLibraryD As New SqlCommand(l_str_delete, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
                    cmd_doDrawingLibraryD.ExecuteNonQuery()
                End If

                generalSQL.CommitTransaction(l_lng_TransactionID)
        End Select

        ' Success returns before the handler label, so the handler runs only after an error.
        Return True

errhandler:
        ' Added Handling for Checking the Transaction ID.
        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                If l_lng_TransactionID > 0 Then
                    generalOLEDB.RollBackTransaction(l_lng_TransactionID)
                End If
            Case DATABASENAME.SQL
                If l_lng_TransactionID > 0 Then
                    generalSQL.RollBackTransaction(l_lng_TransactionID)
                End If

        End Select
        ' False is assigned, but Err.Raise follows at once, so callers see the error rather than
        ' this return value.
        deletedoDrawingLibrary = False
        Err.Raise(Err.Number, "doDrawingLibrary", Err.Description, Nothing, Nothing)
    End Function


    ''' <summary>
    ''' Contains no checks. EditdoDrawingLibrary calls it first, so any rule added here runs before
    ''' the SQL update and its transaction.
    ''' </summary>
    Private Sub editValidations(ByVal a_obj_DrawingLibrary As doDrawingLibrary)
    End Sub

    ''' <summary>
    ''' Rejects an object before insert by calling errhandler, with a distinct ErrConst code for
    ''' each rule. The object must be set, and the name must be neither blank nor purely numeric.
    ''' Remarks must not be purely numeric. The category and subcategory IDs must exist in
    ''' tbCategory and tbSubCategory. No non-deleted drawing in the same category and subcategory
    ''' may have the same name. Example: the name "123" fails as numeric while "A123" passes; blank
    ''' remarks pass because IsNumeric("") is False.
    ''' </summary>
    Private Sub insertValidations(ByVal a_obj_doDrawingLibrary As doDrawingLibrary)
        Dim l_str_Select As String

        If a_obj_doDrawingLibrary Is Nothing Then
            errhandler(ErrConst.err_DrLib_ObjectNotSet, Nothing, "DrawingLibrary Object Not Set", 0)
        End If

        ' Validate Drawing Name.
        With a_obj_doDrawingLibrary

            ' Trim turns Nothing into an empty string, so a missing name is caught here as blank.
            If Trim(.NameOfDrawing) = "" Then
                errhandler(ErrConst.err_DrLib_NameNullNotAllowed, Nothing, "Name Of Drawing Null not Allowed.", 0)
            Else
                If IsNumeric(.NameOfDrawing) Then
                    errhandler(ErrConst.err_DrLib_NameOnlyNumNotAllowed, Nothing, "Name Of Drawing Only Number Not Allowed.", 0)
                End If

            End If
            If IsNumeric(.Remarks) Then
                errhandler(ErrConst.err_DrLib_RemarksOnlyNumNotAllowed, Nothing, "Remarks Only Number Not Allowed.", 0)
            End If

            ' The check passes only when this query finds the category ID in tbCategory.
            l_str_Select = "Select CategoryIDP from tbCategory Where CategoryIDP = " & .CategoryIDF

            Select Case DATABASE_NAME
                Case DATABASENAME.OleDB
                    If Not generalOLEDB.IsRecordExist(l_str_Select) Then
                        errhandler(ErrConst.err_DrLib_SuuplierDataRefShouldExist, Nothing, "Category Data reference should Exists...", 0)
                    End If
                Case DATABASENAME.SQL
                    If Not generalSQL.IsRecordExist(l_str_Select) Then
                        errhandler(ErrConst.err_DrLib_SuuplierDataRefShouldExist, Nothing, "Category Data reference should Exists...", 0)
                    End If

            End Select

            Select Case DATABASE_NAME
                Case DATABASENAME.OleDB
                    ' The same existence check runs for the subcategory ID against tbSubCategory.
                    l_str_Select = "Select SubCategoryIDP from tbSubCategory Where SubCategoryIDP = " & .SubCategoryIDF

                    If Not generalOLEDB.IsRecordExist(l_str_Select) Then
                        errhandler(ErrConst.err_DrLib_CategoryRefShouldExist, Nothing, "SubCategory reference should Exists...", 0)
                    End If
                Case DATABASENAME.SQL
                    l_str_Select = "Select SubCategoryIDP from tbSubCategory Where SubCategoryIDP = " & .SubCategoryIDF

                    If Not generalSQL.IsRecordExist(l_str_Select) Then
                        errhandler(ErrConst.err_DrLib_CategoryRefShouldExist, Nothing, "SubCategory reference should Exists...", 0)
                    End If
            End Select

            'Validation for duplicate record
            Select Case DATABASE_NAME
                Case DATABASENAME.OleDB
                    ' Quotes in the name are doubled for the SQL literal, so "Side's view" becomes
                    ' "Side''s view". Deleted drawings are ignored, so a name can be reused after
                    ' deletion.
                    l_str_Select = "select DrawingIDP from tbDrawingLibrary where NameOfDrawing='" & Replace(.NameOfDrawing, "'", "''") & "' AND " & _
                           "CategoryIDF=" & .CategoryIDF & " AND subCategoryIDF = " & .SubCategoryIDF & " AND deleted =0"
                    If generalOLEDB.IsRecordExist(l_str_Select) Then
                        errhandler(ErrConst.errDuplicateRecord, "DrawingDO", "Duplicate Drawing in one category", 0)
                    End If
                Case DATABASENAME.SQL
                    l_str_Select = "select DrawingIDP from tbDrawingLibrary where NameOfDrawing='" & Replace(.NameOfDrawing, "'", "''") & "' AND " & _
                           "CategoryIDF=" & .CategoryIDF & " AND SubCategoryIDF = " & .SubCategoryIDF & " AND deleted =0"
                    If generalSQL.IsRecordExist(l_str_Select) Then
                        errhandler(ErrConst.errDuplicateRecord, "DrawingDO", "Duplicate Drawing in one category", 0)
                    End If
            End Select

        End With
    End Sub

    ''' <summary>
    ''' Runs the caller's WHERE text against tbDrawingLibrary and returns the full object for the
    ''' first DrawingIDP returned, or Nothing when nothing matches. The query has no ORDER BY, so
    ''' with several matches the database decides which one is taken. A blank or empty condition is
    ''' refused through errhandler before any query runs.
    ''' </summary>
    Public Function searchdoDrawingLibrary(ByVal a_str_Condition As String) As doDrawingLibrary
        Dim ds_dsdoDrawingLibrary As DataSet = Nothing

        On Error GoTo errhandler

        ' Comparing a string to Nothing treats Nothing as "", so this check also catches an empty
        ' or whitespace-only condition.
        If Trim(a_str_Condition) = Nothing Then
            errhandler(ErrConst.errInvalidArguments, "", "Invalid Search Condition", 0)
        End If


        Dim l_str_Select As String

        ' The condition is placed after WHERE unchanged, for example "NameOfDrawing='X' AND
        ' Deleted=0".
        l_str_Select = "select DrawingIDP from tbDrawingLibrary where " & a_str_Condition

        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                ds_dsdoDrawingLibrary = generalOLEDB.FetchData(l_str_Select)
            Case DATABASENAME.SQL
                ds_dsdoDrawingLibrary = generalSQL.FetchData(l_str_Select)
        End Select

        If ds_dsdoDrawingLibrary.Tables(0).Rows.Count > 0 Then
            ' Loads the complete object, parameter object included, through getdoDrawingLibrary
            ' rather than from this narrow query.
            Return getdoDrawingLibrary(CLng(ds_dsdoDrawingLibrary.Tables(0).Rows(0)("DrawingIDP")))
        Else
            Return Nothing
        End If

errhandler:
        ' The handler sets the result to Nothing and reports through errhandler with
        ' ErrConst.errOtherErrors.
        searchdoDrawingLibrary = Nothing
        errhandler(ErrConst.errOtherErrors, "doDrawingLibrary", "Unexpected Error", 0)
    End Function

    ''' <summary>
    ''' Contains no checks. deletedoDrawingLibrary calls it first, so rules placed here run before
    ''' the delete transaction opens.
    ''' </summary>
    Private Sub deleteValidations(ByVal l_lng_doDrawingLibraryID As Long)

    End Sub

    'Function Used to return the new object of the doDrawingLibrary.
    Public Function getNewdoDrawingLibrary() As doDrawingLibrary
        Return New doDrawingLibrary
    End Function

    ''' <summary>
    ''' Builds a query for published drawings scoped by category and subcategory, then appends the
    ''' caller's criteria with AND. For each drawing found, it merges that drawing's BMP, DWG and
    ''' PDF rows into the result as tables "BMP", "DWG" and "PDF" beside "DrawingList". Rows with
    ''' CategoryIDF 1 are left out in every scope. a_str_SearchCriteria must be a non-empty SQL
    ''' predicate, because it is always appended after " AND ".
    ''' </summary>
    Public Function getDrawingListFromSearch(ByVal a_str_SearchCriteria As String, Optional ByVal a_lng_CategoryID As Long = 0, Optional ByVal a_lng_SubCategoryID As Long = 0) As DataSet
        On Error GoTo errhandler
        Dim l_blnAllCategory As Boolean

        Dim l_ds_DrawingList As New DataSet("DrawingList")

        ' Picks the scope. Both IDs 0 means all categories. A positive subcategory means that
        ' subcategory plus those whose SubCategoryIDF points at it. Any other case means the whole
        ' given category.
        If a_lng_CategoryID = 0 AndAlso a_lng_SubCategoryID = 0 Then
            l_blnAllCategory = True
        Else
            l_blnAllCategory = False
        End If
        Dim l_str_Select As String

        If l_blnAllCategory = True Then
            ' In the all-categories scope, every published drawing is joined to its parameter row,
            ' leaving out CategoryIDF 1.
            l_str_Select = "SELECT tbDrawingLibrary.DrawingIDP, tbDrawingLibrary.NameOfDrawing, tbDrawingLibrary.CategoryIDF as CategoryIDP, tbDrawingLibrary.SubCategoryIDF as SubCategoryIDp, tbDrawingLibrary.DrawingSize as DrawingSize,  tbDrawingParameters.* " & _
                "FROM tbDrawingLibrary INNER JOIN tbDrawingParameters ON tbDrawingLibrary.DrawingIDP = tbDrawingParameters.DrawingLibraryIDF " & _
                "WHERE tbDrawingLibrary.Published=1 AND tbDrawingLibrary.CategoryIDF<>1"
        Else
            If a_lng_SubCategoryID > 0 Then

                Dim ds_Command As DataSet = Nothing
                Dim l_str_SubCategory_IN As String
                Dim l_lng_Counter As Long

                l_str_SubCategory_IN = ""

                ' To get all the sunbcategories
                l_str_Select = "SELECT tbSubCategory.SubCategoryIDP " & _
                         "FROM tbSubCategory AS tbSubCategory_1 INNER JOIN (tbCategory INNER JOIN tbSubCategory ON " & _
                         "tbCategory.CategoryIDP = tbSubCategory.CategoryIDF) ON tbSubCategory_1.SubCategoryIDP = " & _
                         "tbSubCategory.SubCategoryIDF WHERE(((tbCategory.CategoryIDP) = " & a_lng_CategoryID & ") " & _
                         "And((tbSubCategory_1.SubCategoryIDP) = " & a_lng_SubCategoryID & ") AND tbCategory.CategoryIDP<>1) " & _
                         "ORDER BY tbSubCategory.SubCategoryIDP"

                Select Case DATABASE_NAME
                    Case DATABASENAME.OleDB
                        ds_Command = generalOLEDB.FetchData(l_str_Select)
                    Case DATABASENAME.SQL
                        ds_Command = generalSQL.FetchData(l_str_Select)
                End Select

                If Not IsNothing(ds_Command) Then


                    If ds_Command.Tables(0).Rows.Count > 0 Then
                        l_str_SubCategory_IN = ""

                        ' To get all the sunbcategories ids in a string sub categories are comple objects
                        For l_lng_Counter = 0 To ds_Command.Tables(0).Rows.Count - 1
                            If l_lng_Counter = 0 Then
                                l_str_SubCategory_IN = ds_Command.Tables(0).Rows(l_lng_Counter)(0)
                            Else
                                l_str_SubCategory_IN = l_str_SubCategory_IN & ", " & ds_Command.Tables(0).Rows(l_lng_Counter)(0)
                            End If
                        Next

                        ' Adds category and subcategory names and keeps only drawings whose
                        ' subcategory is in the collected list.
                        l_str_Select = "SELECT tbDrawingLibrary.DrawingIDP, tbCategory.CategoryName, " + _
                                      " tbDrawingLibrary.NameOfDrawing, tbDrawingLibrary.CategoryIDF AS CategoryIDP, " & _
                                       "tbDrawingLibrary.SubCategoryIDF AS SubCategoryIDp, tbDrawingLibrary.DrawingSize AS DrawingSize, tbDrawingParameters.*, " & _
                                       " tbSubCategory.Name FROM (tbCategory INNER JOIN (tbDrawingLibrary INNER JOIN tbDrawingParameters ON " & _
                                       "tbDrawingLibrary.DrawingIDP = tbDrawingParameters.DrawingLibraryIDF) ON tbCategory.CategoryIDP " & _
                                       "= tbDrawingLibrary.CategoryIDF) INNER JOIN tbSubCategory ON (tbSubCategory.SubCategoryIDP = " & _
                                       "tbDrawingLibrary.SubCategoryIDF) AND (tbCategory.CategoryIDP = tbSubCategory.CategoryIDF) " & _
                                       "WHERE (((tbDrawingLibrary.CategoryIDF)=" & a_lng_CategoryID & ") AND ((tbDrawingLibrary.SubCategoryIDF) " & _
                                       "In (" & l_str_SubCategory_IN & ")) AND ((tbDrawingLibrary.Published)=1) AND tbDrawingLibrary.CategoryIDF<>1)"
                    Else
                        ' With no subcategories found, the IN list holds only the given
                        ' subcategory.
                        l_str_Select = "SELECT tbDrawingLibrary.DrawingIDP, tbCategory.CategoryName, " + _
                        "tbDrawingLibrary.NameOfDrawing, tbDrawingLibrary.CategoryIDF AS CategoryIDP, " & _
                         "tbDrawingLibrary.SubCategoryIDF AS SubCategoryIDp, tbDrawingLibrary.DrawingSize AS DrawingSize, tbDrawingParameters.*, " & _
                         " tbSubCategory.Name FROM (tbCategory INNER JOIN (tbDrawingLibrary INNER JOIN tbDrawingParameters ON " & _
                         "tbDrawingLibrary.DrawingIDP = tbDrawingParameters.DrawingLibraryIDF) ON tbCategory.CategoryIDP " & _
                         "= tbDrawingLibrary.CategoryIDF) INNER JOIN tbSubCategory ON (tbSubCategory.SubCategoryIDP = " & _
                         "tbDrawingLibrary.SubCategoryIDF) AND (tbCategory.CategoryIDP = tbSubCategory.CategoryIDF) " & _
                         "WHERE (((tbDrawingLibrary.CategoryIDF)=" & a_lng_CategoryID & ") AND ((tbDrawingLibrary.SubCategoryIDF) " & _
                         "In (" & a_lng_SubCategoryID & ")) AND ((tbDrawingLibrary.Published)=1)AND tbDrawingLibrary.CategoryIDF<>1)"
                    End If
                Else
                    ' If FetchData returned Nothing, falls back to a simpler query without the
                    ' category and subcategory name columns.
                    l_str_Select = "SELECT tbDrawingLibrary.DrawingIDP, tbDrawingLibrary.NameOfDrawing, tbDrawingLibrary.CategoryIDF as CategoryIDP, tbDrawingLibrary.SubCategoryIDF as SubCategoryIDp, tbDrawingLibrary.DrawingSize as DrawingSize,  tbDrawingParameters.* " & _
                  "FROM tbDrawingLibrary INNER JOIN tbDrawingParameters ON tbDrawingLibrary.DrawingIDP = tbDrawingParameters.DrawingLibraryIDF " & _
                  "WHERE tbDrawingLibrary.CategoryIDF=" & a_lng_CategoryID & " AND tbDrawingLibrary.SubCategoryIDF In ( " & a_lng_SubCategoryID & " ) AND tbDrawingLibrary.Published=1 AND tbDrawingLibrary.CategoryIDF<>1"

                End If

            Else
                ' Subcategory 0 or less with a nonzero category selects every published drawing of
                ' that category.
                l_str_Select = "SELECT tbDrawingLibrary.DrawingIDP, tbCategory.CategoryName, " + _
                " tbDrawingLibrary.NameOfDrawing, tbDrawingLibrary.CategoryIDF AS CategoryIDP, " & _
                 "tbDrawingLibrary.SubCategoryIDF AS SubCategoryIDp, tbDrawingLibrary.DrawingSize AS DrawingSize, tbDrawingParameters.*, " & _
                 " tbSubCategory.Name FROM (tbCategory INNER JOIN (tbDrawingLibrary INNER JOIN tbDrawingParameters ON " & _
                 "tbDrawingLibrary.DrawingIDP = tbDrawingParameters.DrawingLibraryIDF) ON tbCategory.CategoryIDP " & _
                 "= tbDrawingLibrary.CategoryIDF) INNER JOIN tbSubCategory ON (tbSubCategory.SubCategoryIDP = " & _
                 "tbDrawingLibrary.SubCategoryIDF) AND (tbCategory.CategoryIDP = tbSubCategory.CategoryIDF) " & _
                  "WHERE (((tbDrawingLibrary.CategoryIDF)=" & a_lng_CategoryID & ") AND ((tbDrawingLibrary.Published)=1)AND tbDrawingLibrary.CategoryIDF<>1)"
            End If
        End If

        ' Every branch ends in a complete WHERE clause, so the criteria becomes one more AND term,
        ' such as "NameOfDrawing LIKE 'P%'".
        l_str_Select = l_str_Select & " AND " & a_str_SearchCriteria

        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                l_ds_DrawingList = generalOLEDB.FetchData(l_str_Select)
            Case DATABASENAME.SQL
                l_ds_DrawingList = generalSQL.FetchData(l_str_Select)
        End Select

        ' Renaming gives callers the fixed table name "DrawingList", which keeps it apart from the
        ' "BMP", "DWG" and "PDF" tables merged in below.
        l_ds_DrawingList.Tables(0).TableName = "DrawingList"


        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB

                Dim l_lng_Counter As Long

                Dim l_ds_DWGBMP As DataSet
                Dim l_ds_DWG As DataSet
                Dim l_ds_PDF As DataSet

                Dim l_str_Select1 As String

                ' With no matching drawings the loop is skipped. The method then falls through and
                ' returns the DataSet holding only the empty DrawingList table.
                If l_ds_DrawingList.Tables(0).Rows.Count > 0 Then
                    l_ds_DWGBMP = New DataSet("BMP")
                    l_ds_DWG = New DataSet("DWG")
                    l_ds_PDF = New DataSet("PDF")

                    'Storing BMP images into the Dataset.
                    For l_lng_Counter = 0 To l_ds_DrawingList.Tables(0).Rows.Count - 1
                        ' The binary table name is rebuilt from each result row's own category and
                        ' subcategory, so drawings from different pairs read from different
                        ' tables.
                        If generalOLEDB.IsTableExist(l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "B") Then
                            l_str_Select1 = "Select * from [" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "B] Where DrawingID= " & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("DrawingIDp")
                            l_ds_DWGBMP = generalOLEDB.FetchData(l_str_Select1)
                            ' Merge matches tables by name, so naming each fetched table "BMP"
                            ' collects the rows of all drawings into one BMP table of the result.
                            l_ds_DWGBMP.Tables(0).TableName = "BMP"
                            l_ds_DrawingList.Merge(l_ds_DWGBMP)
                        End If

                        ' DWG rows are merged the same way into a single "DWG" table.
                        If generalOLEDB.IsTableExist(l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "D") Then
                            l_str_Select1 = "Select * from [" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "D] Where DrawingID= " & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("DrawingIDp")
                            l_ds_DWG = generalOLEDB.FetchData(l_str_Select1)
                            l_ds_DWG.Tables(0).TableName = "DWG"
                            l_ds_DrawingList.Merge(l_ds_DWG)
                        End If

                        ' PDF rows are fetched per drawing with the same published, not-deleted
                        ' and category filters as the main list.
                        l_str_Select1 = "SELECT tbDrawingLibrary_PDF.* FROM ((tbCategory INNER JOIN tbSubCategory " & _
                                        " ON tbCategory.CategoryIDP = tbSubCategory.CategoryIDF) INNER JOIN tbDrawingLibrary " & _
                                        " ON (tbCategory.CategoryIDP = tbDrawingLibrary.CategoryIDF) AND " & _
                                        " (tbSubCategory.SubCategoryIDP = tbDrawingLibrary.SubCategoryIDF)) INNER JOIN " & _
                                        " tbDrawingLibrary_PDF ON " & _
                                        " tbDrawingLibrary.DrawingIDP = tbDrawingLibrary_PDF.DrawingLibraryIDF " & _
                                        " Where tbDrawingLibrary.Deleted = 0 And tbDrawingLibrary.published = 1 AND " & _
                                        "tbDrawingLibrary.CategoryIDF<>1 And " & _
                                        " tbDrawingLibrary_PDF.DrawingLibraryIDF = " & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("DrawingIDP")
                        l_ds_PDF = generalOLEDB.FetchData(l_str_Select1)
                        l_ds_PDF.Tables(0).TableName = "PDF"
                        l_ds_DrawingList.Merge(l_ds_PDF)
                    Next

                    ' Returns here only when at least one drawing matched.
                    Return l_ds_DrawingList
                End If

            Case DATABASENAME.SQL

                Dim l_lng_Counter As Long

                Dim l_ds_DWGBMP As DataSet
                Dim l_ds_DWG As DataSet
                Dim l_ds_PDF As DataSet

                Dim l_str_Select1 As String

                If l_ds_DrawingList.Tables(0).Rows.Count > 0 Then
                    l_ds_DWGBMP = New DataSet("BMP")
                    l_ds_DWG = New DataSet("DWG")
                    l_ds_PDF = New DataSet("PDF")

                    'Storing BMP images into the Dataset.
                    For l_lng_Counter = 0 To l_ds_DrawingList.Tables(0).Rows.Count - 1
                        ' The SQL branch repeats the per-drawing BMP, DWG and PDF merges through
                        ' generalSQL.
                        If generalSQL.IsTableExist(l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "B") Then
                            l_str_Select1 = "Select * from [" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "B] Where DrawingID= " & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("DrawingIDp")
                            l_ds_DWGBMP = generalSQL.FetchData(l_str_Select1)
                            l_ds_DWGBMP.Tables(0).TableName = "BMP"
                            l_ds_DrawingList.Merge(l_ds_DWGBMP)
                        End If

                        If generalSQL.IsTableExist(l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "D") Then
                            l_str_Select1 = "Select * from [" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "D] Where DrawingID= " & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("DrawingIDp")
                            l_ds_DWG = generalSQL.FetchData(l_str_Select1)
                            l_ds_DWG.Tables(0).TableName = "DWG"
                            l_ds_DrawingList.Merge(l_ds_DWG)
                        End If

                        l_str_Select1 = "SELECT tbDrawingLibrary_PDF.* FROM ((tbCategory INNER JOIN tbSubCategory " & _
                                        " ON tbCategory.CategoryIDP = tbSubCategory.CategoryIDF) INNER JOIN tbDrawingLibrary " & _
                                        " ON (tbCategory.CategoryIDP = tbDrawingLibrary.CategoryIDF) AND " & _
                                        " (tbSubCategory.SubCategoryIDP = tbDrawingLibrary.SubCategoryIDF)) INNER JOIN " & _
                                        " tbDrawingLibrary_PDF ON " & _
                                        " tbDrawingLibrary.DrawingIDP = tbDrawingLibrary_PDF.DrawingLibraryIDF " & _
                                        " Where tbDrawingLibrary.Deleted = 0 And tbDrawingLibrary.published = 1 AND " & _
                                        "tbDrawingLibrary.CategoryIDF<>1 And " & _
                                        " tbDrawingLibrary_PDF.DrawingLibraryIDF = " & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("DrawingIDP")
                        l_ds_PDF = generalSQL.FetchData(l_str_Select1)
                        l_ds_PDF.Tables(0).TableName = "PDF"
                        l_ds_DrawingList.Merge(l_ds_PDF)
                    Next

                    Return l_ds_DrawingList
                End If

            ' Any other back-end value returns Nothing instead of the partly built list.
            Case Else
                Return Nothing

        End Select
        If IsNothing(l_ds_DrawingList) Then
            Return Nothing
        Else
            Return l_ds_DrawingList
        End If

errhandler:
        ' Re-raises the error with its original number, source and description.
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)

    End Function

    ''' <summary>
    ''' Returns published, non-deleted drawings linked to one page of a named PDF file, with their
    ''' category, subcategory and parameter columns, ordered by drawing ID. For each drawing found,
    ''' its BMP rows, DWG rows and all its PDF links are merged into tables "BMP", "DWG" and "PDF".
    ''' The file name is matched exactly after its quotes are doubled.
    ''' </summary>
    Public Function getDrawingListFromPDF(ByVal a_str_PDFFileName As String, ByVal a_lng_PageNumber As Long) As DataSet
        On Error GoTo errhandler
        Dim l_ds_DrawingList As New DataSet("DrawingList")
        Dim l_str_Select As String
        Dim l_lng_Counter As Long

        ' Inner joins list a drawing only when it has a category, a subcategory, a parameter row
        ' and a PDF link on that page.
        l_str_Select = "SELECT tbCategory.CategoryIDP, tbCategory.CategoryName, tbSubCategory.SubCategoryIDP, " & _
        " tbSubCategory.Name, tbDrawingLibrary.DrawingIDP, tbDrawingLibrary.DrawingSize, " & _
        "tbDrawingLibrary.NameOfDrawing, " & _
        " tbDrawingLibrary_PDF.PDFFileName, tbDrawingLibrary_PDF.PageNumber, tbDrawingParameters.* " & _
        " FROM tbCategory INNER JOIN (tbSubCategory INNER JOIN ((tbDrawingLibrary INNER JOIN " & _
        " tbDrawingLibrary_PDF ON tbDrawingLibrary.DrawingIDP = tbDrawingLibrary_PDF.DrawingLibraryIDF) " & _
        "INNER JOIN tbDrawingParameters ON tbDrawingLibrary.DrawingIDP = " & _
        " tbDrawingParameters.DrawingLibraryIDF) ON tbSubCategory.SubCategoryIDP = " & _
        " tbDrawingLibrary.SubCategoryIDF) ON (tbCategory.CategoryIDP = tbSubCategory.CategoryIDF) AND (tbCategory.CategoryIDP = " & _
        "tbDrawingLibrary.CategoryIDF)  " & _
        "WHERE tbDrawingLibrary.published=1 and tbDrawingLibrary.deleted=0 and  (((tbDrawingLibrary_PDF.PDFFileName)='" & Replace(a_str_PDFFileName, "'", "''") & "') AND " & _
        " ((tbDrawingLibrary_PDF.PageNumber)=" & a_lng_PageNumber & ")) order by DrawingIDP"

        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                l_ds_DrawingList = generalOLEDB.FetchData(l_str_Select)
            Case DATABASENAME.SQL
                l_ds_DrawingList = generalSQL.FetchData(l_str_Select)
        End Select

        l_ds_DrawingList.Tables(0).TableName = "DrawingList"


        ' Binary and PDF tables are added only when at least one drawing matched.
        If l_ds_DrawingList.Tables(0).Rows.Count > 0 Then
            Dim l_ds_DWGBMP As New DataSet("BMP")
            Dim l_ds_DWG As New DataSet("DWG")
            Dim l_ds_PDF As New DataSet("PDF")

            Select Case DATABASE_NAME
                Case DATABASENAME.OleDB
                    Dim l_str_Select1 As String

                    'Storing BMP images into the Dataset.
                    For l_lng_Counter = 0 To l_ds_DrawingList.Tables(0).Rows.Count - 1
                        ' For each drawing, the binary table names come from that drawing's own
                        ' row, and Merge gathers rows under "BMP" and "DWG".
                        If generalOLEDB.IsTableExist(l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "B") Then
                            l_str_Select1 = "Select * from [" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "B] Where DrawingID= " & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("DrawingIDp")
                            l_ds_DWGBMP = generalOLEDB.FetchData(l_str_Select1)
                            l_ds_DWGBMP.Tables(0).TableName = "BMP"
                            l_ds_DrawingList.Merge(l_ds_DWGBMP)

                        End If
                        If generalOLEDB.IsTableExist(l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "D") Then
                            l_str_Select1 = "Select * from [" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "D] Where DrawingID= " & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("DrawingIDp")
                            l_ds_DWG = generalOLEDB.FetchData(l_str_Select1)
                            l_ds_DWG.Tables(0).TableName = "DWG"
                            l_ds_DrawingList.Merge(l_ds_DWG)

                        End If

                        ' For PDF
                        l_str_Select1 = "SELECT tbDrawingLibrary_PDF.* " & _
                        " FROM ((tbCategory INNER JOIN tbSubCategory " & _
                        " ON tbCategory.CategoryIDP = tbSubCategory.CategoryIDF) INNER JOIN tbDrawingLibrary " & _
                        " ON (tbCategory.CategoryIDP = tbDrawingLibrary.CategoryIDF) AND " & _
                        " (tbSubCategory.SubCategoryIDP = tbDrawingLibrary.SubCategoryIDF)) INNER JOIN " & _
                        " tbDrawingLibrary_PDF ON " & _
                        " tbDrawingLibrary.DrawingIDP = tbDrawingLibrary_PDF.DrawingLibraryIDF " & _
                        " WHERE tbDrawingLibrary.DrawingIDP=" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("DrawingIDp") & " AND " & _
                        " tbDrawingLibrary.Deleted = 0 And tbDrawingLibrary.published = 1 " & _
                        "ORDER BY DrawingLibraryPDFIDP"


                        ' Fetches all PDF links of this drawing, not just the requested page, and
                        ' merges them into one "PDF" table.
                        l_ds_PDF = generalOLEDB.FetchData(l_str_Select1)
                        l_ds_PDF.Tables(0).TableName = "PDF"
                        l_ds_DrawingList.Merge(l_ds_PDF)
                    Next

                    Return l_ds_DrawingList

                Case DATABASENAME.SQL

                    Dim l_str_Select1 As String

                    'Storing BMP images into the Dataset.
                    For l_lng_Counter = 0 To l_ds_DrawingList.Tables(0).Rows.Count - 1
                        If generalSQL.IsTableExist(l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "B") Then
                            l_str_Select1 = "Select * from [" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "B] Where DrawingID= " & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("DrawingIDp")
                            l_ds_DWGBMP = generalSQL.FetchData(l_str_Select1)
                            l_ds_DWGBMP.Tables(0).TableName = "BMP"
                            l_ds_DrawingList.Merge(l_ds_DWGBMP)

                        End If
                        If generalSQL.IsTableExist(l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "D") Then
                            l_str_Select1 = "Select * from [" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP") & "D] Where DrawingID= " & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("DrawingIDp")
                            l_ds_DWG = generalSQL.FetchData(l_str_Select1)
                            l_ds_DWG.Tables(0).TableName = "DWG"
                            l_ds_DrawingList.Merge(l_ds_DWG)

                        End If

                        ' For PDF
                        l_str_Select1 = "SELECT tbDrawingLibrary_PDF.* " & _
                        " FROM ((tbCategory INNER JOIN tbSubCategory " & _
                        " ON tbCategory.CategoryIDP = tbSubCategory.CategoryIDF) INNER JOIN tbDrawingLibrary " & _
                        " ON (tbCategory.CategoryIDP = tbDrawingLibrary.CategoryIDF) AND " & _
                        " (tbSubCategory.SubCategoryIDP = tbDrawingLibrary.SubCategoryIDF)) INNER JOIN " & _
                        " tbDrawingLibrary_PDF ON " & _
                        " tbDrawingLibrary.DrawingIDP = tbDrawingLibrary_PDF.DrawingLibraryIDF " & _
                        " WHERE tbDrawingLibrary.DrawingIDP=" & l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("DrawingIDp") & " AND " & _
                        " tbDrawingLibrary.Deleted = 0 And tbDrawingLibrary.published = 1 " & _
                        "ORDER BY DrawingLibraryPDFIDP"


                        l_ds_PDF = generalSQL.FetchData(l_str_Select1)
                        l_ds_PDF.Tables(0).TableName = "PDF"
                        l_ds_DrawingList.Merge(l_ds_PDF)
                    Next

                    Return l_ds_DrawingList

            End Select

        End If

        ' Reached when no drawing matched; the result then holds only the empty "DrawingList"
        ' table.
        Return l_ds_DrawingList

errhandler:
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Lists the published, non-deleted drawings of one category and subcategory, with 22 parameter
    ''' columns and their descriptions in four languages. It then adds whole-table copies of the
    ''' pair's binary data and the pair's PDF links. The OleDb back end adds "DWG" and "PDF" tables;
    ''' the SQL back end adds "BMP", "DWG" and "PDF". A failure in the list query is rethrown as a
    ''' new exception with a fixed message.
    ''' </summary>
    Public Function getDrawingList(ByVal a_lng_CategoryID As Long, ByVal a_lng_SubCategoryIDF As Long) As DataSet
        Dim l_str_Select As String

        Dim l_ds_DrawingList As New DataSet("DrawingList")
        ' The LEFT JOIN keeps drawings that have no row in tbParameterDescriptionLang; their
        ' language columns come back as DBNull.
        l_str_Select = "SELECT tbCategory.CategoryIDP, tbCategory.CategoryName, tbSubCategory.SubCategoryIDP, tbSubCategory.Name, tbDrawingLibrary.DrawingIDP, tbDrawingLibrary.NameOfDrawing, tbDrawingLibrary.DrawingSize, tbDrawingParameters.DrawingParametersIDP, tbDrawingParameters.Param1, tbDrawingParameters.Param2, tbDrawingParameters.Param3, tbDrawingParameters.Param4, tbDrawingParameters.Param5, tbDrawingParameters.Param6, tbDrawingParameters.Param7, tbDrawingParameters.Param8, tbDrawingParameters.Param9, tbDrawingParameters.Param10, " & _
            " tbDrawingParameters.Param11, tbDrawingParameters.Param12, tbDrawingParameters.Param13, tbDrawingParameters.Param14, tbDrawingParameters.Param15, tbDrawingParameters.Param16, tbDrawingParameters.Param17, tbDrawingParameters.Param18, tbDrawingParameters.Param19, tbDrawingParameters.Param20, tbDrawingParameters.Param21, tbDrawingParameters.Param22, tbParameterDescriptionLang.German, tbParameterDescriptionLang.English, tbParameterDescriptionLang.French, tbParameterDescriptionLang.Italian " & _
            "FROM (((tbCategory INNER JOIN tbSubCategory ON tbCategory.CategoryIDP = tbSubCategory.CategoryIDF) INNER JOIN tbDrawingLibrary ON (tbSubCategory.SubCategoryIDP = tbDrawingLibrary.SubCategoryIDF) AND (tbCategory.CategoryIDP = tbDrawingLibrary.CategoryIDF)) INNER JOIN tbDrawingParameters ON tbDrawingLibrary.DrawingIDP = tbDrawingParameters.DrawingLibraryIDF) LEFT JOIN tbParameterDescriptionLang ON " & _
            "tbDrawingParameters.DrawingParametersIDP = tbParameterDescriptionLang.drawingparameterIDF WHERE tbCategory.CategoryIDP = " & a_lng_CategoryID & " And tbSubCategory.SubCategoryIDP = " & a_lng_SubCategoryIDF & " And tbDrawingLibrary.Deleted = 0 and tbDrawingLibrary.published=1 order by drawingIDP"

        Try
            Select Case DATABASE_NAME
                Case DATABASENAME.OleDB
                    l_ds_DrawingList = generalOLEDB.FetchData(l_str_Select)
                Case DATABASENAME.SQL
                    l_ds_DrawingList = generalSQL.FetchData(l_str_Select)
            End Select

            l_ds_DrawingList.Tables(0).TableName = "DrawingList"
        Catch ex As Exception
            ' Any failure while fetching or renaming becomes this exception with a fixed message.
            Throw New Exception("The data could not fetch")
        End Try

        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                If generalOLEDB.IsTableExist(a_lng_CategoryID & "|" & a_lng_SubCategoryIDF & "D") Then

                    Dim l_ds_DWG As New DataSet("DWG")
                    Dim l_dt_DWG As New DataTable("DWG")

                    ' Reads every DWG row of the pair, not just those in the list, ordered by
                    ' DrawingID so callers can match rows to the list's drawing IDs.
                    l_str_Select = "Select * from [" & a_lng_CategoryID & "|" & a_lng_SubCategoryIDF & "D] Order by DrawingID"

                    l_ds_DWG = generalOLEDB.FetchData(l_str_Select)
                    ' Copy is needed because a DataTable can belong to only one DataSet; adding
                    ' the fetched table itself would fail.
                    l_dt_DWG = l_ds_DWG.Tables(0).Copy
                    l_dt_DWG.TableName = "DWG"
                    l_ds_DrawingList.Tables.Add(l_dt_DWG)

                End If

                ' The PDF links of every published, non-deleted drawing in the pair are added as
                ' one "PDF" table, ordered by their own key.
                Dim l_ds_PDF As New DataSet("PDF")
                Dim l_dt_PDF As New DataTable("PDF")

                l_str_Select = "SELECT tbDrawingLibrary_PDF.*" & _
                " FROM ((tbCategory INNER JOIN tbSubCategory " & _
                " ON tbCategory.CategoryIDP = tbSubCategory.CategoryIDF) INNER JOIN tbDrawingLibrary " & _
                " ON (tbCategory.CategoryIDP = tbDrawingLibrary.CategoryIDF) AND " & _
                " (tbSubCategory.SubCategoryIDP = tbDrawingLibrary.SubCategoryIDF)) INNER JOIN " & _
                " tbDrawingLibrary_PDF ON " & _
                " tbDrawingLibrary.DrawingIDP = tbDrawingLibrary_PDF.DrawingLibraryIDF " & _
                " WHERE tbCategory.CategoryIDP=" & a_lng_CategoryID & " AND " & _
                " tbSubCategory.SubCategoryIDP=" & a_lng_SubCategoryIDF & " AND " & _
                " tbDrawingLibrary.Deleted = 0 And tbDrawingLibrary.published = 1 " & _
                "ORDER BY DrawingLibraryPDFIDP"


                l_ds_PDF = generalOLEDB.FetchData(l_str_Select)
                l_dt_PDF = l_ds_PDF.Tables(0).Copy
                l_dt_PDF.TableName = "PDF"
                l_ds_DrawingList.Tables.Add(l_dt_PDF)

                Return l_ds_DrawingList
            Case DATABASENAME.SQL
                ' Only the SQL branch also copies the pair's B table, under the name "BMP".
                If generalSQL.IsTableExist(a_lng_CategoryID & "|" & a_lng_SubCategoryIDF & "B") Then
                    Dim l_ds_BMP As New DataSet("BMP")
                    Dim l_dt_BMP As New DataTable("BMP")
                    l_str_Select = "Select * from [" & a_lng_CategoryID & "|" & a_lng_SubCategoryIDF & "B] Order by DrawingID"
                    l_ds_BMP = generalSQL.FetchData(l_str_Select)
                    l_dt_BMP = l_ds_BMP.Tables(0).Copy
                    l_dt_BMP.TableName = "BMP"
                    l_ds_DrawingList.Tables.Add(l_dt_BMP)
                End If

                If generalSQL.IsTableExist(a_lng_CategoryID & "|" & a_lng_SubCategoryIDF & "D") Then

                    Dim l_ds_DWG As New DataSet("DWG")
                    Dim l_dt_DWG As New DataTable("DWG")

                    l_str_Select = "Select * from [" & a_lng_CategoryID & "|" & a_lng_SubCategoryIDF & "D] Order by DrawingID"

                    l_ds_DWG = generalSQL.FetchData(l_str_Select)
                    l_dt_DWG = l_ds_DWG.Tables(0).Copy
                    l_dt_DWG.TableName = "DWG"
                    l_ds_DrawingList.Tables.Add(l_dt_DWG)

                End If

                Dim l_ds_PDF As New DataSet("PDF")
                Dim l_dt_PDF As New DataTable("PDF")

                ' On SQL the PDF links are ordered by drawing ID.
                l_str_Select = "SELECT tbDrawingLibrary_PDF.*" & _
                " FROM ((tbCategory INNER JOIN tbSubCategory " & _
                " ON tbCategory.CategoryIDP = tbSubCategory.CategoryIDF) INNER JOIN tbDrawingLibrary " & _
                " ON (tbCategory.CategoryIDP = tbDrawingLibrary.CategoryIDF) AND " & _
                " (tbSubCategory.SubCategoryIDP = tbDrawingLibrary.SubCategoryIDF)) INNER JOIN " & _
                " tbDrawingLibrary_PDF ON " & _
                " tbDrawingLibrary.DrawingIDP = tbDrawingLibrary_PDF.DrawingLibraryIDF " & _
                " WHERE tbCategory.CategoryIDP=" & a_lng_CategoryID & " AND " & _
                " tbSubCategory.SubCategoryIDP=" & a_lng_SubCategoryIDF & " AND " & _
                " tbDrawingLibrary.Deleted = 0 And tbDrawingLibrary.published = 1 " & _
                "ORDER BY tbDrawingLibrary.DrawingIDP"


                l_ds_PDF = generalSQL.FetchData(l_str_Select)
                l_dt_PDF = l_ds_PDF.Tables(0).Copy
                l_dt_PDF.TableName = "PDF"
                l_ds_DrawingList.Tables.Add(l_dt_PDF)

                Return l_ds_DrawingList
            Case Else
                Return l_ds_DrawingList
        End Select
    End Function

    ''' <summary>
    ''' Returns the ID and name of each published, non-deleted drawing in one category and
    ''' subcategory, sorted by name, with no binary tables. Failures are rethrown with a fixed
    ''' message.
    ''' </summary>
    Public Function getDrawingList_PD(ByVal a_lng_CategoryIDP As Long, ByVal a_lng_SubcategoryIDP As Long) As DataSet
        Dim l_ds_DrawingList As DataSet = Nothing
        Dim l_str_select As String

        l_str_select = "SELECT tbDrawingLibrary.DrawingIDP, tbDrawingLibrary.NameOfDrawing " & _
                " FROM tbDrawingLibrary" & _
                " WHERE  tbDrawingLibrary.CategoryIDF=" & a_lng_CategoryIDP & " AND " & _
                " tbDrawingLibrary.SubCategoryIDF=" & a_lng_SubcategoryIDP & " AND tbDrawingLibrary.published=1 AND tbDrawingLibrary.Deleted=0 ORDER BY tbDrawingLibrary.NameOfDrawing"
        Try
            Select Case DATABASE_NAME
                Case DATABASENAME.OleDB
                    l_ds_DrawingList = generalOLEDB.FetchData(l_str_select)
                Case DATABASENAME.SQL
                    l_ds_DrawingList = generalSQL.FetchData(l_str_select)
            End Select

            ' Returns Nothing when DATABASE_NAME matches neither back end.
            Return l_ds_DrawingList
        Catch ex As Exception
            Throw New Exception("The data could not fetch")
        End Try

    End Function

    ''' <summary>
    ''' Returns one drawing with its category, subcategory, parameters and language descriptions,
    ''' plus a "DWG" table with its DWG row when the pair's D table exists. The inner joins require
    ''' a description row; without one the list is empty and no DWG table is added. The filter is on
    ''' ID alone, so deleted or unpublished drawings are returned too.
    ''' </summary>
    Public Function getDrawingList_PD(ByVal a_lng_DrawingID As Long) As DataSet
        Dim l_ds_DrawingList As New DataSet("DrawingList")
        Dim l_str_select As String
        l_str_select = "SELECT tbCategory.CategoryIDP, tbCategory.CategoryName, tbSubCategory.SubCategoryIDP, tbSubCategory.Name, tbDrawingLibrary.DrawingIDP, tbDrawingLibrary.NameOfDrawing, tbDrawingLibrary.DrawingSize, tbDrawingParameters.DrawingParametersIDP, tbDrawingParameters.Param1, tbDrawingParameters.Param2, tbDrawingParameters.Param3, tbDrawingParameters.Param4, tbDrawingParameters.Param5, tbDrawingParameters.Param6, tbDrawingParameters.Param7, tbDrawingParameters.Param8, tbDrawingParameters.Param9, tbDrawingParameters.Param10, " & _
            " tbDrawingParameters.Param11, tbDrawingParameters.Param12, tbDrawingParameters.Param13, tbDrawingParameters.Param14, tbDrawingParameters.Param15, tbDrawingParameters.Param16, tbDrawingParameters.Param17, tbDrawingParameters.Param18, tbDrawingParameters.Param19, tbDrawingParameters.Param20, tbDrawingParameters.Param21, tbDrawingParameters.Param22, tbParameterDescriptionLang.German, tbParameterDescriptionLang.English, tbParameterDescriptionLang.French, tbParameterDescriptionLang.Italian " & _
            "FROM  (tbCategory INNER JOIN tbSubCategory ON  tbCategory.CategoryIDP = tbSubCategory.CategoryIDF) INNER JOIN  (tbDrawingLibrary INNER JOIN (tbDrawingParameters INNER JOIN  tbParameterDescriptionLang ON tbDrawingParameters.DrawingParametersIDP =  tbParameterDescriptionLang.drawingparameterIDF) ON  tbDrawingLibrary.DrawingIDP = tbDrawingParameters.DrawingLibraryIDF) ON  tbSubCategory.SubCategoryIDP = tbDrawingLibrary.SubCategoryIDF WHERE  (((tbDrawingLibrary.DrawingIDP)=" & a_lng_DrawingID & "))"
        Try
            Select Case DATABASE_NAME
                Case DATABASENAME.OleDB
                    l_ds_DrawingList = generalOLEDB.FetchData(l_str_select)
                Case DATABASENAME.SQL
                    l_ds_DrawingList = generalSQL.FetchData(l_str_select)
            End Select

            ' The list table is renamed "DrawingList" so the DWG table added later sits beside it
            ' under its own name.
            l_ds_DrawingList.Tables(0).TableName = "DrawingList"
        Catch ex As Exception
            Throw New Exception("The data could not fetch")
        End Try
        If Not IsNothing(l_ds_DrawingList) Then
            If l_ds_DrawingList.Tables(0).Rows.Count > 0 Then
                Select Case DATABASE_NAME
                    Case DATABASENAME.OleDB
                        ' The D table name comes from the row just read, so the caller does not
                        ' need to know the drawing's category or subcategory.
                        If generalOLEDB.IsTableExist(l_ds_DrawingList.Tables(0).Rows(0)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(0)("SubCategoryIDP") & "D") Then

                            Dim l_ds_DWG As New DataSet("DWG")
                            Dim l_dt_DWG As New DataTable("DWG")

                            l_str_select = "Select * from [" & l_ds_DrawingList.Tables(0).Rows(0)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(0)("SubCategoryIDP") & "D] where DrawingID=" & l_ds_DrawingList.Tables(0).Rows(0)("DrawingIDP") & " Order by DrawingID"

                            l_ds_DWG = generalOLEDB.FetchData(l_str_select)

                            l_dt_DWG = l_ds_DWG.Tables(0).Copy

                            l_dt_DWG.TableName = "DWG"
                            l_ds_DrawingList.Tables.Add(l_dt_DWG)

                        End If
                    Case DATABASENAME.SQL
                        ' The SQL branch builds the same single-drawing DWG table through
                        ' generalSQL.
                        If generalSQL.IsTableExist(l_ds_DrawingList.Tables(0).Rows(0)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(0)("SubCategoryIDP") & "D") Then

                            Dim l_ds_DWG As New DataSet("DWG")
                            Dim l_dt_DWG As New DataTable("DWG")

                            l_str_select = "Select * from [" & l_ds_DrawingList.Tables(0).Rows(0)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(0)("SubCategoryIDP") & "D] where DrawingID=" & l_ds_DrawingList.Tables(0).Rows(0)("DrawingIDP") & " Order by DrawingID"

                            l_ds_DWG = generalSQL.FetchData(l_str_select)

                            l_dt_DWG = l_ds_DWG.Tables(0).Copy

                            l_dt_DWG.TableName = "DWG"
                            l_ds_DrawingList.Tables.Add(l_dt_DWG)

                        End If
                End Select

                Return l_ds_DrawingList
            Else
                Return l_ds_DrawingList
            End If
        End If
    End Function

    ''' <summary>
    ''' Finds published, non-deleted drawings by exact name with CategoryIDP above 1. It builds a
    ''' DWG table whose row i holds the DWG data of DrawingList row i. Several drawings can share a
    ''' name across pairs, so each DWG row is read from that drawing's own D table. Failures in the
    ''' list query are rethrown with a fixed message.
    ''' </summary>
    Public Function getDrawingList_PD(ByVal a_str_DWGName As String) As DataSet
        Dim l_ds_DrawingList As New DataSet("DrawingList")
        Dim l_str_Select As String

        Dim l_lng_Counter As Integer = 0
        Dim l_lng_CategoryID As Integer = 0
        Dim l_lng_DrawingID As Integer = 0
        Dim l_lng_SubCategoryIDF As Integer = 0

        l_str_Select = "SELECT tbCategory.CategoryIDP, tbCategory.CategoryName, tbSubCategory.SubCategoryIDP, tbSubCategory.Name, tbDrawingLibrary.DrawingIDP, tbDrawingLibrary.NameOfDrawing, tbDrawingLibrary.DrawingSize, tbDrawingParameters.DrawingParametersIDP, tbDrawingParameters.Param1, tbDrawingParameters.Param2, tbDrawingParameters.Param3, tbDrawingParameters.Param4, tbDrawingParameters.Param5, tbDrawingParameters.Param6, tbDrawingParameters.Param7, tbDrawingParameters.Param8, tbDrawingParameters.Param9, tbDrawingParameters.Param10, " & _
        " tbDrawingParameters.Param11, tbDrawingParameters.Param12, tbDrawingParameters.Param13, tbDrawingParameters.Param14, tbDrawingParameters.Param15, tbDrawingParameters.Param16, tbDrawingParameters.Param17, tbDrawingParameters.Param18, tbDrawingParameters.Param19, tbDrawingParameters.Param20, tbDrawingParameters.Param21, tbDrawingParameters.Param22, tbParameterDescriptionLang.German, tbParameterDescriptionLang.English, tbParameterDescriptionLang.French, tbParameterDescriptionLang.Italian " & _
        "FROM  (tbCategory INNER JOIN tbSubCategory ON  tbCategory.CategoryIDP = tbSubCategory.CategoryIDF) INNER JOIN  (tbDrawingLibrary INNER JOIN (tbDrawingParameters INNER JOIN  tbParameterDescriptionLang ON tbDrawingParameters.DrawingParametersIDP =  tbParameterDescriptionLang.drawingparameterIDF) ON  tbDrawingLibrary.DrawingIDP = tbDrawingParameters.DrawingLibraryIDF) ON  tbSubCategory.SubCategoryIDP = tbDrawingLibrary.SubCategoryIDF WHERE  tbDrawingLibrary.NameOfDrawing='" & Replace(a_str_DWGName, "'", "''") & "' AND tbDrawingLibrary.Deleted=0 AND tbDrawingLibrary.published=1 AND tbCategory.CategoryIDP>1"
        Debug.Print(a_str_DWGName)
        Try
            Select Case DATABASE_NAME
                Case DATABASENAME.OleDB
                    l_ds_DrawingList = generalOLEDB.FetchData(l_str_Select)
                Case DATABASENAME.SQL
                    l_ds_DrawingList = generalSQL.FetchData(l_str_Select)
            End Select

            l_ds_DrawingList.Tables(0).TableName = "DrawingList"
        Catch ex As Exception
            Throw New Exception("The data could not fetch")
        End Try

        If Not IsNothing(l_ds_DrawingList) Then
            If l_ds_DrawingList.Tables(0).Rows.Count > 0 Then
                Select Case DATABASE_NAME
                    Case DATABASENAME.OleDB
                        If generalOLEDB.IsTableExist(l_ds_DrawingList.Tables(0).Rows(0)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(0)("SubCategoryIDP") & "D") Then

                            Dim l_ds_DWG As New DataSet("DWG")
                            Dim l_dt_DWG As New DataTable("DWG")

                            ' Worked example with three drawings where the first has no DWG row.
                            ' Pass 0 fetches an empty table. Pass 1 adds an empty placeholder row
                            ' 0, then adds row 1 and fills it. Pass 2 adds and fills row 2.
                            ' Indexes stay aligned with DrawingList.
                            For l_lng_Counter = 0 To l_ds_DrawingList.Tables(0).Rows.Count - 1

                                l_lng_CategoryID = l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP")
                                l_lng_SubCategoryIDF = l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP")
                                l_lng_DrawingID = l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("DrawingIDP")

                                l_str_Select = "Select * from [" & l_lng_CategoryID & "|" & l_lng_SubCategoryIDF _
                                                & "D] where DrawingID=" & l_lng_DrawingID & " Order by DrawingID"

                                ' The first fetch supplies the table and its columns; later passes
                                ' only add rows to it.
                                If l_lng_Counter = 0 Then
                                    l_ds_DWG = generalOLEDB.FetchData(l_str_Select)
                                Else
                                    ' Row i is drawing i's; a drawing without a DWG row gets an empty one.
                                    If l_ds_DWG.Tables(0).Rows.Count = 0 Then l_ds_DWG.Tables(0).Rows.Add(New Object() {})
                                    l_ds_DWG.Tables(0).Rows.Add(New Object() {})
                                    Dim l_lng_count As Integer = 0

                                    Dim l_ds_DrawingList1 As DataSet
                                    l_ds_DrawingList1 = generalOLEDB.FetchData(l_str_Select)
                                    If l_ds_DrawingList1.Tables(0).Rows.Count > 0 Then
                                        For l_lng_count = 0 To l_ds_DrawingList1.Tables(0).Rows(0).ItemArray.Length - 1
                                            ' Copies the fetched row into the aligned row one
                                            ' column at a time. A drawing without a DWG row keeps
                                            ' its empty row.
                                            l_ds_DWG.Tables(0).Rows(l_lng_Counter).Item(l_lng_count) = l_ds_DrawingList1.Tables(0).Rows(0).Item(l_lng_count)
                                        Next
                                    End If
                                End If
                            Next

                            ' Copy detaches the table from l_ds_DWG, because a DataTable can be in
                            ' only one DataSet.
                            l_dt_DWG = l_ds_DWG.Tables(0).Copy

                            l_ds_DrawingList.Tables.Add(l_dt_DWG)


                        End If
                    Case DATABASENAME.SQL
                        ' The SQL branch builds the same row-aligned DWG table through generalSQL.
                        If generalSQL.IsTableExist(l_ds_DrawingList.Tables(0).Rows(0)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(0)("SubCategoryIDP") & "D") Then

                            Dim l_ds_DWG As New DataSet("DWG")
                            Dim l_dt_DWG As New DataTable("DWG")

                            For l_lng_Counter = 0 To l_ds_DrawingList.Tables(0).Rows.Count - 1

                                l_lng_CategoryID = l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("CategoryIDP")
                                l_lng_SubCategoryIDF = l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("SubCategoryIDP")
                                l_lng_DrawingID = l_ds_DrawingList.Tables(0).Rows(l_lng_Counter)("DrawingIDP")

                                l_str_Select = "Select * from [" & l_lng_CategoryID & "|" & l_lng_SubCategoryIDF _
                                                & "D] where DrawingID=" & l_lng_DrawingID & " Order by DrawingID"

                                If l_lng_Counter = 0 Then
                                    l_ds_DWG = generalSQL.FetchData(l_str_Select)
                                Else
                                    ' Row i is drawing i's; a drawing without a DWG row gets an empty one.
                                    If l_ds_DWG.Tables(0).Rows.Count = 0 Then l_ds_DWG.Tables(0).Rows.Add(New Object() {})
                                    l_ds_DWG.Tables(0).Rows.Add(New Object() {})
                                    Dim l_lng_count As Integer = 0

                                    Dim l_ds_DrawingList1 As DataSet
                                    l_ds_DrawingList1 = generalSQL.FetchData(l_str_Select)
                                    If l_ds_DrawingList1.Tables(0).Rows.Count > 0 Then
                                        For l_lng_count = 0 To l_ds_DrawingList1.Tables(0).Rows(0).ItemArray.Length - 1
                                            l_ds_DWG.Tables(0).Rows(l_lng_Counter).Item(l_lng_count) = l_ds_DrawingList1.Tables(0).Rows(0).Item(l_lng_count)
                                        Next
                                    End If
                                End If
                            Next

                            l_dt_DWG = l_ds_DWG.Tables(0).Copy

                            l_ds_DrawingList.Tables.Add(l_dt_DWG)


                        End If
                End Select

                Return l_ds_DrawingList
            Else
                Return l_ds_DrawingList
            End If
        End If

    End Function

    ''' <summary>
    ''' Loads one tbDrawingLibrary row into a new doDrawingLibrary. Nulls become 0 or "", and Mode
    ''' is set to None so SaveData leaves the object alone until a caller changes the mode. The
    ''' attached parameter object is fetched through the global parameter manager by
    ''' DrawingLibraryIDF. An ID of 0 or less is refused through errhandler; an unknown ID returns
    ''' Nothing.
    ''' </summary>
    Public Function getdoDrawingLibrary(ByVal l_lng_doDrawingLibraryID As Long) As doDrawingLibrary
        Dim l_obj_doDrawingLibrary As doDrawingLibrary = Nothing
        Dim l_ds_dsdoDrawingLib As DataSet = Nothing

        On Error GoTo errhandler
        'If DrawingLibrary ID is not valid then raise an error.
        If l_lng_doDrawingLibraryID <= 0 Then
            errhandler(ErrConst.errNotAllowed, "", "", 0)
            Return Nothing
        End If

        Dim l_str_select As String

        ' The Long is trimmed as text, so the clause reads, for example, "DrawingIDP = 42".
        l_str_select = "Select * from tbDrawingLibrary where DrawingIDP = " & Trim(l_lng_doDrawingLibraryID)


        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                l_ds_dsdoDrawingLib = generalOLEDB.FetchData(l_str_select)
            Case DATABASENAME.SQL
                l_ds_dsdoDrawingLib = generalSQL.FetchData(l_str_select)
        End Select

        ' No row for the ID returns Nothing rather than raising.
        If l_ds_dsdoDrawingLib.Tables(0).Rows.Count <= 0 Then
            getdoDrawingLibrary = Nothing
        Else
            l_obj_doDrawingLibrary = New doDrawingLibrary
            With l_obj_doDrawingLibrary
                ' FixNullLong with default 0 maps DBNull to 0 for each numeric column.
                .DrawingIDP = FixNullLong(l_ds_dsdoDrawingLib.Tables(0).Rows(0)("DrawingIDP"), 0)
                .SubCategoryIDF = FixNullLong(l_ds_dsdoDrawingLib.Tables(0).Rows(0)("SubCategoryIDF"), 0)
                .CategoryIDF = FixNullLong(l_ds_dsdoDrawingLib.Tables(0).Rows(0)("categoryIDF"), 0)
                .DrawingSize = FixNullLong(l_ds_dsdoDrawingLib.Tables(0).Rows(0)("DrawingSize"), 0)
                ' Appending "" turns DBNull into an empty string.
                .NameOfDrawing = l_ds_dsdoDrawingLib.Tables(0).Rows(0)("NameOfDrawing") & ""
                .Remarks = l_ds_dsdoDrawingLib.Tables(0).Rows(0)("Remarks") & ""
                .Published = FixNullLong(l_ds_dsdoDrawingLib.Tables(0).Rows(0)("Published"), 0)
                .Deleted = FixNullLong(l_ds_dsdoDrawingLib.Tables(0).Rows(0)("Deleted"), 0)
                .Extra1 = l_ds_dsdoDrawingLib.Tables(0).Rows(0)("Deleted") & ""
                .Extra2 = l_ds_dsdoDrawingLib.Tables(0).Rows(0)("extra2") & ""
                ' SortOrder is read as a Double, which holds values such as the DrawingIDP * 100
                ' written on insert.
                .SortOrder = FixNullDouble(l_ds_dsdoDrawingLib.Tables(0).Rows(0)("sortorder"), 0)
                .Mode = EnumColEditMode.None

                ' The parameter manager receives a raw WHERE term such as " DrawingLibraryIDF=42",
                ' built from the row's own ID.
                l_obj_doDrawingLibrary.m_obj_DrawingParameter = g_obj_MD.DrawingParameterManager.SearchdoDrawingParameters(" DrawingLibraryIDF=" & l_ds_dsdoDrawingLib.Tables(0).Rows(0)("DrawingIDP"))

            End With

        End If
        Return l_obj_doDrawingLibrary

errhandler:
        getdoDrawingLibrary = Nothing
        errhandler(ErrConst.errOtherErrors, "doDrawingLibrary", "Unexpected Error", 0)
    End Function

    ''' <summary>
    ''' Returns the distinct subcategory and category pairs that have at least one non-deleted
    ''' drawing, ordered by category and then subcategory. The RIGHT JOINs keep drawings whose
    ''' category or subcategory row is missing; for those the ID comes back as DBNull. Errors are
    ''' reported through errhandler with ErrConst.errInvalidSearch.
    ''' </summary>
    Public Function getAlldoDrawingLibrarys_TreeView() As DataSet
        On Error GoTo errhandler
        Dim l_str_Select As String

        l_str_Select = "SELECT DISTINCT (tbSubCategory.SubCategoryIDP) AS SubcategoryIDF, " & _
        " tbCategory.CategoryIDP as CategoryIDF FROM tbSubCategory RIGHT JOIN " & _
        " (tbCategory RIGHT JOIN tbDrawingLibrary ON tbCategory.CategoryIDP = " & _
        " tbDrawingLibrary.CategoryIDF) ON tbSubCategory.SubCategoryIDP = " & _
        " tbDrawingLibrary.SubCategoryIDF WHERE tbDrawingLibrary.Deleted = 0 " & _
        " ORDER BY tbCategory.CategoryIDP, tbSubCategory.SubCategoryIDP"
        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                Return generalOLEDB.FetchData(l_str_Select)

            Case DATABASENAME.SQL

                Return generalSQL.FetchData(l_str_Select)

            Case Else
                Return Nothing
        End Select

        Exit Function

errhandler:
        getAlldoDrawingLibrarys_TreeView = Nothing
        errhandler(ErrConst.errInvalidSearch, "doDrawingLibrary", Err.Description, 0)
    End Function

    ''' <summary>
    ''' Builds "Select &lt;fields&gt; from tbDrawingLibrary", adds " Where &lt;condition&gt;" only
    ''' when the condition is not blank, and appends the ordering from CreateOrderString. Both
    ''' arguments go in as raw SQL text. Example: fields "DrawingIDP", condition "Deleted=0" and
    ''' OrderInfo = NotOrdered give "Select DrawingIDP from tbDrawingLibrary  Where Deleted=0 Order
    ''' By DrawingIDP".
    ''' </summary>
    Public Function getAlldoDrawingLibrarys(Optional ByVal a_str_FieldList As String = "*", Optional ByVal a_str_Condition As String = Nothing) As DataSet
        On Error GoTo errhandler
        Dim l_str_Select As String

        l_str_Select = "Select " & a_str_FieldList & " from tbDrawingLibrary "

        'To Check whether l_str_condition is Valid or not.
        If Trim(a_str_Condition) <> Nothing Then
            l_str_Select = l_str_Select & " Where " & a_str_Condition
        End If

        ' Appending the Nothing that CreateOrderString returns for other OrderInfo values leaves
        ' the statement unchanged.
        l_str_Select = l_str_Select & CreateOrderString()

        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                Return generalOLEDB.FetchData(l_str_Select)
            Case DATABASENAME.SQL
                Return generalSQL.FetchData(l_str_Select)
            Case Else
                Return Nothing
        End Select

        Exit Function

errhandler:
        getAlldoDrawingLibrarys = Nothing
        errhandler(ErrConst.errInvalidSearch, "doDrawingLibrary", Err.Description, 0)
    End Function

    ''' <summary>
    ''' Maps OrderInfo to an ORDER BY fragment with a leading space. Only NotOrdered yields " Order
    ''' By DrawingIDP"; every other value returns Nothing.
    ''' </summary>
    Private Function CreateOrderString() As String
        Select Case OrderInfo
            Case EnumdoDrawingLibraryOrder.NotOrdered
                Return " Order By DrawingIDP"


            Case Else
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' Finds non-deleted drawings whose name starts with the given text, so "PL" matches "PL-200".
    ''' They come back as "DrawingList" with up to ten parameters, plus copied "DWG" and "BMP"
    ''' tables holding the binary rows found for them. Drawings without binary rows add nothing, so
    ''' match those tables to the list on DrawingID, not by index. A table is not added when no
    ''' binary row of that kind was found.
    ''' </summary>
    Public Function getDrawingListforSearch(ByVal a_str_DrawingName As String) As DataSet
        Dim l_ds_DrawingList As New DataSet("DrawingList")
        Dim l_ds_Search As New DataSet("Search")
        Dim l_ds_DWG As New DataSet
        Dim l_ds_BMP As New DataSet
        Dim l_str_Select As String

        ' Quotes are doubled before the text goes into the LIKE pattern, and the trailing % makes
        ' it a prefix match.
        l_str_Select = "SELECT tbCategory.CategoryIDP, tbCategory.CategoryName, tbSubCategory.SubCategoryIDP, " & _
                " tbSubCategory.Name, tbDrawingLibrary.DrawingIDP, tbDrawingLibrary.InternalPath, " & _
                " tbDrawingLibrary.CustomerPath, tbDrawingLibrary.NameOfDrawing, " & _
                " tbDrawingParameters.DrawingParametersIDP, tbDrawingParameters.Param1, tbDrawingParameters.Param2, " & _
                " tbDrawingParameters.Param3, tbDrawingParameters.Param4, tbDrawingParameters.Param5, " & _
                " tbDrawingParameters.Param6, tbDrawingParameters.Param7, tbDrawingParameters.Param8, " & _
                " tbDrawingParameters.Param9, tbDrawingParameters.Param10 FROM (tbCategory INNER JOIN tbSubCategory ON tbCategory.CategoryIDP = tbSubCategory.ParentIDF) INNER JOIN (tbDrawingParameters INNER JOIN tbDrawingLibrary ON tbDrawingParameters.DrawingLibraryIDF = tbDrawingLibrary.DrawingIDP) ON " & _
            " (tbSubCategory.SubCategoryIDP = tbDrawingLibrary.CategoryIDF) AND " & _
            " (tbCategory.CategoryIDP = tbDrawingLibrary.ParentIDF)" & _
            " WHERE " & _
            " NameOfDrawing LIKE '" & Replace(a_str_DrawingName, "'", "''") & "%'" & _
            " AND tbDrawingLibrary.Deleted=0 ORDER BY tbDrawingLibrary.DrawingIDP"
        Try
            Select Case DATABASE_NAME
                Case DATABASENAME.OleDB
                    l_ds_DrawingList = generalOLEDB.FetchData(l_str_Select)
                Case DATABASENAME.SQL
                    l_ds_DrawingList = generalSQL.FetchData(l_str_Select)
            End Select

            l_ds_DrawingList.Tables(0).TableName = "DrawingList"
        Catch ex As Exception
            ' Any failure in the list query becomes this exception with a fixed message.
            Throw New Exception("The data could not fetch")
        End Try

        Dim l_lng_Count As Long

        If l_ds_DrawingList.Tables("DrawingList").Rows.Count > 0 Then
            For l_lng_Count = 0 To l_ds_DrawingList.Tables("DrawingList").Rows.Count - 1
                Select Case DATABASE_NAME
                    Case DATABASENAME.OleDB
                        If generalOLEDB.IsTableExist(l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("SubCategoryIDP") & "D") Then
                            'select statement
                            l_str_Select = "select * from [" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("SubCategoryIDP") & "D] Where DrawingID=" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("DrawingIDP")
                            l_ds_Search = generalOLEDB.FetchData(l_str_Select)
                            If l_ds_Search.Tables(0).Rows.Count > 0 Then
                                l_ds_Search.Tables(0).TableName = "DWG"
                                ' Merging a DataTable into the empty l_ds_DWG adds a table under
                                ' its name, "DWG", and later merges append to that table.
                                l_ds_DWG.Merge(l_ds_Search.Tables(0))
                            End If
                        End If
                        If generalOLEDB.IsTableExist(l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("SubCategoryIDP") & "B") Then
                            'select statement
                            l_str_Select = "Select * from [" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("SubCategoryIDP") & "B] Where DrawingID=" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("DrawingIDP")
                            l_ds_Search = generalOLEDB.FetchData(l_str_Select)
                            If l_ds_Search.Tables(0).Rows.Count > 0 Then
                                l_ds_Search.Tables(0).TableName = "BMP"
                                ' Bitmap rows collect the same way in a single "BMP" table of
                                ' l_ds_BMP.
                                l_ds_BMP.Merge(l_ds_Search.Tables(0))
                            End If
                        End If
                    Case DATABASENAME.SQL
                        If generalSQL.IsTableExist(l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("SubCategoryIDP") & "D") Then
                            'select statement
                            l_str_Select = "select * from [" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("SubCategoryIDP") & "D] Where DrawingID=" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("DrawingIDP")
                            l_ds_Search = generalSQL.FetchData(l_str_Select)
                            If l_ds_Search.Tables(0).Rows.Count > 0 Then
                                l_ds_Search.Tables(0).TableName = "DWG"
                                l_ds_DWG.Merge(l_ds_Search.Tables(0))
                            End If
                        End If
                        If generalSQL.IsTableExist(l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("SubCategoryIDP") & "B") Then
                            'select statement
                            l_str_Select = "Select * from [" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("CategoryIDP") & "|" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("SubCategoryIDP") & "B] Where DrawingID=" & l_ds_DrawingList.Tables(0).Rows(l_lng_Count)("DrawingIDP")
                            l_ds_Search = generalSQL.FetchData(l_str_Select)
                            If l_ds_Search.Tables(0).Rows.Count > 0 Then
                                l_ds_Search.Tables(0).TableName = "BMP"
                                l_ds_BMP.Merge(l_ds_Search.Tables(0))
                            End If
                        End If
                End Select
            Next
            ' Copies are added because these tables still belong to l_ds_DWG and l_ds_BMP.
            If l_ds_DWG.Tables.Count > 0 Then l_ds_DrawingList.Tables.Add(l_ds_DWG.Tables(0).Copy)
            If l_ds_BMP.Tables.Count > 0 Then l_ds_DrawingList.Tables.Add(l_ds_BMP.Tables(0).Copy)
        End If


        Return l_ds_DrawingList
    End Function

    ''' <summary>
    ''' Returns the latest lastupdatedate in tbDrawingLibrary. When the table is empty or every date
    ''' is null, MAX yields DBNull and a fixed fallback date is returned instead. On the non-null
    ''' path the query runs twice: once for the DBNull test and once for the conversion.
    ''' </summary>
    Public Function getMaxCount_DrawingLibrary() As Date
        On Error GoTo errhandler
        Dim l_str_Select As String

        l_str_Select = "SELECT MAX(lastupdatedate) FROM tbDrawingLibrary"
        If Trim(l_str_Select) <> Nothing Then

            Select Case DATABASE_NAME
                Case DATABASENAME.OleDB

                    If IsDBNull(generalOLEDB.getValue(l_str_Select)) Then
                        Return New DateTime(1900, 1, 1, 0, 0, 0)

                    Else
                        Return CDate(generalOLEDB.getValue(l_str_Select))

                    End If
                Case DATABASENAME.SQL

                    If IsDBNull(generalSQL.getValue(l_str_Select)) Then
                        Return New DateTime(1900, 1, 1, 0, 0, 0)

                    Else
                        Return CDate(generalSQL.getValue(l_str_Select))

                    End If
            End Select

        End If
        Exit Function

errhandler:
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Sends two SELECTs in one batch: library rows with DrawingIDP above the given ID, then
    ''' parameter rows whose DrawingLibraryIDF is above it, each ordered by that ID. Example: 120
    ''' returns drawings from 121 upward and their parameters. When the provider returns both result
    ''' sets, table 0 holds library rows and table 1 parameter rows, the layout addDrawingLiveUpdate
    ''' reads.
    ''' </summary>
    Public Function getDrawingListParameters(ByVal a_lng_DrawingID As Long) As DataSet
        On Error GoTo errhandler
        Dim l_str_Select As String

        l_str_Select = "SELECT * " & _
                       "FROM TBDRAWINGLIBRARY " & _
                       "WHERE DRAWINGIDP > " & a_lng_DrawingID & _
                       " ORDER BY DRAWINGIDP " & _
                       "; SELECT * " & _
                       "FROM TBDRAWINGPARAMETERS " & _
                       "WHERE DrawingLibraryIDF > " & a_lng_DrawingID & _
                       " ORDER BY DrawingLibraryIDF"


        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                Return generalOLEDB.FetchData(l_str_Select)

            Case DATABASENAME.SQL
                Return generalSQL.FetchData(l_str_Select)

            Case Else
                Return Nothing
        End Select

        Exit Function

errhandler:
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)


    End Function

    ''' <summary>
    ''' Inserts one library row and one parameter row from the given DataRows, then copies DWG data
    ''' through addDWGBMP, all before one commit. Values are copied by column position, so both
    ''' source rows must match the column order of tbDrawingLibrary and tbDrawingParameters. Library
    ''' column 7 is always written as 0. Parameter columns 3, 5, 6, 7 and 8 are converted with Val,
    ''' and DBNull becomes 0.
    ''' </summary>
    Public Sub addDrawingLiveUpdate_New(ByVal a_dtr_DrawingLIB As DataRow, ByVal a_dtr_DrawingParameter As DataRow, ByVal a_dts_DWGBMP As DataSet)
        On Error GoTo errhandler

        Dim l_ds_DrawingLibrary As New DataSet
        Dim l_str_DrawingLib As String
        Dim l_str_DrawingPar As String
        Dim l_lng_TransactionID As Long


        l_str_DrawingLib = "select * from tbDrawingLibrary"
        l_str_DrawingPar = "SELECT * FROM tbDrawingParameters"

        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                l_lng_TransactionID = generalOLEDB.BeginTransaction()

                Dim l_cmd_libSelectCommand As OleDbCommand
                Dim l_cmd_dwgSelectCommand As OleDbCommand

                ' Both select commands carry the open transaction, so the fills and the later
                ' inserts all run in it.
                l_cmd_libSelectCommand = New OleDbCommand(l_str_DrawingLib, generalOLEDB.set_Connection, generalOLEDB.m_trn_Transaction)
                l_cmd_dwgSelectCommand = New OleDbCommand(l_str_DrawingPar, generalOLEDB.set_Connection, generalOLEDB.m_trn_Transaction)

                'insert table
                Dim Adapter_Library As New OleDbDataAdapter(l_cmd_libSelectCommand)
                Dim Adapter_dwg As New OleDbDataAdapter(l_cmd_dwgSelectCommand)

                Dim builder_Library As New OleDbCommandBuilder(Adapter_Library)
                Dim builder_Drawing As New OleDbCommandBuilder(Adapter_dwg)

                ' Fill loads both tables in full, so NewRow has the right columns and the command
                ' builders can generate INSERT statements from the schema.
                Adapter_Library.Fill(l_ds_DrawingLibrary, "DrawingLibrary")
                Adapter_dwg.Fill(l_ds_DrawingLibrary, "DrawingParameters")

                Dim row As DataRow

                row = l_ds_DrawingLibrary.Tables("DrawingLibrary").NewRow
                row.Item(0) = a_dtr_DrawingLIB.Item(0)
                row.Item(1) = a_dtr_DrawingLIB.Item(1)
                row.Item(2) = a_dtr_DrawingLIB.Item(2)
                row.Item(3) = a_dtr_DrawingLIB.Item(3)
                row.Item(4) = a_dtr_DrawingLIB.Item(4)
                row.Item(5) = a_dtr_DrawingLIB.Item(5)
                row.Item(6) = a_dtr_DrawingLIB.Item(6)
                ' Column 7 is written as 0 whatever the source row holds.
                row.Item(7) = 0
                row.Item(8) = a_dtr_DrawingLIB.Item(8)

                l_ds_DrawingLibrary.Tables("DrawingLibrary").Rows.Add(row)

                row = l_ds_DrawingLibrary.Tables("DrawingParameters").NewRow
                row.Item(0) = a_dtr_DrawingParameter.Item(0)
                row.Item(1) = a_dtr_DrawingParameter.Item(1)
                row.Item(2) = a_dtr_DrawingParameter.Item(2)
                If Not IsDBNull(a_dtr_DrawingParameter.Item(3)) Then
                    ' Val reads the leading number of the text, so "12.5mm" gives 12.5 and "abc"
                    ' gives 0.
                    row.Item(3) = Val(a_dtr_DrawingParameter.Item(3))
                Else
                    row.Item(3) = 0
                End If
                row.Item(4) = a_dtr_DrawingParameter.Item(4)

                If Not IsDBNull(a_dtr_DrawingParameter.Item(5)) Then
                    row.Item(5) = Val(a_dtr_DrawingParameter.Item(5))
                Else
                    row.Item(5) = 0
                End If

                If Not IsDBNull(a_dtr_DrawingParameter.Item(6)) Then
                    row.Item(6) = Val(a_dtr_DrawingParameter.Item(6))
                Else
                    row.Item(6) = 0
                End If

                If Not IsDBNull(a_dtr_DrawingParameter.Item(7)) Then
                    row.Item(7) = Val(a_dtr_DrawingParameter.Item(7))
                Else
                    row.Item(7) = 0
                End If

                If Not IsDBNull(a_dtr_DrawingParameter.Item(8)) Then
                    row.Item(8) = Val(a_dtr_DrawingParameter.Item(8))
                Else
                    row.Item(8) = 0
                End If
                row.Item(9) = a_dtr_DrawingParameter.Item(9)
                row.Item(10) = a_dtr_DrawingParameter.Item(10)
                row.Item(11) = a_dtr_DrawingParameter.Item(11)

                l_ds_DrawingLibrary.Tables("DrawingParameters").Rows.Add(row)

                If l_ds_DrawingLibrary.HasChanges Then

                    ' The library row is sent before the parameter row, so the drawing exists
                    ' before a parameter that refers to it is inserted.
                    Adapter_Library.Update(l_ds_DrawingLibrary, "DrawingLibrary")
                    Adapter_dwg.Update(l_ds_DrawingLibrary, "DrawingParameters")

                End If

                ' Source columns 1 and 2 are passed as the category and subcategory that choose
                ' the D table. addDWGBMP opens and commits its own transaction through the same
                ' helper, before this method commits.
                addDWGBMP(a_dtr_DrawingLIB.Item(1), a_dtr_DrawingLIB.Item(2), a_dts_DWGBMP)

                generalOLEDB.CommitTransaction(l_lng_TransactionID)

            Case DATABASENAME.SQL
                ' The SQL branch matches the OleDb one apart from the helper and provider types.
                l_lng_TransactionID = generalSQL.BeginTransaction()

                Dim l_cmd_libSelectCommand As SqlCommand
                Dim l_cmd_dwgSelectCommand As SqlCommand

                l_cmd_libSelectCommand = New SqlCommand(l_str_DrawingLib, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
                l_cmd_dwgSelectCommand = New SqlCommand(l_str_DrawingPar, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)

                'insert table
                Dim Adapter_Library As New SqlDataAdapter(l_cmd_libSelectCommand)
                Dim Adapter_dwg As New SqlDataAdapter(l_cmd_dwgSelectCommand)

                Dim builder_Library As New SqlCommandBuilder(Adapter_Library)
                Dim builder_Drawing As New SqlCommandBuilder(Adapter_dwg)

                Adapter_Library.Fill(l_ds_DrawingLibrary, "DrawingLibrary")
                Adapter_dwg.Fill(l_ds_DrawingLibrary, "DrawingParameters")

                Dim row As DataRow

                row = l_ds_DrawingLibrary.Tables("DrawingLibrary").NewRow
                row.Item(0) = a_dtr_DrawingLIB.Item(0)
                row.Item(1) = a_dtr_DrawingLIB.Item(1)
                row.Item(2) = a_dtr_DrawingLIB.Item(2)
                row.Item(3) = a_dtr_DrawingLIB.Item(3)
                row.Item(4) = a_dtr_DrawingLIB.Item(4)
                row.Item(5) = a_dtr_DrawingLIB.Item(5)
                row.Item(6) = a_dtr_DrawingLIB.Item(6)
                row.Item(7) = 0
                row.Item(8) = a_dtr_DrawingLIB.Item(8)

                l_ds_DrawingLibrary.Tables("DrawingLibrary").Rows.Add(row)

                row = l_ds_DrawingLibrary.Tables("DrawingParameters").NewRow
                row.Item(0) = a_dtr_DrawingParameter.Item(0)
                row.Item(1) = a_dtr_DrawingParameter.Item(1)
                row.Item(2) = a_dtr_DrawingParameter.Item(2)
                If Not IsDBNull(a_dtr_DrawingParameter.Item(3)) Then
                    row.Item(3) = Val(a_dtr_DrawingParameter.Item(3))
                Else
                    row.Item(3) = 0
                End If
                row.Item(4) = a_dtr_DrawingParameter.Item(4)

                If Not IsDBNull(a_dtr_DrawingParameter.Item(5)) Then
                    row.Item(5) = Val(a_dtr_DrawingParameter.Item(5))
                Else
                    row.Item(5) = 0
                End If

                If Not IsDBNull(a_dtr_DrawingParameter.Item(6)) Then
                    row.Item(6) = Val(a_dtr_DrawingParameter.Item(6))
                Else
                    row.Item(6) = 0
                End If

                If Not IsDBNull(a_dtr_DrawingParameter.Item(7)) Then
                    row.Item(7) = Val(a_dtr_DrawingParameter.Item(7))
                Else
                    row.Item(7) = 0
                End If

                If Not IsDBNull(a_dtr_DrawingParameter.Item(8)) Then
                    row.Item(8) = Val(a_dtr_DrawingParameter.Item(8))
                Else
                    row.Item(8) = 0
                End If
                row.Item(9) = a_dtr_DrawingParameter.Item(9)
                row.Item(10) = a_dtr_DrawingParameter.Item(10)
                row.Item(11) = a_dtr_DrawingParameter.Item(11)

                l_ds_DrawingLibrary.Tables("DrawingParameters").Rows.Add(row)

                If l_ds_DrawingLibrary.HasChanges Then

                    Adapter_Library.Update(l_ds_DrawingLibrary, "DrawingLibrary")
                    Adapter_dwg.Update(l_ds_DrawingLibrary, "DrawingParameters")

                End If

                ' The DWG copy again runs after both table updates and before this method's
                ' commit.
                addDWGBMP(a_dtr_DrawingLIB.Item(1), a_dtr_DrawingLIB.Item(2), a_dts_DWGBMP)

                generalSQL.CommitTransaction(l_lng_TransactionID)
        End Select

        Exit Sub

errhandler:
        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                If l_lng_TransactionID > 0 Then
                    generalOLEDB.RollBackTransaction(l_lng_TransactionID)
                End If
            Case DATABASENAME.SQL
                If l_lng_TransactionID > 0 Then
                    generalSQL.RollBackTransaction(l_lng_TransactionID)
                End If
        End Select
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Bulk form of addDrawingLiveUpdate_New. It inserts every row of table 0 into tbDrawingLibrary
    ''' and every row of table 1 into tbDrawingParameters in one transaction. It uses the same
    ''' positional copy, the forced 0 in library column 7 and Val conversion of parameter columns 3
    ''' and 5 to 8. No binary data is written. A DataSet with fewer than two tables raises before
    ''' any row is sent, and the handler rolls back.
    ''' </summary>
    Public Sub addDrawingLiveUpdate(ByVal a_dts_Drawing As DataSet)
        On Error GoTo errhandler
        Dim l_lng_Count As Long
        Dim l_ds_DrawingLibrary As New DataSet
        Dim l_str_DrawingLib As String
        Dim l_str_DrawingPar As String
        Dim l_lng_TransactionID As Long

        l_str_DrawingLib = "select * from tbDrawingLibrary"
        l_str_DrawingPar = "SELECT * FROM tbDrawingParameters"

        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                l_lng_TransactionID = generalOLEDB.BeginTransaction()

                Dim l_cmd_libSelectCommand As OleDbCommand
                Dim l_cmd_dwgSelectCommand As OleDbCommand

                l_cmd_libSelectCommand = New OleDbCommand(l_str_DrawingLib, generalOLEDB.set_Connection, generalOLEDB.m_trn_Transaction)
                l_cmd_dwgSelectCommand = New OleDbCommand(l_str_DrawingPar, generalOLEDB.set_Connection, generalOLEDB.m_trn_Transaction)

                'insert table
                Dim Adapter_Library As New OleDbDataAdapter(l_cmd_libSelectCommand)
                Dim Adapter_dwg As New OleDbDataAdapter(l_cmd_dwgSelectCommand)

                Dim builder_Library As New OleDbCommandBuilder(Adapter_Library)
                Dim builder_Drawing As New OleDbCommandBuilder(Adapter_dwg)

                Adapter_Library.Fill(l_ds_DrawingLibrary, "DrawingLibrary")
                Adapter_dwg.Fill(l_ds_DrawingLibrary, "DrawingParameters")

                Dim row As DataRow


                ' Each source row becomes a new row: columns 0 to 6 and 8 are copied and column 7
                ' is set to 0.
                For l_lng_Count = 0 To a_dts_Drawing.Tables(0).Rows.Count - 1
                    row = l_ds_DrawingLibrary.Tables("DrawingLibrary").NewRow
                    row.Item(0) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(0)
                    row.Item(1) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(1)
                    row.Item(2) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(2)
                    row.Item(3) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(3)
                    row.Item(4) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(4)
                    row.Item(5) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(5)
                    row.Item(6) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(6)
                    row.Item(7) = 0
                    row.Item(8) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(8)
                    l_ds_DrawingLibrary.Tables("DrawingLibrary").Rows.Add(row)
                Next

                ' Parameter rows are copied by position; columns 3 and 5 to 8 go through Val, with
                ' DBNull becoming 0.
                For l_lng_Count = 0 To a_dts_Drawing.Tables(1).Rows.Count - 1
                    row = l_ds_DrawingLibrary.Tables("DrawingParameters").NewRow
                    row.Item(0) = a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(0)
                    row.Item(1) = a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(1)
                    row.Item(2) = a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(2)
                    If Not IsDBNull(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(3)) Then
                        row.Item(3) = Val(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(3))
                    Else
                        row.Item(3) = 0
                    End If
                    row.Item(4) = a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(4)

                    If Not IsDBNull(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(5)) Then
                        row.Item(5) = Val(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(5))
                    Else
                        row.Item(5) = 0
                    End If

                    If Not IsDBNull(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(6)) Then
                        row.Item(6) = Val(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(6))
                    Else
                        row.Item(6) = 0
                    End If

                    If Not IsDBNull(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(7)) Then
                        row.Item(7) = Val(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(7))
                    Else
                        row.Item(7) = 0
                    End If

                    If Not IsDBNull(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(8)) Then
                        row.Item(8) = Val(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(8))
                    Else
                        row.Item(8) = 0
                    End If
                    row.Item(9) = a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(9)
                    row.Item(10) = a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(10)
                    row.Item(11) = a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(11)

                    l_ds_DrawingLibrary.Tables("DrawingParameters").Rows.Add(row)
                Next

                If l_ds_DrawingLibrary.HasChanges Then

                    ' Library rows are sent first, so every drawing exists before the parameter
                    ' rows that point to it.
                    Adapter_Library.Update(l_ds_DrawingLibrary, "DrawingLibrary")
                    Adapter_dwg.Update(l_ds_DrawingLibrary, "DrawingParameters")

                End If

                generalOLEDB.CommitTransaction(l_lng_TransactionID)

            Case DATABASENAME.SQL
                l_lng_TransactionID = generalSQL.BeginTransaction()

                Dim l_cmd_libSelectCommand As SqlCommand
                Dim l_cmd_dwgSelectCommand As SqlCommand

                l_cmd_libSelectCommand = New SqlCommand(l_str_DrawingLib, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)
                l_cmd_dwgSelectCommand = New SqlCommand(l_str_DrawingPar, generalSQL.m_cn_SQLConnection, generalSQL.m_trn_Transaction)

                'insert table
                Dim Adapter_Library As New SqlDataAdapter(l_cmd_libSelectCommand)
                Dim Adapter_dwg As New SqlDataAdapter(l_cmd_dwgSelectCommand)

                Dim builder_Library As New SqlCommandBuilder(Adapter_Library)
                Dim builder_Drawing As New SqlCommandBuilder(Adapter_dwg)

                Adapter_Library.Fill(l_ds_DrawingLibrary, "DrawingLibrary")
                Adapter_dwg.Fill(l_ds_DrawingLibrary, "DrawingParameters")

                Dim row As DataRow


                ' The SQL branch copies rows with the same column mapping as the OleDb branch.
                For l_lng_Count = 0 To a_dts_Drawing.Tables(0).Rows.Count - 1
                    row = l_ds_DrawingLibrary.Tables("DrawingLibrary").NewRow
                    row.Item(0) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(0)
                    row.Item(1) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(1)
                    row.Item(2) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(2)
                    row.Item(3) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(3)
                    row.Item(4) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(4)
                    row.Item(5) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(5)
                    row.Item(6) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(6)
                    row.Item(7) = 0
                    row.Item(8) = a_dts_Drawing.Tables(0).Rows(l_lng_Count).Item(8)
                    l_ds_DrawingLibrary.Tables("DrawingLibrary").Rows.Add(row)
                Next

                For l_lng_Count = 0 To a_dts_Drawing.Tables(1).Rows.Count - 1
                    row = l_ds_DrawingLibrary.Tables("DrawingParameters").NewRow
                    row.Item(0) = a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(0)
                    row.Item(1) = a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(1)
                    row.Item(2) = a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(2)
                    If Not IsDBNull(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(3)) Then
                        row.Item(3) = Val(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(3))
                    Else
                        row.Item(3) = 0
                    End If
                    row.Item(4) = a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(4)

                    If Not IsDBNull(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(5)) Then
                        row.Item(5) = Val(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(5))
                    Else
                        row.Item(5) = 0
                    End If

                    If Not IsDBNull(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(6)) Then
                        row.Item(6) = Val(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(6))
                    Else
                        row.Item(6) = 0
                    End If

                    If Not IsDBNull(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(7)) Then
                        row.Item(7) = Val(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(7))
                    Else
                        row.Item(7) = 0
                    End If

                    If Not IsDBNull(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(8)) Then
                        row.Item(8) = Val(a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(8))
                    Else
                        row.Item(8) = 0
                    End If
                    row.Item(9) = a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(9)
                    row.Item(10) = a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(10)
                    row.Item(11) = a_dts_Drawing.Tables(1).Rows(l_lng_Count).Item(11)

                    l_ds_DrawingLibrary.Tables("DrawingParameters").Rows.Add(row)
                Next

                If l_ds_DrawingLibrary.HasChanges Then

                    Adapter_Library.Update(l_ds_DrawingLibrary, "DrawingLibrary")
                    Adapter_dwg.Update(l_ds_DrawingLibrary, "DrawingParameters")

                End If

                ' One commit covers every library and parameter row of the batch.
                generalSQL.CommitTransaction(l_lng_TransactionID)
        End Select

        Exit Sub

errhandler:
        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB

                If l_lng_TransactionID > 0 Then
                    generalOLEDB.RollBackTransaction(l_lng_TransactionID)
                End If
            Case DATABASENAME.SQL
                If l_lng_TransactionID > 0 Then
                    generalSQL.RollBackTransaction(l_lng_TransactionID)
                End If
        End Select
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Returns every row of the pair's D table, which is DWG data only, in the four-column layout
    ''' addDWGBMP reads from its input. If the table does not exist, the query fails and the handler
    ''' re-raises the error.
    ''' </summary>
    Public Function getDWGBMP(ByVal a_lng_CategoryID As Long, ByVal a_lng_SubCategoryID As Long) As DataSet
        On Error GoTo errhandler
        Dim l_ds_LiveUpdate As DataSet
        Dim l_str_Select As String

        l_str_Select = "select * from [" & a_lng_CategoryID & "|" & a_lng_SubCategoryID & "D]"


        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                l_ds_LiveUpdate = generalOLEDB.FetchData(l_str_Select)
            Case DATABASENAME.SQL
                l_ds_LiveUpdate = generalSQL.FetchData(l_str_Select)
            Case Else
                l_ds_LiveUpdate = Nothing
        End Select

        Return l_ds_LiveUpdate

errhandler:
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)

    End Function
    ''' <summary>
    ''' Returns ID, category and Published for drawings in a category with the given Published
    ''' value: 1 for published or 0 for unpublished. Deleted drawings, which have Published set to
    ''' 0, appear under 0.
    ''' </summary>
    Public Function getDWGfromCategory(ByVal a_lng_CategoryID As Long, ByVal a_lng_Published As Long) As DataSet
        On Error GoTo errhandler

        Dim l_ds_Drawing As DataSet
        Dim l_str_Select As String
        l_ds_Drawing = Nothing
        l_str_Select = "SELECT tbDrawingLibrary.DrawingIDP, " & _
            " tbDrawingLibrary.CategoryIDF, " & _
            " tbDrawingLibrary.Published " & _
            " FROM tbDrawingLibrary " & _
            "WHERE tbDrawingLibrary.Published = " & a_lng_Published & _
            " AND tbDrawingLibrary.CategoryIDF = " & a_lng_CategoryID

        Select Case DATABASE_NAME

            Case DATABASENAME.OleDB
                l_ds_Drawing = OleDb.generalOLEDB.FetchData(l_str_Select)

            Case DATABASENAME.SQL
                l_ds_Drawing = SQL.generalSQL.FetchData(l_str_Select)

        End Select

        Return l_ds_Drawing

errhandler:
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)
    End Function
    ''' <summary>
    ''' Same as getDWGfromCategory, but filtered by subcategory instead of category.
    ''' </summary>
    Public Function getDWGfromSubCategory(ByVal a_lng_SubCategoryID As Long, ByVal a_lng_Published As Long) As DataSet
        On Error GoTo errhandler

        Dim l_ds_Drawing As DataSet
        Dim l_str_Select As String
        l_ds_Drawing = Nothing
        l_str_Select = "SELECT tbDrawingLibrary.DrawingIDP, " & _
            " tbDrawingLibrary.SubCategoryIDF, " & _
            " tbDrawingLibrary.Published " & _
            " FROM tbDrawingLibrary " & _
            "WHERE tbDrawingLibrary.Published = " & a_lng_Published & _
            " AND tbDrawingLibrary.subCategoryIDF = " & a_lng_SubCategoryID

        Select Case DATABASE_NAME

            Case DATABASENAME.OleDB
                l_ds_Drawing = OleDb.generalOLEDB.FetchData(l_str_Select)

            Case DATABASENAME.SQL
                l_ds_Drawing = SQL.generalSQL.FetchData(l_str_Select)

        End Select

        Return l_ds_Drawing

errhandler:
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)
    End Function
    ''' <summary>
    ''' Returns the drawing's ID, category and subcategory only when the drawing belongs to the
    ''' given category; otherwise the table is empty.
    ''' </summary>
    Public Function getDWG(ByVal a_lng_CategoryID As Long, ByVal a_lng_DrawingID As Long) As DataSet
        On Error GoTo errhandler

        Dim l_ds_Drawing As DataSet
        Dim l_str_Select As String
        l_ds_Drawing = Nothing
        l_str_Select = "SELECT tbDrawingLibrary.DrawingIDP, " & _
            " tbDrawingLibrary.CategoryIDF, " & _
            " tbDrawingLibrary.SubCategoryIDF " & _
            " FROM tbDrawingLibrary " & _
            "WHERE tbDrawingLibrary.DrawingIDP = " & a_lng_DrawingID & _
            " AND tbDrawingLibrary.CategoryIDF = " & a_lng_CategoryID

        Select Case DATABASE_NAME

            Case DATABASENAME.OleDB
                l_ds_Drawing = OleDb.generalOLEDB.FetchData(l_str_Select)

            Case DATABASENAME.SQL
                l_ds_Drawing = SQL.generalSQL.FetchData(l_str_Select)

        End Select

        Return l_ds_Drawing

errhandler:
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)
    End Function
    ''' <summary>
    ''' Returns unpublished, non-deleted drawings with every tbDrawingLibrary column plus category
    ''' and subcategory names.
    ''' </summary>
    Public Function getLiveUpdateList() As DataSet
        On Error GoTo errhandler
        Dim l_ds_LiveUpdate As DataSet
        Dim l_str_Select As String

        l_str_Select = "SELECT tbDrawingLibrary.*, " & _
                       "tbCategory.CategoryName, tbSubCategory.Name " & _
                       "FROM tbSubCategory INNER JOIN (tbCategory INNER JOIN tbDrawingLibrary ON " & _
                       " tbCategory.CategoryIDP = tbDrawingLibrary.ParentIDF) ON " & _
                       "(tbCategory.CategoryIDP = tbSubCategory.ParentIDF) AND " & _
                       " (tbSubCategory.SubCategoryIDP = tbDrawingLibrary.CategoryIDF) " & _
                       " where tbDrawingLibrary.published=0 and tbDrawingLibrary.deleted=0"
        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                l_ds_LiveUpdate = generalOLEDB.FetchData(l_str_Select)
                Return l_ds_LiveUpdate
            Case DATABASENAME.SQL
                l_ds_LiveUpdate = generalSQL.FetchData(l_str_Select)
                Return l_ds_LiveUpdate
            Case Else
                Return Nothing
        End Select


        Exit Function

errhandler:
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)

    End Function
    ''' <summary>
    ''' Collects the distinct values of Param1 and of Param3 into one DataSet, as tables "Param1"
    ''' and "Param3". Any error jumps to the handler at the end, which is empty, so the method then
    ''' returns Nothing without raising.
    ''' </summary>
    Public Function getDistinctParameters() As DataSet
        On Error GoTo errhandler

        Dim l_ds_Parameters As DataSet
        Dim l_ds_Parameters1 As DataSet
        Dim l_str_Select As String

        l_str_Select = "Select distinct(Param1) from tbDrawingParameters"
        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                l_ds_Parameters = generalOLEDB.FetchData(l_str_Select)
            Case DATABASENAME.SQL
                l_ds_Parameters = generalSQL.FetchData(l_str_Select)
            Case Else
                Return Nothing
        End Select
        l_ds_Parameters.Tables(0).TableName = "Param1"
        l_str_Select = "Select distinct(Param3) from tbDrawingParameters"
        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                l_ds_Parameters1 = generalOLEDB.FetchData(l_str_Select)
            Case DATABASENAME.SQL
                l_ds_Parameters1 = generalSQL.FetchData(l_str_Select)
            Case Else
                Return Nothing
        End Select
        l_ds_Parameters1.Tables(0).TableName = "Param3"
        ' Copy is needed because the Param3 table still belongs to l_ds_Parameters1.
        l_ds_Parameters.Tables.Add(l_ds_Parameters1.Tables(0).Copy)
        l_ds_Parameters1 = Nothing
        Return l_ds_Parameters

errhandler:

    End Function

    ''' <summary>
    ''' Batches three SELECTs. The first returns library rows above the given drawing ID plus every
    ''' row flagged deleted, whatever its ID. The second returns parameter rows above the given
    ''' parameter ID, and the third returns description rows above the given description ID.
    ''' Example: 120 returns drawings 121 and up plus any deleted drawing such as 15.
    ''' </summary>
    Public Function getDrawingListForLiveUpdate(ByVal a_lng_DrawingLibraryID As Long, ByVal a_lng_DrawingParamID As Long, ByVal a_lng_ParamDescLang As Long) As DataSet
        On Error GoTo errhandler
        Dim l_ds_DrawingLibrary As DataSet
        Dim l_ds_DrawingParameter As DataSet
        Dim l_ds_ParamDescLang As DataSet
        Dim l_str_select As String

        l_str_select = "SELECT * FROM tbDrawingLibrary where DrawingIDP >" & a_lng_DrawingLibraryID & " OR deleted=1 ;" & " SELECT * FROM tbDrawingParameters where DrawingParametersIDP > " & a_lng_DrawingParamID & "; SELECT * FROM tbParameterDescriptionLang where descriptionIDP>" & a_lng_ParamDescLang

        Select Case DATABASE_NAME

            Case DATABASENAME.OleDB
                l_ds_DrawingLibrary = generalOLEDB.FetchData(l_str_select)
                Return Nothing

            Case DATABASENAME.SQL
                ' On SQL the three result sets are returned as FetchData fills them.
                Return generalSQL.FetchData(l_str_select)

            Case Else
                Return Nothing


        End Select

        Exit Function
errhandler:
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Returns unpublished drawings with category and subcategory names, ordered by category and
    ''' then ID. Deletion sets Published to 0, so deleted drawings appear here as well.
    ''' </summary>
    Public Function getDrawingList_LIVEUPDATE(Optional ByVal a_lng_SupplierIDP As Long = 0) As DataSet
        On Error GoTo errhandler

        Dim l_ds_DrawingList As DataSet
        Dim l_str_select As String

        l_str_select = "SELECT tbDrawingLibrary.DrawingIDP, tbDrawingLibrary.CategoryIDF as CategoryIDF, tbCategory.CategoryName as CategoryName, tbDrawingLibrary.NameOfDrawing, tbDrawingLibrary.DrawingSize, tbDrawingLibrary.subCategoryIDF as subCategoryIDF, tbSubCategory.SubCategoryIDP as SubCategoryIDP, tbSubCategory.Name as SubCategoryName, tbSubCategory.CategoryIDF " & _
            "FROM tbSubCategory INNER JOIN (tbCategory INNER JOIN tbDrawingLibrary ON tbCategory.CategoryIDP = tbDrawingLibrary.CategoryIDF) ON tbSubCategory.SubCategoryIDP = tbDrawingLibrary.SubCategoryIDF " & _
            "WHERE tbDrawingLibrary.Published = 0 ORDER BY tbDrawingLibrary.CategoryIDF, tbDrawingLibrary.DrawingIDP"

        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                l_ds_DrawingList = generalOLEDB.FetchData(l_str_select)
            Case DATABASENAME.SQL
                l_ds_DrawingList = generalSQL.FetchData(l_str_select)
            Case Else
                Return Nothing
        End Select

        Return l_ds_DrawingList

errhandler:
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)
    End Function
    ''' <summary>
    ''' Returns ID, category, subcategory, name and Published for every published drawing. Deletion
    ''' clears Published, so deleted drawings do not appear.
    ''' </summary>
    Public Function getDrawingList_all(Optional ByVal a_lng_SupplierIDP As Long = 0) As DataSet
        On Error GoTo errhandler

        Dim l_ds_DrawingList As DataSet
        Dim l_str_select As String

        l_str_select = "SELECT tbDrawingLibrary.DrawingIDP, tbDrawingLibrary.CategoryIDF, tbDrawingLibrary.SubCategoryIDF, tbDrawingLibrary.NameOfDrawing, tbDrawingLibrary.Published " & _
        " FROM tbDrawingLibrary WHERE tbDrawingLibrary.Published=1"

        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                l_ds_DrawingList = generalOLEDB.FetchData(l_str_select)
            Case DATABASENAME.SQL
                l_ds_DrawingList = generalSQL.FetchData(l_str_select)
            Case Else
                Return Nothing
        End Select

        Return l_ds_DrawingList

errhandler:
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)
    End Function
    ''' <summary>
    ''' Same columns, joins and ordering as getDrawingList_LIVEUPDATE, but for published drawings.
    ''' </summary>
    Public Function getDrawingList_DBCleaner(Optional ByVal a_lng_SupplierIDP As Long = 0) As DataSet
        On Error GoTo errhandler

        Dim l_ds_DrawingList As DataSet
        Dim l_str_select As String

        l_str_select = "SELECT tbDrawingLibrary.DrawingIDP, tbDrawingLibrary.CategoryIDF as CategoryIDF, tbCategory.CategoryName as CategoryName, tbDrawingLibrary.NameOfDrawing, tbDrawingLibrary.DrawingSize, tbDrawingLibrary.subCategoryIDF as subCategoryIDF, tbSubCategory.SubCategoryIDP as SubCategoryIDP, tbSubCategory.Name as SubCategoryName, tbSubCategory.CategoryIDF " & _
            "FROM tbSubCategory INNER JOIN (tbCategory INNER JOIN tbDrawingLibrary ON tbCategory.CategoryIDP = tbDrawingLibrary.CategoryIDF) ON tbSubCategory.SubCategoryIDP = tbDrawingLibrary.SubCategoryIDF " & _
            "WHERE tbDrawingLibrary.Published = 1 ORDER BY tbDrawingLibrary.CategoryIDF, tbDrawingLibrary.DrawingIDP"

        Select Case DATABASE_NAME
            Case DATABASENAME.OleDB
                l_ds_DrawingList = generalOLEDB.FetchData(l_str_select)
            Case DATABASENAME.SQL
                l_ds_DrawingList = generalSQL.FetchData(l_str_select)
            Case Else
                Return Nothing
        End Select

        Return l_ds_DrawingList

errhandler:
        Err.Raise(Err.Number, Err.Source, Err.Description, Nothing, Nothing)
    End Function

#End Region

End Class
