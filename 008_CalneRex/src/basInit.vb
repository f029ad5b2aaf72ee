' Holds the plug-in's shared state and start-up logic: the install folder, one palette set and
' control per tool, the settings for the library database, its connections and cached tables, and
' the licence checks. IniRead and Translate find the install prefix and database kind from
' LIMInfo.ini and fill gaps from the current-user registry. dbini then builds either a SQL Server
' or a Jet connection, and it must run before the LimdbQuery methods, which fill the module
' datasets through whichever connection matches dbVersion. DwgChanged and StateChanged handlers
' share the RestoreMe and PaletteHidden flags, which decide whether each palette reappears when a
' drawing becomes current again.
Imports CExt = MBA_Lib.clsExtensions
Imports GrxCAD.EditorInput
Imports GrxCAD.DatabaseServices
Imports GrxCAD.ApplicationServices
Imports GrxCAD.Colors
Imports GrxCAD.Geometry
Imports GrxCAD.Windows
Public Module basInit

	''' <summary>
	''' Licence reader shared by GetId, which calls GetSerial, and CheckRefresh, which calls
	''' GetExpiryDate. Both read the same lic_N.xml file.
	''' </summary>
	Dim Reg As ANT_CheckReg.ClsCheckReg = New ANT_CheckReg.ClsCheckReg
	''' <summary>
	''' Field initializers run in declaration order when the module is first used, so Doc and
	''' MyAppPath exist before AppPath derives its folder from them. Doc's database is used only to
	''' give FindFile a search context.
	''' </summary>
	Dim Doc As GrxCAD.ApplicationServices.Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
	Dim MyAppPath As String = GrxCAD.DatabaseServices.HostApplicationServices.Current.FindFile("MBA-ToolsG.dll", Doc.Database, 0)
	''' <summary>
	''' AppPath is the folder that holds the plug-in DLL. LIMInfo.ini and TelreVia.exe are looked up
	''' there.
	''' </summary>
	Public AppPath As String = System.IO.Directory.GetParent(MyAppPath).ToString
	''' <summary>
	''' Starts as a copy of AppPath.
	''' </summary>
	Public AppPathTools As String = AppPath

	''' <summary>
	''' Each palette set pairs with the myCtrl field of the same tool below. WithEvents lets the
	''' handlers at the end of the module attach with Handles.
	''' </summary>
	Public WithEvents psStairs As GrxCAD.Windows.PaletteSet
	Public WithEvents psMacro As GrxCAD.Windows.PaletteSet
	Public WithEvents psScrew As GrxCAD.Windows.PaletteSet
	Public WithEvents psFrame As GrxCAD.Windows.PaletteSet
	Public WithEvents psGlaze As GrxCAD.Windows.PaletteSet
	Public WithEvents psProfile As GrxCAD.Windows.PaletteSet
	Public WithEvents psObjname As GrxCAD.Windows.PaletteSet
	Public WithEvents psGirth As GrxCAD.Windows.PaletteSet
	Public WithEvents psAvp As GrxCAD.Windows.PaletteSet
	Public WithEvents psLayout As GrxCAD.Windows.PaletteSet
	Public WithEvents psSection As GrxCAD.Windows.PaletteSet
	Public WithEvents psObjExp As GrxCAD.Windows.PaletteSet
	Public WithEvents psLayers As GrxCAD.Windows.PaletteSet
    Public WithEvents psGlassRailing As GrxCAD.Windows.PaletteSet
    Public WithEvents psPowertools As GrxCAD.Windows.PaletteSet
	Public WithEvents psVariables As GrxCAD.Windows.PaletteSet

    ''' <summary>
    ''' Each control raises DwgChanged and is late-bound through Enabled and RestoreMe by
    ''' HidePaletteSet and PsStateChanged, so every control type must expose both members.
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
	
	Public SqlPath As String
	Public SqlServer As String
	Public dbPath As String
	
	''' <summary>
	''' When True, error handlers and dbini show message boxes with diagnostic text; otherwise those
	''' failures pass silently.
	''' </summary>
	Public Diag As Boolean
	
    ''' <summary>
    ''' Feeds the fallback prefix "MBA" &amp; MbaRelNo, giving "MBA10", and the default language
    ''' file name LanguageM10.xml.
    ''' </summary>
    Public MbaRelNo As String = "10"
    ''' <summary>
    ''' Exactly "SQL" selects the SQL Server path in dbini and in every LimdbQuery method. Any other
    ''' value, including empty, selects the Jet .mdb path.
    ''' </summary>
    Public dbVersion As String = ""
    Public PaletteLoading As Boolean = True
    ''' <summary>
    ''' True only while HidePaletteSet hides a set. PsStateChanged uses it to tell that hide apart
    ''' from the user closing the palette.
    ''' </summary>
    Public PaletteHidden As Boolean = False
    
    
    ' Limdb
    Public dsLimCategory As New DataSet("LimCategory")
    Public dsLimSubCategory As New DataSet("LimSubCategory")
    Public dsLimParameters As New DataSet("LimParameters")
    Public dsLimDrawings As New DataSet("LimDrawings")
    ''' <summary>
    ''' Adapters are kept as module fields only on the OleDb path; the SQL path creates local
    ''' adapters on each query.
    ''' </summary>
    Public daLimCategory As OleDb.OleDbDataAdapter
    Public daLimSubCategory As OleDb.OleDbDataAdapter
    Public daLimParameters As OleDb.OleDbDataAdapter
    Public daLimDrawings As OleDb.OleDbDataAdapter
    
    ''' <summary>
    ''' Rows of tbDrawingParameters whose DrawingLibraryIDF equals LimDrawingID, filled by
    ''' LimdbSearchParameters.
    ''' </summary>
    Public RowLimParameters() As DataRow
    
    ''' <summary>
    ''' These three IDs are set together by LimdbSearchParameters from one tbDrawingLibrary row.
    ''' They stay 0 until a search succeeds and keep their old values when a search fails.
    ''' </summary>
    Public LimCategory As Int32 = 0
    Public LimSubCategory As Int32 = 0
    Public LimDrawingID As Int32 = 0
    
    ''' <summary>
    ''' dbini creates only one of these two connections, chosen by dbVersion.
    ''' </summary>
    Public LimDb As OleDb.OleDbConnection
    Public LimSQL As SqlClient.SqlConnection
    
    
    ''' <summary>
    ''' Created in dbini, where its MD property is pointed at itself. It then receives the database
    ''' type and the same connection string as LimDb or LimSQL.
    ''' </summary>
    Public g_obj_MD As DORNERIO.doMD
    
    Public hnd As System.IntPtr
    ''' <summary>
    ''' Default language index, replaced in Translate by the registry value Translations\Language
    ''' when that value is present.
    ''' </summary>
    Public Lang As Int32 = 4
    Public xmlpath As String = ""
	
	  ' Serial Verification
	Public ValidSNPro() As String
	''' <summary>
	''' All three arrays are refilled each time GetId runs, with 2, 4 and 6 ascending entries
	''' respectively.
	''' </summary>
	Public ValidSNStd() As String
	Public ValidSNTools() As String
	 
    <Runtime.InteropServices.DllImport("user32.dll")> _
    Private Function SwitchToThisWindow(ByVal hWnd As System.IntPtr, ByVal fAltTab As Boolean) As Boolean
    End Function

    ''' <summary>
    ''' A null set is ignored. An empty drawing name hides a visible set and disables its control. A
    ''' non-empty name shows the set again only if its control still has RestoreMe True, so palettes
    ''' the user closed stay closed.
    ''' </summary>
    Private Sub HidePaletteSet(ByVal ps As GrxCAD.Windows.PaletteSet, ByVal myCtrl As Object)
        Dim AcadNorm As String = GetCurrentDrawingFullname()
        If Not ps Is Nothing Then
            If AcadNorm = "" Then
                If ps.Visible Then
                    ' If PsStateChanged sees a Hide while this flag is True, it leaves RestoreMe
                    ' alone, so the set can come back with the next drawing.
                    PaletteHidden = True
                    ps.Visible = False
                    PaletteHidden = False
                    myCtrl.Enabled = False
                End If
            Else
                If myCtrl.RestoreMe = True Then
                    ps.Visible = True
                    myCtrl.Enabled = True
                End If
            End If
        End If
    End Sub

    Sub psLayers_PaletteSetDestroy() Handles psLayers.PaletteSetDestroy

        myCtrlLayers.SaveSettings()
    End Sub
    ''' <summary>
    ''' Besides saving settings, releases the lock the layout control keeps on its XML store.
    ''' </summary>
    Sub psLayout_PaletteSetDestroy() Handles psLayout.PaletteSetDestroy

        myCtrlLayout.SaveSettings()
        myCtrlLayout.UnlockXmlDb()
    End Sub

    ''' <summary>
    ''' Resolves the install prefix into txtVersion, then the path of the language XML and the
    ''' language index.
    ''' </summary>
    Sub Translate()
        Dim Sp As String
        
        If txtVersion = "" Then
            IniRead()
        End If
        ' IniRead leaves txtVersion empty when the ini file or its Prefix is missing, so the
        ' release-based default is used.
        If txtVersion = "" Then
            txtVersion = "MBA" & MbaRelNo
        End If
        
        xmlpath = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & txtVersion & "\xmlPath")

        ' The first run writes the default path
        ' (CommonApplicationData\...\<prefix>\LanguageM10.xml) back to the registry, so later runs
        ' read the stored value. A user can redirect it by editing the key.
        If xmlpath = "" Then
            xmlpath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & txtVersion & "\LanguageM" & MbaRelNo & ".xml"
            basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & txtVersion & "\xmlPath", xmlpath)
        End If
        
        Sp = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\Language")
        If Sp <> "" Then
			' A non-numeric registry value makes Convert.ToInt16 throw, and this method has no
			' handler for it.
			Lang = Convert.ToInt16(Sp)
        End If
   
    End Sub

    
    ''' <summary>
    ''' Reads Prefix and dbVersion from the Installation section of LIMInfo.ini in AppPath. A
    ''' missing file leaves both at their previous values.
    ''' </summary>
    Sub IniRead()
        Dim iniFile As ANT_INI.Files.IniReader
        
        If System.IO.File.Exists(AppPath & "\LIMInfo.ini") Then
            iniFile = New ANT_INI.Files.IniReader(AppPath & "\LIMInfo.ini")
            iniFile.[Section] = "Installation"
            txtVersion = iniFile.ReadString("Prefix")
            dbVersion = iniFile.ReadString("dbVersion")
        End If
        If txtVersion = "" Then
            ' A missing prefix shows the critical-icon message (style 16), and the registry is not
            ' touched.
            MsgBox(txIniFileNotFound, 16)

        Else
            Dim dbVer As String = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\dbVersion")
            ' The ini value wins; the registry only fills a gap. Example: ini empty and registry
            ' "SQL" gives "SQL". Ini "SQL" and registry empty gives "SQL" and also stores "SQL" in
            ' the registry.
            If dbVersion = "" Then
                dbVersion = dbVer
            End If
            If dbVer = "" And Not dbVersion = "" Then
                basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\dbVersion", dbVersion)
            End If
            
        
        End If
    End Sub
    
    
    ''' <summary>
    ''' Sets up database access according to dbVersion. Call it before any LimdbQuery method,
    ''' because those use LimSQL or LimDb directly.
    ''' </summary>
    Sub dbini()
        g_obj_MD = New DORNERIO.doMD
        g_obj_MD.MD = g_obj_MD
        
        IniRead()

        If dbVersion = "SQL" Then
            Try
                SqlPath = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\sqlpath")
                SqlServer = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\sqlserver")

                Dim SQLConnStr As String = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\SQLConnString")
            
                ' Each registry value that is missing gets a default: a dbLIM.mdf path under
                ' CommonApplicationData and the local sqlexpress instance.
                If SqlPath = "" Then
                    SqlPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\dbLIM.mdf"
                End If
                If SqlServer = "" Then
                    SqlServer = ".\sqlexpress"
                End If
                ' A stored SQLConnString replaces the built string entirely, so SqlServer then has
                ' no effect on the connection.
                If SQLConnStr = "" Then
                    SQLConnStr = "Data Source=" & SqlServer & ";Initial Catalog=dbLIM; user id=SA; password=<sql-password>"
                End If
            
                g_obj_MD.DATABASE_TYPE = DORNERIO.doMD.DataBase.cnSqlServer
                ' The connection is only constructed here. SqlDataAdapter.Fill opens and closes a
                ' closed connection by itself on each query.
                LimSQL = New System.Data.SqlClient.SqlConnection(SQLConnStr)
                g_obj_MD.CONNECTIONSTRING = SQLConnStr
            
            Catch ex As GrxCAD.Runtime.Exception
            
                MessageBox.Show("Error: " & vbCrLf & vbCrLf & Err.Number & vbCrLf & Err.Source & vbCrLf & Err.Description, "LIM Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        
        Else
            g_obj_MD.DATABASE_TYPE = DORNERIO.doMD.DataBase.cnMdb
            dbPath = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\dbpath")
            
            If dbPath = "" Then
                dbPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\dbLIM.mdb"
            End If
            If Diag Then
                MsgBox("DBPath = " & dbPath)
            End If
            ' The Jet provider gets the same string as LimDb below, so both reach the same .mdb
            ' file.
            g_obj_MD.CONNECTIONSTRING = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbPath & "; Jet OLEDB:Database Password=<db-password>"
 
            Try
                LimDb = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbPath & "; Jet OLEDB:Database Password=<db-password>")

            Catch ex As GrxCAD.Runtime.Exception

            End Try
            
            ' The path is written to the registry only if the .mdb file exists. The key is opened
            ' just to test that it exists, then closed at once; it is created first when missing.
            If System.IO.File.Exists(dbPath) Then
                Dim limKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CALDATEC\LIM")
                If Not limKey Is Nothing Then
                    limKey.Close()
                    basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\dbpath", dbPath)
                Else
                    basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\LIM")
                    basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\dbpath", dbPath)
                End If
            End If
        
        End If
   
    End Sub
    
    ''' <summary>
    ''' Builds the licence path CommonApplicationData\...\&lt;prefix&gt;\lic_N.xml, using the same
    ''' prefix fallback as CheckRefresh, and returns Reg's serial. CheckReg treats "0" as not
    ''' registered, whether GetSerial returns it or the fallback below does.
    ''' </summary>
    Function GetId() As String
        ValidSNPro = New String() {"100", "101"}
        ValidSNStd = New String() {"100", "101", "102", "103"}
        ValidSNTools = New String() {"100", "101", "102", "103", "104", "105"}
        Try
            Dim iniFile As ANT_INI.Files.IniReader
            Dim Prefix As String

            If System.IO.File.Exists(AppPath & "\LIMInfo.ini") Then
                iniFile = New ANT_INI.Files.IniReader(AppPath & "\LIMInfo.ini")
                iniFile.[Section] = "Installation"
                Prefix = iniFile.ReadString("Prefix")
            Else
                Prefix = ""
            End If
            If Prefix = "" Then
                Prefix = "MBA" & MbaRelNo
            End If
            Dim strFname As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & Prefix & "\lic_N.xml"

            Dim LimStr As String = Reg.GetSerial(strFname)
            
            Return LimStr
        Catch ex As GrxCAD.Runtime.Exception
        End Try
        Return "0"
    End Function

    
    ''' <summary>
    ''' When GetId returns "0", runs the registration tool and waits for it. Otherwise CheckRefresh
    ''' may start the tool without waiting. GetId is then read again, and only a non-"0" result
    ''' returns True.
    ''' </summary>
    Function CheckReg() As Boolean
        Try
            Dim Id As String = GetId()
            If Id = "0" Then
                RegisterNew(True)
                Id = GetId()
            Else
                CheckRefresh()
            End If
            
            ' In the refresh branch the tool was not awaited, so this read still sees the licence
            ' as it was before any renewal.
            Id = GetId()
            If Id = "0" Then
                Return False
            End If
            Return True
        Catch ex As GrxCAD.Runtime.Exception
            If Diag Then
                MsgBox("CheckRegistration: " & Err.Description, 4096)
            End If
            Return False
        End Try
        
    End Function
    
    ''' <summary>
    ''' Starts TelreVia.exe from AppPath with a normal focused window. With Wait = True, Shell
    ''' blocks with no timeout (-1) until the tool exits.
    ''' </summary>
    Sub RegisterNew(ByVal Wait As Boolean, Optional ByVal Arg As String = "")
        Try
            Dim myCmd As String
          
            myCmd = AppPath & "\TelreVia.exe"
            ' An argument is appended after one space; with none, the executable runs bare.
            If Not Arg = "" Then
                myCmd = myCmd & " " & Arg
            End If
            Call Shell(myCmd, 1, Wait, -1)
        Catch ex As GrxCAD.Runtime.Exception
            If Diag Then
                MsgBox("Registration: " & Err.Description, 4096)
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' Starts the registration tool without waiting when the licence expiry is fewer than 31 days
    ''' away. Example: 10 days left gives DateDiff 10 and a launch; 40 days left does nothing. An
    ''' expired licence gives a negative value and also launches.
    ''' </summary>
    Sub CheckRefresh()

        Try
            Dim iniFile As ANT_INI.Files.IniReader
            Dim Prefix As String

            If System.IO.File.Exists(AppPath & "\LIMInfo.ini") Then
                iniFile = New ANT_INI.Files.IniReader(AppPath & "\LIMInfo.ini")
                iniFile.[Section] = "Installation"
                Prefix = iniFile.ReadString("Prefix")
            Else
                Prefix = ""
            End If
            If Prefix = "" Then
                Prefix = "MBA" & MbaRelNo
            End If
            Dim strFname As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & Prefix & "\lic_N.xml"

            Dim expDate As Date = Reg.GetExpiryDate(strFname)
      
            If DateDiff(DateInterval.Day, Now, expDate) < 31 Then
                Try
                    Dim strRegPath As String
                  
                    strRegPath = AppPath & "\TelreVia.exe"
                    Call Shell(strRegPath, 1, False, -1)
                Catch ex As GrxCAD.Runtime.Exception
                
                End Try
            
            End If
        
        
        Catch ex As GrxCAD.Runtime.Exception
            If Diag Then
                Call MsgBox("RegistrationRefresh: " & Err.Description, vbSystemModal)
            End If
        End Try
    End Sub
 
    ''' <summary>
    ''' Each LimdbQuery method clears its dataset and refills it with the full table, so Tables(0)
    ''' always holds the latest complete read.
    ''' </summary>
    Sub LimdbQueryCategory()
        Dim mySqlStr As String = "SELECT * FROM tbCategory"
        If dbVersion = "SQL" Then
            Dim dapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(mySqlStr, LimSQL)
            dsLimCategory.Clear()
            dapter.Fill(dsLimCategory)
        Else
            daLimCategory = New OleDb.OleDbDataAdapter(mySqlStr, LimDb)
            dsLimCategory.Clear()
            daLimCategory.Fill(dsLimCategory)
        End If
    End Sub
    
    Sub LimdbQuerySubCategory()
        Dim mySqlStr As String = "SELECT * FROM tbSubCategory"
        If dbVersion = "SQL" Then
            Dim dapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(mySqlStr, LimSQL)
            dsLimSubCategory.Clear()
            dapter.Fill(dsLimSubCategory)
        Else
            daLimSubCategory = New OleDb.OleDbDataAdapter(mySqlStr, LimDb)
            dsLimSubCategory.Clear()
            daLimSubCategory.Fill(dsLimSubCategory)
        End If
    End Sub
    
    Sub LimdbQueryParameters()
        Dim mySqlStr As String = "SELECT * FROM tbDrawingParameters"
        If dbVersion = "SQL" Then
            Dim dapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
            dapter = New SqlClient.SqlDataAdapter(mySqlStr, LimSQL)
            dsLimParameters.Clear()
            dapter.Fill(dsLimParameters)
            
        Else
            daLimParameters = New OleDb.OleDbDataAdapter(mySqlStr, LimDb)
            dsLimParameters.Clear()
            daLimParameters.Fill(dsLimParameters)
        End If
    End Sub
    Sub LimdbQueryDrawings()
        Dim mySqlStr As String = "SELECT * FROM tbDrawingLibrary"
        If dbVersion = "SQL" Then
            Dim dapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
            dapter = New SqlClient.SqlDataAdapter(mySqlStr, LimSQL)
            dsLimDrawings.Clear()
            dapter.Fill(dsLimDrawings)
            
        Else
            daLimDrawings = New OleDb.OleDbDataAdapter(mySqlStr, LimDb)
            dsLimDrawings.Clear()
            daLimDrawings.Fill(dsLimDrawings)
        End If
    End Sub
    Sub LimdbSearchParameters(ByVal DrawingName As String)
        Try
            ' Clear removes rows but keeps tables, so the first query creates Tables(0) and these
            ' checks load each table only once per session.
            If dsLimDrawings.Tables.Count = 0 Then
                LimdbQueryDrawings()
            End If
            If dsLimParameters.Tables.Count = 0 Then
                LimdbQueryParameters()
            End If
            
            Dim fName As String = DrawingName & ".dwg"
            
            ' Single quotes are doubled for DataTable.Select syntax. Example: "Door'A" becomes
            ' NameOfDrawing='Door''A.dwg'. With no match, dfa(0) throws, the catch below shows
            ' txLimDbError, and the IDs keep their earlier values.
            Dim dfa As DataRow() = dsLimDrawings.Tables(0).Select("NameOfDrawing='" & fName.Replace("'", "''") & "'")
            ' Only the first match is used when several rows share a drawing name.
            LimDrawingID = CInt(dfa(0).Item("DrawingIDP"))
            LimCategory = CInt(dfa(0).Item("CategoryIDF"))
            LimSubCategory = CInt(dfa(0).Item("SubCategoryIDF"))
           
            ' The ID is numeric, so this filter needs no quoting.
            RowLimParameters = dsLimParameters.Tables(0).Select("DrawingLibraryIDF=" & LimDrawingID)
        Catch ex As System.Exception
            MsgBox(txLimDbError, vbCritical)
        End Try
    End Sub
    
    ''' <summary>
    ''' Attaches through COM to the running GCAD.Application, makes it visible and activates its
    ''' current document. Any failure of the caught type is ignored.
    ''' </summary>
    Sub AcadActivate()
        Try
            Dim Acad As GcadVbaLib.GcadApplication = GetObject(, "GCAD.Application")

            Acad.Visible = True
            Acad.ActiveDocument.Activate()
            
        Catch ex As GrxCAD.Runtime.Exception
        End Try
    End Sub
    
    ''' <summary>
    ''' Fills Acad and AcDoc from the running application. The second attempt repeats the lookup and
    ''' also makes the application visible.
    ''' </summary>
    Sub AcInit()
        Try
            Acad = GetObject(, "GCAD.Application")
            AcDoc = Acad.ActiveDocument
        Catch ex As GrxCAD.Runtime.Exception
            Try
                Acad = GetObject(, "GCAD.Application")
                AcDoc = Acad.ActiveDocument
                Acad.Visible = True
            Catch ex2 As GrxCAD.Runtime.Exception
            End Try
        End Try
    End Sub
    
    
    'Empfaenger von Events:
    
    Public Event SaveCtrlLayers()
    
    ''' <summary>
    ''' Each DwgChanged handler passes its own palette set and control to HidePaletteSet. A new tool
    ''' needs both a field pair and a handler like these.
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
    ''' A user Hide (PaletteHidden False) disables the control and clears RestoreMe, so
    ''' HidePaletteSet will not reopen it. Show sets both back to True. Other states change nothing.
    ''' </summary>
    Private Sub PsStateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs, ByVal myCtrl As Object)
        

        Dim thisSet As PaletteSet = CType(sender, PaletteSet)
        

        ' Wird weitergeleitet, wenn Norm geloest wird
        If e.NewState = StateEventIndex.Hide And Not PaletteHidden Then
            myCtrl.Enabled = False
            myCtrl.RestoreMe = False
        
        ElseIf e.NewState = StateEventIndex.Show Then
           
            myCtrl.Enabled = True
            myCtrl.RestoreMe = True
        
        End If
    End Sub
    
#Region "Empfaenger von PaletteStateChanged"
    ''' <summary>
    ''' Each StateChanged handler forwards to PsStateChanged together with its own control.
    ''' </summary>
    Private Sub psLayout_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psLayout.StateChanged
        PsStateChanged(sender, e, myCtrlLayout)
    End Sub
    Private Sub psAvp_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psAvp.StateChanged
        PsStateChanged(sender, e, myCtrlAvp)
    End Sub
    
    Private Sub psStairs_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psStairs.StateChanged
        PsStateChanged(sender, e, myCtrlStair)
    End Sub
    
    Private Sub psMacro_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psMacro.StateChanged
        PsStateChanged(sender, e, myCtrlMacro)
    End Sub
    
    Private Sub psScrew_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psScrew.StateChanged
        PsStateChanged(sender, e, myCtrlScrew)
    End Sub
    
    Private Sub psFrame_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psFrame.StateChanged
        PsStateChanged(sender, e, myCtrlFrame)
    End Sub
    
    Private Sub psGlaze_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psGlaze.StateChanged
        PsStateChanged(sender, e, myCtrlGlaze)
    End Sub
    
    Private Sub psProfile_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psProfile.StateChanged
        PsStateChanged(sender, e, myCtrlProfile)
    End Sub
    
    Private Sub psObjname_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psObjname.StateChanged
        PsStateChanged(sender, e, myCtrlObjname)
    End Sub
    
    Private Sub psGirth_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psGirth.StateChanged
        PsStateChanged(sender, e, myCtrlGirth)
    End Sub
    
    Private Sub psSection_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psSection.StateChanged
        PsStateChanged(sender, e, myCtrlSection)
    End Sub
        
    Private Sub psObjExp_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psObjExp.StateChanged
        PsStateChanged(sender, e, myCtrlObjExp)
    End Sub
    
    Private Sub psLayers_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psLayers.StateChanged
        PsStateChanged(sender, e, myCtrlLayers)
    End Sub
    
    Private Sub psGlassRailing_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psGlassRailing.StateChanged
        PsStateChanged(sender, e, myCtrlGlassRailing)
    End Sub
    
    Private Sub psPowertools_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psPowertools.StateChanged
        PsStateChanged(sender, e, myCtrlPowertools)
    End Sub
    
    Private Sub psVariables_StateChanged(ByVal sender As Object, ByVal e As GrxCAD.Windows.PaletteSetStateEventArgs) _
        Handles psVariables.StateChanged
        PsStateChanged(sender, e, myCtrlVariables)
    End Sub
    
#End Region
    
End Module
