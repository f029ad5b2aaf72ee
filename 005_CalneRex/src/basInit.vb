' Startup and shared state for a set of ZWCAD palette tools: it locates the install folder, reads
' settings from an INI file and the current user's registry, and opens the drawing-library
' database either as SQL Server or as an Access file. Settings resolve in order: INI first, then
' registry, then built-in defaults, and some resolved values are written back to the registry.
' Licence checks read a serial and an expiry date from a licence file and start an external
' registration program when needed. Every palette set is paired with its control, and shared event
' handlers hide or restore each palette as drawings change.
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports ZwSoft.ZwCAD.Windows
Imports System.IO
Imports DORNERIO.doMD
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ANT_CheckReg
Imports ZwSoft.ZwCAD.ApplicationServices

Module basInit
    Public dbVersion As String = ""
    Private Reg As New ClsCheckReg
    ''' <summary>
    ''' These three initializers run in declaration order the first time the module is touched.
    ''' AppPath needs MyAppPath, which needs Doc, so they must stay in this order and a document
    ''' must be active by then.
    ''' </summary>
    Private Doc As Document = Application.DocumentManager.MdiActiveDocument
    Private MyAppPath As String = HostApplicationServices.Current.FindFile("MBA-ToolsZW2015.dll", Doc.Database, FindFileHint.Default)
    Public AppPath As String = Directory.GetParent(MyAppPath).ToString
    ''' <summary>
    ''' Starts equal to AppPath; any later reassignment happens outside this module.
    ''' </summary>
    Public AppPathTools As String = AppPath
    Public SqlPath As String
    Public SqlServer As String
    Public dbPath As String
    Public Diag As Boolean
    Public g_obj_MD As DORNERIO.doMD
    Public hnd As IntPtr
    ''' <summary>
    ''' These lists stay Nothing until GetId first runs, and GetId rebuilds them on every call.
    ''' </summary>
    Public ValidSNPro() As String
    Public ValidSNStd() As String
    Public ValidSNTools() As String
    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new PaletteSet moves the Handles-bound
    ''' StateChanged and destroy handlers below to the new object automatically.
    ''' </summary>
    Public WithEvents psStairs As PaletteSet     'Stair!
    Public WithEvents psMacro As PaletteSet      'Macros
    Public WithEvents psScrew As PaletteSet      'Screwdesigner
    Public WithEvents psFrame As PaletteSet      'Frames & Bars Finisher
    Public WithEvents psGlaze As PaletteSet      'New Glazing Manager
    Public WithEvents psProfile As PaletteSet    'Profile Designer
    Public WithEvents psObjname As PaletteSet    'Object Name Designer
    Public WithEvents psGirth As PaletteSet      'Girth
    Public WithEvents psAvp As PaletteSet        'Autoviewport
    Public WithEvents psLayout As PaletteSet     'Layout
    Public WithEvents psSection As PaletteSet    'Section
    Public WithEvents psObjExp As PaletteSet     'ObjectExplorer
    Public WithEvents psLayers As PaletteSet     'Layers
    Public WithEvents psGlassRailing As PaletteSet
    Public WithEvents psPowertools As PaletteSet 'Powertools
    Public WithEvents psVariables As PaletteSet  'Variables
    Public PaletteLoading As Boolean = True
    ''' <summary>
    ''' Each control is passed to HidePaletteSet and PsStateChanged as Object, so every control
    ''' class here must expose Enabled and RestoreMe members and a DwgChanged event for the
    ''' late-bound calls to work.
    ''' </summary>
    Public WithEvents myCtrlStair As clsStair1
    Public WithEvents myCtrlMacro As clsMacros

    Public WithEvents myCtrlScrew As clsScrewdesigner
    Public WithEvents myCtrlFrame As clsFrame
    Public WithEvents myCtrlGlaze As clsGlazing
    Public WithEvents myCtrlProfile As clsProfileDesigner
    Public WithEvents myCtrlObjname As clsObjName
    Public WithEvents myCtrlGirth As clsGirth
    Public WithEvents myCtrlAvp As clsAutoViewport
    Public WithEvents myCtrlLayout As clsLayouts
    Public WithEvents myCtrlSection As clsSection
    Public WithEvents myCtrlObjExp As clsObjectExplorer
    Public WithEvents myCtrlLayers As clsLayers
    Public WithEvents myCtrlGlassRailing As clsGlassRailing
    Public WithEvents myCtrlPowertools As clsPowertools
    Public WithEvents myCtrlVariables As clsVariables

    ''' <summary>
    ''' The OleDb adapters are kept in module fields, while the SQL branches of the query methods
    ''' use local adapters. The four datasets are shared by every caller and are refilled in place.
    ''' </summary>
    Public daLimCategory, daLimSubCategory, daLimParameters, daLimDrawings As OleDbDataAdapter
    Public dsLimCategory As New DataSet("LimCategory")
    Public dsLimSubCategory As New DataSet("LimSubCategory")
    Public dsLimParameters As New DataSet("LimParameters")
    Public dsLimDrawings As New DataSet("LimDrawings")
    Public RowLimParameters() As DataRow
    Public LimDb As OleDbConnection
    Public LimSQL As SqlConnection
    ''' <summary>
    ''' Set by LimdbSearchParameters from the first library row that matches a drawing name; they
    ''' keep their old values when no row matches.
    ''' </summary>
    Public LimCategory As Integer = 0
    Public LimSubCategory As Integer = 0
    Public LimDrawingID As Integer = 0

    ''' <summary>
    ''' Default language number, replaced by Translate when the registry holds a value.
    ''' </summary>
    Public Lang As Integer = 4
    Public xmlpath As String = ""
    ''' <summary>
    ''' Used both as the suffix of the fallback folder name and in the default language file name,
    ''' e.g. "LanguageM10.xml".
    ''' </summary>
    Public TelvovanRelNo As String = "10"
    Public Event SaveCtrlLayers() 'Global event

    <DllImport("user32.dll")> _
    Private Function SwitchToThisWindow(ByVal hWnd As System.IntPtr, ByVal fAltTab As Boolean) As Boolean
    End Function
    ''' <summary>
    ''' An empty current-drawing name hides a visible palette and disables its control; otherwise
    ''' the palette is shown again only if its control's RestoreMe flag is still set. The control is
    ''' late-bound, so a missing member fails only at run time.
    ''' </summary>
    Private Sub HidePaletteSet(ByVal ps As PaletteSet, ByVal myCtrl As Object)
        Dim tabName As String = GetCurrentDrawingFullname()

        If Not ps Is Nothing Then
            If tabName = "" Then
                ' hide palette when "Start" tab is activated
                If ps.Visible = True Then
                    ' Raising PaletteHidden around the hide makes the resulting StateChanged event
                    ' skip its Hide branch, so RestoreMe stays True and the palette returns when a
                    ' drawing is activated again.
                    PaletteHidden = True
                    ps.Visible = False
                    PaletteHidden = False
                    myCtrl.Enabled = False
                End If
            ElseIf myCtrl.RestoreMe = True Then
                ps.Visible = True
                myCtrl.Enabled = True 'Problem with heavy second monitor
            End If
        End If

    End Sub
    ''' <summary>
    ''' Records the user's own show or hide in RestoreMe. A user hide clears it, so HidePaletteSet
    ''' will not bring that palette back on the next drawing change, while a show sets it again.
    ''' </summary>
    Private Sub PsStateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs, ByVal myCtrl As Object)
        Dim Ps As PaletteSet = sender
        ' Hides caused by HidePaletteSet arrive with PaletteHidden True and are ignored here,
        ' which is how program hides are told apart from user hides.
        If e.NewState = StateEventIndex.Hide And PaletteHidden = False Then
            myCtrl.Enabled = False
            myCtrl.RestoreMe = False
        ElseIf e.NewState = StateEventIndex.Show Then
            myCtrl.Enabled = True 'Problem with heavy second monitor
            myCtrl.RestoreMe = True
        End If

    End Sub
    ''' <summary>
    ''' Saves the control's settings when its palette set is destroyed; the Layout handler also
    ''' unlocks its XML store.
    ''' </summary>
    Public Sub psLayers_PaletteSetDestroy() Handles psLayers.PaletteSetDestroy
        myCtrlLayers.SaveSettings()
    End Sub

    Public Sub psLayout_PaletteSetDestroy() Handles psLayout.PaletteSetDestroy
        myCtrlLayout.SaveSettings()
        myCtrlLayout.UnlockXmlDb()
    End Sub
    Public PaletteHidden As Boolean = False
    ''' <summary>
    ''' Resolves the language file path and language number. Any stored path is used as is;
    ''' otherwise the default is built and written back so later calls read the same value. With no
    ''' prefix, the key folder becomes e.g. "TELVOVAN10".
    ''' </summary>
    Public Sub Translate()
        ' IniRead is consulted only while txtVersion is still empty, so a value already set is
        ' never re-read from the INI.
        If txtVersion = "" Then Call IniRead()
        If txtVersion = "" Then txtVersion = "TELVOVAN" + TelvovanRelNo
        ' The key folder comes from the INI prefix or the fallback, so installs with different
        ' prefixes keep separate xmlPath values.
        xmlpath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & txtVersion & "\xmlPath")
        If xmlpath = "" Then
            xmlpath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & txtVersion & "\LanguageM" & TelvovanRelNo & ".xml"
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & txtVersion & "\xmlPath", xmlpath)
        End If
        Dim IniLang As String = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\Language")
        ' An empty registry value leaves Lang unchanged; a non-numeric one makes Convert.ToInt16
        ' throw.
        If Not IniLang = "" Then Lang = Convert.ToInt16(IniLang)

    End Sub
    ''' <summary>
    ''' Reads Prefix and dbVersion from the Installation section of LIMInfo.ini in AppPath. When the
    ''' file is absent, both globals keep whatever they held before the call. An empty prefix shows
    ''' a message and returns before any registry access.
    ''' </summary>
    Public Sub IniRead()
        If File.Exists(AppPath + "\LIMInfo.ini") Then
            Dim mReader As New ANT_INI.Files.IniReader(AppPath + "\LIMInfo.ini")
            mReader.Section = "Installation"
            txtVersion = mReader.ReadString("Prefix")
            dbVersion = mReader.ReadString("dbVersion")
        End If
        If txtVersion = "" Then
            MsgBox(txIniFileNotFound, 16)
            Exit Sub
        Else
            ' The INI wins over the registry. Example: INI dbVersion "SQL" with an empty registry
            ' value writes "SQL" back. An empty INI value with registry "SQL" takes "SQL". An
            ' existing registry value is never overwritten here.
            Dim LimDbSQL As String = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\dbVersion")
            If dbVersion = "" Then dbVersion = LimDbSQL
            If LimDbSQL = "" And Not dbVersion = "" Then
                set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\dbVersion", dbVersion)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Builds the database helper object and the matching connection for the mode IniRead picks.
    ''' Only the exact string "SQL" selects SQL Server; any other value, including empty, takes the
    ''' Access branch. Neither connection is opened here, because DataAdapter.Fill in the query
    ''' methods opens and closes a closed connection itself.
    ''' </summary>
    Public Sub dbini()
        g_obj_MD = New DORNERIO.doMD
        g_obj_MD.MD = g_obj_MD
        IniRead()
        If dbVersion = "SQL" Then
            Try
                SqlPath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\sqlpath")
                SqlServer = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\sqlserver")
                Dim LimConnString As String = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\SQLConnString")
                ' SqlPath receives a default but does not feed the connection string built below.
                If SqlPath = "" Then
                    SqlPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\dbLIM.mdf"
                End If
                If SqlServer = "" Then SqlServer = ".\sqlexpress"

                ' A stored connection string is used verbatim. Otherwise, with no registry
                ' entries, the server becomes ".\sqlexpress" and the catalog dbLIM.
                If LimConnString = "" Then LimConnString = "Data Source=" & SqlServer & ";Initial Catalog=dbLIM; user id=SA; password=<sql-password>"
                g_obj_MD.DATABASE_TYPE = DORNERIO.doMD.DataBase.SQLSERVER
                LimSQL = New SqlConnection(LimConnString)
                g_obj_MD.CONNECTIONSTRING = LimConnString

            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                MessageBox.Show("Error: " & vbCrLf & vbCrLf & Err.Number & vbCrLf & Err.Source & vbCrLf & Err.Description, "LIM Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try


        Else
            ' Every setting on this path comes from the registry or a default under the common
            ' application data folder. The same Jet connection string goes both to the helper
            ' object and to LimDb.
            g_obj_MD.DATABASE_TYPE = DORNERIO.doMD.DataBase.MSACCESS
            dbPath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\dbpath")
            If dbPath = "" Then
                dbPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\dbLIM.mdb"
            End If
            If Diag = True Then MsgBox("DBPath = " & dbPath)
            g_obj_MD.CONNECTIONSTRING = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbPath & "; Jet OLEDB:Database Password=<db-password>"
            Try
                LimDb = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbPath & "; Jet OLEDB:Database Password=<db-password>")
            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            End Try

            ' The path is written back only when the file exists, so a default that points at
            ' nothing is not stored. LimKey is opened only to test whether the key exists and is
            ' closed at once; when it is missing, the key is created before the value is set.
            If File.Exists(dbPath) Then
                Dim LimKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CALDATEC\LIM")
                If LimKey IsNot Nothing Then
                    LimKey.Close()
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\dbpath", dbPath)
                Else
                    Call create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM")
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\dbpath", dbPath)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the serial that Reg reads from lic_N.xml in the prefix folder, or "0" when a ZwCAD
    ''' runtime exception is raised on the way. Callers treat "0" as unregistered.
    ''' </summary>
    Public Function GetId() As String
        Dim Res As String
        ' Each list extends the one before it: two values, then four, then six.
        ValidSNPro = New String() {CStr(100), CStr(101)}
        ValidSNStd = New String() {CStr(100), CStr(101), CStr(102), CStr(103)}
        ValidSNTools = New String() {CStr(100), CStr(101),
                                     CStr(102), CStr(103),
                                     CStr(104), CStr(105)}
        Try
            Dim IniFilePath As String
            Dim mReader As ANT_INI.Files.IniReader
            Dim Pref As String
            If File.Exists(AppPath + "\LIMInfo.ini") Then
                mReader = New ANT_INI.Files.IniReader(AppPath + "\LIMInfo.ini")
                mReader.Section = "Installation"
                Pref = mReader.ReadString("Prefix")
            Else
                Pref = ""
            End If
            ' Same fallback as Translate. With no INI the file read is
            ' ...\CALDATEC\TELVOVAN10\lic_N.xml.
            If Pref = "" Then Pref = "TELVOVAN" + TelvovanRelNo
            IniFilePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\CALDATEC\" & Pref & "\lic_N.xml"
            Dim CheckId As String = Reg.GetSerial(IniFilePath)
            Res = CheckId
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            ' Sends control to the NoId label; the Return just above keeps the normal path from
            ' falling through into it.
            GoTo NoId
        End Try
        Return Res
