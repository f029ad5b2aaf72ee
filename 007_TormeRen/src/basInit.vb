' Holds start-up state for a Bricscad plug-in: it finds its install folder from a loaded DLL,
' checks a licence serial and starts an external registration program when needed, then reads the
' installation ini and the per-user registry to choose SQL Server or Jet/OLE DB. Four lookup
' tables are loaded into shared DataSets, and a drawing name is resolved to its drawing, category
' and sub-category IDs and its parameter rows. IniRead (called by dbini) must run before the query
' methods, because they depend on dbVersion and on the connection that dbini creates. The palette
' regions keep each palette set and its control in step: DwgChanged events hide or restore a
' palette depending on whether a drawing is open, and StateChanged events record whether the user
' closed it.
Imports DORNERIO
Imports TormeRen.ANT_INI
Imports System.IO
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports ANT_CheckReg

Public Module basInit

    Public SqlPath As String
    Public SqlServer As String
    Public dbPath As String
    ''' <summary>
    ''' When True, several catch blocks show the error text in a message box; when False they fail
    ''' silently.
    ''' </summary>
    Public Diag As Boolean
    ''' <summary>
    ''' Created in dbini, given a reference to itself and then the database type and connection
    ''' string.
    ''' </summary>
    Public g_obj_MD As doMD
    ''' <summary>
    ''' Filled by Translate, either from the registry or from a default path that is then written
    ''' back.
    ''' </summary>
    Public xmlpath As String = ""
    Public hnd As IntPtr
    ''' <summary>
    ''' Used by GetId and CheckRefresh to read the serial and expiry date from the licence file.
    ''' </summary>
    Private Reg As New ClsCheckReg

    ''' <summary>
    ''' Module fields initialise in declaration order, so Doc must be set before MyAppPath uses its
    ''' database, and MyAppPath before AppPath.
    ''' </summary>
    Private Doc As Bricscad.ApplicationServices.Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
    ''' <summary>
    ''' FindFile searches the host's support paths for the DLL and returns its full path, whose
    ''' parent folder becomes AppPath.
    ''' </summary>
    Dim MyAppPath As String = Teigha.DatabaseServices.HostApplicationServices.Current.FindFile("TELVOVAN-ToolsBr.dll", Doc.Database, Teigha.DatabaseServices.FindFileHint.Default)
    ''' <summary>
    ''' AppPath is the folder holding TELVOVAN-ToolsBr.dll, and LIMInfo.ini and TelreVia.exe are
    ''' looked up there.
    ''' </summary>
    Public AppPath As String = Directory.GetParent(MyAppPath).ToString
    Public AppPathTools As String = AppPath
    ''' <summary>
    ''' These arrays are refilled each time GetId runs; the integer literals are converted to
    ''' strings such as "100".
    ''' </summary>
    Public ValidSNPro() As String
    Public ValidSNStd() As String
    Public ValidSNTools() As String

    ''' <summary>
    ''' Release number used both in the default prefix and in the default language file name.
    ''' </summary>
    Public TelvovanRelNo As String = "10"
    Public PaletteLoading As Boolean = True
    ''' <summary>
    ''' Set to True only while HidePaletteSet hides a palette itself, so that PsStateChanged can
    ''' tell a program hide from a user close.
    ''' </summary>
    Public PaletteHidden As Boolean = False
