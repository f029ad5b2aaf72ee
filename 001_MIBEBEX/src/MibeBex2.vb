' Prepares the current user's CAD profile for a set of add-in tools and then starts the chosen CAD
' executable. Start drives the whole run: it reads the command-line flag, stops when another
' instance responds, takes AppVersion from the INI file, widens the rights on the shared data
' folder and resolves the language XML path. getCurrentAutoCADVersion then asks the user for an
' installed version and a language and sets m_str_ACADCurrentVersion, Program, Language and
' LanguageName. getCurrentACADValue and getCurrentAutoCADPath need those fields, so they must run
' after it. Start then builds the profile registry keys from the results, extends the search and
' trusted paths, copies plot styles, updates or creates the menu's .mnl file and shells the
' executable.
Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports MIBEBEX.Caldatec
Imports System.Data
Public Class MibeBex2
    ''' <summary>
    ''' Only getCurrentAutoCADVersion sets it. Besides R-style keys it can hold a plain year such as
    ''' "2015" or a bitness key such as "V15x64". It is empty when no version was chosen.
    ''' </summary>
    Dim m_str_ACADCurrentVersion As String ' Enthält zur Laufzeit die Registryschluessel-Version des AutoCAD (bspw: R17.0)
    ''' <summary>
    ''' Install folder found by getCurrentAutoCADPath. Start appends the executable name to it, and
    ''' it stays empty when neither registry view holds a location.
    ''' </summary>
    Dim m_str_ACADPath As String
    Dim m_str_CurrentUser As String
    ''' <summary>
    ''' The CurVer value of the chosen version, read by getCurrentACADValue. It is the path segment
    ''' that follows the version in every profile, location and product key built here.
    ''' </summary>
    Dim m_str_ACADValue As String
    ''' <summary>
    ''' Filled only by getProductNameShort.
    ''' </summary>
    Dim m_str_ProductNameShort As String
    ''' <summary>
    ''' Column index into the translation table. The default is 3, the "En" argument gives 4, and a
    ''' language picked in the dialog overrides it only when its Tag is above 3.
    ''' </summary>
    Dim Language As Integer = 3
    ''' <summary>
    ''' Display text of the chosen language. Start uppercases its first letter into LanguageSuffix
    ''' and uses "D" while it is empty.
    ''' </summary>
    Dim LanguageName As String = ""
    ''' <summary>
    ''' Starts as "acad", and only getCurrentAutoCADVersion changes it. Start, getCurrentACADValue
    ''' and getCurrentAutoCADPath branch on it, and Start exits when it holds none of the four
    ''' handled values.
    ''' </summary>
    Dim Program As String = "acad"
    Dim frmLanguage As ANT_Trans.transLang
    'Language codes: 3=Germany, 
    Public diag As Boolean
    Dim acadonly As Boolean = False

    ''' <summary>
    ''' Prefix from the INI file, "PWT10" by default. It names the registry subkey and the data
    ''' folder, and the characters from position 4 onward give the language file number.
    ''' </summary>
    Public AppVersion As String = ""

    ''' <summary>
    ''' The message texts are public fields. This instance is passed to frmLanguage.Init together
    ''' with the language file path.
    ''' </summary>
    Public txAlreadyStarted As String = "bereits gestartet, wird beendet"
    Public txIniError As String = "INI-Datei wurde nicht gefunden oder ist unvollständig"
    ''' <summary>
    ''' Also used as an account name: Start grants the folder rights to this group name first and
    ''' falls back to "Everyone" if that throws.
    ''' </summary>
    Public txSystemEveryone As String = "Jeder"
    Public txUserRights1 As String = "Berechtigungen konnten nicht angepasst werden. Bitte melden Sie sich als Administrator an"
    Public txUserRights2 As String = " und erteilen Sie Schreibrechte für alle Benutzer für den Ordner:"
    Public txErrorAcad As String = "Fehler beim Lesen der AutoCAD-Umgebung"
    Public txCloseAcad As String = "Bitte zuerst AutoCAD beenden!"
    Public txTemplateError As String = "Die erforderliche Benutzerprofil-Vorlagedatei wurde nicht gefunden!"
    Public txCheckSetup As String = "Bitte überprüfen Sie die Installation"
    Public txEscaped As String = "Vorgang abgebrochen"
    Public txNoAcad As String = "Keine gültige CAD-Version gefunden"

    ''' <summary>
    ''' Runs the launch in one pass. Early failures such as a running instance, a cancelled dialog
    ''' or a missing version return before any profile key is written. INI read errors and
    ''' data-folder creation errors are shown and the run carries on.
    ''' </summary>
    Sub Start()
        ' Created before anything else because Init is called on it later in this method, once the
        ' XML path is known.
        frmLanguage = New ANT_Trans.transLang()
        Dim xmlPath1 As String
        Dim caldatecString As String = ""

        ' Only the first argument is examined, so "diag" and "En" exclude each other. With no
        ' argument, diag stays False and Language stays 3.
        If System.Environment.GetCommandLineArgs().Length > 1 Then
            If System.Environment.GetCommandLineArgs()(1) = "diag" Then
                diag = True
            Else
                diag = False
            End If

            If System.Environment.GetCommandLineArgs()(1) = "En" Then
                Language = 4
            End If
        End If


        If diag Then
            MsgBox("Diag-mode enabled")
        End If


        ' The list includes this process, so a count above 1 means at least one more process has
        ' this name. The launch stops only if the entry at index 1 is responding.
        Dim procl() As Process = Process.GetProcessesByName("mibebex")

        If Not IsNothing(procl) Then
            If procl.Count > 1 Then
                If procl(1).Responding Then
                    If diag Then
                        MsgBox("MIBEBEX.exe " & txAlreadyStarted)
                    End If
                    Exit Sub
                End If
            End If
        End If

        Dim iniFile As ANT_INI.Files.IniReader
        iniFile = Nothing
        ' Set before the Try so the default holds when the INI file is missing or reading it
        ' throws.
        AppVersion = "PWT10"

        Try
            If System.IO.File.Exists(Application.StartupPath & "\" & "LIMInfo.ini") Then

                If diag Then
                    MsgBox("LIMInfo.ini found: " & Application.StartupPath & "\" & "LIMInfo.ini")
                End If

                iniFile = New ANT_INI.Files.IniReader(Application.StartupPath & "\" & "LIMInfo.ini")

                ' The prefix comes from the Prefix entry of the Installation section.
                iniFile.Section = "Installation"
                AppVersion = iniFile.ReadString("Prefix")
                If diag Then
                    MsgBox("LIMInfo.ini Prefix = " & AppVersion)
                End If

                ' An empty Prefix takes the default, which is written back; if that fails, the
                ' launch stops with txIniError.
                If AppVersion = "" Then
                    Try
                        AppVersion = "PWT10"
                        iniFile.Write("Installation", "Prefix", AppVersion)
                    Catch ex As Exception
                        MsgBox(txIniError, MsgBoxStyle.Critical)
                        Exit Sub
                    End Try
                End If
            Else
                If diag Then
                    MsgBox("LIMInfo.ini not found")
                End If
            End If


        Catch ex As Exception
            ' Any exception while reading the INI file is shown, and the run continues with
            ' whatever AppVersion holds at that point.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try

        ' The shared folder under CommonApplicationData. The rule added below uses
        ' ContainerInherit, ObjectInherit and InheritOnly, so it applies to the folder's children
        ' and not to the folder itself.
        Dim BaseFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC"
        Try
            Try
                ' Tries the group name from txSystemEveryone first; if that call throws, the
                ' English "Everyone" is tried and its failure is ignored.
                AddDirectorySecurity(BaseFolder, txSystemEveryone, FileSystemRights.FullControl, AccessControlType.Allow)
            Catch ex As Exception
                Try
                    AddDirectorySecurity(BaseFolder, "Everyone", FileSystemRights.FullControl, AccessControlType.Allow)
                Catch ex2 As Exception
                End Try
            End Try
        Catch ex As Exception
            MsgBox(txUserRights1 & vbCr & txUserRights2 & BaseFolder & " ", MsgBoxStyle.OkOnly)
            Exit Sub
        End Try

        ' For "PWT10" this gives "10", so the file becomes LanguageM10.xml. Mid gives "" for a
        ' prefix shorter than 4 characters.
        Dim AppP As String = Mid(AppVersion, 4)

        ' The path is stored on first run, for example
        ' CommonApplicationData\CALDATEC\PWT10\LanguageM10.xml. Later runs use the stored value.
        xmlPath1 = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & AppVersion & "\xmlPath")
        ' A stored path is kept even when its file no longer exists. In that case Init below is
        ' skipped, and the message texts keep their declared values.
        If xmlPath1 = "" Then
            xmlPath1 = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & AppVersion & "\LanguageM" & AppP & ".xml"
            ' The subkey is created first so that the value can be written under it.
            basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & AppVersion)
            basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & AppVersion & "\xmlPath", xmlPath1)
        End If

        If System.IO.File.Exists(xmlPath1) Then
            frmLanguage.Init(Language, Me, xmlPath1)
        End If

        If diag Then
            MsgBox("xmlpath: " & xmlPath1)
        End If

        ' Makes sure the per-prefix data folder exists. A failure is shown, and the launch
        ' continues.
        Dim di As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & AppVersion)
        Try
            If di.Exists Then

            Else
                di.Create()
            End If

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try

        Try
            ' getCurrentAutoCADVersion shows its own message when it returns False, so Start just
            ' exits. It also sets Program and Language, which every step below depends on.
            If Not getCurrentAutoCADVersion() Then
                Exit Sub
            End If

            If (m_str_ACADCurrentVersion = "") Then
                MsgBox(txNoAcad, MsgBoxStyle.SystemModal)
                Return
            End If

            ' Order matters: the CurVer value needs the version, and the install path lookup needs
            ' both the version and the CurVer value.
            getCurrentACADValue()
            getCurrentAutoCADPath()

        Catch ex As Exception
            ' Errors raised by getCurrentAutoCADVersion end up here. They are shown after
            ' txErrorAcad, and the launch stops.
            MsgBox(txErrorAcad & ": " & Err.Description, MsgBoxStyle.SystemModal)
            Exit Sub
        End Try

        If diag Then
            MsgBox("m_str_ACADPath = " & m_str_ACADPath, MsgBoxStyle.Information)
            MsgBox("CurrentDirectory = " & System.Environment.CurrentDirectory, MsgBoxStyle.Information)
        End If

        ' Only a language above the default is stored. With Language 3, the registry entry is left
        ' as it was.
        If Language > 3 Then
            basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations")
            basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\Language", Language)
        End If

        Dim LanguageSuffix As String = "D"
        If LanguageName <> "" Then
            LanguageSuffix = Mid(LanguageName, 1, 1).ToUpper
        End If
        Dim profile As String = ""

        Dim prof_key As String = ""
        Dim prof_key_caldatec As String = ""
        Dim menu_key As String = ""
        Dim menu_name As String = ""
        Dim srchpath_key As String = ""
        Dim srchpath_val As String = ""
        Dim plotstyle_key As String = ""

        ' Each branch builds vendor root\version\CurVer value\Profiles\ under the current user.
        ' The trailing backslash lets the profile name and subkey be appended directly.
        If Program = "acad" Then
            prof_key = "Software\Autodesk\AutoCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue & "\" & "Profiles\"
        ElseIf Program = "zwcad" Then
            prof_key = "Software\ZWSOFT\ZWCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue & "\" & "Profiles\"
        ElseIf Program = "bricscad" Then
            prof_key = "Software\Bricsys\BricsCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue & "\" & "Profiles\"
        ElseIf Program = "gstarcad" Then
            prof_key = "Software\Gstarsoft\GstarCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue & "\" & "Profiles\"
        Else
            Exit Sub
        End If

        ' Removes NUL characters that came in with the version or CurVer value so that they cannot
        ' end up inside the registry paths built below.
        prof_key = prof_key.Replace(Chr(0), "")


        ' Three branches read the Profiles path itself and one reads its CurProfile entry. Every
        ' branch except the first replaces an empty result with a fixed profile name. Each branch
        ' then names three keys: the menu file, the search path and the plot style folder.
        If Program = "acad" Then
            profile = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, prof_key) 'richtig
            menu_key = prof_key & profile & "\" & "General Configuration\MenuFile"
            srchpath_key = prof_key & profile & "\" & "General\ACAD"
            plotstyle_key = prof_key & profile & "\" & "General\PrinterStyleSheetDir"
        ElseIf Program = "zwcad" Then
            profile = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, prof_key) 'richtig
            If profile = "" Then profile = "Default"
            menu_key = prof_key & profile & "\" & "CommonSettings\MenuFile"
            srchpath_key = prof_key & profile & "\" & "Config\ZWCAD"
            plotstyle_key = prof_key & profile & "\" & "Config\PLOTSTYLETABLEPATH"
        ElseIf Program = "bricscad" Then
            profile = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, prof_key & "CurProfile") 'richtig
            If profile = "" Then profile = "Default"
            menu_key = prof_key & profile & "\" & "Config\MENUNAME"
            srchpath_key = prof_key & profile & "\" & "Config\SRCHPATH"
            plotstyle_key = prof_key & profile & "\" & "Config\PlotStylePath"
        ElseIf Program = "gstarcad" Then
            profile = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, prof_key) 'richtig
            If profile = "" Then profile = "<<Unnamed Profile>>"
            menu_key = prof_key & profile & "\" & "General Configuration\MenuFile"
            srchpath_key = prof_key & profile & "\" & "General\GCAD"
            plotstyle_key = prof_key & profile & "\" & "General\PrinterStyleSheetDir"

        End If

        menu_name = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, menu_key)

        ' Removes the menu file's extension so that ".mnl" can be appended later.
        ' FileInfo.Extension returns only the last extension, so "C:\m\menu.cuix" becomes
        ' "C:\m\menu". The ".cui" test already matches ".cuix" names too.
        If menu_name.Contains(".cui") Or menu_name.Contains(".cuix") Then
            Dim fi_cui As New System.IO.FileInfo(menu_name)

            Dim ext As String = fi_cui.Extension
            menu_name = menu_name.Substring(0, menu_name.Length - ext.Length)
        End If
        srchpath_val = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, srchpath_key)
        Dim startupDir As String = Application.StartupPath

        ' The presence check is a substring test. For "C:\a;C:\b", a separator is added, giving
        ' "C:\a;C:\b;startup;". For an empty value, LastIndexOf gives -1, which is not below
        ' Length-1 = -1, so the result is just "startup;".
        If Not srchpath_val.Contains(startupDir) Then
            If (srchpath_val.LastIndexOf(";") < srchpath_val.Length - 1) Then
                srchpath_val = srchpath_val & ";"
            End If
            srchpath_val = srchpath_val & startupDir & ";"
            basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, srchpath_key, srchpath_val)
        End If

        If Program = "acad" Then
            Try
                ' A separator is always put in front, so an empty value becomes ";startup". The
                ' menu's folder is added the same way, and any failure in this block is ignored.
                Dim trustedpaths As String = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, prof_key & profile & "\Variables\TRUSTEDPATHS")
                If Not trustedpaths.Contains(startupDir) Then
                    trustedpaths = trustedpaths & ";" & startupDir
                    basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, prof_key & profile & "\Variables\TRUSTEDPATHS", trustedpaths)
                End If
                ' The menu's folder comes from the .mnl path, so the trusted paths cover the
                ' folder the .mnl file is loaded from.
                Dim fi As New System.IO.FileInfo(menu_name & ".mnl")
                Dim caldatecAddition As String = fi.Directory.ToString
                If Not trustedpaths.Contains(caldatecAddition) Then
                    trustedpaths = trustedpaths & ";" & caldatecAddition
                    basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, prof_key & profile & "\Variables\TRUSTEDPATHS", trustedpaths)
                End If

            Catch ex As Exception
            End Try

        End If
        ' Source of the plot style files: the Plotstyle subfolder of the startup folder.
        Dim plotstyledir As String = Application.StartupPath & "\Plotstyle" & "\"
        Dim plotstyledir2 As String

        plotstyledir2 = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, plotstyle_key)
        ' When the profile's own plot style key is empty, Config\PLSTYDIR under the same profile
        ' is tried. If both are empty, no files are copied.
        If plotstyledir2 = "" Then
            plotstyle_key = prof_key & profile & "\Config\PLSTYDIR"
            plotstyledir2 = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, plotstyle_key)
        End If
        If plotstyledir2 <> "" Then
            If Not System.IO.Directory.Exists(plotstyledir2) Then
                System.IO.Directory.CreateDirectory(plotstyledir2)
            End If

            ' copy files
            If System.IO.Directory.Exists(plotstyledir) Then
                Dim fil() As String = System.IO.Directory.GetFiles(plotstyledir)
                For Each fi As String In fil
                    Dim fileI As System.IO.FileInfo = New System.IO.FileInfo(fi)
                    Dim fileJ As System.IO.FileInfo = New System.IO.FileInfo(plotstyledir2 & "\" & fileI.Name)
                    ' Files already present in the target are kept. Because CopyTo is called with
                    ' overwrite False, it would throw on an existing file, so the check also
                    ' prevents that exception.
                    If Not fileJ.Exists Then
                        fileI.CopyTo(fileJ.FullName, False)
                    End If
                Next
            End If

        End If


        ' When the menu's .mnl exists, two command lines are handed to the FileSystem helper, each
        ' as SearchString followed by Add with the same path. The first is the netload line for
        ' the chosen program. The second differs between the first branch and all others. Version
        ' "2015" gets its own DLL name, matching the file that getCurrentAutoCADVersion checked
        ' for it.
        If System.IO.File.Exists(menu_name & ".mnl") Then

            Dim caldatecSearchString As String = ""
            If Program = "acad" Then
                caldatecSearchString = "(command ""netload"" ""MBA-Tools.dll"")"
            ElseIf Program = "zwcad" Then
                If m_str_ACADCurrentVersion = "2015" Then
                    caldatecSearchString = "(command ""netload"" ""MBA-ToolsZW2015.dll"")"
                Else
                    caldatecSearchString = "(command ""netload"" ""MBA-ToolsZW.dll"")"
                End If
            ElseIf Program = "bricscad" Then
                caldatecSearchString = "(command ""_netload"" ""MBA-ToolsBr.dll"")"
            ElseIf Program = "gstarcad" Then
                caldatecSearchString = "(command ""_netload"" (findfile ""MBA-ToolsG.dll""))"
            End If

            ' SearchString has to be set before each Add call, because Add receives only the file
            ' path.
            Dim mnlFile As New Caldatec.FileSystem


            mnlFile.SearchString = caldatecSearchString
            mnlFile.Add(menu_name & ".mnl")
            If Program = "acad" Then
                mnlFile.SearchString = "(command ""MBA_LoadPowertoolsCui"")"
                mnlFile.Add(menu_name & ".mnl")
            Else
                mnlFile.SearchString = "(command ""CALDATEC-POWERTOOLS"")"
                mnlFile.Add(menu_name & ".mnl")
            End If


            mnlFile = Nothing

        Else
            ' Without an existing .mnl, a per-program template from the startup folder is copied
            ' to the menu's path. The 2015 version again has its own template.
            Dim matchstr As String = ""
            If Program = "acad" Then
                matchstr = "PowertoolsAc.mnl"
            ElseIf Program = "zwcad" Then
                If m_str_ACADCurrentVersion = "2015" Then
                    matchstr = "PowertoolsZc2015.mnl"
                Else
                    matchstr = "PowertoolsZc.mnl"
                End If

            ElseIf Program = "bricscad" Then
                matchstr = "PowertoolsBr.mnl"
            ElseIf Program = "gstarcad" Then
                matchstr = "PowertoolsG.mnl"
            End If

            Dim myFi As New System.IO.FileInfo(Application.StartupPath & "\" & matchstr)

            Dim targetFile As New System.IO.FileInfo(menu_name & ".mnl")
            If Not targetFile.Exists Then
                myFi.CopyTo(targetFile.FullName, False)
            End If

        End If
        ' Shell starts the executable without waiting for it. Any failure here is ignored, so the
        ' method ends with no message.
        Try
            If Program = "acad" Then
                Shell(m_str_ACADPath & "\" & "acad.exe", vbNormalFocus)
            ElseIf Program = "zwcad" Then
                Shell(m_str_ACADPath & "\" & "ZWCAD.exe", vbNormalFocus)
            ElseIf Program = "bricscad" Then
                Shell(m_str_ACADPath & "\" & "bricscad.exe", vbNormalFocus)
            ElseIf Program = "gstarcad" Then
                Shell("""" & m_str_ACADPath & "\" & "gcad.exe""", vbNormalFocus)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reads the folder's ACL, adds one allow rule that children inherit, and writes the ACL back.
    ''' SetAccessRuleProtection(True, True) cuts inheritance from the parent but keeps the inherited
    ''' rules as explicit copies. An account name that cannot be resolved, a missing folder or
    ''' missing rights throws, and Start relies on that for its fallback.
    ''' </summary>
    Sub AddDirectorySecurity(ByVal FileName As String, ByVal Account As String, ByVal Rights As FileSystemRights, ByVal ControlType As AccessControlType)

        ' Create a new DirectoryInfo object.
        Dim dInfo As New System.IO.DirectoryInfo(FileName)

        ' Get a DirectorySecurity object that represents the 
        ' current security settings.
        Dim dSecurity As DirectorySecurity = dInfo.GetAccessControl()

        ' Add the FileSystemAccessRule to the security settings. 
        dSecurity.AddAccessRule(New FileSystemAccessRule(Account, Rights, _
        InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.InheritOnly, ControlType))
        dSecurity.SetAccessRuleProtection(True, True)

        ' Set the new access settings.
        dInfo.SetAccessControl(dSecurity)

    End Sub

    ''' <summary>
    ''' Tries three values in turn under the local machine key. ProductNameShort is used as read.
    ''' ProductNameGlob and ProductName get the version appended, so "X" with version "R20.1" gives
    ''' "X\R20.1". Outside the first program, a fixed path string is built, and being non-empty it
    ''' skips both fallbacks.
    ''' </summary>
    Private Sub getProductNameShort()
        m_str_ProductNameShort = ""
        Try
            If Program = "acad" Then
                m_str_ProductNameShort = read_value(basRegistry.RegistryRoot.LocalMachine, "Software\Autodesk\AutoCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue & "\ProductNameShort")
            Else
                m_str_ProductNameShort = "ZWCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue
            End If

        Catch ex As Exception
        End Try
        If m_str_ProductNameShort = "" Then

            Try
                If Program = "acad" Then
                    m_str_ProductNameShort = read_value(basRegistry.RegistryRoot.LocalMachine, "Software\Autodesk\AutoCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue & "\ProductNameGlob")
                    If m_str_ProductNameShort <> "" Then
                        m_str_ProductNameShort = m_str_ProductNameShort & "\" & m_str_ACADCurrentVersion
                    End If
                Else
                End If

            Catch ex As Exception
            End Try
        End If


        If m_str_ProductNameShort = "" Then
            Try
                If Program = "acad" Then
                    m_str_ProductNameShort = read_value(basRegistry.RegistryRoot.LocalMachine, "Software\Autodesk\AutoCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue & "\ProductName")
                    If m_str_ProductNameShort <> "" Then
                        m_str_ProductNameShort = m_str_ProductNameShort & "\" & m_str_ACADCurrentVersion
                    End If
                End If

            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads the CurVer value under the chosen version's key for the current user. The third branch
    ''' spells it "CURVER", and registry names are case-insensitive. An empty result flows unchanged
    ''' into every key built from it.
    ''' </summary>
    Private Sub getCurrentACADValue()
        If Program = "acad" Then
            m_str_ACADValue = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\Autodesk\AutoCAD\" & m_str_ACADCurrentVersion & "\CurVer")
        ElseIf Program = "zwcad" Then
            m_str_ACADValue = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\ZWSOFT\ZWCAD\" & m_str_ACADCurrentVersion & "\CurVer")
        ElseIf Program = "bricscad" Then
            m_str_ACADValue = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\Bricsys\BricsCAD\" & m_str_ACADCurrentVersion & "\CURVER")
        ElseIf Program = "gstarcad" Then
            m_str_ACADValue = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\Gstarsoft\GstarCAD\" & m_str_ACADCurrentVersion & "\CurVer")
        End If

        If diag Then
            MsgBox("m_str_ACADValue = " & m_str_ACADValue, MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Reads CurVer for each known version and offers a version only when it has a value and the
    ''' matching DLL is in the startup folder. Fills the language list from the translation file,
    ''' shows the dialog and maps the chosen text back to a version key and Program. Returns True
    ''' only with a non-empty version. When no version is found, it shows txNoAcad with txEscaped. A
    ''' cancelled dialog returns False with no message.
    ''' </summary>
    Private Function getCurrentAutoCADVersion() As Boolean
        Dim frmSel As New frmSelectVersion
        m_str_ACADCurrentVersion = ""
        getCurrentAutoCADVersion = False
        Dim Versions As Integer = 0
        Try
            Dim R1900str As String = ""
            Dim R1900 As String = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\Autodesk\AutoCAD\R19.0\CurVer")
            Dim R1901 As String = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\Autodesk\AutoCAD\R19.1\CurVer")
            Dim R2000 As String = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\Autodesk\AutoCAD\R20.0\CurVer")
            Dim R2001 As String = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\Autodesk\AutoCAD\R20.1\CurVer")
            Dim findMBA As Boolean = System.IO.File.Exists(Application.StartupPath & "\MBA-Tools.dll")

            Dim Zwc14 As String = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\ZWSoft\ZWCAD\2014\CurVer")
            Dim Zwc15 As String = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\ZWSoft\ZWCAD\2015\CurVer")
            Dim findMBAw14 As Boolean = System.IO.File.Exists(Application.StartupPath & "\MBA-ToolsZW.dll")
            Dim findMBAw15 As Boolean = System.IO.File.Exists(Application.StartupPath & "\MBA-ToolsZW2015.dll")

            Dim Br15 As String = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\Bricsys\BricsCAD\V15x64\CURVER")
            Dim Br15_32 As String = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\Bricsys\BricsCAD\V15x32\CURVER")
            Dim findMBAw15_B As Boolean = System.IO.File.Exists(Application.StartupPath & "\MBA-ToolsBr.dll")

            Dim G15 As String = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\Gstarsoft\GstarCAD\R15.0\CurVer")
            Dim G16 As String = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\Gstarsoft\GstarCAD\R16.0\CurVer")
            Dim findMBAG As Boolean = System.IO.File.Exists(Application.StartupPath & "\MBA-ToolsG.dll")

            ' Entries are added newest first within each program. Because SelectedIndex 0 is
            ' chosen later, the first entry added becomes the preselected version.
            If Not R2001 = "" And findMBA Then
                frmSel.ComboBox1.Items.Add("AutoCAD 2016")
                Versions = Versions + 1
            End If
            If Not R2000 = "" And findMBA Then
                frmSel.ComboBox1.Items.Add("AutoCAD 2015")
                Versions = Versions + 1
            End If


            If Not R1901 = "" And findMBA Then
                frmSel.ComboBox1.Items.Add("AutoCAD 2014")
                Versions = Versions + 1
            End If

            If Not R1900 = "" And findMBA Then
                frmSel.ComboBox1.Items.Add("AutoCAD 2013")
                Versions = Versions + 1
            End If

            If Not Zwc15 = "" And findMBAw15 Then
                frmSel.ComboBox1.Items.Add("ZWCAD+ 2015")
                Versions = Versions + 1
            End If

            If Not Zwc14 = "" And findMBAw14 Then
                frmSel.ComboBox1.Items.Add("ZWCAD+ 2014")
                Versions = Versions + 1
            End If

            If Not Br15 = "" And findMBAw15_B Then
                frmSel.ComboBox1.Items.Add("BricsCAD V15 64-Bit")
                Versions = Versions + 1
            End If

            If Not Br15_32 = "" And findMBAw15_B Then
                frmSel.ComboBox1.Items.Add("BricsCAD V15 32-Bit")
                Versions = Versions + 1
            End If

            If Not G16 = "" And findMBAG Then
                frmSel.ComboBox1.Items.Add("GstarCAD 2016")
                Versions = Versions + 1
            End If
            If Not G15 = "" And findMBAG Then
                frmSel.ComboBox1.Items.Add("GstarCAD 2015")
                Versions = Versions + 1
            End If

            If diag Then
                MsgBox("Versions = " & Versions.ToString)
            End If

            ' Only the first row whose Module is "Language" is used. Each non-null cell from
            ' column 4 onward becomes an item whose Tag is its column index, so a name in column 5
            ' gets Tag 5, and choosing it sets Language to 5.
            Dim tnAllTrans As DataSet

            If diag Then
                MsgBox("GetXML: " & AppVersion)
            End If

            ' If this returns Nothing, the Tables access below throws, and the Catch at the end of
            ' this function handles it.
            tnAllTrans = GetXmlTranslationFile(AppVersion)

            If tnAllTrans.Tables.Count > 0 Then
                Dim languageRows() As DataRow = tnAllTrans.Tables(0).Select("Module='Language'")

                If languageRows.Count > 0 Then
                    For i As Integer = 0 To tnAllTrans.Tables(0).Columns.Count() - 1
                        If i > 3 Then
                            If Not IsDBNull(languageRows(0)(i)) Then
                                Dim thename As String = CStr(languageRows(0)(i))
                                frmSel.ComboBoxLanguage.Items.Add(New CmbItem(thename, i))
                            End If
                        End If
                    Next
                End If

            End If

            ' With one entry or none, the box is disabled. A single entry is still preselected
            ' below, so it is still used.
            If frmSel.ComboBoxLanguage.Items.Count < 2 Then
                frmSel.ComboBoxLanguage.Enabled = False
            End If

            If diag Then
                MsgBox("GetXML>>ready")
            End If

            If Versions > 0 Then
                frmSel.ComboBox1.SelectedIndex = 0

                If frmSel.ComboBoxLanguage.Items.Count > 0 Then

                    ' The items start at column 4, so the list index is Language minus 4; the
                    ' default 3 also selects the first entry. An index at or beyond the item
                    ' count throws, and the Catch below turns that into an error.
                    frmSel.ComboBoxLanguage.SelectedIndex = Math.Max(Language - 4, 0)
                End If

                frmSel.ShowDialog()

                If frmSel.DialogResult = Windows.Forms.DialogResult.OK Then

                    ' The chosen text is compared with fixed texts. A text that matches none of
                    ' them leaves the version empty, which the check after this block reports as
                    ' txNoAcad.
                    If frmSel.ComboBox1.Text = "AutoCAD 2012" Then
                        m_str_ACADCurrentVersion = "R18.2"
                    ElseIf frmSel.ComboBox1.Text = "AutoCAD 2011" Then
                        m_str_ACADCurrentVersion = "R18.1"
                    ElseIf frmSel.ComboBox1.Text = "AutoCAD 2010" Then
                        m_str_ACADCurrentVersion = "R18.0"
                    ElseIf frmSel.ComboBox1.Text = "AutoCAD 2013" Then
                        m_str_ACADCurrentVersion = "R19.0"
                    ElseIf frmSel.ComboBox1.Text = "AutoCAD 2014" Then
                        m_str_ACADCurrentVersion = "R19.1"
                    ElseIf frmSel.ComboBox1.Text = "AutoCAD 2015" Then
                        m_str_ACADCurrentVersion = "R20.0"
                    ElseIf frmSel.ComboBox1.Text = "AutoCAD 2016" Then
                        m_str_ACADCurrentVersion = "R20.1"

                    ElseIf frmSel.ComboBox1.Text = "ZWCAD+ 2012" Then
                        m_str_ACADCurrentVersion = "2012"
                        Program = "zwcad"
                    ElseIf frmSel.ComboBox1.Text = "ZWCAD+ 2014" Then
                        m_str_ACADCurrentVersion = "2014"
                        Program = "zwcad"
                    ElseIf frmSel.ComboBox1.Text = "ZWCAD+ 2015" Then
                        m_str_ACADCurrentVersion = "2015"
                        Program = "zwcad"
                    ElseIf frmSel.ComboBox1.Text = "BricsCAD V15 64-Bit" Then
                        m_str_ACADCurrentVersion = "V15x64"
                        Program = "bricscad"
                    ElseIf frmSel.ComboBox1.Text = "BricsCAD V15 32-Bit" Then
                        m_str_ACADCurrentVersion = "V15x32"
                        Program = "bricscad"
                    ElseIf frmSel.ComboBox1.Text = "GstarCAD 2016" Then
                        m_str_ACADCurrentVersion = "R16.0"
                        Program = "gstarcad"
                    ElseIf frmSel.ComboBox1.Text = "GstarCAD 2015" Then
                        m_str_ACADCurrentVersion = "R15.0"
                        Program = "gstarcad"
                    End If
                    ' SelectedItem is typed as Object, so tag and contents are bound late to the
                    ' CmbItem properties. VB name lookup ignores case. A Tag of 3 or less leaves
                    ' Language and LanguageName unchanged.
                    If Not frmSel.ComboBoxLanguage.SelectedItem Is Nothing Then

                        Dim LangTag As Integer = frmSel.ComboBoxLanguage.SelectedItem.tag
                        Dim LangCont As String = frmSel.ComboBoxLanguage.SelectedItem.contents

                        If LangTag > 3 Then
                            Language = LangTag
                            LanguageName = LangCont
                        End If
                    End If

                Else
                    ' The dialog was closed without OK: returns False without a message, and Start
                    ' exits silently.
                    m_str_ACADCurrentVersion = ""
                    getCurrentAutoCADVersion = False
                    Return getCurrentAutoCADVersion
                End If

            Else
                m_str_ACADCurrentVersion = ""
            End If

            If (m_str_ACADCurrentVersion = "") Then
                MsgBox(txNoAcad & vbCr & txEscaped, MsgBoxStyle.SystemModal, AppVersion)
                getCurrentAutoCADVersion = False
                Return getCurrentAutoCADVersion
            End If

            If diag Then
                MsgBox("m_str_ACADCurrentVersion = " & m_str_ACADCurrentVersion, MsgBoxStyle.Information)
            End If
            getCurrentAutoCADVersion = True
        Catch ex As Exception
            ' Every exception in this function is raised again as a new error with source
            ' "ACAD:Version". Start's Catch shows it with txErrorAcad.
            Err.Raise(vbObjectError + 1013, "ACAD:Version")
            getCurrentAutoCADVersion = False

        End Try
    End Function


    ''' <summary>
    ''' Uses the same path rule as Start: the stored registry value first, otherwise a path derived
    ''' from the prefix. A missing file gives an empty DataSet with no tables. Any error shows a
    ''' message and returns Nothing. With DtdProcessing.Prohibit, a file that contains a DTD throws
    ''' and takes that error path.
    ''' </summary>
    Private Function GetXmlTranslationFile(ByVal txversion As String) As DataSet
        Dim xmlPath As String = ""
        Try

            xmlPath = read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & AppVersion & "\xmlPath")
            If xmlPath = "" Then
                Dim AppP As String = Mid(txversion, 4)
                xmlPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & AppVersion & "\LanguageM" & AppP & ".xml"
            End If
            If diag Then
                MsgBox("XML-Path= " & xmlPath)
            End If


            Dim TheData As DataSet
            TheData = New DataSet()
            If System.IO.File.Exists(xmlPath) Then
                Dim settings As New System.Xml.XmlReaderSettings()
                settings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                settings.XmlResolver = Nothing
                Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(xmlPath, settings)
                    TheData.ReadXml(reader)
                End Using

            End If
            GetXmlTranslationFile = TheData
        Catch ex As Exception
            MsgBox("GetTranslationFile: " & Err.Description, MsgBoxStyle.SystemModal)
            GetXmlTranslationFile = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Picks the x64 DLL pair when the process is 64-bit, unless the version key exists only under
    ''' Wow6432Node, in which case it picks x32. The pair is copied over the two fixed interop file
    ''' names in the startup folder, overwriting them. Errors are shown and otherwise ignored.
    ''' </summary>
    Private Sub CopyAcadDll()

        Try
            Dim lib1 As String = "\Autodesk.AutoCAD.Interop.dll"
            Dim lib2 As String = "\Autodesk.AutoCAD.Interop.Common.dll"
            Dim AuPath As String = Application.StartupPath
            Dim suffix As String = "x32"
            If (IntPtr.Size = 8) Then
                suffix = "x64"
                Dim curversion As String = "Software\Autodesk\AutoCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue
                Dim curversionnode As String = "Software\Wow6432Node\Autodesk\AutoCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue

                Dim myKey As RegistryKey = Registry.LocalMachine.OpenSubKey(basRegistry.GetKeyFromString(curversion), False)
                If myKey Is Nothing Then

                    myKey = Registry.LocalMachine.OpenSubKey(basRegistry.GetKeyFromString(curversionnode), False)

                    If Not myKey Is Nothing Then
                        suffix = "x32"
                    End If
                End If
            End If
            Dim aicv As New System.IO.FileInfo(AuPath & "\Autodesk.AIC" & suffix & ".dll")
            Dim aiv As New System.IO.FileInfo(AuPath & "\Autodesk.AI" & suffix & ".dll")
            If aicv.Exists Then
                aicv.CopyTo(AuPath & lib2, True)
            End If
            If aiv.Exists Then
                aiv.CopyTo(AuPath & lib1, True)
            End If

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Looks in the native registry view first and, only if that gives nothing, under Wow6432Node.
    ''' Errors in both lookups are swallowed, so the field may stay empty.
    ''' </summary>
    Private Sub getCurrentAutoCADPath()
        m_str_ACADPath = ""
        Try
            If Program = "acad" Then
                Try


                    m_str_ACADPath = read_value(basRegistry.RegistryRoot.LocalMachine, "SOFTWARE\Autodesk\AutoCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue & "\AcadLocation")


                Catch ex As Exception
                End Try

            ElseIf Program = "zwcad" Then
                m_str_ACADPath = read_value(basRegistry.RegistryRoot.LocalMachine, "SOFTWARE\ZWSOFT\ZWCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue & "\Location")
            ElseIf Program = "bricscad" Then
                m_str_ACADPath = read_value(basRegistry.RegistryRoot.LocalMachine, "SOFTWARE\Bricsys\BricsCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue & "\InstallDir")
            ElseIf Program = "gstarcad" Then
                m_str_ACADPath = read_value(basRegistry.RegistryRoot.LocalMachine, "SOFTWARE\Gstarsoft\GstarCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue & "\LOCATION")
            End If
        Catch ex As Exception
        End Try
        Try
            If m_str_ACADPath = "" Then
                If Program = "acad" Then
                    m_str_ACADPath = read_value(basRegistry.RegistryRoot.LocalMachine, "SOFTWARE\Wow6432Node\Autodesk\AutoCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue & "\AcadLocation")
                ElseIf Program = "zwcad" Then
                    m_str_ACADPath = read_value(basRegistry.RegistryRoot.LocalMachine, "SOFTWARE\Wow6432Node\ZWSOFT\ZWCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue & "\Location")
                ElseIf Program = "bricscad" Then
                    m_str_ACADPath = read_value(basRegistry.RegistryRoot.LocalMachine, "SOFTWARE\Wow6432Node\Bricsys\BricsCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue & "\InstallDir")
                ElseIf Program = "gstarcad" Then
                    m_str_ACADPath = read_value(basRegistry.RegistryRoot.LocalMachine, "SOFTWARE\Wow6432Node\Gstarsoft\GstarCAD\" & m_str_ACADCurrentVersion & "\" & m_str_ACADValue & "\LOCATION")

                End If
            End If

        Catch ex As Exception
        End Try
        If diag Then
            MsgBox("m_str_ACADPath@getCurrentAutoCADPath = " & m_str_ACADPath, MsgBoxStyle.Information)
        End If
    End Sub

    Private Function getCurrentUser() As String

        getCurrentUser = System.Environment.UserName
    End Function

    ''' <summary>
    ''' Creates a desktop shortcut that starts the program with "/p" and the given profile. ZWCAD
    ''' 2012 gets a shortcut to CALDATEC-ZW.exe instead, without arguments. BricsCAD and GstarCAD
    ''' get no shortcut.
    ''' </summary>
    Private Sub createShortCut(ByVal Prof As String)
        ' Shortcuts go to the current user's desktop, and target paths are wrapped in quotes. In
        ' the second program's branch, every version other than "2012" gets the link named for
        ' 2014.
        Dim IWSh As IWshRuntimeLibrary.WshShell = New IWshRuntimeLibrary.WshShellClass
        Dim ICut As IWshRuntimeLibrary.WshShortcut

        If Program = "acad" Then

            ICut = IWSh.CreateShortcut(System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\AutoCAD-CALDATEC-MBA.lnk")

            ICut.TargetPath = """" & m_str_ACADPath & "\acad.exe" & """"
            ICut.Description = "AutoCAD"

            ICut.WorkingDirectory = ""
            ICut.Arguments = "/p " & Prof
            ICut.Save()

        ElseIf Program = "zwcad" Then
            If m_str_ACADCurrentVersion = "2012" Then
                ICut = IWSh.CreateShortcut(System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\ZWCAD2012-CALDATEC-MBA.lnk")
                ICut.TargetPath = """" & Application.StartupPath & "\CALDATEC-ZW.exe" & """"
                ICut.Description = "ZWCAD-MBA"
                ICut.WorkingDirectory = Application.StartupPath
                ICut.Save()
            Else
                ICut = IWSh.CreateShortcut(System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\ZWCAD2014-CALDATEC-MBA.lnk")
                ICut.TargetPath = """" & m_str_ACADPath & "\ZWCAD.exe" & """"
                ICut.Description = "ZWCAD"
                ICut.WorkingDirectory = ""
                ICut.Arguments = "/p " & Prof
                ICut.Save()
            End If

        ElseIf Program = "bricscad" Then
            Return

        ElseIf Program = "gstarcad" Then

        End If

    End Sub

    ''' <summary>
    ''' Pairs a display text with a Tag for combo box items. In this class, the Tag holds the
    ''' translation table column index of a language.
    ''' </summary>
    Public Class CmbItem
        Private _Contents As String
        Private _Tag As Object

        Public Property Contents() As String
            Get
                Return _Contents
            End Get
            Set(ByVal value As String)
                _Contents = value
            End Set
        End Property

        Public Property Tag() As Object
            Get
                Return _Tag
            End Get
            Set(ByVal value As Object)
                _Tag = value
            End Set
        End Property

        Public Sub New(ByVal contents As String, ByVal tag As Object)
            _Contents = contents
            _Tag = tag
        End Sub

        ''' <summary>
        ''' Combo boxes display an item's ToString result, so the list shows the language name
        ''' instead of the type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _Contents
        End Function
    End Class

End Class
