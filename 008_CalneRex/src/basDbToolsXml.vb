' Keeps a document-management database in a single XML file. The whole file is read into the
' master set dsFull, and each table is then copied into its own working DataSet, which callers
' search and edit through Tables(0). LoadDatabase drives startup: ReloadDb rebuilds every DataSet
' through DeclareNew and, when no file exists, writes a new one with the table layout and a few
' seed rows through CreateXmlDb and AddTable. LoadDatabase then reads the file and lets
' ReloadAllDataset fill the working sets through GetDataset. Edits stay in the working sets until
' UpdateDbChanges or UpdateDbTable copies tables back into dsFull and rewrites the whole file,
' which is skipped when the file is read-only. Folder rows carry a level in Function (1 to 3) and
' their parent row's Id in MemberOf, and the add, rename and delete methods keep both in step by
' looking rows up by their Location path.
Imports System.IO
Imports System.Drawing
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports ANT_Trans

Public Class basDbToolsXml
Implements IDisposable
    ''' <summary>
    ''' Set at the end of Dispose so that a second call skips the whole body.
    ''' </summary>
    Private disposed As Boolean = False
    Public dbVersion As String = ""
    ''' <summary>
    ''' Full path of the XML database file. Every load reads it and every save rewrites it
    ''' completely. ReloadDb returns False while it is empty, and UpdateDbTable and UpdateDbChanges
    ''' pass it to FileInfo to test the read-only flag before writing.
    ''' </summary>
    Public xmlDb As String = ""
    ''' <summary>
    ''' Master DataSet holding every table as read from xmlDb. The working sets below hold copies,
    ''' not shared tables, so a change in a working set reaches dsFull only when a save method
    ''' removes the old table here and adds a fresh copy.
    ''' </summary>
    Public dsFull As DataSet
    Private ConnectString As String = ""
    ''' <summary>
    ''' Working DataSets, each meant to hold one table copied out of dsFull so callers can use
    ''' Tables(0). DeclareNew creates them all, but ReloadAllDataset fills neither the three temp
    ''' sets nor the four permit sets; ReloadDsAfterCheck can load the permit sets by name.
    ''' </summary>
    Public dsTempFolders As DataSet
    Public dsTempFiles As DataSet
    Public dsTempDocuments As DataSet
    Public dsFolders As DataSet
    Public dsFiles As DataSet
    Public dsDocuments As DataSet
    Public dsFunctions As DataSet
    Public dsFoldersNotes As DataSet
    Public dsFilesNotes As DataSet
    Public dsDocumentsNotes As DataSet
    Public dsDocumentsData As DataSet
    Public dsNoteType As DataSet
    Public dsFoldersFilter As DataSet
    Public dsFavorites As DataSet
    Public dsFileInfo As DataSet
    Public dsFileInfoConfig As DataSet
    Public dsFileInfoAllocation As DataSet
    Public dsFileInfoContent As DataSet
    Public dsFoldersAddrAllocation As DataSet
    Public dsTemplates As DataSet
    Public dsPluginData As DataSet
    Public dsFoldersData As DataSet
    Public dsFilesData As DataSet
    Public dsPermits As DataSet
    Public dsPermitGroups As DataSet
    Public dsPermitAllocation As DataSet
    Public dsPermitUsers As DataSet
    Public dsUsage As DataSet

    ''' <summary>
    ''' Holds the 28 working sets in a fixed order, indexes 0 to 27, filled by DeclareNew; dsFull is
    ''' not among them.
    ''' </summary>
    Private DsList() As Object
    ''' <summary>
    ''' Translation helper created in DeclareNew, initialised there with this instance and reused in
    ''' AddFileToDb for its dialog.
    ''' </summary>
    Private frmlanguage As transLang
    ''' <summary>
    ''' When True, DeclareNew neither reads the stored language nor initialises the translator, so
    ''' it must be set before LoadDatabase or ReloadDb, which run DeclareNew.
    ''' </summary>
    Public NoTranslate As Boolean = False

    ''' <summary>
    ''' Default English texts for message boxes and dialog captions; DeclareNew hands this instance
    ''' to frmlanguage.Init before any of them is shown.
    ''' </summary>
    Private txSaveFile As String = "Save file to database"
    Private txNotAllowedChar As String = "Not allowed chars in filename, this file will not be saved in database"
    Private txNotAllowed As String = "This functions is only allowed for folders"
    Private txNoParent As String = "There is no parent folder in database. File can not be saved into database"
    Private txMaxReached As String = "Maximum level of function reached. Please add more items"
    Private txAlreadySaved As String = "Folder is already saved in database"
    Private txAlreadyHasPart As String = "There are already subfolders as Part. Can not save to database."
    Private txAlreadyFavorite As String = "This item is already saved as favorite"
    ''' <summary>
    ''' These six become the Descr values of the seed note types in FillTbNoteType, one per row in
    ''' this order.
    ''' </summary>
    Private txDescrDiscussion As String = "Discussion note"
    Private txDescrGenerally As String = "Generally note"
    Private txDescrDeadline As String = "Note with deadline"
    Private txDescrChangeNote As String = "Change note"
    Private txDescrIndex As String = "Change note with index"
    Private txDescrDescr As String = "Description"
    Private txDescrContent As String = "Full text content"
    ''' <summary>
    ''' These 28 labels feed FillTbPluginData in the order listed there, so each label's position
    ''' becomes its ValNumber: the first gets 0 and the last gets 27. Reordering that array changes
    ''' which number a label is stored under in a new database.
    ''' </summary>
    Private txPrjNo As String = "Kom-Nummer"
    Private txPrjDescr As String = "Projektbezeichnung"
    Private txArch As String = "Architekt"
    Private txBuilder As String = "Bauherr"
    Private txLayout As String = "Layout-Nr"
    Private txDescr1 As String = "Bezeichnung 1"
    Private txDescr2 As String = "Bezeichnung 2"
    Private txDescr3 As String = "Bezeichnung 3"
    Private txScale As String = "Massstab"
    Private txLot As String = "Los"
    Private txName As String = "Visum erstellt"
    Private txNmRev As String = "Visum revidiert"
    Private txNmControl As String = "Visum geprüft"
    Private txDate As String = "Datum erstellt"
    Private txDateRev As String = "Datum revidiert"
    Private txDateControl As String = "Datum geprüft"
    Private txForm As String = "Format"
    Private txSurface As String = "Oberfläche"
    Private txAdd1 As String = "Zusatz1"
    Private txAdd2 As String = "Zusatz2"
    Private txAdd3 As String = "Zusatz3"
    Private txAdd4 As String = "Zusatz4"
    Private txAdd5 As String = "Zusatz5"
    Private txAdd6 As String = "Zusatz6"
    Private txAdd7 As String = "Zusatz7"
    Private txAdd8 As String = "Zusatz8"
    Private txDrawing As String = "Zeichnung"
    Private txIndex As String = "Index"


    ''' <summary>
    ''' Replaces every DataSet field with a new empty named DataSet, so working sets filled earlier
    ''' and any unsaved edits in them are dropped. A caller still holding an old DataSet reference
    ''' keeps the old object, not the new one. It then refills DsList and sets up translation.
    ''' </summary>
    Private Sub DeclareNew()
        dsFull = New DataSet("dsFull")
        dsTempFolders = New DataSet("dsTempFolders")
        dsTempFiles = New DataSet("dsTempFiles")
        dsTempDocuments = New DataSet("dsTempDocuments")
        dsFolders = New DataSet("dsFolders")
        dsFiles = New DataSet("dsFiles")
        dsDocuments = New DataSet("dsDocuments")
        dsFunctions = New DataSet("dsFunctions")
        dsFoldersNotes = New DataSet("dsFoldersNotes")
        dsFilesNotes = New DataSet("dsFilesNotes")
        dsDocumentsNotes = New DataSet("dsDocumentsNotes")
        dsDocumentsData = New DataSet("dsDocumentsData")
        dsNoteType = New DataSet("dsNoteType")
        dsFoldersFilter = New DataSet("dsFoldersFilter")
        dsFavorites = New DataSet("dsFavorites")
        dsFileInfo = New DataSet("dsFileInfo")
        dsFileInfoConfig = New DataSet("dsFileInfoConfig")
        dsFileInfoAllocation = New DataSet("dsFileInfoAllocation")
        dsFileInfoContent = New DataSet("dsFileInfoContent")
        dsFoldersAddrAllocation = New DataSet("dsFoldersAddrAllocation")
        dsTemplates = New DataSet("dsTemplates")
        dsPluginData = New DataSet("dsPluginData")
        dsFoldersData = New DataSet("dsFoldersData")
        dsFilesData = New DataSet("dsFilesData")
        dsPermits = New DataSet("dsPermits")
        dsPermitGroups = New DataSet("dsPermitGroups")
        dsPermitAllocation = New DataSet("dsPermitAllocation")
        dsPermitUsers = New DataSet("dsPermitUsers")
        dsUsage = New DataSet("dsUsage")

        ' ReDim with upper bound 27 gives 28 slots, matching the 28 assignments below; adding a
        ' working set needs both a larger bound and a new assignment.
        ReDim DsList(27)
        DsList(0) = dsTempFolders
        DsList(1) = dsTempFiles
        DsList(2) = dsTempDocuments
        DsList(3) = dsFolders
        DsList(4) = dsFiles
        DsList(5) = dsDocuments
        DsList(6) = dsFunctions
        DsList(7) = dsFoldersNotes
        DsList(8) = dsFilesNotes
        DsList(9) = dsDocumentsNotes
        DsList(10) = dsDocumentsData
        DsList(11) = dsNoteType
        DsList(12) = dsFoldersFilter
        DsList(13) = dsFavorites
        DsList(14) = dsFileInfo
        DsList(15) = dsFileInfoConfig
        DsList(16) = dsFileInfoAllocation
        DsList(17) = dsFileInfoContent
        DsList(18) = dsFoldersAddrAllocation
        DsList(19) = dsTemplates
        DsList(20) = dsPluginData
        DsList(21) = dsFoldersData
        DsList(22) = dsFilesData
        DsList(23) = dsPermits
        DsList(24) = dsPermitGroups
        DsList(25) = dsPermitAllocation
        DsList(26) = dsPermitUsers
        DsList(27) = dsUsage

        ' A new translator is made on every call, but the stored language is read only when
        ' NoTranslate is False.
        frmlanguage = New transLang
        Dim curlang As String
        If Not NoTranslate Then
            curlang = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\Language")
            ' An empty registry value leaves Lang unchanged. A value that is not a whole number in
            ' Int16 range makes Convert.ToInt16 throw, and because DeclareNew runs inside
            ' ReloadDb's Try, ReloadDb then returns False.
            If curlang <> "" Then Lang = Convert.ToInt16(curlang)
            ' Init receives this instance as its target and runs only when xmlpath has been set.
            If xmlpath <> "" Then frmlanguage.Init(Lang, Me, xmlpath)
        End If

    End Sub
    ''' <summary>
    ''' Blank is not read; the call goes straight to LoadDatabase.
    ''' </summary>
    Public Function SelectDatabase(Optional ByVal Blank As Boolean = False) As Boolean
        'there is only one datbase to load
        LoadDatabase()
    End Function
    ''' <summary>
    ''' Full load sequence: ReloadDb resets all DataSets and makes sure the file exists, then the
    ''' file is read into dsFull and copied into the working sets. When ReloadDb fails, nothing is
    ''' read from the file.
    ''' </summary>
    Public Sub LoadDatabase()
        If Not ReloadDb("") Then
            ' Style 48 + 4096 = 4144 combines MsgBoxStyle.Exclamation (48) with SystemModal
            ' (4096).
            MsgBox(Err.Description, 48 + 4096)
        Else
            'reload database and Dataset to check sychronisation
            If File.Exists(xmlDb) Then
                'reload tables from database
                dsFull.Clear()
                With dsFull
                    ' The file is written with WriteSchema, so ReadXml rebuilds each table with
                    ' its column types from the inline schema before loading the rows, even for
                    ' tables that hold no rows.
                    .ReadXml(xmlDb)
                    ReloadAllDataset(True)
                    ' AddDbTables has an empty Try, so this call changes nothing.
                    AddDbTables()
                End With
            End If
        End If
    End Sub

    'Summary
    'Reload the databse and check the list of tables
    Public Function ReloadDb(Optional ByVal PreDb As String = "") As Boolean

        ' DeclareNew runs inside the Try, so a failure in the language setup or in CreateXmlDb
        ' makes this return False instead of throwing. PreDb is not read.
        Try
            DeclareNew()

            'check if table is in database, else a new one has to be created
            If xmlDb <> "" Then
                'if db does not exist, create one
                If Not File.Exists(xmlDb) Then CreateXmlDb()

                ' True says only that xmlDb is set and the file now exists; nothing is read from
                ' it here, because LoadDatabase does that.
                Return True
            Else
                ' An empty xmlDb returns False without creating a file, though DeclareNew has
                ' already replaced every DataSet.
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds a DataSet holding all 25 tables and writes it to xmlDb. As a side effect of AddTable,
    ''' tbNoteType, tbPluginData and tbTemplates already receive their seed rows, while every other
    ''' table is written empty.
    ''' </summary>
    Private Sub CreateXmlDb()
        Dim ds As DataSet = New DataSet

        Try
            AddTable("tbFolders", ds)
            AddTable("tbFoldersData", ds)
            AddTable("tbFoldersNotes", ds)
            AddTable("tbFoldersAddrAllocation", ds)
            AddTable("tbFoldersFilter", ds)
            AddTable("tbFiles", ds)
            AddTable("tbFilesData", ds)
            AddTable("tbFilesNotes", ds)
            AddTable("tbDocuments", ds)
            AddTable("tbDocumentsData", ds)
            AddTable("tbDocumentsNotes", ds)
            AddTable("tbFileinfo", ds)
            AddTable("tbFileInfoAllocation", ds)
            AddTable("tbFileInfoConfig", ds)
            AddTable("tbFileInfoContent", ds)
            AddTable("tbFavorites", ds)
            AddTable("tbFunctions", ds)
            AddTable("tbNoteType", ds)
            AddTable("tbPermits", ds)
            AddTable("tbPermitAllocation", ds)
            AddTable("tbPermitGroups", ds)
            AddTable("tbPermitUsers", ds)
            AddTable("tbPluginData", ds)
            AddTable("tbTemplates", ds)
            AddTable("tbUsage", ds)

            ' WriteSchema stores the table and column definitions inline, so a later ReadXml
            ' recreates even the empty tables; a plain data write would leave an empty table with
            ' nothing to read back.
            ds.WriteXml(xmlDb, XmlWriteMode.WriteSchema)

        Catch ex As Exception
            ' Rethrown so that ReloadDb's catch turns the failure into a False result.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Adds one table with a fixed column layout to RsXml under the given name. Column 0 of each
    ''' table is an Int32 made auto-increment with seed 1, so rows created with NewRow in a new
    ''' table get Ids 1, 2, 3 and so on. A name with no Case adds nothing. Calling it twice with the
    ''' same name makes Tables.Add throw because the name is already taken.
    ''' </summary>
    Private Sub AddTable(ByVal Tablename As String, ByVal RsXml As DataSet)

        Select Case Tablename
            ' Folder rows: Function holds the level 1 to 3 that the rename code derives from the
            ' parent, MemberOf holds the parent folder's Id (0 when none), and LocalComp holds a
            ' machine name that lookups for non-network drives must match. Lookups compare
            ' Location with paths ending in a backslash, so a folder's Location only matches when
            ' it is stored with that trailing backslash.
            Case "tbFolders"
                RsXml.Tables.Add(New DataTable("tbFolders"))
                With RsXml.Tables("tbFolders")
                    .Columns.Add(New DataColumn("Id", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Location", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Item", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Num", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Attribute", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Remark", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Function", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("MemberOf", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Usr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("CreateDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("ChangeDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("CloseDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("Locked", Type.GetType("System.Boolean")))
                    .Columns.Add(New DataColumn("InheritParent", Type.GetType("System.Boolean")))
                    .Columns.Add(New DataColumn("StatusQuo", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("LocalComp", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Template", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ukey", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("SaveDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("LastSyncDate", Type.GetType("System.DateTime")))

                    ' Ids start at 1 only in a freshly created table; rows read back from the file
                    ' keep the Ids they were saved with.
                    RsXml.Tables("tbFolders").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbFolders").Columns(0).AutoIncrementSeed = 1
                End With
            ' Holds typed values attached to a folder row through IDF. One row carries a value in
            ' whichever Val column fits, with ValMemo and ValOLE typed Object. tbFilesData,
            ' tbDocumentsData and tbPluginData use the same layout.
            Case "tbFoldersData"
                RsXml.Tables.Add(New DataTable("tbFoldersData"))
                With RsXml.Tables("tbFoldersData")
                    .Columns.Add(New DataColumn("ID", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("IDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Plugin", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Item", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Allocation", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ValChar", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ValNumber", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("ValBoolean", Type.GetType("System.Boolean")))
                    .Columns.Add(New DataColumn("ValDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("ValMemo", Type.GetType("System.Object")))
                    .Columns.Add(New DataColumn("ValOLE", Type.GetType("System.Object")))
                    .Columns.Add(New DataColumn("ValHyperlink", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ukey", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("SaveDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("LastSyncDate", Type.GetType("System.DateTime")))

                    RsXml.Tables("tbFoldersData").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbFoldersData").Columns(0).AutoIncrementSeed = 1
                End With
            ' Notes attached to a folder row through IDF, with NoteType referring to an Id in
            ' tbNoteType. CreateNewNote fills these rows, and the file and document note tables
            ' share this layout.
            Case "tbFoldersNotes"
                RsXml.Tables.Add(New DataTable("tbFoldersNotes"))

                With RsXml.Tables("tbFoldersNotes")
                    .Columns.Add(New DataColumn("Id", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("IDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("CreateDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("ChangeDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("CreateUsr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ChangeUsr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("NoteMemo", Type.GetType("System.Object")))
                    .Columns.Add(New DataColumn("NoteType", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Deadline", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("Title", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("NoteTxt", Type.GetType("System.Object")))
                    .Columns.Add(New DataColumn("Contact", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Idx", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ukey", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("SaveDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("LastSyncDate", Type.GetType("System.DateTime")))

                    RsXml.Tables("tbFoldersNotes").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbFoldersNotes").Columns(0).AutoIncrementSeed = 1
                End With
            ' Links a folder row (FolderIDF) to address and allocation entries by their Ids and
            ' keeps display names next to them.
            Case "tbFoldersAddrAllocation"
                RsXml.Tables.Add(New DataTable("tbFoldersAddrAllocation"))
                With RsXml.Tables("tbFoldersAddrAllocation")
                    .Columns.Add(New DataColumn("Id", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("AddrIDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("FolderIDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("VisibleName", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("AllocId", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("AllocName", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Addr2ID", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("EmployeeName", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ukey", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("SaveDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("LastSyncDate", Type.GetType("System.DateTime")))

                    RsXml.Tables("tbFoldersAddrAllocation").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbFoldersAddrAllocation").Columns(0).AutoIncrementSeed = 1
                End With
            ' Per-user filter text for a folder, found by Location. It has no ukey, SaveDate or
            ' MemberOf column, so ChangeFolderDb rewrites its Location through ReplaceLocation
            ' rather than Replace2Items.
            Case "tbFoldersFilter"
                RsXml.Tables.Add(New DataTable("tbFoldersFilter"))
                With RsXml.Tables("tbFoldersFilter")
                    .Columns.Add(New DataColumn("ID", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("IDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Usr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Filter", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Location", Type.GetType("System.String")))

                    RsXml.Tables("tbFoldersFilter").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbFoldersFilter").Columns(0).AutoIncrementSeed = 1
                End With

            ' File rows mirror folder rows but lack Function, InheritParent, StatusQuo, LocalComp
            ' and Template, and add aProfile. MemberOf holds the Id of the containing folder row,
            ' set by AddFileToDb. Replace2Items checks for the Function column because of this
            ' difference.
            Case "tbFiles"
                RsXml.Tables.Add(New DataTable("tbFiles"))
                With RsXml.Tables("tbFiles")
                    .Columns.Add(New DataColumn("Id", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Location", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Item", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Num", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Attribute", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Remark", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("MemberOf", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Usr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("CreateDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("ChangeDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("CloseDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("Locked", Type.GetType("System.Boolean")))
                    .Columns.Add(New DataColumn("aProfile", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ukey", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("SaveDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("LastSyncDate", Type.GetType("System.DateTime")))

                    RsXml.Tables("tbFiles").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbFiles").Columns(0).AutoIncrementSeed = 1
                End With
            Case "tbFilesData"
                RsXml.Tables.Add(New DataTable("tbFilesData"))
                With RsXml.Tables("tbFilesData")
                    .Columns.Add(New DataColumn("ID", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("IDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Plugin", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Item", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Allocation", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ValChar", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ValNumber", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("ValBoolean", Type.GetType("System.Boolean")))
                    .Columns.Add(New DataColumn("ValDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("ValMemo", Type.GetType("System.Object")))
                    .Columns.Add(New DataColumn("ValOLE", Type.GetType("System.Object")))
                    .Columns.Add(New DataColumn("ValHyperlink", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ukey", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("SaveDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("LastSyncDate", Type.GetType("System.DateTime")))

                    RsXml.Tables("tbFilesData").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbFilesData").Columns(0).AutoIncrementSeed = 1
                End With
            Case "tbFilesNotes"
                RsXml.Tables.Add(New DataTable("tbFilesNotes"))

                With RsXml.Tables("tbFilesNotes")
                    .Columns.Add(New DataColumn("Id", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("IDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("CreateDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("ChangeDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("CreateUsr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ChangeUsr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("NoteMemo", Type.GetType("System.Object")))
                    .Columns.Add(New DataColumn("NoteType", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Deadline", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("Title", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("NoteTxt", Type.GetType("System.Object")))
                    .Columns.Add(New DataColumn("Contact", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Idx", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ukey", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("SaveDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("LastSyncDate", Type.GetType("System.DateTime")))

                    RsXml.Tables("tbFilesNotes").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbFilesNotes").Columns(0).AutoIncrementSeed = 1
                End With
            ' Document rows hang under a file row: MemberOf is the file's Id, and Item is the type
            ' part that SearchDocumentId matches in a "type@/path" string.
            Case "tbDocuments"
                RsXml.Tables.Add(New DataTable("tbDocuments"))
                With RsXml.Tables("tbDocuments")
                    .Columns.Add(New DataColumn("Id", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Location", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Item", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Attribute", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Remark", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("MemberOf", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("ValNumber", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("ValChar", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Usr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("CreateDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("ChangeDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("CloseDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("Locked", Type.GetType("System.Boolean")))
                    .Columns.Add(New DataColumn("Idx", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ukey", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("SaveDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("LastSyncDate", Type.GetType("System.DateTime")))

                    RsXml.Tables("tbDocuments").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbDocuments").Columns(0).AutoIncrementSeed = 1
                End With
            Case "tbDocumentsData"
                RsXml.Tables.Add(New DataTable("tbDocumentsData"))
                With RsXml.Tables("tbDocumentsData")
                    .Columns.Add(New DataColumn("ID", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("IDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Plugin", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Item", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Allocation", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ValChar", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ValNumber", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("ValBoolean", Type.GetType("System.Boolean")))
                    .Columns.Add(New DataColumn("ValDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("ValMemo", Type.GetType("System.Object")))
                    .Columns.Add(New DataColumn("ValOLE", Type.GetType("System.Object")))
                    .Columns.Add(New DataColumn("ValHyperlink", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ukey", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("SaveDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("LastSyncDate", Type.GetType("System.DateTime")))

                    RsXml.Tables("tbDocumentsData").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbDocumentsData").Columns(0).AutoIncrementSeed = 1
                End With
            Case "tbDocumentsNotes"
                RsXml.Tables.Add(New DataTable("tbDocumentsNotes"))
                With RsXml.Tables("tbDocumentsNotes")
                    .Columns.Add(New DataColumn("Id", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("IDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("CreateDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("ChangeDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("CreateUsr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ChangeUsr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("NoteMemo", Type.GetType("System.Object")))
                    .Columns.Add(New DataColumn("NoteType", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Deadline", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("Title", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("NoteTxt", Type.GetType("System.Object")))
                    .Columns.Add(New DataColumn("Contact", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Idx", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ukey", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("SaveDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("LastSyncDate", Type.GetType("System.DateTime")))

                    RsXml.Tables("tbDocumentsNotes").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbDocumentsNotes").Columns(0).AutoIncrementSeed = 1
                End With
            ' Named with a lower-case i. DataTableCollection lookups by name fall back to a
            ' case-insensitive match when only one table fits, so Tables("tbFileInfo") in
            ' GetDataset still finds it.
            Case "tbFileinfo"
                RsXml.Tables.Add(New DataTable("tbFileinfo"))
                With RsXml.Tables("tbFileinfo")
                    .Columns.Add(New DataColumn("ID", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("IdNo", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Title", Type.GetType("System.String")))
                    'column for ukey or modify datum is not necessary here

                    RsXml.Tables("tbFileinfo").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbFileinfo").Columns(0).AutoIncrementSeed = 1
                End With
            ' Links a file Id to an entry of tbFileinfo; like the other file-info tables it has no
            ' ukey or date columns.
            Case "tbFileInfoAllocation"
                RsXml.Tables.Add(New DataTable("tbFileInfoAllocation"))
                With RsXml.Tables("tbFileInfoAllocation")
                    .Columns.Add(New DataColumn("ID", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("FileIDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("FileInfoIDF", Type.GetType("System.Int32")))

                    RsXml.Tables("tbFileInfoAllocation").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbFileInfoAllocation").Columns(0).AutoIncrementSeed = 1
                End With
            ' Maps a file extension to a description and a template extension.
            Case "tbFileInfoConfig"
                RsXml.Tables.Add(New DataTable("tbFileInfoConfig"))
                With RsXml.Tables("tbFileInfoConfig")
                    .Columns.Add(New DataColumn("ID", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("FileExt", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("FileDescr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("TemplateExt", Type.GetType("System.String")))

                    RsXml.Tables("tbFileInfoConfig").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbFileInfoConfig").Columns(0).AutoIncrementSeed = 1
                End With
            ' Holds one text value per pair of file Id and file-info Id.
            Case "tbFileInfoContent"
                RsXml.Tables.Add(New DataTable("tbFileInfoContent"))
                With RsXml.Tables("tbFileInfoContent")
                    .Columns.Add(New DataColumn("ID", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("FileIDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("FileInfoIDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("ValueTxt", Type.GetType("System.String")))
                    'column for ukey or modify datum is not necessary here

                    RsXml.Tables("tbFileInfoContent").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbFileInfoContent").Columns(0).AutoIncrementSeed = 1
                End With
            ' Favorites are per user. AddToFavorites treats a row as a duplicate when both
            ' Location and Usr match, and Icon stores the image index the caller passed.
            Case "tbFavorites"
                RsXml.Tables.Add(New DataTable("tbFavorites"))
                With RsXml.Tables("tbFavorites")
                    .Columns.Add(New DataColumn("Id", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Location", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Usr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("SaveDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("Title", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Icon", Type.GetType("System.Int32")))

                    RsXml.Tables("tbFavorites").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbFavorites").Columns(0).AutoIncrementSeed = 1
                End With
            ' Function definitions; ReloadAllDataset passes an ordering text by Priority when it
            ' loads this table.
            Case "tbFunctions"
                RsXml.Tables.Add(New DataTable("tbFunctions"))
                With RsXml.Tables("tbFunctions")
                    .Columns.Add(New DataColumn("Id", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Priority", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Item", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Translated", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Remark", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("AllowFiles", Type.GetType("System.Boolean")))
                    .Columns.Add(New DataColumn("Template", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ukey", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("SaveDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("LastSyncDate", Type.GetType("System.DateTime")))

                    RsXml.Tables("tbFunctions").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbFunctions").Columns(0).AutoIncrementSeed = 1
                End With
            ' Note types with behaviour flags. Once the columns exist, FillTbNoteType adds six
            ' rows, which take Ids 1 to 6 from the auto-increment column.
            Case "tbNoteType"
                RsXml.Tables.Add(New DataTable("tbNoteType"))
                With RsXml.Tables("tbNoteType")
                    .Columns.Add(New DataColumn("Id", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Item", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Descr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("OnlyOne", Type.GetType("System.Boolean")))
                    .Columns.Add(New DataColumn("AutoIndex", Type.GetType("System.Boolean")))
                    .Columns.Add(New DataColumn("HasDeadline", Type.GetType("System.Boolean")))
                    .Columns.Add(New DataColumn("IsChangeNote", Type.GetType("System.Boolean")))
                    .Columns.Add(New DataColumn("HasPerson", Type.GetType("System.Boolean")))
                    .Columns.Add(New DataColumn("IsContent", Type.GetType("System.Boolean")))

                    RsXml.Tables("tbNoteType").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbNoteType").Columns(0).AutoIncrementSeed = 1

                    'fill tbNoteType with prefined values
                    FillTbNoteType(RsXml)
                End With
            ' The four permission tables are created with a new file but never seeded.
            ' UpdateDbChanges does not copy them back; only UpdateDbTable writes one, and only
            ' when a caller passes that set.
            Case "tbPermits"
                RsXml.Tables.Add(New DataTable("tbPermits"))
                With RsXml.Tables("tbPermits")
                    .Columns.Add(New DataColumn("Id", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("IDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Descr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("GroupIDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("GroupPermit", Type.GetType("System.Int32")))

                    RsXml.Tables("tbPermits").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbPermits").Columns(0).AutoIncrementSeed = 1
                End With
            Case "tbPermitAllocation"
                RsXml.Tables.Add(New DataTable("tbPermitAllocation"))
                With RsXml.Tables("tbPermitAllocation")
                    .Columns.Add(New DataColumn("Id", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("GroupIDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("UsrName", Type.GetType("System.String")))

                    RsXml.Tables("tbPermitAllocation").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbPermitAllocation").Columns(0).AutoIncrementSeed = 1
                End With
            Case "tbPermitGroups"
                RsXml.Tables.Add(New DataTable("tbPermitGroups"))
                With RsXml.Tables("tbPermitGroups")
                    .Columns.Add(New DataColumn("Id", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("GrpName", Type.GetType("System.String")))

                    RsXml.Tables("tbPermitGroups").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbPermitGroups").Columns(0).AutoIncrementSeed = 1
                End With
            Case "tbPermitUsers"
                RsXml.Tables.Add(New DataTable("tbPermitUsers"))
                With RsXml.Tables("tbPermitUsers")
                    .Columns.Add(New DataColumn("Id", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("IDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Descr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("GroupIDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("GroupPermit", Type.GetType("System.Int32")))

                    RsXml.Tables("tbPermitUsers").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbPermitUsers").Columns(0).AutoIncrementSeed = 1
                End With
            ' Same value layout as the data tables; FillTbPluginData adds a header row plus one
            ' row per label.
            Case "tbPluginData"
                RsXml.Tables.Add(New DataTable("tbPluginData"))
                With RsXml.Tables("tbPluginData")
                    .Columns.Add(New DataColumn("ID", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("IDF", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Plugin", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Item", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Allocation", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ValChar", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ValNumber", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("ValBoolean", Type.GetType("System.Boolean")))
                    .Columns.Add(New DataColumn("ValDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("ValMemo", Type.GetType("System.Object")))
                    .Columns.Add(New DataColumn("ValOLE", Type.GetType("System.Object")))
                    .Columns.Add(New DataColumn("ValHyperlink", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ukey", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("SaveDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("LastSyncDate", Type.GetType("System.DateTime")))

                    RsXml.Tables("tbPluginData").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbPluginData").Columns(0).AutoIncrementSeed = 1

                    'fill tbPluginData with prefined values
                    FillTbPluginData(RsXml)
                End With
            ' Template rows keyed by file extension; FillTbTemplates adds one default row and may
            ' copy the template file into place.
            Case "tbTemplates"
                RsXml.Tables.Add(New DataTable("tbTemplates"))
                With RsXml.Tables("tbTemplates")
                    .Columns.Add(New DataColumn("ID", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("FileExt", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Descr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("FilePath", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("AppProfile", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Usr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("ChangeDate", Type.GetType("System.DateTime")))

                    RsXml.Tables("tbTemplates").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbTemplates").Columns(0).AutoIncrementSeed = 1

                    'fill tbTemplates with prefined values
                    FillTbTemplates(RsXml)
                End With
            ' One row per working-set name, updated by UpdateUsageTable with the time of that
            ' set's last save through UpdateDbTable.
            Case "tbUsage"
                RsXml.Tables.Add(New DataTable("tbUsage"))
                With RsXml.Tables("tbUsage")
                    .Columns.Add(New DataColumn("Id", Type.GetType("System.Int32")))
                    .Columns.Add(New DataColumn("Content", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("CreateDate", Type.GetType("System.DateTime")))
                    .Columns.Add(New DataColumn("Usr", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Version", Type.GetType("System.String")))

                    RsXml.Tables("tbUsage").Columns(0).AutoIncrement = True
                    RsXml.Tables("tbUsage").Columns(0).AutoIncrementSeed = 1
                End With
            ' Unknown names add nothing; GetDataset then throws when it reads the missing table's
            ' columns, and shows the error in a message box.
            Case Else
        End Select

    End Sub
    ''' <summary>
    ''' Seeds the default template row and makes sure the template file is present in the shared
    ''' application-data folder. The stored FilePath keeps the %programdata% placeholder unexpanded,
    ''' while the copy below resolves the folder through Environment.GetFolderPath with
    ''' CommonApplicationData.
    ''' </summary>
    Private Sub FillTbTemplates(ByVal RsXml As DataSet)
        Dim NRw As DataRow
        Dim TxTempZx As String = "CALDATEC-MBA.dwt"
        Dim DirTemplate As String
        Dim DirApp As String = AppPath & "\"

        With RsXml.Tables("tbTemplates")
            NRw = .NewRow
            NRw("FileExt") = ".dwg"
            NRw("Descr") = "CALDATEC-MBA Standard"
            NRw("FilePath") = "%programdata%\CALDATEC\Documents\" & TxTempZx
            NRw("Usr") = Environment.UserName
            NRw("ChangeDate") = Now()
            .Rows.Add(NRw)
        End With

        DirTemplate = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Documents\"
        ' CreateDirectory also builds any missing parent folders, so the copy below has a target.
        If Directory.Exists(DirTemplate) = False Then Directory.CreateDirectory(DirTemplate)

        ' The file is copied only when it is missing at the target and present next to the
        ' application, so a template already placed there is never replaced. A missing source
        ' skips the copy without an error.
        If Not File.Exists(DirTemplate & TxTempZx) And File.Exists(DirApp & TxTempZx) Then
            File.Copy(DirApp & TxTempZx, DirTemplate & TxTempZx, True)
        End If
    End Sub
    ''' <summary>
    ''' Seeds tbPluginData with one header row and one row per label, all under the same Plugin
    ''' value. The label rows point at the header through IDF 0 and take their ValNumber from the
    ''' label's position.
    ''' </summary>
    Private Sub FillTbPluginData(ByVal RsXml As DataSet)
        Dim NRw As DataRow
        Dim TxProjNames() As String = {txPrjNo, txPrjDescr, txArch, txBuilder, txLayout, txDescr1, txDescr2,
                                       txDescr3, txScale, txLot, txName, txNmRev, txNmControl, txDate, txDateRev,
                                       txDateControl, txForm, txSurface, txAdd1, txAdd2, txAdd3, txAdd4, txAdd5,
                                       txAdd6, txAdd7, txAdd8, txDrawing, txIndex}

        With RsXml.Tables("tbPluginData")
            NRw = .NewRow
            ' ID is set to 0 in place of the auto-increment value, and each label row below stores
            ' IDF 0, pointing at this header.
            NRw("ID") = 0
            NRw("Allocation") = "ATTRIB"
            NRw("Plugin") = "Layoutmanager"
            .Rows.Add(NRw)

            ' Worked example: for i = 3 the row gets ValNumber 3, ValChar txBuilder and a ukey
            ' made from "X3"; i runs from 0 to 27 for the 28 labels.
            For i = 0 To TxProjNames.Length - 1
                NRw = .NewRow
                NRw("Plugin") = "Layoutmanager"
                NRw("IDF") = 0
                NRw("ValNumber") = i
                NRw("ValChar") = TxProjNames(i)
                NRw("ukey") = CreateUKey("X" & i.ToString)
                .Rows.Add(NRw)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Seeds the six note types in a fixed order, so they receive Ids 1 to 6 from the
    ''' auto-increment column. Item keeps a fixed code per type while Descr takes the translatable
    ''' text. Flags not set on a row stay DBNull rather than False.
    ''' </summary>
    Private Sub FillTbNoteType(ByVal RsXml As DataSet)
        Dim NRw As DataRow

        With RsXml.Tables("tbNoteType")
            NRw = .NewRow
            ' Id 1 is the only type with HasPerson set.
            NRw("Item") = "Bespr"
            NRw("Descr") = txDescrDiscussion
            NRw("HasPerson") = True
            RsXml.Tables("tbNoteType").Rows.Add(NRw)

            NRw = .NewRow
            NRw("Item") = "Allgemein"
            NRw("Descr") = txDescrGenerally
            .Rows.Add(NRw)

            ' Id 3 sets HasDeadline, Id 4 below sets both IsChangeNote and AutoIndex, Id 5 sets
            ' OnlyOne and Id 6 sets IsContent; Id 2 sets no flag.
            NRw = .NewRow
            NRw("Item") = "Termin"
            NRw("Descr") = txDescrDeadline
            NRw("HasDeadline") = True
            .Rows.Add(NRw)

            NRw = .NewRow
            NRw("Item") = "Index"
            NRw("Descr") = txDescrIndex
            NRw("IsChangeNote") = True
            NRw("AutoIndex") = True
            .Rows.Add(NRw)

            NRw = .NewRow
            NRw("Item") = "Beschrieb"
            NRw("Descr") = txDescrDescr
            NRw("OnlyOne") = True
            .Rows.Add(NRw)

            NRw = .NewRow
            NRw("Item") = "Inhalt"
            NRw("Descr") = txDescrContent
            NRw("IsContent") = True
            .Rows.Add(NRw)
        End With

    End Sub


    ''' <summary>
    ''' The Try holds no statements, so the call returns at once without reading or writing any
    ''' data.
    ''' </summary>
    Public Sub AddDbTables()
        'not used with no sql
        Try
        Catch ex As Exception
            MsgBox("AddDbTables: " & Err.Description, 4096)
        End Try

    End Sub
    ''' <summary>
    ''' Gives each row of the set's first table that has no ukey one made by CreateUKey from "x"
    ''' plus a three-character counter. Rows that already have a ukey are left alone and do not
    ''' advance the counter. An error shows a message box and stops the loop.
    ''' </summary>
    Private Sub FillUkey(ByVal Ds As DataSet)
        ' Each counter position runs over character codes 33 to 126, 94 values, with fstChar
        ' changing fastest, like the lowest digit of a number.
        Dim fstChar As Integer = 33
        Dim sndChar As Integer = 33
        Dim trdChar As Integer = 33
        Dim DRow As DataRow
        Dim FulTxt As String

        Try
            For Each DRow In Ds.Tables(0).Rows
                FulTxt = Chr(fstChar) & Chr(sndChar) & Chr(trdChar)
                If IsDBNull(DRow("ukey")) Then
                    DRow("ukey") = CreateUKey("x" & FulTxt)
                    ' Worked example: the 94th row without a ukey uses fstChar 126. The increment
                    ' pushes it to 127, so it resets to 33 and sndChar becomes 34 for the 95th
                    ' row.
                    fstChar += 1
                    If fstChar > 126 Then
                        sndChar += 1
                        fstChar = 33
                    End If
                    If sndChar > 126 Then
                        trdChar += 1
                        sndChar = 33
                    End If
                    ' After 94 × 94 × 94 = 830,584 rows the third position wraps as well, the
                    ' counter starts over at its first value, and the thread pauses for one
                    ' second.
                    If trdChar > 126 Then
                        trdChar = 33

                        Threading.Thread.Sleep(1000)
                    End If
                End If
            Next

        Catch ex As Exception
            MsgBox("FillUkey: " & Err.Description, 4096)
        End Try
    End Sub

    'Summary
    'Reload all the dataset and get the corresponding values
    Public Sub ReloadAllDataset(Optional ByVal First As Boolean = False)
        ' Each call removes the named table from its working set and adds a fresh copy from
        ' dsFull, so unsaved edits in these sets are lost and DataRow references taken from them
        ' belong to the removed tables. First is not read.
        GetDataset("tbFolders", dsFolders)
        GetDataset("tbFiles", dsFiles)
        GetDataset("tbDocuments", dsDocuments)
        GetDataset("tbFoldersNotes", dsFoldersNotes)
        GetDataset("tbFilesNotes", dsFilesNotes)
        GetDataset("tbDocumentsNotes", dsDocumentsNotes)
        GetDataset("tbFoldersData", dsFoldersData)
        GetDataset("tbFilesData", dsFilesData)
        GetDataset("tbDocumentsData", dsDocumentsData)
        GetDataset("tbFileInfoContent", dsFileInfoContent)
        GetDataset("tbFileInfoAllocation", dsFileInfoAllocation)
        GetDataset("tbFileInfo", dsFileInfo)
        GetDataset("tbFileInfoConfig", dsFileInfoConfig)
        GetDataset("tbFoldersAddrAllocation", dsFoldersAddrAllocation)
        GetDataset("tbFunctions", dsFunctions, "", "Order by Priority")
        GetDataset("tbNoteType", dsNoteType, "", "Order by Id")
        GetDataset("tbFoldersFilter", dsFoldersFilter)
        GetDataset("tbFavorites", dsFavorites)
        GetDataset("tbTemplates", dsTemplates)
        GetDataset("tbPluginData", dsPluginData)
        GetDataset("tbUsage", dsUsage)
    End Sub

    ''' <summary>
    ''' Refreshes only the document, file-info, plugin, file-note and folder- and file-data sets
    ''' from dsFull. dsFolders, dsFiles, dsFoldersNotes, dsFavorites and the other sets keep their
    ''' current tables and rows. UpdateDbChanges calls this after every save.
    ''' </summary>
    Public Sub ReloadDocumentsDataset()
        GetDataset("tbDocuments", dsDocuments)
        GetDataset("tbFilesNotes", dsFilesNotes)
        GetDataset("tbDocumentsNotes", dsDocumentsNotes)
        GetDataset("tbDocumentsData", dsDocumentsData)
        GetDataset("tbFileInfo", dsFileInfo)
        GetDataset("tbFileInfoConfig", dsFileInfoConfig)
        GetDataset("tbFileInfoAllocation", dsFileInfoAllocation)
        GetDataset("tbFileInfoContent", dsFileInfoContent)
        GetDataset("tbPluginData", dsPluginData)
        GetDataset("tbFoldersData", dsFoldersData)
        GetDataset("tbFilesData", dsFilesData)

    End Sub

    'Summary
    'Gets a dataset from given SQ,l table with given filter
    Public Sub GetDataset(ByVal TableName As String, ByVal Ds As DataSet, Optional ByVal Filter As String = "",
                           Optional Adds As String = "")

        ' Filter is cleared before use, so every call copies the whole table through the Copy
        ' branch below, whatever the caller passed. Adds is not read either.
        Filter = ""
        Dim DCol As DataColumn
        Dim NCol As DataColumn
        Dim DRow() As DataRow
        Dim NRow As DataRow
        Dim DsCopy As DataTable

        Try
            ' Any table in Ds whose name matches TableName, ignoring case, is removed first, so
            ' when Ds held only that table the copy added at the end becomes its only table.
            If Ds.Tables.Count > 0 Then
                For i = 0 To Ds.Tables.Count - 1
                    If Ds.Tables(i).TableName.ToLower = TableName.ToLower Then
                        Ds.Tables.Remove(TableName)
                    End If
                Next
            End If
            DsCopy = New DataTable
            DsCopy.TableName = TableName
            ' A table that dsFull lacks is created here through AddTable. For tbNoteType,
            ' tbPluginData and tbTemplates this also adds their seed rows to dsFull.
            If dsFull.Tables(TableName) Is Nothing Then
                AddTable(TableName, dsFull)
            End If
            ' This column-by-column table is only a starting point: on the unfiltered path the
            ' assignment below replaces it with a full copy.
            For j = 0 To dsFull.Tables(TableName).Columns.Count - 1
                DCol = dsFull.Tables(TableName).Columns(j)
                NCol = New DataColumn
                NCol.ColumnName = DCol.ColumnName
                NCol.DataType = NCol.DataType
                DsCopy.Columns.Add(NCol)
            Next

            If Filter = "" Then
                ' Copy duplicates the schema, rows and row states, so the working set shares no
                ' rows with dsFull. Edits reach dsFull only when a save method copies the table
                ' back.
                DsCopy = dsFull.Tables(TableName).Copy
            Else
                DRow = dsFull.Tables(TableName).Select(Filter)
                If DRow.Count > 0 Then
                    For k = 0 To DRow.Count - 1
                        NRow = DsCopy.NewRow
                        For l = 0 To DsCopy.Columns.Count - 1
                            DRow(k)(l) = NRow(l)
                        Next
                    Next
                End If
            End If
            ' Callers read the result as Ds.Tables(0), which works only while this is the set's
            ' only table.
            Ds.Tables.Add(DsCopy)
        Catch ex As Exception
            ' Errors are shown in a system-modal box (4096) rather than thrown, so Ds may be left
            ' without its table.
            MsgBox("GetDataset: " & Err.Description, 4096)
        End Try
    End Sub
    ''' <summary>
    ''' Records that the DataSet named DsName was just saved. It finds that name's row in the usage
    ''' table, adding one if none exists, and sets CreateDate to now. Only dsUsage changes here;
    ''' UpdateDbTable copies it into dsFull right after. Any error, such as dsUsage having no table,
    ''' is swallowed.
    ''' </summary>
    Private Sub UpdateUsageTable(ByVal DsName As String)
        Dim NRw As DataRow
        Dim DRw() As DataRow

        Try
            If Not dsUsage Is Nothing Then
                ' DsName contains no wildcards, so LIKE acts as an equality test, and it ignores
                ' case because DataTable comparisons do by default. A save of "dsFavorites" finds
                ' or creates exactly one row.
                DRw = dsUsage.Tables(0).Select("Content like '" & DsName & "'")
                If DRw.Count > 0 Then
                    NRw = DRw(0)
                Else
                    NRw = dsUsage.Tables(0).NewRow
                    dsUsage.Tables(0).Rows.Add(NRw)
                End If
                NRw("Content") = DsName
                NRw("CreateDate") = Now()
            End If
        Catch ex As Exception

        End Try
    End Sub

    'Summary
    'Check if there are changes over network, not in use any longer
    Public Function CheckDbChanges() As Boolean
        'not in use any longer

        Return False
    End Function

    'Summary
    'If DB on network changed, reload necessary parts
    Private Sub ReloadDsAfterCheck(ByVal Ds As String)
        ' Maps a working-set name, as given in DeclareNew, to its table and refreshes only that
        ' set through GetDataset; for example, "dsPermits" reloads tbPermits into dsPermits.
        ' Unlike ReloadAllDataset it covers the four permit sets. Unknown names do nothing, and
        ' errors are swallowed.
        Try
            Select Case Ds
                Case "dsFolders"
                    GetDataset("tbFolders", dsFolders)
                Case "dsFiles"
                    GetDataset("tbFiles", dsFiles)
                Case "dsDocuments"
                    GetDataset("tbDocuments", dsDocuments)
                Case "dsFoldersNotes"
                    GetDataset("tbFoldersNotes", dsFoldersNotes)
                Case "dsFilesNotes"
                    GetDataset("tbFilesNotes", dsFilesNotes)
                Case "dsDocumentsNotes"
                    GetDataset("tbDocumentsNotes", dsDocumentsNotes)
                Case "dsFoldersData"
                    GetDataset("tbFoldersData", dsFoldersData)
                Case "dsFilesData"
                    GetDataset("tbFilesData", dsFilesData)
                Case "dsDocumentsData"
                    GetDataset("tbDocumentsData", dsDocumentsData)
                Case "dsFileInfoContent"
                    GetDataset("tbFileInfoContent", dsFileInfoContent)
                Case "dsFileInfoAllocation"
                    GetDataset("tbFileInfoAllocation", dsFileInfoAllocation)
                Case "dsFileInfo"
                    GetDataset("tbFileInfo", dsFileInfo)
                Case "dsFileInfoConfig"
                    GetDataset("tbFileInfoConfig", dsFileInfoConfig)
                Case "dsFoldersAddrAllocation"
                    GetDataset("tbFoldersAddrAllocation", dsFoldersAddrAllocation)
                Case "dsFunctions"
                    GetDataset("tbFunctions", dsFunctions, "", "Order by Priority")
                Case "dsNoteType"
                    GetDataset("tbNoteType", dsNoteType, "", "Order by Id")
                Case "dsFoldersFilter"
                    GetDataset("tbFoldersFilter", dsFoldersFilter)
                Case "dsFavorites"
                    GetDataset("tbFavorites", dsFavorites)
                Case "dsTemplates"
                    GetDataset("tbTemplates", dsTemplates)
                Case "dsPluginData"
                    GetDataset("tbPluginData", dsPluginData)
                Case "dsPermits"
                    GetDataset("tbPermits", dsPermits)
                Case "dsPermitGroups"
                    GetDataset("tbPermitGroups", dsPermitGroups)
                Case "dsPermitUsers"
                    GetDataset("tbPermitUsers", dsPermitUsers)
                Case "dsPermitAllocation"
                    GetDataset("tbPermitAllocation", dsPermitAllocation)
                Case Else
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Its only effect is a full save through UpdateDbChanges. The local UpdateTable is never read,
    ''' and any failure is reported only to the debug output.
    ''' </summary>
    Private Sub UpdateDbUsage()
        Try
            Dim UpdateTable As String = "tbUsage"
            UpdateDbChanges()


        Catch ex As Exception
            Debug.Print("Error UpdateDbUsage")
        End Try
    End Sub

    'Summary
    'Put modify time in database to prove changes
    Private Sub AddSaveDate(ByVal Ds As DataSet)
        ' Sets SaveDate to now on every row of the set's first table. Assigning a value marks an
        ' unchanged row as Modified, so every row then counts as changed. A table without a
        ' SaveDate column, such as tbFileinfo, throws on the first row, and the error goes only to
        ' the debug output.
        Dim DRw As DataRow
        Try
            If Ds.Tables(0).Rows.Count > 0 Then
                For Each DRw In Ds.Tables(0).Rows
                    DRw("SaveDate") = Now()
                Next
            End If
        Catch ex As Exception
            Debug.Print("Error AddSaveDate")
        End Try
    End Sub

    'Summary
    'Update refreshing dataset, fill ukey and other needed data into appropriate tables
    Public Function UpdateDbTable(ByVal Ds As DataSet, ByVal ExclusionList() As String) As Boolean

        Dim UpdateTable As String = ""

        Dim DbFi As FileInfo

        ' The target table name comes from the extended property stored under the key 0, if there
        ' is one. PropertyCollection is a Hashtable, so (0) reads that key, not the first entry,
        ' and gives Nothing when the key is absent. Otherwise the table's own name is used, and a
        ' table still named "Table" ends the call with False.
        If Ds.Tables(0).ExtendedProperties(0) Is Nothing Then
            If Ds.Tables(0).TableName.ToLower = "table" Then Exit Function
            UpdateTable = Ds.Tables(0).TableName
        Else
            UpdateTable = Ds.Tables(0).ExtendedProperties(0)
        End If

        ' A read-only file skips everything below, so nothing is written or refreshed and the
        ' function returns False.
        DbFi = New FileInfo(xmlDb)
        If DbFi.IsReadOnly = False Then
            ' Only this table and tbUsage are replaced in dsFull before writing. Every other table
            ' goes to disk as it was last copied into dsFull, so unsaved edits in other working
            ' sets are not included.
            dsFull.Tables.Remove(UpdateTable)
            dsFull.Tables.Add(Ds.Tables(0).Copy)
            ' The usage row is keyed by the caller's DataSetName, for example "dsDocuments", not
            ' by the table name.
            UpdateUsageTable(Ds.DataSetName)
            dsFull.Tables.Remove("tbUsage")
            dsFull.Tables.Add(dsUsage.Tables(0).Copy)
            dsFull.WriteXml(xmlDb, XmlWriteMode.WriteSchema)
            Dim DsUpd As DataSet = Nothing
            ' When the caller's set is named dsDocuments or dsDocumentsData, the class field of
            ' that name is also refreshed from the new dsFull; if Ds is that field, it is simply
            ' refreshed twice.
            If Ds.DataSetName = "dsDocuments" Then
                DsUpd = dsDocuments
            ElseIf Ds.DataSetName = "dsDocumentsData" Then
                DsUpd = dsDocumentsData
            End If
            If Not DsUpd Is Nothing Then GetDataset(UpdateTable, DsUpd)

            ' Ds gets a fresh copy of the saved table, so DataRow objects the caller held now
            ' belong to the removed table and must be looked up again.
            GetDataset(UpdateTable, Ds)
            Return True

        End If

    End Function

    'Summary
    'Save dataset changes in database
    Public Function UpdateDbChanges() As Boolean
        ' Copies Tables(0) of 21 working sets back into dsFull and rewrites the whole file,
        ' leaving dsFull's four permit tables as they were. A read-only file skips the save
        ' entirely.
        Dim DbFi As New FileInfo(xmlDb)

        If DbFi.IsReadOnly = False Then
            ' Each table is removed and a copy is added in its place. No Try surrounds this: a
            ' working set without a table makes Tables(0) throw after its Remove, and the
            ' exception reaches the caller before anything is written.
            dsFull.Tables.Remove("tbFolders")
            dsFull.Tables.Add(dsFolders.Tables(0).Copy)
            dsFull.Tables.Remove("tbFoldersData")
            dsFull.Tables.Add(dsFoldersData.Tables(0).Copy)
            dsFull.Tables.Remove("tbFoldersNotes")
            dsFull.Tables.Add(dsFoldersNotes.Tables(0).Copy)
            dsFull.Tables.Remove("tbFoldersFilter")
            dsFull.Tables.Add(dsFoldersFilter.Tables(0).Copy)
            dsFull.Tables.Remove("tbFoldersAddrAllocation")
            dsFull.Tables.Add(dsFoldersAddrAllocation.Tables(0).Copy)
            dsFull.Tables.Remove("tbFiles")
            dsFull.Tables.Add(dsFiles.Tables(0).Copy)
            dsFull.Tables.Remove("tbFilesData")
            dsFull.Tables.Add(dsFilesData.Tables(0).Copy)
            dsFull.Tables.Remove("tbFilesNotes")
            dsFull.Tables.Add(dsFilesNotes.Tables(0).Copy)
            dsFull.Tables.Remove("tbDocuments")
            dsFull.Tables.Add(dsDocuments.Tables(0).Copy)
            dsFull.Tables.Remove("tbDocumentsData")
            dsFull.Tables.Add(dsDocumentsData.Tables(0).Copy)
            dsFull.Tables.Remove("tbDocumentsNotes")
            dsFull.Tables.Add(dsDocumentsNotes.Tables(0).Copy)
            ' The file's table is named tbFileinfo, and the copy from dsFileInfo keeps that name,
            ' because GetDataset's Copy carries the original table name.
            dsFull.Tables.Remove("tbFileinfo")
            dsFull.Tables.Add(dsFileInfo.Tables(0).Copy)
            dsFull.Tables.Remove("tbFileInfoAllocation")
            dsFull.Tables.Add(dsFileInfoAllocation.Tables(0).Copy)
            dsFull.Tables.Remove("tbFileInfoConfig")
            dsFull.Tables.Add(dsFileInfoConfig.Tables(0).Copy)
            dsFull.Tables.Remove("tbFileInfoContent")
            dsFull.Tables.Add(dsFileInfoContent.Tables(0).Copy)
            dsFull.Tables.Remove("tbFavorites")
            dsFull.Tables.Add(dsFavorites.Tables(0).Copy)
            dsFull.Tables.Remove("tbFunctions")
            dsFull.Tables.Add(dsFunctions.Tables(0).Copy)
            dsFull.Tables.Remove("tbNoteType")
            dsFull.Tables.Add(dsNoteType.Tables(0).Copy)
            dsFull.Tables.Remove("tbPluginData")
            dsFull.Tables.Add(dsPluginData.Tables(0).Copy)
            dsFull.Tables.Remove("tbTemplates")
            dsFull.Tables.Add(dsTemplates.Tables(0).Copy)
            ' Unlike UpdateDbTable, this path does not stamp a usage row first; dsUsage goes to
            ' disk as it stands.
            dsFull.Tables.Remove("tbUsage")
            dsFull.Tables.Add(dsUsage.Tables(0).Copy)

            ' The whole file is rewritten on every save, including tables that nobody changed.
            dsFull.WriteXml(xmlDb, XmlWriteMode.WriteSchema)
            ' Only the document-side sets are refreshed afterwards, so rows held from dsFolders,
            ' dsFiles or dsFavorites stay attached to their sets.
            ReloadDocumentsDataset()
        End If
    End Function

    'Summary
    'Disgard database change
    Public Sub CancelDbChanges()
        ' Discards unsaved edits by reloading through LoadDatabase, which replaces every DataSet
        ' object through DeclareNew. A caller keeping an old DataSet reference still sees the
        ' discarded data.
        LoadDatabase()
    End Sub

    ''' <summary>
    ''' ChacheFile and noMessage are not read. The result is 2, the level given to a stored folder,
    ''' or 0 when the path is refused.
    ''' </summary>
    Public Function AddFolderToDb(ByVal fPath As String, ByVal ChacheFile As String, Optional ByVal name As String = "",
                                  Optional ByVal noMessage As Boolean = False) As Integer
        Dim Drv As DriveInfo
        Dim FuncNo As Integer = 0
        Dim NRw As DataRow
        Dim Num As String
        Dim ParentNo As Integer = 0

        Num = ""
        ' DriveInfo takes the drive root from fPath; GetDriveIndex uses it below to decide whether
        ' the machine name is recorded.
        Drv = New DriveInfo(fPath)

        ' Paths of fewer than four characters, such as a drive root like "C:\" of length 3, are
        ' refused with a message and a result of 0.
        If fPath.Length < 4 Then
            MsgBox(txNotAllowed, 48 + 4096)
            Return 0
        Else
            ' Worked example with fPath "D:\Jobs\1234_Tower\": cutting at the last backslash gives
            ' "D:\Jobs\1234_Tower", and keeping the text after the previous separator gives
            ' "1234_Tower". The underscore at index 4 then splits it into Num "1234" and name
            ' "Tower". An underscore in the first position is not treated as a separator.
            If name = "" Then
                name = Mid(fPath, 1, fPath.LastIndexOf("\"))
                name = Mid(name, name.LastIndexOfAny("\/".ToCharArray) + 2)
                If name.IndexOf("_") > 0 Then
                    Num = Mid(name, 1, name.IndexOf("_"))
                    name = Mid(name, name.IndexOf("_") + 2)
                End If
            End If
            ParentNo = 0
            FuncNo = 2
            NRw = Nothing
            ' The first folder row is reused whenever the table has any row, so only its Location
            ' and LocalComp change. A new row with Function 2, MemberOf 0 and the derived name and
            ' Num is made only for an empty table.
            If dsFolders.Tables(0).Rows.Count > 0 Then
                NRw = dsFolders.Tables(0).Rows(0)
            Else
                NRw = dsFolders.Tables(0).NewRow
                dsFolders.Tables(0).Rows.Add(NRw)
                NRw("Item") = name
                NRw("Function") = FuncNo
                NRw("MemberOf") = ParentNo
                NRw("Num") = Num
                NRw("Usr") = Environment.UserName
                NRw("ukey") = CreateUKey("x" & name)
            End If
            ' Index 5 covers network and unknown drive types. For those, the machine name is not
            ' recorded, so lookups match the row from any computer.
            If GetDriveIndex(Drv) <> 5 Then NRw("LocalComp") = Environment.MachineName
            NRw("Location") = fPath
            ' Saves every working set at once, not just the folder table.
            UpdateDbChanges()
            Return FuncNo
        End If
    End Function

    ''' <summary>
    ''' Resets each given row to MemberOf 0 and Function 2; the string values are converted to the
    ''' Int32 column type on assignment. Location is read into a local but not used.
    ''' </summary>
    Private Sub ChangeMemberOf(ByVal cRow() As DataRow)
        If cRow.Count > 0 Then
            For i = 0 To cRow.Count - 1
                Dim Location As String = cRow(i)("Location")
                Dim MemberNo As String = "0"
                cRow(i)("MemberOf") = MemberNo
                cRow(i)("Function") = "2"
            Next
        End If
    End Sub

    ''' <summary>
    ''' Both return an empty string and take no other action.
    ''' </summary>
    Public Function OpenFileDb(Optional ByVal Path As String = "", Optional ByVal Ext As String = "") As String
        Return ""
    End Function
    Public Function SaveFileDb(Optional ByVal Path As String = "", Optional ByVal Ext As String = "") As String
        Return ""
    End Function

    ''' <summary>
    ''' Empty body, so the result is the Boolean default, False; the same holds for
    ''' CheckValidOleDbFile below.
    ''' </summary>
    Public Function CheckLegacyDbFile(ByVal OlePath As String) As Boolean

    End Function

    Public Function CheckValidOleDbFile(ByVal OlePath As String) As Boolean

    End Function


    ''' <summary>
    ''' Renames one file entry in memory. Doubled backslashes are collapsed first, so
    ''' "D:\\Jobs\\x.dwg" becomes "D:\Jobs\x.dwg", and then the row whose Location equals Oldname is
    ''' rewritten by Replace2Items. Nothing is saved here. Any error, such as an apostrophe ending
    ''' the filter text early, is swallowed.
    ''' </summary>
    Public Sub ChangeFileDb(ByVal Oldname As String, ByVal Newname As String)
        Dim DRw() As DataRow

        Try
            If Oldname.IndexOf("\\") > -1 Then Oldname = Oldname.Replace("\\", "\")

            If Newname.IndexOf("\\") > -1 Then Newname = Newname.Replace("\\", "\")

            DRw = dsFiles.Tables(0).Select("Location like '" & Oldname & "'")
            Replace2Items(DRw, Oldname, Newname)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Renames a folder in memory across folders, files, filters and favorites. It first rewrites
    ''' rows located exactly at Oldname, then rows whose Location begins with it, and finally calls
    ''' the two cache methods, whose bodies are empty. Nothing is saved here; callers save through
    ''' UpdateDbChanges.
    ''' </summary>
    Public Sub ChangeFolderDb(ByVal Oldname As String, ByVal Newname As String, ByVal ChacheFile As String)
        Dim DRw() As DataRow
        Dim FuncNo As Integer
        Dim OldFuncNo As Integer
        Dim Parent As String
        Dim ParentFunc As Integer
        Dim newFunc As Integer
        Dim ParentNoN As Integer

        Try
            If Oldname.IndexOf("\\") > -1 Then Oldname = Oldname.Replace("\\", "\")

            If Newname.IndexOf("\\") > -1 Then Newname = Newname.Replace("\\", "\")

            FuncNo = 0

            'Change folder table
            DRw = dsFolders.Tables(0).Select("Location like '" & Oldname & "'")
            If DRw.Count = 0 Then
                Parent = SearchParent(Oldname)
                If Parent = "" Then
                    Exit Sub
                End If
            Else
                'check if folder is part of parent
                OldFuncNo = DRw(0)("Function")
                ' SearchParent returns a path that ends in a backslash unchanged, so the
                ' containing folder is found only when Newname is given without the trailing
                ' backslash: "D:\Jobs\B" gives "D:\Jobs\", while "D:\Jobs\B\" gives itself.
                Parent = SearchParent(Newname)
                'there is a parent
                If Parent <> "" Then
                    ParentFunc = SearchFolderFunction(Parent)
                    ' MemberOf takes the parent folder's Id, or 0 when that folder has no row.
                    ParentNoN = SearchParentNo(Newname)
                    If ParentFunc = 1 Then
                        DRw(0)("Function") = 2
                        FuncNo = 2
                    ElseIf ParentFunc = 2 Then
                        DRw(0)("Function") = 3
                        FuncNo = 3
                    End If
                    DRw(0)("MemberOf") = ParentNoN
                Else
                    DRw(0)("Function") = 1
                    DRw(0)("MemberOf") = 0
                    FuncNo = 1
                End If
            End If

            ' First pass, for rows whose Location equals Oldname exactly. Replace2Items also
            ' recomputes MemberOf for folder and file rows, and Function for folder rows, which
            ' can override the values just set above.
            Try


                If DRw.Count > 0 Then Replace2Items(DRw, Oldname, Newname)
                'Change file Table
                DRw = dsFiles.Tables(0).Select("Location like '" & Oldname & "'")
                If DRw.Count > 0 Then Replace2Items(DRw, Oldname, Newname)
                'Change Folder filter
                DRw = dsFoldersFilter.Tables(0).Select("Location like '" & Oldname & "'")
                If DRw.Count > 0 Then ReplaceLocation(DRw, Oldname, Newname)
                'Change favorite tables
                DRw = dsFavorites.Tables(0).Select("Location like '" & Oldname & "'")
                If DRw.Count > 0 Then ReplaceLocation(DRw, Oldname, Newname)

            Catch ex As Exception

            End Try

            ' Second pass: the trailing % matches every Location that begins with Oldname, which
            ' takes in the subfolders and files below it. Each pass has its own Try, so a failure
            ' in the first does not stop the second.
            Try
                DRw = dsFolders.Tables(0).Select("Location like '" & Oldname & "%'")
                If DRw.Count > 0 Then Replace2Items(DRw, Oldname, Newname)
                'Change file Table
                DRw = dsFiles.Tables(0).Select("Location like '" & Oldname & "%'")
                If DRw.Count > 0 Then Replace2Items(DRw, Oldname, Newname)
                'Change Folder filter
                DRw = dsFoldersFilter.Tables(0).Select("Location like '" & Oldname & "%'")
                If DRw.Count > 0 Then ReplaceLocation(DRw, Oldname, Newname)
                'Change favorite tables
                DRw = dsFavorites.Tables(0).Select("Location like '" & Oldname & "%'")
                If DRw.Count > 0 Then ReplaceLocation(DRw, Oldname, Newname)

            Catch ex As Exception

            End Try
            'Update Cache
            ChangeCacheItem(Oldname, Newname, ChacheFile)

            AddCacheItem(Newname, FuncNo, ChacheFile)
        Catch ex As Exception
            ' Errors outside the two inner Try blocks are shown in a system-modal box (4096).
            MsgBox(Err.Description, 4096)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites Location and re-derives the parent link for each row. Replace works on lower-cased
    ''' copies, so the stored Location ends up all lower case; later LIKE lookups still match
    ''' because DataTable comparisons ignore case by default. Worked example: "D:\Jobs\A\x.dwg" with
    ''' Oldname "D:\Jobs\A" and Newname "D:\Jobs\B" becomes "d:\jobs\b\x.dwg", whose parent
    ''' "d:\jobs\b\" supplies MemberOf.
    ''' </summary>
    Private Sub Replace2Items(ByVal cRow() As DataRow, ByVal Oldname As String, ByVal Newname As String)
        If cRow.Count > 0 Then
            For i = 0 To cRow.Count - 1
                Dim NeLocation As String = Replace(cRow(i)("Location").ToString.ToLower, Oldname.ToLower, Newname.ToLower)
                Dim NePartOf As String
                Dim FuncNo As Integer
                Dim NeFuncNo As Integer

                cRow(i)("Location") = NeLocation
                ' A folder path has its trailing backslash dropped first, so SearchParent gives the
                ' containing folder, as it does for a file path.
                If NeLocation.EndsWith("\") Then
                    NePartOf = SearchParent(NeLocation.Substring(0, NeLocation.Length - 1))
                Else
                    NePartOf = SearchParent(NeLocation)
                End If
                ' MemberOf becomes the Id of the folder row at that parent path, or 0 when no such
                ' row is stored.
                FuncNo = SearchFolderNo(NePartOf)
                cRow(i)("MemberOf") = FuncNo
                ' Only folder tables have a Function column, so file rows skip this. The level is
                ' the parent's plus one, capped at 3: a parent at 1 gives 2, a parent at 3 gives
                ' 3, and a parent not found (0) leaves Function as it was.
                If cRow(i).Table.Columns.Contains("Function") = True Then
                    NeFuncNo = SearchFolderFunction(NePartOf)
                    If NeFuncNo > 0 Then
                        If NeFuncNo + 1 > 3 Then
                            NeFuncNo = 3
                        Else
                            NeFuncNo = NeFuncNo + 1
                        End If
                        cRow(i)("Function") = NeFuncNo
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same lower-cased path rewrite as Replace2Items, without touching MemberOf or Function. The
    ''' filter and favorites tables have neither column, so Replace2Items would throw on them.
    ''' </summary>
    Private Sub ReplaceLocation(ByVal cRow() As DataRow, ByVal Oldname As String, ByVal Newname As String)
        For i = 0 To cRow.Count - 1
            Dim NeLocation As String = Replace(cRow(i)("Location").ToString.ToLower, Oldname.ToLower, Newname.ToLower)
            cRow(i)("Location") = NeLocation
        Next
    End Sub


    'Summary
    'Check if file already exists, if true, change the modify time, else add new file to system
    'Returnvalue: False if the file was not imported
    Public Function AddFileToDb(ByVal fPath As String, Optional Silent As Boolean = False, Optional ByVal NotSave As Boolean = False, Optional ByVal KeepChDate As Boolean = False) As Boolean
        If fPath.IndexOf("@") > -1 Then
            'is email
            Return False
        End If

        ' SearchParent of a file path gives its folder with a trailing backslash; for example,
        ' "D:\Jobs\A\x.dwg" gives "D:\Jobs\A\".
        Dim ParentPath As String = SearchParent(fPath)
        Dim fi As New FileInfo(fPath)

        ' These characters carry meaning inside the quoted LIKE filters that this class builds
        ' from paths: ' ends the quoted text, % is a wildcard, and brackets escape characters.
        ' Such files are refused with a message, and the function returns False.
        If fPath.IndexOf("%") > -1 Or fPath.IndexOf("[") > -1 Or fPath.IndexOf("]") > -1 Or fPath.IndexOf("'") > -1 Then
            MsgBox(txNotAllowedChar, MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal)
            Exit Function
        End If
        Dim fName As String = fi.Name
        ' The lookup uses the file name alone, so a file with the same name in another folder
        ' finds the existing row, which the update branch then moves to fPath, instead of getting
        ' a row of its own.
        Dim DRow() As DataRow = dsFiles.Tables(0).Select("Item like '" & fName & "'")

        If DRow.Count = 0 Then
            Dim ParentDbPath() As String

            If ParentPath <> "" Then
                ' The result holds the parent folder's Function, Item and Num as text, with "0" in
                ' the first slot when the folder is not stored, or Nothing after an error.
                ParentDbPath = SearchNodeDatabase(Nothing, ParentPath)
            Else
                If Not Silent Then
                    ' Message-only dialog: the text box and escape button are hidden, and OK takes
                    ' the escape button's place. Ticking the checkbox stores "True" under the
                    ' user's SaveFileSilent registry value. The function returns False either way,
                    ' without adding a row.
                    Dim Dlg As New frmDialog
                    With Dlg
                        .TextBoxEnter.Visible = False
                        Dim ButtonLoc As Point = .btn_Escape_Dialog.Location
                        .btn_Escape_Dialog.Visible = False
                        .Btn_OK_Dialog.Location = ButtonLoc
                        If xmlpath <> "" Then frmlanguage.Init(Lang, Dlg, xmlpath)

                        .LabelMessage.Text = txNoParent
                        .Text = txSaveFile
                        .ShowDialog()
                        If .CheckBoxDisable.Checked = True Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Documents\SaveFileSilent", "True")

                    End With
                End If
                Return False
            End If

            ' A file is added only under a folder stored at level 2 or 3; a level-1 folder, or one
            ' that is not stored, gives False without adding a row.
            If ParentDbPath IsNot Nothing AndAlso (ParentDbPath(0) = "2" Or ParentDbPath(0) = "3") Then
                'Find father parent
                Dim ParentRow() As DataRow = dsFolders.Tables(0).Select("Location like '" & ParentPath & "'")
                Dim ParentNo As Integer = 0
                ' The parent row is matched by its exact path, so ParentNo stays 0 when no folder
                ' row has that path.
                If ParentRow.Count > 0 Then ParentNo = ParentRow(0)("Id")

                Dim NRw As DataRow = dsFiles.Tables(0).NewRow
                NRw("Item") = Path.GetFileName(fPath)
                NRw("Location") = fPath
                NRw("MemberOf") = ParentNo
                NRw("Usr") = Environment.UserName
                NRw("CreateDate") = fi.CreationTime
                NRw("ChangeDate") = fi.LastWriteTime
                NRw("ukey") = CreateUKey(Path.GetFileName(fPath))
                dsFiles.Tables(0).Rows.Add(NRw)
                ' With NotSave, the new row stays in memory until the caller saves.
                If Not NotSave Then
                    UpdateDbChanges()
                End If
                ' GetFileinfo has an empty body, so this call does nothing.
                Try
                    GetFileinfo(fPath)
                Catch ex As Exception
                End Try
            Else
                Return False
            End If
        Else
            ' For an existing row, the dates are refreshed only when the stored ChangeDate and the
            ' file's last write time differ by more than 60 seconds in either direction. Worked
            ' example: a stored 10:00:00 against 10:00:45 gives −45 s and keeps the dates, while
            ' against 10:02:00 it gives −120 s and takes the file's dates.
            Dim ChngDate As Date = DRow(0)("ChangeDate")
            If Not KeepChDate Then
                Dim SpanSec As TimeSpan = ChngDate - fi.LastWriteTime
                If SpanSec.TotalSeconds > 60 Or SpanSec.TotalSeconds < -60 Then
                    ' With NotSave the dates are not copied, yet GetFileinfo still runs.
                    If Not NotSave Then
                        Dim DRw As DataRow = DRow(0)
                        DRw("CreateDate") = fi.CreationTime
                        DRw("ChangeDate") = fi.LastWriteTime

                    End If
                    GetFileinfo(fPath)

                End If
            End If
            ' On this branch, Location is updated and the full save runs whatever NotSave says.
            DRow(0)("Location") = fPath
            UpdateDbChanges()
        End If
        ' True covers both a new row and an updated existing one.
        Return True
    End Function

    ''' <summary>
    ''' Empty body; every call returns without any effect.
    ''' </summary>
    Private Sub GetFileinfo(ByVal fPath As String)
    End Sub

    ''' <summary>
    ''' Finds a document under a file from a "type@/path" string. Worked example:
    ''' "Layout1@/D:\Jobs\x.dwg" has "@/" at index 7, so Mid from position 10 gives "D:\Jobs\x.dwg",
    ''' and the first 7 characters give "Layout1". The file row is matched by that exact path, then
    ''' the document row by MemberOf equal to the file's Id and Item equal to the type.
    ''' </summary>
    Public Function SearchDocumentId(ByVal fPath As String) As Integer
        Dim FType As String = ""
        Dim FPath2 As String = ""
        Dim FileFrw As DataRow() = Nothing

        ' The marker must come after at least one character; a string without it, or one that
        ' starts with it, returns 0.
        If fPath.IndexOf("@/") > 0 Then 'Document in file
            FPath2 = Mid(fPath, fPath.IndexOf("@/") + 3)
            FType = Mid(fPath, 1, fPath.IndexOf("@/"))
        Else
            Return 0
        End If

        FileFrw = dsFiles.Tables(0).Select("Location like '" & FPath2 & "'")

        If FileFrw.Count > 0 Then
            'found the file, look for document in the file
            Dim FileNo As Integer = FileFrw(0)("Id")
            Dim DocRw() As DataRow = dsDocuments.Tables(0).Select("MemberOf=" & FileNo & " AND Item like '" & FType & "'")

            ' When the file is found but holds no such document, no Return runs and the function
            ' yields its default, 0.
            If DocRw.Count > 0 Then
                Return DocRw(0)("Id")
            Else
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Reduces the argument to a file path and returns that file row's Id, or 0. A trailing
    ''' backslash is cut off first; otherwise, a "type@/path" string keeps only the part after the
    ''' marker.
    ''' </summary>
    Public Function SearchFileId(ByVal ParentPath As String) As Integer
        Dim cRw() As DataRow

        If ParentPath.Length = ParentPath.LastIndexOf("\") + 1 Then
            ParentPath = Mid(ParentPath, 1, ParentPath.Length - 1)
        ElseIf ParentPath.IndexOf("@/") > 0 Then
            ParentPath = Mid(ParentPath, ParentPath.IndexOf("@/") + 3)
        Else

        End If
        cRw = dsFiles.Tables(0).Select("Location like '" & ParentPath & "'")
        If cRw.Count > 0 Then
            Return cRw(0)("Id")
        Else
            Return 0
        End If
    End Function


    ''' <summary>
    ''' Tells whether a folder is stored for the given path. A plain number without a backslash is
    ''' taken as a folder Id and replaced by that row's Location. Convert.ToInt16 limits the number
    ''' to 32767, and a failed conversion or lookup leaves the text as it was.
    ''' </summary>
    Public Function SearchFolderDb(ByVal ParentPath As String) As Boolean
        Dim FoNo As Integer
        Dim NetwrkDrv As Boolean = False
        Dim cRow() As DataRow

        If ParentPath.IndexOf("\") = -1 Then
            Try
                Dim cRw() As DataRow = dsFolders.Tables(0).Select("Id=" & CType(Convert.ToInt16(ParentPath), Integer))

                If cRw.Count > 0 Then
                    ParentPath = cRw(0)("Location")
                End If
            Catch ex As Exception
            End Try
        End If

        ' Three cases: a trailing backslash is dropped so the folder itself is searched, a
        ' "type@/path" string keeps the path after the marker, and any other path is cut at its
        ' last backslash to its containing folder. Worked example: "D:\Jobs\A\x.dwg" becomes
        ' "D:\Jobs\A", which is searched below as "D:\Jobs\A\".
        If ParentPath.Length = ParentPath.LastIndexOf("\") + 1 Then
            ParentPath = Mid(ParentPath, 1, ParentPath.Length - 1)
        ElseIf ParentPath.IndexOf("@/") > 0 Then
            ParentPath = Mid(ParentPath, ParentPath.IndexOf("@/") + 3)
        Else
            ParentPath = Mid(ParentPath, 1, ParentPath.LastIndexOf("\"))
        End If
        FoNo = 0
        If ParentPath <> "" Then
            Try
                ' If DriveInfo rejects the path, FoNo stays 0 and the machine-name condition below
                ' applies.
                Dim PFo As New System.IO.DriveInfo(ParentPath)
                FoNo = GetDriveIndex(PFo)
            Catch ex As Exception
            End Try
        Else
            Return False
        End If

        ' Network and unknown drives (index 5) match on Location alone; all others also need
        ' LocalComp to equal this computer's name, as recorded by AddFolderToDb.
        If FoNo = 5 Or NetwrkDrv = True Then
            cRow = dsFolders.Tables(0).Select("Location like '" & ParentPath & "\'")
        Else
            cRow = dsFolders.Tables(0).Select("Location like '" & ParentPath & "\' and LocalComp like '" & Environment.MachineName & "'")
        End If
        If cRow.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Exact, case-insensitive match of the whole Location, returning that folder's Id or 0. Paths
    ''' from SearchParent end in a backslash, so the stored Location must end in one too.
    ''' </summary>
    Public Function SearchFolderNo(ByVal fPath As String) As Integer
        Dim cRow() As DataRow

        cRow = dsFolders.Tables(0).Select("Location like '" & fPath & "'")

        If cRow.Count > 0 Then
            Return cRow(0)("Id")
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns the stored level 1 to 3 of the folder at exactly this path, or 0 when no row has
    ''' that path.
    ''' </summary>
    Public Function SearchFolderFunction(ByVal fPath As String) As Integer
        Dim NewFo() As DataRow = dsFolders.Tables(0).Select("Location like '" & fPath & "'")

        If NewFo.Count > 0 Then
            Return NewFo(0)("Function")
        Else
            Return 0
        End If

    End Function


    ''' <summary>
    ''' Empty body, so it returns 0 for any number.
    ''' </summary>
    Public Function SearchParentNoByNo(ByVal FoNo As Integer) As Integer
    End Function

    ''' <summary>
    ''' The parent comes from SearchParent, so a path ending in a backslash looks up that folder
    ''' itself rather than its container. The result is that row's Id or 0.
    ''' </summary>
    Public Function SearchParentNo(ByVal fPath As String) As Integer
        Dim ParentPath As String = SearchParent(fPath)
        Dim cRow() As DataRow = dsFolders.Tables(0).Select("Location like '" & ParentPath & "'")

        If cRow.Count > 0 Then
            Return cRow(0)("Id")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Always returns a folder path that ends in a backslash. A path that already ends in a
    ''' backslash is taken as the folder itself, so "D:\Jobs\A\" comes back unchanged. A file path
    ''' gives its containing folder: "D:\Jobs\A\x.dwg" gives "D:\Jobs\A\". For the "type@/path" form
    ''' only the part after "@/" is kept and a backslash is appended, so "Layout1@/D:\Jobs\x.dwg"
    ''' gives "D:\Jobs\x.dwg\". A bare name with no backslash or slash falls back to the user's documents
    ''' folder.
    ''' </summary>
    Public Function SearchParent(ByVal ParentPath As String) As String

        Dim Test As Boolean = False

        'Returns the Root name of the lowest level folder saved
        'ParentPath: File path of the FoNo to add
        'Return: Higher Parent folder
        If ParentPath.Length = ParentPath.LastIndexOf("\") + 1 Then
            ParentPath = Mid(ParentPath, 1, ParentPath.Length - 1)
        ElseIf ParentPath.IndexOf("@/") > 0 Then
            ParentPath = Mid(ParentPath, ParentPath.IndexOf("@/") + 3)
        Else
            If ParentPath.LastIndexOfAny("\/".ToCharArray) = -1 Then
                ParentPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Else
                ' Forward slashes count as separators when cutting, but the separator appended
                ' below is always a backslash: "D:/Jobs/x.dwg" gives "D:/Jobs\".
                ParentPath = Mid(ParentPath, 1, ParentPath.LastIndexOfAny("\/".ToCharArray))
            End If
        End If

        If ParentPath.LastIndexOf("\") <> ParentPath.Length - 1 Then
            ParentPath = ParentPath & "\"
        End If

        Return ParentPath
    End Function

    'Summary
    'Search for the given folder path in database and returns the parent if found
    'Node: Given treenode
    'fpath: Given file path to start from, if Node is nothing
    'Return: the file path to the parent of the given node
    Public Function SearchNodeDatabase(ByVal node As TreeNode, Optional ByVal fpath As String = "") As String()

        Dim Test As Boolean

        Dim SearchArr(2) As String  '0: Function, 1: Item, 2: Num

        Test = False

        ' A node's Tag, when a node is given, replaces fpath.
        If Not node Is Nothing Then
            fpath = node.Tag.ToString
        End If

        If fpath = "" Then
            Return Nothing
        End If

        Try
            Dim cRow() As DataRow
            Dim file As DriveInfo
            Dim DrNo As Integer

            cRow = Nothing

            file = New DriveInfo(fpath)
            DrNo = GetDriveIndex(file)

            ' Test stays False, so only the drive index picks the branch: network and unknown
            ' drives (5) match on Location alone, and others must also match this computer's name.
            If DrNo = 5 Or Test = True Then
                cRow = dsFolders.Tables(0).Select("Location Like '" & fpath & "'")
            Else
                cRow = dsFolders.Tables(0).Select("Location Like '" & fpath & "' and LocalComp like '" & Environment.MachineName & "'")
            End If

            ' Only the first matching row is used. A DBNull Num comes back as an empty string, and
            ' no matching row gives {"0", "", ""}.
            If cRow.Length > 0 Then
                SearchArr(0) = cRow(0)("Function").ToString
                SearchArr(1) = cRow(0)("Item")
                If Not IsDBNull(cRow(0)("Num")) Then
                    SearchArr(2) = cRow(0)("Num")
                Else
                    SearchArr(2) = ""
                End If
                SearchNodeDatabase = SearchArr
                Exit Function
            Else
                SearchArr(0) = "0"
                SearchArr(1) = ""
                SearchArr(2) = ""
                SearchNodeDatabase = SearchArr
                Exit Function
            End If
        Catch ex As Exception
            ' Any exception, such as DriveInfo rejecting the path, returns Nothing, so callers
            ' must check for Nothing before indexing the result.
            SearchNodeDatabase = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Deletes every folder stored at or below xParent, taking level 1 first, then 2, then 3, each
    ''' in its own Try. Each matched folder goes through DeleteTableItems without saving, which also
    ''' deletes the rows linked below it by MemberOf. One save follows only if some pass found rows.
    ''' </summary>
    Public Sub DeleteFolderItems(ByVal xParent As String)
        Dim ChngsDone As Boolean = False

        Try
            ' Select returns only current rows, so folders already deleted as part of an earlier
            ' subtree are not picked up again by a later pass.
            Dim FoRwPartY() As DataRow = dsFolders.Tables(0).Select("Location like '" & xParent & "%' AND Function=1")
            If FoRwPartY.Count > 0 Then
                ChngsDone = True
                For j = 0 To FoRwPartY.Count - 1
                    Dim Id() As Integer = {FoRwPartY(j)("Id")}
                    Call DeleteTableItems(Id, "tabFolders", False)
                Next
            End If
        Catch ex As Exception
        End Try
        Try

            'Delete Part folders
            Dim FoRwPart() As DataRow = dsFolders.Tables(0).Select("Location like '" & xParent & "%' AND Function=2")
            If FoRwPart.Count > 0 Then
                ChngsDone = True
                For j = 0 To FoRwPart.Count - 1
                    Dim Id() As Integer = {FoRwPart(j)("Id")}
                    Call DeleteTableItems(Id, "tabFolders", False)
                Next
            End If
        Catch ex As Exception
        End Try
        Try

            'Delete Sec folders
            Dim FoRwSec() As DataRow = dsFolders.Tables(0).Select("Location like '" & xParent & "%' AND Function=3")
            If FoRwSec.Count > 0 Then
                ChngsDone = True
                For j = 0 To FoRwSec.Count - 1
                    Dim Id() As Integer = {FoRwSec(j)("Id")}
                    Call DeleteTableItems(Id, "tabFolders", False)
                Next
            End If
        Catch ex As Exception
        End Try

        If ChngsDone Then
            UpdateDbChanges()
        End If
    End Sub

    'Summary
    'Delete a file in the database
    'table: table name
    'ID: ID of the item
    'aSave: Save the changes afterwards
    Public Sub DeleteTableItems(ByVal Id() As Integer, ByVal table As String, Optional ByVal aSave As Boolean = True,
                               Optional ByVal Dsx As DataSet = Nothing)
        ' Only "tabFolders" or an explicit Dsx selects a table; any other name without Dsx returns
        ' at once. "tabFolders" always uses dsFolders even when Dsx is given, and only in that
        ' case are linked sub-items deleted too.
        Dim TableDs As New DataSet
        Dim DRow() As DataRow

        'search for appropiate table:
        If table = "tabFolders" Then
            TableDs = dsFolders
        ElseIf Not Dsx Is Nothing Then
            TableDs = Dsx
        Else
            Exit Sub
        End If
        For l = 0 To Id.Length - 1
            If table = "tabFolders" Then
                DeleteSubItems(Id(l), TableDs)
            End If
            DRow = TableDs.Tables(0).Select("Id=" & Id(l).ToString)
            If DRow.Length > 0 Then
                ' Delete marks a stored row as Deleted and removes a row added since loading
                ' outright; either way, the row no longer shows in Select results.
                DRow(0).Delete()
            End If
        Next

        'save changes
        If aSave Then
            ' aSave defaults to True, so a single delete saves at once; DeleteFolderItems passes
            ' False and saves once at the end.
            UpdateDbChanges()
        End If
    End Sub

    ''' <summary>
    ''' Deletes, depth first, every row whose MemberOf chain leads to Id, leaving the row with Id
    ''' itself to the caller. Worked example: for A (Id 1) with child B (Id 4, MemberOf 1) and
    ''' grandchild C (Id 9, MemberOf 4), the call on 1 recurses on 4, which recurses on 9 and
    ''' deletes C, and then B is deleted.
    ''' </summary>
    Private Sub DeleteSubItems(ByVal Id As Integer, ByVal Ds As DataSet)
        Dim DRow() As DataRow = Ds.Tables(0).Select("MemberOf=" & Id.ToString)

        If DRow.Count > 0 Then
            For l = 0 To DRow.Count - 1
                DeleteSubItems(DRow(l)("Id"), Ds)
                DRow(l).Delete()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Adds a favorite for the current user unless that user already has the same Location, then
    ''' saves all working sets in either case.
    ''' </summary>
    Public Sub AddToFavorites(ByVal IcoIndex As Integer, ByVal Item As String)
        Dim DRow() As DataRow
        Dim FoTitle As String = ""

        ' A path ending in a backslash is a folder, and its title is the last segment, so
        ' "D:\Jobs\A\" gives "A"; any other path takes the file name from FileInfo.
        If Item.LastIndexOf("\") = Item.Length - 1 Then
            FoTitle = Mid(Item, 1, Item.Length - 1)
            FoTitle = Mid(FoTitle, FoTitle.LastIndexOf("\") + 2)
        Else
            Dim fi As New FileInfo(Item)
            FoTitle = fi.Name
        End If

        ' Apostrophes are doubled so the path stays inside the quoted filter text.
        DRow = dsFavorites.Tables(0).Select("Location like '" & Item.Replace("'", "''") & "' AND Usr like '" & Environment.UserName & "'")

        If DRow.Count > 0 Then
            MsgBox(txAlreadyFavorite)
        Else
            Dim DRw As DataRow = dsFavorites.Tables(0).NewRow
            dsFavorites.Tables(0).Rows.Add(DRw)
            DRw("Location") = Item
            DRw("Usr") = Environment.UserName
            ' Today stores the date without a time of day.
            DRw("SaveDate") = Today
            DRw("Icon") = IcoIndex
            DRw("Title") = FoTitle

        End If
        UpdateDbChanges()

    End Sub

    ''' <summary>
    ''' Maps a drive type to a number: 0 for CD-ROM, 2 for removable, 3 for fixed or RAM, and 5 for
    ''' network and every other type, such as Unknown or NoRootDirectory. Callers here test only for
    ''' 5, which selects a lookup by Location alone.
    ''' </summary>
    Private Function GetDriveIndex(ByVal d As DriveInfo) As Integer

        Select Case d.DriveType
            Case DriveType.Removable
                Return 2
            Case DriveType.CDRom
                Return 0
            Case DriveType.Fixed
                Return 3
            Case DriveType.Network
                Return 5
            Case DriveType.Ram
                Return 3
            Case Else
                Return 5
        End Select

    End Function
    ''' <summary>
    ''' Attaches a note to a folder row ("A") or a file row ("B") found by exact Location. Any other
    ''' DocType, or a location with no row, changes nothing.
    ''' </summary>
    Public Sub CreateNewNote(ByVal Location As String, ByVal DocType As String, ByVal NoteType As Integer, ByVal Title As String, ByVal Body As String,
                             Optional ByVal NotSave As Boolean = False)
        Dim Ds As DataSet
        Dim Dn As DataSet
        Dim DRw As DataRow()
        Dim FoNo As Integer
        Dim NRw As DataRow

        If DocType = "A" Then
            Ds = dsFolders
            Dn = dsFoldersNotes
        ElseIf DocType = "B" Then
            Ds = dsFiles
            Dn = dsFilesNotes
        Else
            Exit Sub
        End If

        DRw = Ds.Tables(0).Select("Location like '" & Location & "'")
        If DRw.Count > 0 Then
            FoNo = DRw(0)("Id")
            NRw = Nothing
            NRw = Dn.Tables(0).NewRow
            Dn.Tables(0).Rows.Add(NRw)
            ' Worked example: for the row with Id 12, IDF is 12 and the ukey is made from "x12";
            ' Body goes into both NoteMemo and NoteTxt.
            NRw("IDF") = FoNo
            NRw("CreateDate") = Now()
            NRw("CreateUsr") = Environment.UserName
            NRw("NoteMemo") = Body 'pre save
            NRw("NoteTxt") = Body
            NRw("Title") = Title
            NRw("NoteType") = NoteType
            NRw("ukey") = CreateUKey("x" & FoNo.ToString)
            ' With NotSave, the note stays in memory until the caller saves.
            If Not NotSave Then UpdateDbChanges()
        End If
    End Sub

    'Summary
    'Returns the drive letter (eg: "C:\")
    Public Function GetDriveLetter(ByVal Location As String) As String

        ' DirectoryInfo.Root gives the root of the path, so "D:\Jobs\A" gives "D:\"; a path that
        ' DirectoryInfo rejects returns an empty string.
        Try
            Dim aFoInfo As New DirectoryInfo(Location)
            Return aFoInfo.Root.ToString
        Catch ex As Exception
            Return ""
        End Try

    End Function

    'Summary
    'Returns the parent folder 
    Public Function GetParentDir(ByVal Location As String) As String

        ' For a drive root, Parent is Nothing, so the call throws and the catch returns an empty
        ' string, as it does for an invalid path.
        Try
            Dim aFoInfo As New DirectoryInfo(Location)
            Return aFoInfo.Parent.ToString
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Disposes 20 working sets. dsFull and the temp, permit and usage sets are not disposed, and
    ''' nothing is saved, so unsaved edits are lost. Errors from any Dispose are swallowed, and the
    ''' flag is set either way.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If disposed = False Then
            Try
                If Not dsFiles Is Nothing Then dsFiles.Dispose()
                If Not dsDocuments Is Nothing Then dsDocuments.Dispose()
                If Not dsDocumentsData Is Nothing Then dsDocumentsData.Dispose()
                If Not dsDocumentsNotes Is Nothing Then dsDocumentsNotes.Dispose()
                If Not dsFavorites Is Nothing Then dsFavorites.Dispose()
                If Not dsFileInfo Is Nothing Then dsFileInfo.Dispose()
                If Not dsFileInfoAllocation Is Nothing Then dsFileInfoAllocation.Dispose()
                If Not dsFileInfoConfig Is Nothing Then dsFileInfoConfig.Dispose()
                If Not dsFileInfoContent Is Nothing Then dsFileInfoContent.Dispose()
                If Not dsFilesData Is Nothing Then dsFilesData.Dispose()
                If Not dsFilesNotes Is Nothing Then dsFilesNotes.Dispose()
                If Not dsFolders Is Nothing Then dsFolders.Dispose()
                If Not dsFoldersAddrAllocation Is Nothing Then dsFoldersAddrAllocation.Dispose()
                If Not dsFoldersData Is Nothing Then dsFoldersData.Dispose()
                If Not dsFoldersFilter Is Nothing Then dsFoldersFilter.Dispose()
                If Not dsFoldersNotes Is Nothing Then dsFoldersNotes.Dispose()
                If Not dsFunctions Is Nothing Then dsFunctions.Dispose()
                If Not dsNoteType Is Nothing Then dsNoteType.Dispose()
                If Not dsPluginData Is Nothing Then dsPluginData.Dispose()
                If Not dsTemplates Is Nothing Then dsTemplates.Dispose()
            Catch ex As Exception
            End Try
            ' Two rounds are run so that objects released by finalizers in the first round can be
            ' collected in the second.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()
            disposed = True
        End If

    End Sub

    'Summary
    'Add a new item to the cachefile
    'Item: new item
    'FuncNo: FuncNo no 
    'CacheFile: cachefile path
    Public Sub AddCacheItem(ByVal Item As String, ByVal FuncNo As Integer, ByVal CacheFile As String)

    End Sub

    'Summary
    'Change a Cache file item
    'OldItem: old item
    'NewItem: new item
    'CacheFile: cachefile path
    Public Sub ChangeCacheItem(ByVal OldItem As String, ByVal NewItem As String, ByVal CacheFile As String)

    End Sub

    ''' <summary>
    ''' Empty body, like AddCacheItem and ChangeCacheItem, so the cache calls in ChangeFolderDb have
    ''' no effect.
    ''' </summary>
    Private Sub ChangeCacheSubfolder(ByVal Folder As String, ByVal OldItem As String, ByVal NewItem As String, ByVal CacheFile As String)

    End Sub

    ''' <summary>
    ''' Maps a folder level to an image index, with separate numbers for the tree and for the other
    ''' view. Levels 1, 2 and 3 give 2, 3 and 4 in the tree and 8, 9 and 10 otherwise, and any other
    ''' level gives 7 or 0. Worked example: level 2 outside the tree gives 9.
    ''' </summary>
    Public Function GetStateImgId(ByVal FuncNo As Integer, ByVal IsTree As Boolean) As Integer
        If IsTree Then
            If FuncNo = 1 Then
                Return 2
            ElseIf FuncNo = 2 Then
                Return 3
            ElseIf FuncNo = 3 Then
                Return 4
            Else
                Return 7
            End If
        Else
            If FuncNo = 1 Then
                Return 8
            ElseIf FuncNo = 2 Then
                Return 9
            ElseIf FuncNo = 3 Then
                Return 10
            Else
                Return 0
            End If
        End If
    End Function

End Class