#Region "Lock Dialog"

    ''' <summary>
    ''' Returns the licence serial, or "0" if anything throws. CheckReg treats "0" as unregistered.
    ''' </summary>
    Public Function GetId() As String
        ValidSNPro = New String() {100, 101}
        ValidSNStd = New String() {100, 101, 102, 103}
        ValidSNTools = New String() {100, 101, 102, 103, 104, 105}
        Try
            Dim Pre As String
            Dim Sn As String
            ' The prefix comes from key Prefix in section Installation; with no ini file it starts
            ' empty.
            If System.IO.File.Exists(AppPath & "\LIMInfo.ini") Then
                Dim iniFile As New ANT_INI.Files.IniReader(AppPath & "\LIMInfo.ini")
                iniFile.Section = "Installation"
                Pre = iniFile.ReadString("Prefix")
            Else
                Pre = ""
            End If
            ' With no ini or an empty Prefix, the licence file is
            ' CommonApplicationData\CALDATEC\TELVOVAN10\lic_N.xml.
            If Pre = "" Then Pre = "TELVOVAN" & TelvovanRelNo
            Dim path As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & Pre & "\lic_N.xml"

            ' Whatever GetSerial returns is passed back unchanged; only an exception turns the
            ' result into "0".
            Sn = Reg.GetSerial(path)
            Return Sn
        Catch
        End Try
        Return "0"
    End Function


    ''' <summary>
    ''' With no serial, it runs the registration program and waits for it to exit; with a serial,
    ''' CheckRefresh may start it without waiting. A final GetId decides the result.
    ''' </summary>
    Public Function CheckReg() As Boolean
        Try
            Dim Sn As String
            Sn = GetId()
            If Sn = "0" Then
                RegisterNew(True)
                Sn = GetId()
            Else
                CheckRefresh()
            End If

            ' Re-read after either branch so that a serial written by the registration program
            ' counts.
            Sn = GetId()
            If Sn = "0" Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' Any exception counts as not registered.
            If Diag Then MsgBox("CheckRegistration: " & Err.Description, vbSystemModal)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' With Wait True, Shell blocks until the program exits. Arg is appended after a single space,
    ''' so Arg "x" gives "&lt;AppPath&gt;\TelreVia.exe x".
    ''' </summary>
    Public Sub RegisterNew(ByVal Wait As Boolean, Optional ByVal Arg As String = "")
        Dim AppReg As String

        Try
            AppReg = AppPath & "\TelreVia.exe"
            If Arg <> "" Then AppReg = AppReg & " " & Arg
            Shell(AppReg, AppWinStyle.NormalFocus, Wait)
        Catch ex As Exception
            If Diag Then MsgBox("Registration: " & Err.Description, vbSystemModal)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same prefix and licence path rules as GetId, then compares the expiry date with
    ''' today.
    ''' </summary>
    Public Sub CheckRefresh()
        Try
            Dim Pre As String
            If System.IO.File.Exists(AppPath & "\LIMInfo.ini") Then
                Dim iniFile As New ANT_INI.Files.IniReader(AppPath & "\LIMInfo.ini")
                iniFile.Section = "Installation"
                Pre = iniFile.ReadString("Prefix")
            Else
                Pre = ""
            End If
            If Pre = "" Then Pre = "TELVOVAN" & TelvovanRelNo
            Dim path As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & Pre & "\lic_N.xml"
            Dim ExpiryDate As Date = Reg.GetExpiryDate(path)
            ' DateDiff counts whole days from now to expiry. 10 days left gives 10 < 31 and starts
            ' the program; 40 days does nothing. An expiry already past gives a negative count,
            ' which also starts it.
            If DateDiff(DateInterval.Day, Now, ExpiryDate) < 31 Then
                ' The program is started without waiting, and a launch failure is ignored even
                ' when Diag is on.
                Try
                    Dim AppReg As String
                    AppReg = AppPath & "\TelreVia.exe"
                    Shell(AppReg, AppWinStyle.NormalFocus, False)
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
            If Diag Then MsgBox("RegistrationRefresh: " & Err.Description, vbSystemModal)
        End Try
    End Sub

#End Region
#Region "ANT-LIM Init"

    ''' <summary>
    ''' Only "SQL" selects SQL Server; any other value, including empty, takes the OLE DB path in
    ''' dbini and in every query method.
    ''' </summary>
    Public dbVersion As String = "" 'SQL, ACCESS, XML
    ''' <summary>
    ''' Resolves the language XML path per prefix and the language number from the per-user
    ''' registry.
    ''' </summary>
    Public Sub Translate()
        ' txtVersion is read from the ini only once. If it is still empty, the prefix falls back
        ' to TELVOVAN10 while TelvovanRelNo is 10.
        If txtVersion = "" Then IniRead()
        If txtVersion = "" Then txtVersion = "TELVOVAN" & TelvovanRelNo
        ' The registry key path is built from the prefix, so each prefix keeps its own xmlPath
        ' value.
        xmlpath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & txtVersion & "\xmlPath")
        If xmlpath = "" Then
            ' With that prefix the default is
            ' CommonApplicationData\CALDATEC\TELVOVAN10\LanguageM10.xml. It is written back so
            ' that later runs read the same path.
            xmlpath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & txtVersion & "\LanguageM" & TelvovanRelNo & ".xml"
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & txtVersion & "\xmlPath", xmlpath)
        End If
        Dim tStr As String
        tStr = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\Language")
        ' With no stored language, Lang keeps its current value, which starts at 4.
        If tStr = "" Then Exit Sub
        ' A non-numeric value raises a format exception out of Translate, since this sub has no
        ' handler.
        Lang = Convert.ToInt16(tStr)
    End Sub

    ''' <summary>
    ''' Values from the ini take priority; the registry dbVersion only fills a gap.
    ''' </summary>
    Public Sub IniRead()
        If System.IO.File.Exists(AppPath & "\LIMInfo.ini") Then
            Dim iniFile As New ANT_INI.Files.IniReader(AppPath & "\LIMInfo.ini")
            iniFile.Section = "Installation"
            txtVersion = iniFile.ReadString("Prefix")
            dbVersion = iniFile.ReadString("dbVersion")
        End If
        ' Without a prefix it shows a message and returns before the registry lookup, so dbVersion
        ' stays as the ini left it.
        If txtVersion = "" Then
            MsgBox(txIniFileNotFound, MsgBoxStyle.Critical)
            Exit Sub
        End If
        Dim tdbVersion As String = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\dbVersion")
        If dbVersion = "" Then dbVersion = tdbVersion
        ' The registry value is written only when it is empty, so an existing one is never
        ' overwritten, even if the ini differs.
        If tdbVersion = "" And Not dbVersion = "" Then set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\dbVersion", dbVersion)
    End Sub

    ''' <summary>
    ''' Builds g_obj_MD and exactly one of LimSQL or LimDb, depending on dbVersion; neither
    ''' connection is opened here.
    ''' </summary>
    Public Sub dbini()
        g_obj_MD = New doMD
        g_obj_MD.MD = g_obj_MD
        IniRead()
        If dbVersion = "SQL" Then
            Try
                Dim provider As String

                SqlPath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\sqlpath")
                SqlServer = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\sqlserver")
                provider = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\SQLConnString")

                ' Each empty registry value falls back to a default: a database under common
                ' application data and a local SQL Express instance.
                If SqlPath = "" Then SqlPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\dbLIM.mdf"
                If SqlServer = "" Then SqlServer = ".\sqlexpress"
                ' A connection string stored in the registry is used whole; SqlServer only goes
                ' into the default string.
                If provider = "" Then provider = "Data Source=" & SqlServer & ";Initial Catalog=dbLIM; user id=SA; password=<sql-password>"

                g_obj_MD.DATABASE_TYPE = doMD.DataBase.SQL_SERVER
                LimSQL = New SqlClient.SqlConnection(provider)
                g_obj_MD.CONNECTIONSTRING = provider
            Catch ex As Exception
                ' Unlike the other handlers, this error is always shown, whatever Diag is set to.
                MessageBox.Show("Error: " & vbCrLf & vbCrLf & Err.Number & vbCrLf & Err.Source & vbCrLf & Err.Description, "LIM Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            ' The same Jet connection string is stored in g_obj_MD and used for LimDb.
            g_obj_MD.DATABASE_TYPE = doMD.DataBase.OLE_DB
            dbPath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\dbpath")
            If dbPath = "" Then dbPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\dbLIM.mdb"
            If Diag Then MsgBox("DBPath = " & dbPath)
            g_obj_MD.CONNECTIONSTRING = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbPath & "; Jet OLEDB:Database Password=<db-password>"
            Try
                'Give Access to the database
                LimDb = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbPath & "; Jet OLEDB:Database Password=<db-password>")

            Catch ex As Exception
            End Try
            ' dbpath is written back only when the file exists, so a path to a missing file is not
            ' saved.
            If System.IO.File.Exists(dbPath) Then
                ' The LIM subkey is created first when it does not exist, and the value is set in
                ' both cases.
                If IsNothing(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CALDATEC\LIM")) Then
                    create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM")
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\dbpath", dbPath)
                Else
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\LIM\dbpath", dbPath)
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Only the connection that matches dbVersion is assigned by dbini; the other stays Nothing.
    ''' </summary>
    Public LimDb As OleDb.OleDbConnection
    Public LimSQL As SqlClient.SqlConnection
    Public dsLimCategory As New DataSet("LimCategory")
    Public dsLimSubCategory As New DataSet("LimSubCategory")
    Public dsLimParameters As New DataSet("LimParameters")
    Public dsLimDrawings As New DataSet("LimDrawings")
    ''' <summary>
    ''' The OLE DB adapters are kept in fields, while the SQL adapters are locals discarded after
    ''' Fill.
    ''' </summary>
    Public daLimCategory As OleDbDataAdapter
    Public daLimSubCategory As OleDbDataAdapter
    Public daLimParameters As OleDbDataAdapter
    Public daLimDrawings As OleDbDataAdapter
    ''' <summary>
    ''' Filled by LimdbSearchParameters with the parameter rows of the last drawing found.
    ''' </summary>
    Public RowLimParameters() As DataRow
    ''' <summary>
    ''' These three IDs are set by LimdbSearchParameters and keep their previous values when a
    ''' search fails.
    ''' </summary>
    Public LimCategory As Integer = 0
    Public LimSubCategory As Integer = 0
    Public LimDrawingID As Integer = 0
    Public Lang As Integer = 4

    'Query Categories
    Public Sub LimdbQueryCategory()
        Dim sqlstring As String = "SELECT * FROM tbCategory"
        If dbVersion = "SQL" Then
            Dim da As New SqlClient.SqlDataAdapter(sqlstring, LimSQL)
            ' Clearing before Fill stops repeated calls from duplicating rows. Fill opens and
            ' closes the connection itself when it is closed.
            dsLimCategory.Clear()
            da.Fill(dsLimCategory)
        Else
            daLimCategory = New OleDbDataAdapter(sqlstring, LimDb)
            dsLimCategory.Clear()
            daLimCategory.Fill(dsLimCategory)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as LimdbQueryCategory, for the sub-category table.
    ''' </summary>
    Public Sub LimdbQuerySubCategory()
        Dim sqlstring As String = "SELECT * FROM tbSubCategory"
        If dbVersion = "SQL" Then
            Dim da As New SqlClient.SqlDataAdapter(sqlstring, LimSQL)
            dsLimSubCategory.Clear()
            da.Fill(dsLimSubCategory)
        Else
            daLimSubCategory = New OleDbDataAdapter(sqlstring, LimDb)
            dsLimSubCategory.Clear()
            daLimSubCategory.Fill(dsLimSubCategory)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, loading every drawing parameter row for later filtering.
    ''' </summary>
    Public Sub LimdbQueryParameters()
        Dim sqlstring As String = "SELECT * FROM tbDrawingParameters"
        If dbVersion = "SQL" Then
            Dim da As New SqlClient.SqlDataAdapter
            da = New SqlClient.SqlDataAdapter(sqlstring, LimSQL)
            dsLimParameters.Clear()
            da.Fill(dsLimParameters)
        Else
            daLimParameters = New OleDbDataAdapter(sqlstring, LimDb)
            dsLimParameters.Clear()
            daLimParameters.Fill(dsLimParameters)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, loading the drawing library used to look up drawings by file name.
    ''' </summary>
    Public Sub LimdbQueryDrawings()
        Dim sqlstring As String = "SELECT * FROM tbDrawingLibrary"
        If dbVersion = "SQL" Then
            Dim da As New SqlClient.SqlDataAdapter
            da = New SqlClient.SqlDataAdapter(sqlstring, LimSQL)
            dsLimDrawings.Clear()
            da.Fill(dsLimDrawings)
        Else
            daLimDrawings = New OleDbDataAdapter(sqlstring, LimDb)
            dsLimDrawings.Clear()
            daLimDrawings.Fill(dsLimDrawings)
        End If
    End Sub

    'Search for Parameters for a Drawing
    Public Sub LimdbSearchParameters(ByVal DrawingName As String)
        Try
            ' The tables are loaded lazily: a DataSet with no table yet is filled on first use.
            If dsLimDrawings.Tables.Count = 0 Then LimdbQueryDrawings()
            If dsLimParameters.Tables.Count = 0 Then LimdbQueryParameters()
            ' ".dwg" is appended and single quotes are doubled for the Select filter, so A'B
            ' becomes NameOfDrawing='A''B.dwg'.
            Dim tName As String = DrawingName & ".dwg"
            Dim RowLimDrawings() As DataRow = dsLimDrawings.Tables(0).Select("NameOfDrawing='" & tName.Replace("'", "''") & "'")
            ' With no matching drawing, indexing row 0 throws, and the handler below shows the
            ' error message.
            LimDrawingID = RowLimDrawings(0).Item("DrawingIDP")
            LimCategory = RowLimDrawings(0).Item("CategoryIDF")
            LimSubCategory = RowLimDrawings(0).Item("SubCategoryIDF")
            ' Parameter rows are matched on the drawing ID that was just found.
            RowLimParameters = dsLimParameters.Tables(0).Select("DrawingLibraryIDF=" & LimDrawingID)
        Catch ex As Exception
            MsgBox(txLimDbError, MsgBoxStyle.Critical)
        End Try
    End Sub
#End Region

    <Runtime.InteropServices.DllImport("user32.dll")> _
    Private Function SwitchToThisWindow(ByVal hWnd As System.IntPtr, ByVal fAltTab As Boolean) As Boolean
    End Function
    ''' <summary>
    ''' Refreshes the COM references, then brings the application window to the front by its
    ''' caption.
    ''' </summary>
    Public Sub AcadActivate()
        Call AcInit()
        AppActivate(Acad.ActiveDocument.Application.Caption)
    End Sub
    Public Sub AcInit()
        Try
            ' GetObject with no path attaches to a running instance by ProgID. The retry also
            ' makes it visible, and if both attempts fail the earlier references stay.
            Acad = GetObject(, "BricscadApp.AcadApplication")
            AcDoc = Acad.ActiveDocument
        Catch ex As Exception
            Try
                Acad = GetObject(, "BricscadApp.AcadApplication")
                AcDoc = Acad.ActiveDocument
                Acad.Visible = True
            Catch ex2 As Exception
            End Try
        End Try
    End Sub

    Public Event SaveCtrlLayers()
    ''' <summary>
    ''' myCtrl is late-bound and must expose Enabled and RestoreMe. With no drawing open, a visible
    ''' palette is hidden and its control disabled; once a drawing is open, it is shown again only
    ''' if RestoreMe is set.
    ''' </summary>
    Private Sub HidePaletteSet(ps As Bricscad.Windows.PaletteSet, myCtrl As Object)
        Dim currentDwgFullName As String = GetCurrentDrawingFullname()
        If ps Is Nothing = False Then
            If currentDwgFullName = "" Then
                If ps.Visible Then
                    ' The flag is raised around the hide so that the Hide state change caused by
                    ' setting Visible is not taken as the user closing the palette.
                    PaletteHidden = True
                    ps.Visible = False
                    PaletteHidden = False
                    myCtrl.Enabled = False 'To avoid re-opening
                End If
            Else
                If myCtrl.RestoreMe = True Then
                    ps.Visible = True
                    myCtrl.Enabled = True
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' A Hide made by the user clears RestoreMe, so HidePaletteSet will not reopen that palette; a
    ''' Show sets it again.
    ''' </summary>
    Private Sub PsStateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs, ByVal myCtrl As Object)
        Dim ps As Bricscad.Windows.PaletteSet = DirectCast(sender, Bricscad.Windows.PaletteSet)
        If e.NewState = Bricscad.Windows.StateEventIndex.Hide And PaletteHidden = False Then
            myCtrl.Enabled = False
            myCtrl.RestoreMe = False
        ElseIf e.NewState = Bricscad.Windows.StateEventIndex.Show Then
            myCtrl.Enabled = True
            myCtrl.RestoreMe = True
        End If
    End Sub

    Public Sub psLayers_PaletteSetDestroy()
        ' Saves the layers control settings when its palette set is destroyed.
        myCtrlLayers.SaveSettings()
    End Sub
    Public Sub psLayout_PaletteSetDestroy()
        ' The layout control saves its settings and then calls UnlockXmlDb.
        myCtrlLayout.SaveSettings()
        myCtrlLayout.UnlockXmlDb()
    End Sub