NoId:
        Res = "0"
        Return Res
    End Function
    ''' <summary>
    ''' With no serial, it runs the registration program and waits for it to exit, so the licence
    ''' file can exist before the next read. With a serial, it only checks expiry. The read at 254
    ''' decides the result in both cases, so the value read at 250 is superseded.
    ''' </summary>
    Public Function CheckReg() As Boolean
        Try
            Dim Id As String = GetId()
            If Id = "0" Then
                RegisterNew(True)
                Id = GetId()
            Else
                CheckRefresh()
            End If
            Id = GetId()
            If Id = "0" Then
                Return False
            Else
                Return True
            End If
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            If Diag = True Then MsgBox("CheckRegistration: " & Err.Description, vbSystemModal)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds a command line from TelreVia.exe in AppPath, adding Arg after a single space when
    ''' given. With Wait True, Shell blocks until the program exits.
    ''' </summary>
    Public Sub RegisterNew(ByVal Wait As Boolean, Optional ByVal Arg As String = "")
        Try
            Dim TELVOVANRegistrationCode As String
            Dim REGOUTPUT As Double

            TELVOVANRegistrationCode = System.IO.Path.Combine(AppPath, "TelreVia.exe")
            If Arg <> "" Then TELVOVANRegistrationCode = TELVOVANRegistrationCode + " " + Arg
            REGOUTPUT = Shell(TELVOVANRegistrationCode, vbNormalFocus, Wait)
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            If Diag = True Then MsgBox("Registration: " & Err.Description, vbSystemModal)
        End Try
    End Sub
    ''' <summary>
    ''' Resolves the same licence file path as GetId and starts the registration program when expiry
    ''' is less than 31 days away. The program is not waited for, so the caller carries on at once.
    ''' </summary>
    Public Sub CheckRefresh()
        Try
            Dim IniFilePath As String
            Dim mReader As ANT_INI.Files.IniReader
            Dim Pref As String

            If File.Exists(AppPath + "\LIMInfo.ini") Then
                mReader = New ANT_INI.Files.IniReader(AppPath + "\LIMInfo.ini")
                mReader.Section = "Installation"
                Pref = mReader.ReadString("Prefix")
            Else
                Pref = ""
            End If
            If Pref = "" Then Pref = "TELVOVAN" + TelvovanRelNo
            IniFilePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + "\CALDATEC\" & Pref & "\lic_N.xml"
            Dim IdExp As System.DateTime = Reg.GetExpiryDate(IniFilePath)

            ' DateDiff counts days from now to expiry, so expiry 10 days ahead gives 10 and starts
            ' the program. Expiry 5 days past gives -5 and also starts it. Expiry 40 days ahead
            ' does nothing.
            If DateDiff(DateInterval.Day, Now, IdExp) < 31 Then
                Try
                    Dim TELVOVANRegistrationCode As String
                    Dim REGOUTPUT As Double
                    TELVOVANRegistrationCode = System.IO.Path.Combine(AppPath, "TelreVia.exe")
                    REGOUTPUT = Shell(TELVOVANRegistrationCode, vbNormalFocus, False)
                Catch ex As ZwSoft.ZwCAD.Runtime.Exception

                End Try
            End If
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            If Diag = True Then MsgBox("RegistrationRefresh: " & Err.Description, vbSystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Each query method reloads a whole table into its shared dataset, picking the SQL or OleDb
    ''' adapter by dbVersion. Clear empties the rows but keeps the table, so after the first fill
    ''' Tables.Count stays 1 and Tables(0) is always this table.
    ''' </summary>
    Public Sub LimdbQueryCategory()
        Dim SelCategory As String = "SELECT * FROM tbCategory"
        If dbVersion = "SQL" Then
            Dim daLimCategorySql As New SqlDataAdapter(SelCategory, LimSQL)
            dsLimCategory.Clear()
            daLimCategorySql.Fill(dsLimCategory)
        Else
            daLimCategory = New OleDbDataAdapter(SelCategory, LimDb)
            dsLimCategory.Clear()
            daLimCategory.Fill(dsLimCategory)
        End If
    End Sub
    Public Sub LimdbQuerySubCategory()
        Dim SelSubCategory As String = "SELECT * FROM tbSubCategory"
        If dbVersion = "SQL" Then
            Dim daLimSubCategorySql As New SqlDataAdapter(SelSubCategory, LimSQL)
            dsLimSubCategory.Clear()
            daLimSubCategorySql.Fill(dsLimSubCategory)
        Else
            daLimSubCategory = New OleDbDataAdapter(SelSubCategory, LimDb)
            dsLimSubCategory.Clear()
            daLimSubCategory.Fill(dsLimSubCategory)
        End If
    End Sub
    Public Sub LimdbQueryParameters()
        Dim SelParameters As String = "SELECT * FROM tbDrawingParameters"
        If dbVersion = "SQL" Then
            Dim daLimParametersSql As New SqlDataAdapter()
            daLimParametersSql = New SqlDataAdapter(SelParameters, LimSQL)
            dsLimParameters.Clear()
            daLimParametersSql.Fill(dsLimParameters)
        Else
            daLimParameters = New OleDbDataAdapter(SelParameters, LimDb)
            dsLimParameters.Clear()
            daLimParameters.Fill(dsLimParameters)
        End If
    End Sub
    Public Sub LimdbQueryDrawings()
        Dim SelDrawings As String = "SELECT * FROM tbDrawingLibrary"
        If dbVersion = "SQL" Then
            Dim daLimDrawingsSql As New SqlDataAdapter()
            daLimDrawingsSql = New SqlDataAdapter(SelDrawings, LimSQL)
            dsLimDrawings.Clear()
            daLimDrawingsSql.Fill(dsLimDrawings)
        Else
            daLimDrawings = New OleDbDataAdapter(SelDrawings, LimDb)
            dsLimDrawings.Clear()
            daLimDrawings.Fill(dsLimDrawings)
        End If
    End Sub

    ''' <summary>
    ''' Loads the drawing and parameter tables lazily on first use. It then finds the library row
    ''' for the drawing, stores its drawing, category and subcategory IDs in the module fields, and
    ''' leaves the matching parameter rows in RowLimParameters.
    ''' </summary>
    Public Sub LimdbSearchParameters(ByVal DrawingName As String)
        'Search Category and Subcategory for selected file in Tree
        Dim NameOfTheDrawing As String
        Dim RowLimDrawings() As DataRow
        Try
            If dsLimDrawings.Tables.Count = 0 Then
                Call LimdbQueryDrawings()
            End If
            If dsLimParameters.Tables.Count = 0 Then
                Call LimdbQueryParameters()
            End If
            NameOfTheDrawing = DrawingName & ".dwg"
            ' ".dwg" is appended, and single quotes are doubled for the Select filter syntax, so
            ' O'Neil becomes 'O''Neil.dwg'.
            RowLimDrawings = dsLimDrawings.Tables(0).Select("NameOfDrawing='" & NameOfTheDrawing.Replace("'", "''") & "'")
            ' When several rows share the name, the first one is used. When none does, indexing
            ' (0) throws and the drawing is taken as one without parameter rows.
            LimDrawingID = RowLimDrawings(0).Item("DrawingIDP")
            ' Item returns Object, and the assignment relies on implicit conversion to Integer.
            LimCategory = RowLimDrawings(0).Item("CategoryIDF")
            LimSubCategory = RowLimDrawings(0).Item("SubCategoryIDF")

            ' The ID is numeric, so it goes into the filter without quotes, e.g.
            ' "DrawingLibraryIDF=42".
            RowLimParameters = dsLimParameters.Tables(0).Select("DrawingLibraryIDF=" & CStr(LimDrawingID))
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox(txLimDbError, 16)
        Catch ex As IndexOutOfRangeException
            ' Leaves an empty array rather than rows from an earlier drawing. The three ID fields
            ' keep their previous values.
            RowLimParameters = New DataRow() {}
            MsgBox(txLimDbError, 16)
        End Try
    End Sub

    Public Sub AcadActivate()
        ' Activate AutoCAD Window
        ZwSoft.ZwCAD.Internal.Utils.SetFocusToDwgView()
    End Sub
    ''' <summary>
    ''' Attaches to an already running ZWCAD instance through COM by ProgID and stores it and its
    ''' active document in module-level Acad and AcDoc. On failure it tries once more, also making
    ''' the application visible. If that fails too, both fields keep their previous values.
    ''' </summary>
    Public Sub AcInit()
        Try
            Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
            AcDoc = Acad.ActiveDocument

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Try
                Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
                AcDoc = Acad.ActiveDocument
                Acad.Visible = True
            Catch ex2 As ZwSoft.ZwCAD.Runtime.Exception

            End Try
        End Try
    End Sub


    ''' <summary>
    ''' Each DwgChanged handler passes its own palette set and control to HidePaletteSet, so all
    ''' palettes follow the same hide-on-start and restore rule.
    ''' </summary>
    Private Sub myCtrlLayout_DwgChanged() Handles myCtrlLayout.DwgChanged
        HidePaletteSet(psLayout, myCtrlLayout)
    End Sub
    Private Sub myCtrlAvp_DwgChanged() Handles myCtrlAvp.DwgChanged
        HidePaletteSet(psAvp, myCtrlAvp)
    End Sub




    Private Sub myCtrlStair_DwgChanged() Handles myCtrlStair.DwgChanged
        HidePaletteSet(psStairs, myCtrlStair)
    End Sub
    Private Sub myCtrlMacro_DwgChanged() Handles myCtrlMacro.DwgChanged
        HidePaletteSet(psMacro, myCtrlMacro)
    End Sub
    Private Sub myCtrlScrew_DwgChanged() Handles myCtrlScrew.DwgChanged
        HidePaletteSet(psScrew, myCtrlScrew)
    End Sub
    Private Sub myCtrlFrame_DwgChanged() Handles myCtrlFrame.DwgChanged
        HidePaletteSet(psFrame, myCtrlFrame)
    End Sub
    Private Sub myCtrlGlaze_DwgChanged() Handles myCtrlGlaze.DwgChanged
        HidePaletteSet(psGlaze, myCtrlGlaze)
    End Sub
    Private Sub myCtrlProfile_DwgChanged() Handles myCtrlProfile.DwgChanged
        HidePaletteSet(psProfile, myCtrlProfile)
    End Sub
    Private Sub myCtrlObjname_DwgChanged() Handles myCtrlObjname.DwgChanged
        HidePaletteSet(psObjname, myCtrlObjname)
    End Sub
    Private Sub myCtrlGirth_DwgChanged() Handles myCtrlGirth.DwgChanged
        HidePaletteSet(psGirth, myCtrlGirth)
    End Sub
    Private Sub myCtrlSection_DwgChanged() Handles myCtrlSection.DwgChanged
        HidePaletteSet(psSection, myCtrlSection)
    End Sub
    Private Sub myCtrlObjExp_DwgChanged() Handles myCtrlObjExp.DwgChanged
        HidePaletteSet(psObjExp, myCtrlObjExp)
    End Sub
    Private Sub myCtrlLayers_DwgChanged() Handles myCtrlLayers.DwgChanged
        HidePaletteSet(psLayers, myCtrlLayers)
    End Sub

    Private Sub myCtrlGlassRailing_DwgChanged() Handles myCtrlGlassRailing.DwgChanged
        HidePaletteSet(psGlassRailing, myCtrlGlassRailing)
    End Sub
    Private Sub myCtrlPowertools_DwgChanged() Handles myCtrlPowertools.DwgChanged
        HidePaletteSet(psPowertools, myCtrlPowertools)
    End Sub
    Private Sub myCtrlVariables_DwgChanged() Handles myCtrlVariables.DwgChanged
        HidePaletteSet(psVariables, myCtrlVariables)
    End Sub
    ''' <summary>
    ''' Each StateChanged handler passes the sender with its paired control, which keeps that
    ''' control's Enabled and RestoreMe flags in step with the palette's visibility.
    ''' </summary>
    Private Sub psLayout_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psLayout.StateChanged
        PsStateChanged(sender, e, myCtrlLayout)
    End Sub
    Private Sub psAvp_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psAvp.StateChanged
        PsStateChanged(sender, e, myCtrlAvp)
    End Sub
    Private Sub psStairs_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psStairs.StateChanged
        PsStateChanged(sender, e, myCtrlStair)
    End Sub
    Private Sub psMacro_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psMacro.StateChanged
        PsStateChanged(sender, e, myCtrlMacro)
    End Sub
    Private Sub psScrew_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psScrew.StateChanged
        PsStateChanged(sender, e, myCtrlScrew)
    End Sub
    Private Sub psFrame_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psFrame.StateChanged
        PsStateChanged(sender, e, myCtrlFrame)
    End Sub
    Private Sub psGlaze_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psGlaze.StateChanged
        PsStateChanged(sender, e, myCtrlGlaze)
    End Sub
    Private Sub psProfile_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psProfile.StateChanged
        PsStateChanged(sender, e, myCtrlProfile)
    End Sub
    Private Sub psObjname_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psObjname.StateChanged
        PsStateChanged(sender, e, myCtrlObjname)
    End Sub
    Private Sub psGirth_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psGirth.StateChanged
        PsStateChanged(sender, e, myCtrlGirth)
    End Sub
    Private Sub psSection_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psSection.StateChanged
        PsStateChanged(sender, e, myCtrlSection)
    End Sub
    Private Sub psObjExp_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psObjExp.StateChanged
        PsStateChanged(sender, e, myCtrlObjExp)
    End Sub
    Private Sub psLayers_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psLayers.StateChanged
        PsStateChanged(sender, e, myCtrlLayers)
    End Sub


    Private Sub psGlassRailing_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psGlassRailing.StateChanged
        PsStateChanged(sender, e, myCtrlGlassRailing)
    End Sub
    Private Sub psPowertools_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psPowertools.StateChanged
        PsStateChanged(sender, e, myCtrlPowertools)
    End Sub
    Private Sub psVariables_StateChanged(ByVal sender As Object, e As PaletteSetStateEventArgs) Handles psVariables.StateChanged
        PsStateChanged(sender, e, myCtrlVariables)
    End Sub

End Module
