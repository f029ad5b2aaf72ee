Imports TelreVia.BRALELIX_INI.Files.IniReader
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Management
Imports System.Security.AccessControl

Partial Public Class basRegister
    'LesenIni
    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (ByVal lpApplicationName As String, _
      ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, _
      ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Set from the first command-line argument ("diag" or "diag2" exactly). Diag turns on
    ''' step-by-step message boxes throughout; Diag2 only adds the per-disk report in
    ''' HardDiskSrNumber.
    ''' </summary>
    Public Diag As Boolean = False
    Public Diag2 As Boolean = False
    ''' <summary>
    ''' Prefix read from LIMInfo.ini in Main, defaulting to "MBA10". It names the per-version data
    ''' subfolder and the registry subkey, so it must be set before FolderPermits' siblings,
    ''' CreateKeys or RefreshLicense build paths.
    ''' </summary>
    Public xVersion As String = ""
    ''' <summary>
    ''' Marker file under the common application data folder. Main calls FolderPermits only while it
    ''' is absent, and FolderPermits appends to it, so the permission change normally runs once.
    ''' </summary>
    Private iFile As String = ""
    ''' <summary>
    ''' Log file path. It is opened as VB file number 2 for the whole of Main and closed at each
    ''' exit of Main.
    ''' </summary>
    Private lFile As String = ""
    Private xmlVar() As String
    ''' <summary>
    ''' These four values, together with machine identifiers, feed GetHash4, so any change to their
    ''' format changes the resulting hash.
    ''' </summary>
    Public productCode As String = ""
    Public LicenseCode As String = ""
    Public InstallationDate As DateTime
    ''' <summary>
    ''' Byte limits the user count to 0–255.
    ''' </summary>
    Public NumberOfUsers As Byte
    Public ExpiryDate As DateTime
    Private stegInfo() As String
    Private Lang As Integer = 3
    ''' <summary>
    ''' Set only by RefreshLicense once the service returns data. Until then it holds the default
    ''' date, which makes the remaining time in RenewLicense negative and leads to the re-register
    ''' prompt.
    ''' </summary>
    Private NewExpiryDate As Date = Nothing
    ''' <summary>
    ''' Path of lic_N.xml, assigned in RefreshLicense. RenewLicense reads it afterwards, so
    ''' RefreshLicense must run first.
    ''' </summary>
    Private XmlFile As String = ""
    Private txPermits As String = "Berechtigungen konnten nicht angepasst werden. Bitte melden Sie sich als Administrator an und erteilen Sie Schreibrechte für alle Benutzer für den Ordner: "
    Private txExipry As String = "Lizenzüberprüfung"
    Private txNotValid As String = "Die Lizenzdatei ist ungültig"
    Private txLicensedFor As String = "Lizenziert für: "
    Private txSerialNo As String = "Seriennummer: "
    Private txValidTo As String = "Lizenz gültig bis: "
    Private txExpired As String = "Die Software ist abgelaufen"
    Private txNotRegistered As String = "Die Software ist nicht registriert"
    Private txNewXmlFound As String = "Ihre Lizenz wurde entsprechend der neuen Lizenzdatei aktualisiert"
    Private txLicense1 As String = "Die Lizenz läuft in "
    Private txLicense2 As String = " Tagen ab..."
    Private txLicense3 As String = "Möchten Sie die Lizenz jetzt erneuern?"
    Private txMissedFile As String = "Die Anwendung kann nicht weiterfahren, es fehlen Dateien.."
    Private txActualized As String = "Ihre Lizenz ist aktualisiert und verfügt jetzt möglicherweise über zusätzliche Funktionen."
    Private txActualized2 As String = "Damit die Änderungen wirksam werden müssen Sie die Anwendung schliessen und neu starten."
    Private txRenewed As String = "Die Lizenz wurde jetzt erneuert."
    Private txSomeProblem As String = "Die Lizenz kann zur Zeit nicht erneuert werden, möglicherweise gibt es ein technisches Problem... "
    Private txError As String = "Verlängerung nicht möglich. Möchten Sie neu registrieren?"
    Private txTitle As String = "Caldatec Registration"
    Private txReset As String = "Bestehende Registrierung ersetzen"
    Private txFolder As String = "Dateiordner"
    Private txCannotCreate As String = "kann nicht erstellt werden"
    Private txNotUnlocked As String = "Die Lizenz wurde noch nicht verlängert, bitte versuchen Sie es später nochmal"
    Private txSpezReg As String = "Die Lizenz kann nicht verlängert werden. Vielleicht handelt es sich um eine Spezial-Registrierung. Bitte fragen Sie Ihren Support."
    Private txDoNotRenew As String = "Ihre Lizenz ist gültig und muss nicht verlängert werden"
    ''' <summary>
    ''' Reads key "preview" of section "splash" from config.ini beside the executable, through the
    ''' Win32 profile API. It returns the value, "" for an empty value, the default "0" when the key
    ''' is missing, and "1" when the file does not exist.
    ''' </summary>
    Public Function INIRead() As String  '4 Test
        Dim buffer As String
        Const section As String = "splash"
        Const key As String = "preview"
        ' Assigning 0 to a String gives "0", which the API copies into the buffer when the key is
        ' absent.
        Dim normalstring As String = 0
        Dim size, number As Integer
        If File.Exists(Application.StartupPath & "\config.ini") = True Then
            ' The API writes into a preallocated string, so 1024 spaces reserve room. Its return
            ' value is the number of characters copied, which is used to cut off the padding.
            buffer = Space(1024)
            size = buffer.Length
            number = GetPrivateProfileString(section, key, normalstring, buffer, size, Application.StartupPath & "\config.ini")
            If number > 0 Then
                Return buffer.Substring(0, number)
            Else
                Return ""
            End If
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Entry sequence: parse diagnostics flags, ensure folder permissions, resolve the version
    ''' prefix, create the version folder, open and head the log, then either renew, reset or run
    ''' the normal license check. Arg "Reset" forces the registration dialog.
    ''' </summary>
    Public Sub Main(Optional ByVal Arg As String = "")
        Dim ini As BRALELIX_INI.Files.IniReader
        Dim defaultDirectoryInfo As DirectoryInfo
        Dim cMode As Boolean = False
        If Environment.GetCommandLineArgs.Length > 1 Then
            If Environment.GetCommandLineArgs(1) = "diag" Then Diag = True
            If Environment.GetCommandLineArgs(1) = "diag2" Then Diag2 = True
        End If
        ' iFile must be assigned before FolderPermits, which writes its log line to this path.
        iFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\BralelixPermits.info"
        If File.Exists(iFile) Then
        Else
            FolderPermits()
        End If

        Try
            If File.Exists(Application.StartupPath & "\LIMInfo.ini") Then
                ' A missing or unreadable LIMInfo.ini leaves xVersion empty, and the default below
                ' then applies.
                ini = New BRALELIX_INI.Files.IniReader(Application.StartupPath & "\LIMInfo.ini")
                ini.Section = "Installation"
                xVersion = ini.ReadString("Prefix")
            Else : xVersion = ""
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txTitle)
        End Try

        If Diag = True Then MsgBox("Read ini-File done")

        If xVersion = "" Then xVersion = "MBA10"

        ' The folder holds the log, the license XML and the bitmap used by RefreshLicense. If
        ' creation fails, only a message is shown and execution continues.
        defaultDirectoryInfo = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & xVersion)
        If defaultDirectoryInfo.Exists = True Then
        Else
            Try
                defaultDirectoryInfo.Create()
            Catch ex As Exception
                MsgBox(txFolder & " " & Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & xVersion & " " & txCannotCreate, MsgBoxStyle.Critical, txTitle)
            End Try
        End If
        If Diag = True Then MsgBox("Create folder done")

        lFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & xVersion & "\reg_sym_lic.log.txt"
        If File.Exists(lFile) Then
            ' FileOpen throws when the number is already in use, so number 2 is closed first
            ' before being reopened for append.
            FileClose(2)
            FileOpen(2, lFile, OpenMode.Append)
        Else
            FileOpen(2, lFile, OpenMode.Append)
        End If

        WriteLine(2, " ")
        WriteLine(2, "CALDATEC-MBA Reg: " & Now.ToShortDateString & " " & Now.ToShortTimeString())
        ' An 8-byte pointer means the process is running as 64-bit.
        If IntPtr.Size = 8 Then
            WriteLine(2, "System= x64")
        Else
            WriteLine(2, "System= x32")
        End If
        WriteLine(2, "StartupPath= " & Application.StartupPath)
        If Environment.GetCommandLineArgs.Length > 1 Then
            ' "renew" runs a non-silent renewal because its message is not empty. It then closes
            ' the log and returns without the reset or normal check.
            cMode = (Environment.GetCommandLineArgs(1) = "renew") 'Selfrenew Mode
            If cMode = True Then RenewLicense("Manual renew") : FileClose(2) : Exit Sub
        End If

        If Arg = "Reset" Then
            RegisterNew(txReset)
        Else
            CheckLicenseing()
        End If

        FileClose(2)
    End Sub

    ''' <summary>
    ''' Compares an environment variable with an expected value case-insensitively, e.g. "Win"
    ''' matches "WIN".
    ''' </summary>
    Private Function CheckEnvironment(ByVal Var1 As String, ByVal Val1 As String) As Boolean
        Dim check As String = Environment.GetEnvironmentVariable(Var1)
        If check.ToUpper = Val1.ToUpper Then
            CheckEnvironment = True
        Else
            CheckEnvironment = False
        End If
    End Function

    ''' <summary>
    ''' Tries a server refresh first; on success it starts a new instance of the application. When
    ''' that fails and the call is not silent, it decides from the expiry date what to tell the
    ''' user. An empty ErrMessage means silent.
    ''' </summary>
    Private Sub RenewLicense(ErrMessage As String)
        Dim Silent As Boolean
        Dim BasReg As basRegister
        If Diag = True Then MsgBox("RenewLicense", MsgBoxStyle.SystemModal, Nothing)
        Silent = False
        If ErrMessage = "" Then Silent = True

        'New release: Auto update Licenses
        frmRegSplash.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Try
            BasReg = frmRegSplash.BasReg
            If RefreshLicense(Silent) = True Then 'Try to get License from Server
                frmRegSplash.Cursor = System.Windows.Forms.Cursors.Default
                Shell(Application.ExecutablePath, AppWinStyle.NormalFocus, , -1)
            Else
                frmRegSplash.Cursor = System.Windows.Forms.Cursors.Default
                ' Without a successful refresh, a silent call shows nothing and returns.
                If Silent = False Then 'Local license (Prior manipuliert)
                    If System.IO.File.Exists(XmlFile) Then
                        Dim xValDate As Date
                        ' The stored XML is read as a "|" separated list. Only when it has exactly
                        ' five parts is part 1 taken as a date. A server expiry earlier than that
                        ' stored date is treated as a special registration that cannot be renewed.
                        xmlVar = Split(XmlRead.readElement(XmlFile), "|")
                        If xmlVar.Length = 5 Then
                            xValDate = Convert.ToDateTime(xmlVar(1))
                            If NewExpiryDate < xValDate Then
                                MsgBox(txSpezReg, MsgBoxStyle.SystemModal, txTitle)
                                Exit Sub
                            End If
                        End If
                    End If
                    ' Example: if the server expiry is 30 days ahead, TotalDays is 30, so the user
                    ' is told the license is not unlocked yet. If it is 400 days ahead, no renewal
                    ' is needed. If it is zero or in the past, including the default date when the
                    ' server gave nothing, the user is offered re-registration.
                    Dim xtsp As TimeSpan = NewExpiryDate - Now
                    If xtsp.TotalDays > 365 Then
                        MsgBox(txDoNotRenew, MsgBoxStyle.SystemModal, txTitle) 'Do nothing
                    ElseIf xtsp.TotalDays > 0 Then
                        MsgBox(txNotUnlocked, MsgBoxStyle.SystemModal, txTitle) 'new Info: License not unlocked wait some minutes
                    Else
                        If MsgBox(txError, MsgBoxStyle.SystemModal + MsgBoxStyle.YesNo, txTitle) = MsgBoxResult.Yes Then RegisterNew(ErrMessage)
                    End If
                End If
            End If
        Catch ex As Exception
            If Diag = True Then MsgBox("Error RegisterNew: " & Err.Description, MsgBoxStyle.SystemModal, Nothing)
        Finally
            frmRegSplash.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Closes the splash and shows the registration form with the given reason as its state text.
    ''' OK starts a fresh instance of the application; any other result simply returns.
    ''' </summary>
    Private Sub RegisterNew(ErrMessage As String)
        If Diag = True Then MsgBox("RegisterNew", MsgBoxStyle.SystemModal, Nothing)
        Try
            frmRegSplash.CloseSplash()
            frmRegForm.StateText = ErrMessage
            If frmRegForm.ShowDialog() = DialogResult.OK Then
                Shell(Application.ExecutablePath, AppWinStyle.NormalFocus, , -1)
            End If
        Catch ex As Exception
            If Diag = True Then MsgBox("Error RegisterNew: " & Err.Description, MsgBoxStyle.SystemModal, Nothing)
        End Try
    End Sub

    '__________________________________________________________________________________________________________

    Public Sub CreateKeys()
        If Diag = True Then MsgBox("Schreibe Werte nach CurrentUser", MsgBoxStyle.Information, txTitle)

        ' "MBA2010" stores under a Reg8.0 subkey, and every other prefix under Reg. Each level is
        ' created parent first before the Datum value is written with today's date as dd.MM.yyyy.
        If xVersion = "MBA2010" Then
            basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software")
            basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC")
            basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & xVersion)
            basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & xVersion & "\Reg8.0")
            basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & xVersion & "\Reg8.0\Datum", Format(Now, "dd.MM.yyyy"))
        Else
            basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software")
            basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC")
            basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & xVersion)
            basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & xVersion & "\Reg")
            basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & xVersion & "\Reg\Datum", Format(Now, "dd.MM.yyyy"))
        End If
        If Diag = True Then MsgBox("nach CurrentUser geschrieben", MsgBoxStyle.Information, txTitle)

    End Sub
    '______________________________________________________________________________
    Public Function GetHash4(Optional ByVal DskNr As String = "X")
        If Diag = True Then
            MsgBox(ComputerName(), MsgBoxStyle.SystemModal, Nothing)
            MsgBox(HardDiskSrNumber("1A"), MsgBoxStyle.SystemModal, Nothing)
            MsgBox(getProcessorInfo(), MsgBoxStyle.SystemModal, Nothing)
        End If

        ' Builds a machine-bound fingerprint: seven values are encrypted individually,
        ' concatenated in fixed order, and hashed twice with MD5. Reordering or reformatting any
        ' part changes the hash.
        Dim allParam(6) As String
        allParam(0) = basEncrypt.Encrypt(productCode)
        ' Dates use comma separators (dd,MM,yyyy), matching the format RefreshLicense embeds for
        ' today's date.
        allParam(1) = basEncrypt.Encrypt(InstallationDate.ToString("dd,MM,yyyy"))
        allParam(2) = basEncrypt.Encrypt(NumberOfUsers)
        allParam(3) = basEncrypt.Encrypt(ExpiryDate.ToString("dd,MM,yyyy"))
        allParam(4) = basEncrypt.Encrypt(ComputerName)
        ' With the default "X", HardDiskSrNumber looks for a disk whose signature or model equals
        ' "X" and otherwise returns "1A", so the hash then contains "1A" rather than a disk
        ' number.
        allParam(5) = basEncrypt.Encrypt(HardDiskSrNumber(DskNr))
        allParam(6) = basEncrypt.Encrypt(getProcessorInfo())
        Dim Result5 As String = basEncrypt.DoMD5Hash(basEncrypt.DoMD5Hash(allParam(0) & allParam(1) & allParam(2) & allParam(3) & allParam(4) & allParam(5) & allParam(6)))
        GetHash4 = Result5
    End Function
    '______________________________________________________________________________
    Public Function ComputerName() As String
        ' The registry computer name is preferred. Environment.MachineName is used only when that
        ' read gives an empty string.
        ComputerName = basRegistry.read_value(basRegistry.RegistryRoot.LocalMachine, "SYSTEM\CurrentControlSet\Control\ComputerName\ComputerName\ComputerName")
        If ComputerName = "" Then ComputerName = Environment.MachineName
        If Diag = True Then MsgBox("Computername= " & ComputerName, MsgBoxStyle.SystemModal, Nothing)
    End Function
    '______________________________________________________________________________
    Public Function HardDiskSrNumber(Optional ByVal CurDskNr As String = "1A") As String
        Dim DiskNumber As String = ""
        Dim SerNo As String = ""
        Dim Model As String = ""

        If Diag = True Then MsgBox("Searching Disknumber", MsgBoxStyle.SystemModal, Nothing)
        Try
            Dim Searcher As New ManagementObjectSearcher("Select * from Win32_DiskDrive")
            Dim collecton As ManagementObjectCollection = Searcher.Get()
            If CurDskNr <> "1A" Then
                For Each objItem As ManagementObject In collecton
                    ' Errors reading one disk's properties are ignored so that the loop can still
                    ' evaluate that disk below.
                    Try
                        Dim ID As String = objItem.Item("Index")
                        Dim [Interface] As String = objItem.Item("InterfaceType")
                        Model = objItem.Item("Model")
                        SerNo = objItem.Item("SerialNumber")
                        DiskNumber = objItem.Item("Signature")
                        If Diag = True Or Diag2 = True Then
                            MsgBox("Found Disk: " & vbCr & "ID= " & ID & vbCr & "Interface= " & [Interface] & vbCr & "Model= " & Model & vbCr & "SerialNo= " & SerNo & vbCr & "Signature= " & DiskNumber, MsgBoxStyle.SystemModal, Nothing)
                        End If
                    Catch ex As Exception
                    End Try
                    ' Signature is read again outside the Try, so this line is where a failing
                    ' property read on this disk reaches the outer handler.
                    DiskNumber = objItem.Item("Signature")
                    If DiskNumber = "" Then DiskNumber = SerNo
                    If DiskNumber = CurDskNr Or Model = CurDskNr Then Return DiskNumber
                Next
                Return "1A"
            Else
                For Each objItem As ManagementObject In collecton
                    If objItem.Item("Index") = 0 Then
                        DiskNumber = objItem.Item("Signature")
                        SerNo = objItem.Item("SerialNumber")
                        If DiskNumber = "" Then DiskNumber = SerNo
                        If Diag = True Then MsgBox("Disknumber= " & DiskNumber, MsgBoxStyle.SystemModal, Nothing)
                        If DiskNumber = "" Then
                            If Diag = True Then MsgBox("DisknumberError Take 00000000", MsgBoxStyle.SystemModal, Nothing)
                            Return "00000000"
                        Else
                            Return DiskNumber
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Error GetHDNumber: " & Err.Description, MsgBoxStyle.SystemModal, Nothing)
        End Try
        Return ""
    End Function
    '__________________________________________________________________________________________
    Public Function getProcessorInfo() As String
        Dim Searcher As New ManagementObjectSearcher("Select * from Win32_Processor")
        Dim collecton As ManagementObjectCollection = Searcher.Get()
        Dim CPUNr As String = ""
        For Each objItem As ManagementObject In collecton
            CPUNr = Trim(objItem.Item("ProcessorId"))
            If CPUNr <> Nothing Then
                Return CPUNr
            End If
        Next
        Return ""
    End Function
    '__________________________________________________________________________________________
    Public Sub FolderPermits()
        Dim tx As String = ""
        Dim directoryInfo As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC"
        ' CreateDirectory does nothing when the folder already exists, so this is safe to call on
        ' every run.
        Directory.CreateDirectory(directoryInfo)
        Try
            Try
                ' The all-users group is named "Jeder" on German Windows and "Everyone" on English
                ' Windows, so the German name is tried first and the English name only after it
                ' fails.
                AddDirectorySecurity(directoryInfo, "Jeder", FileSystemRights.FullControl, AccessControlType.Allow)
                tx = "FileSystemRights changed for: " & directoryInfo & "  " & Format(Now, "dd.MM.yyyy HH:mm")
            Catch ex As Exception
                Try
                    AddDirectorySecurity(directoryInfo, "Everyone", FileSystemRights.FullControl, AccessControlType.Allow)
                    tx = "FileSystemRights changed for: " & directoryInfo
                Catch ex2 As Exception
                    tx = "Error FileSystemRights change: " & directoryInfo & " - " & Err.Description
                End Try
            End Try
        Catch ex As Exception
            MsgBox(txPermits & directoryInfo, MsgBoxStyle.Critical, txTitle)
        End Try
        Try
            ' Appending creates the marker file, which stops Main calling this method on later
            ' runs. Failures here are ignored, so the method would then run again next time.
            FileOpen(1, iFile, OpenMode.Append)
            WriteLine(1, tx)
            FileClose(1)
        Catch ex As Exception
        End Try
        Try
            ' Reading the ACL back tests access to the folder. Platforms without ACL support are
            ' tolerated, while any other failure shows the message and terminates the process with
            ' End.
            Dim newAccess As DirectorySecurity = Directory.GetAccessControl(directoryInfo)
            Debug.Print("FolderPermits")
        Catch ex As PlatformNotSupportedException
        Catch ex As Exception
            MsgBox(txPermits & directoryInfo, MsgBoxStyle.Critical, txTitle)
            End
        End Try

        If Diag = True Then MsgBox("Change folder permits done", MsgBoxStyle.SystemModal, Nothing)
    End Sub
    '_____________________________________________________
    Private Sub AddDirectorySecurity(ByVal FileName As String, ByVal Account As String, ByVal Rights As System.Security.AccessControl.FileSystemRights, ByVal ControlType As System.Security.AccessControl.AccessControlType)
        Dim di As New DirectoryInfo(FileName)
        Dim acl As DirectorySecurity = di.GetAccessControl()
        ' InheritOnly with container and object inheritance makes the rule apply to subfolders and
        ' files created inside, not to the folder entry itself.
        Dim rule As FileSystemAccessRule = New FileSystemAccessRule(Account, Rights, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.InheritOnly, ControlType)
        acl.AddAccessRule(rule)

        'Set the new access settings.
        acl.SetAccessRuleProtection(True, True)

        di.SetAccessControl(acl)
    End Sub
    'Get info from Server

    Private Function RefreshLicense(ByVal Silent As Boolean) As Boolean
        On Error GoTo L0

        frmRegSplash.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim LogoFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & xVersion & "\Layout-View.bmp"
        XmlFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & xVersion & "\lic_N.xml"
        Dim ws As New TelreVia.Reg.regSoapClient
        Dim data As TelreVia.Reg.dotbRegistration
        Dim useProxy As String = ""
        ' Proxy settings are used only when this registry value is the exact string "True". The
        ' decrypted host, port and credentials then become the default proxy for all later web
        ' requests in the process.
        useProxy = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\UseProxy")

        If useProxy = "True" Then
            Dim pd As basProxy.New_ProxyDetails = basProxy.getValues()
            Dim biCredentials As System.Net.NetworkCredential
            Dim myCache As System.Net.CredentialCache
            Dim bip As System.Net.WebProxy
            biCredentials = New System.Net.NetworkCredential(basEncrypt.Decrypt(pd.UserName), basEncrypt.Decrypt(pd.Password))

            ' Cache the credentials
            myCache = New System.Net.CredentialCache()
            myCache.Add(New System.Uri("http://update.example"), "Negotiate", biCredentials)
            bip = New Net.WebProxy(basEncrypt.Decrypt(pd.ServerName), pd.ServerPort)
            bip.Credentials = biCredentials
            System.Net.WebRequest.DefaultWebProxy = bip

        End If
        Dim bralelixStph As New clsANTSTPHClass
        If File.Exists(LogoFile) Then
            ' Embedded fields are "$" separated: index 0 is the product code, 3 the expiry date
            ' and 4 the license code. With fewer than five fields, refreshing is abandoned.
            Dim licInfo() As String = bralelixStph.Pull(LogoFile).Split("$"c)

            data = ws.getnewRegistration("", "", "YOUR_SERVICE_KEY")
            With data
                .ProductCode = licInfo(0)
                If licInfo.Length > 4 Then
                    .LicenseCode = licInfo(4)
                Else : Return False
                End If
                .ProcessorID = getProcessorInfo()
                .ComputerName = ComputerName()
            End With
            ' An empty reply ends the whole application at once rather than returning.
            data = ws.refreshLicense(data, "YOUR_SERVICE_KEY")
            If Not IsNothing(data) Then
                ' The XML is rebuilt from scratch each time. Deleting first ensures that no older,
                ' longer content survives.
                File.Delete(XmlFile)
                FileOpen(1, XmlFile, OpenMode.Output)
                PrintLine(1, "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>")
                PrintLine(1, "<Configurations>")
                PrintLine(1, TAB(10), "<Information>")
                PrintLine(1, TAB(20), "<ProductCode>" & data.ProductCode & "</ProductCode>")
                PrintLine(1, TAB(20), "<InstallationDate>" & data.InstallationDate & "</InstallationDate>")
                PrintLine(1, TAB(20), "<NoOfUsers>" & CStr(data.NumberOfUsers) & "</NoOfUsers>")
                PrintLine(1, TAB(20), "<ExpiryDate>" & data.ExpiryDate & "</ExpiryDate>")
                PrintLine(1, TAB(20), "<LicenseCode>" & data.LicenseCode & "</LicenseCode>")
                PrintLine(1, TAB(10), "</Information>")
                PrintLine(1, "</Configurations>")
                FileClose(1)

                ' Twelve fields are embedded in this order: product, installation date, "1",
                ' expiry, license code, computer name, disk number, processor ID, today
                ' (dd,MM,yyyy), "1", company, name. Index 3 remains the expiry read above. This
                ' happens before the checks below, so the bitmap is updated even when False is
                ' returned.
                bralelixStph.Embed(LogoFile, data.ProductCode & "$" & data.InstallationDate & "$1$" & data.ExpiryDate & "$" & data.LicenseCode & "$" & ComputerName() & "$" & HardDiskSrNumber("1A") & "$" & getProcessorInfo() & "$" & Now.ToString("dd,MM,yyyy") & "$1$" & data.Company & "$" & data.Name)
                NewExpiryDate = Convert.ToDateTime(data.ExpiryDate)
                ' An expiry less than four hours away counts as not renewed.
                If Convert.ToDateTime(data.ExpiryDate) - Now < New TimeSpan(4, 0, 0) Then Return False
                ' An unchanged expiry compared with the embedded one (zero difference) also counts
                ' as not renewed, which makes RenewLicense inspect the date.
                If Convert.ToDateTime(data.ExpiryDate) - Convert.ToDateTime(licInfo(3)) = New TimeSpan(0) Then
                    Return False
                Else
                    ' A different license code means the license was upgraded, so a restart notice
                    ' is shown even in silent mode. The same code with a new date is a plain
                    ' renewal, reported only when not silent.
                    If data.LicenseCode <> licInfo(4) Then
                        MsgBox(txActualized & vbCrLf & txActualized2, MsgBoxStyle.SystemModal, txTitle)
                        Return True
                    Else
                        If Silent = False Then MsgBox(txRenewed, MsgBoxStyle.SystemModal, txTitle)
                        Return True
                    End If
                End If
            Else
                End
            End If
        Else
            ' Without the bitmap there are no stored license fields to send, so the refresh fails.
            If Silent = False Then MsgBox(txSomeProblem, MsgBoxStyle.SystemModal, txTitle)
            Return False
        End If
        ' Prevents normal completion from falling through into the error handler.
        Exit Function

' The function returns its default False after this message.
L0:     MsgBox("ErrorRefreshlicense: " & Err.Description, MsgBoxStyle.SystemModal, txTitle)
    End Function
    End Class