#Region "PalletSet"
    ''' <summary>
    ''' Each palette set pairs with the control of the same suffix below; the handlers route both
    ''' through the shared helpers.
    ''' </summary>
    Public WithEvents psStairs As Bricscad.Windows.PaletteSet
    Public WithEvents psMacro As Bricscad.Windows.PaletteSet
    Public WithEvents psScrew As Bricscad.Windows.PaletteSet
    Public WithEvents psFrame As Bricscad.Windows.PaletteSet
    Public WithEvents psGlaze As Bricscad.Windows.PaletteSet
    Public WithEvents psProfile As Bricscad.Windows.PaletteSet
    Public WithEvents psObjname As Bricscad.Windows.PaletteSet
    Public WithEvents psGirth As Bricscad.Windows.PaletteSet
    Public WithEvents psAvp As Bricscad.Windows.PaletteSet
    Public WithEvents psLayout As Bricscad.Windows.PaletteSet
    Public WithEvents psSection As Bricscad.Windows.PaletteSet
    Public WithEvents psObjExp As Bricscad.Windows.PaletteSet
    Public WithEvents psLayers As Bricscad.Windows.PaletteSet
    Public WithEvents psGlassRailing As Bricscad.Windows.PaletteSet
    Public WithEvents psPowertools As Bricscad.Windows.PaletteSet
    Public WithEvents psVariables As Bricscad.Windows.PaletteSet
    ''' <summary>
    ''' Declared WithEvents so that the DwgChanged handlers below can bind with Handles.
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

#Region "DwgChanged"
    ''' <summary>
    ''' Every DwgChanged handler passes its own palette and control to HidePaletteSet.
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
#End Region

#Region "StateChanged"
    ''' <summary>
    ''' Every StateChanged handler passes its own control to PsStateChanged to update Enabled and
    ''' RestoreMe.
    ''' </summary>
    Private Sub psLayout_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psLayout.StateChanged
        PsStateChanged(sender, e, myCtrlLayout)
    End Sub
    Private Sub psAvp_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psAvp.StateChanged
        PsStateChanged(sender, e, myCtrlAvp)
    End Sub
    Private Sub psStairs_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psStairs.StateChanged
        PsStateChanged(sender, e, myCtrlStair)
    End Sub
    Private Sub psMacro_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psMacro.StateChanged
        PsStateChanged(sender, e, myCtrlMacro)
    End Sub
    Private Sub psScrew_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psScrew.StateChanged
        PsStateChanged(sender, e, myCtrlScrew)
    End Sub
    Private Sub psFrame_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psFrame.StateChanged
        PsStateChanged(sender, e, myCtrlFrame)
    End Sub
    Private Sub psGlaze_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psGlaze.StateChanged
        PsStateChanged(sender, e, myCtrlGlaze)
    End Sub
    Private Sub psProfile_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psProfile.StateChanged
        PsStateChanged(sender, e, myCtrlProfile)
    End Sub
    Private Sub psObjname_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psObjname.StateChanged
        PsStateChanged(sender, e, myCtrlObjname)
    End Sub
    Private Sub psGirth_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psGirth.StateChanged
        PsStateChanged(sender, e, myCtrlGirth)
    End Sub
    Private Sub psSection_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psSection.StateChanged
        PsStateChanged(sender, e, myCtrlSection)
    End Sub
    Private Sub psObjExp_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psObjExp.StateChanged
        PsStateChanged(sender, e, myCtrlObjExp)
    End Sub
    Private Sub psLayers_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psLayers.StateChanged
        PsStateChanged(sender, e, myCtrlLayers)
    End Sub
    Private Sub psGlassRailing_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psGlassRailing.StateChanged
        PsStateChanged(sender, e, myCtrlGlassRailing)
    End Sub
    Private Sub psPowertools_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psPowertools.StateChanged
        PsStateChanged(sender, e, myCtrlPowertools)
    End Sub
    Private Sub psVariables_StateChanged(ByVal sender As Object, ByVal e As Bricscad.Windows.PaletteSetStateEventArgs) Handles psVariables.StateChanged
        ' The variables palette follows the same rule as the others.
        PsStateChanged(sender, e, myCtrlVariables)
    End Sub
#End Region

#End Region

End Module
