Imports System.Data
Imports System.Data.SqlClient
Imports System.Net
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.EventArgs
Imports System.Management
Imports Microsoft.Win32

''' <summary>
''' Windows Forms dialog that collects a serial number, password and address, validates them, then
''' registers through a SOAP service or locally. Either way it writes a license XML file, a
''' Register.ini and a $-joined record, which it passes with a bitmap path to zalneBex.Embed.
''' </summary>
Public Class frmRegForm
    Dim Tt1 As ToolTip

    Dim xVerson As String = ""
    Dim stegInfo() As String
    Dim dsState As DataSet
    Dim dsZIP As DataSet
    Dim StateShort As String = ""
    ''' <summary>
    ''' Form-level zalneBex instance, used only by GetText to Pull the stored record. RegisterOnline
    ''' and RegisterOffline each create their own instance.
    ''' </summary>
    Dim steg As zalneBex
    ''' <summary>
    ''' BmpFile and XmlFile are built in Load from BasReg.xVersion, so they are only correct after
    ''' readINI has set that value.
    ''' </summary>
    Dim BmpFile As String = ""
    Dim XmlFile As String = ""
    ''' <summary>
    ''' Public status text that the caller must set before the form loads, because Load copies it
    ''' into the status label only once.
    ''' </summary>
    Public StateText As String = ""
    ''' <summary>
    ''' Stays True until the first city SelectedIndexChanged event, so the event raised while the
    ''' lists are filled at load does not start region and ZIP lookups.
    ''' </summary>
    Dim FirstSel As Boolean = True
    ''' <summary>
    ''' Time of the last city selection, updated on each city change.
    ''' </summary>
    Dim Sel As Date
    ''' <summary>
    ''' Shared helper that supplies xVersion, the computer name, the disk number and the processor
    ''' info. These feed both the license code and the stored record.
    ''' </summary>
    Dim BasReg As basRegister
    ''' <summary>
    ''' When True, LoadComboDisk shows WMI errors in message boxes instead of hiding them.
    ''' </summary>
    Public Diag As Boolean = False
    ''' <summary>
    ''' Set by Register when one of two fixed serials is entered. It changes how a duplicate online
    ''' registration is handled and which message ends an offline registration.
    ''' </summary>
    Dim Trialversion As Boolean = False

    ''' <summary>
    ''' German UI texts. The validation code raises them as Err descriptions, so the handler at L0
    ''' displays them unchanged.
    ''' </summary>
    Dim txProxy As String = "Proxy-Einstellungen"
    Dim txEmail As String = "Eingabe Email ist erforderlich"
    Dim txRegion As String = "Eingabe Region ist erforderlich"
    Dim txZIP As String = "Eingabe der PLZ ist erforderlich"
    Dim txState As String = "Eingabe Staat ist erforderlich"
    Dim txCity As String = "Eingabe Ort ist erforderlich"
    Dim txName As String = "Name ist erforderlich"
    Dim txCompany As String = "Name der Firma ist erforderlich"
    Dim txSerial As String = "Bitte geben Sie eine gültige Seriennummer ein"
    Dim txInvalid As String = "Ungültiges Passwort"
    Dim txOnlineFailed As String = "Online-Registration fehlgeschlagen. Bitte senden Sie uns ein Mail mit den Angaben. Eine Textdatei wurde auf dem Desktop gespeichert. Möchten Sie die Nachricht jetzt erzeugen?"
    Dim txPreviousFound As String = "Eine frühere, gültige Registration wurde gefunden. Ihre Lizenz wurde jetzt erneuert.."
    Dim txRegistered As String = "Die Software wurde erfolgreich registriert"
    Dim txShowAll As String = "[Alle anzeigen]"
    Dim txNotEmail As String = "Bitte geben Sie eine gültige Email-Adresse ein"
    Dim txOnlyNumbers As String = "Nur Zahlen sind erlaubt"
    Dim txFailed As String = "Registration fehlgeschlagen. Kontaktieren Sie den Support"
    Dim txTitle As String = "Caldatec Registration"
    Dim txDouble As String = "Diese Lizenz wurde bereits für einen anderen Computer registriert"
    Dim txAlreadyReg As String = "Diese Installation wurde bereits registriert, bitte beantragen Sie eine neue Seriennummer"
    Dim txTrialversion As String = "Die Anwendung wurde als Testversion für 30 Tage aktiviert"
    Dim txWrongInstall As String = "Fehlerhafte Registrierung. Bitte installieren Sie die Software neu oder beantragen Sie eine neue Seriennummer"

    Public Sub New()
        InitializeComponent()
        ' Load is wired here with AddHandler instead of a Handles clause.
        AddHandler Me.Load, AddressOf frmRegForm_Load
    End Sub

    ''' <summary>
    ''' Order matters here. readINI sets BasReg.xVersion before the file paths are built from it.
    ''' GetText runs after readINI, so stored registration data overrides the installation INI
    ''' values.
    ''' </summary>
    Private Sub frmRegForm_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Reuses the splash form's helper when it has one, so xVersion and productCode set here
        ' are seen by the splash form as well.
        BasReg = frmRegSplash.BasReg
        If BasReg Is Nothing Then BasReg = New basRegister
        steg = New zalneBex
        Tt1 = New ToolTip
        Tt1.SetToolTip(ButtonProxy, txProxy)
        ToolStripStatusLabelInfo.Text = StateText
        dsState = New DataSet
        ' Both lists come from embedded XML resources. dsState rows supply the column "Short";
        ' dsZIP rows supply ZIP, City, Region and State.
        dsState.ReadXml(GetType(frmRegForm).Assembly.GetManifestResourceStream("States.xml"))
        dsZIP = New DataSet
        dsZIP.ReadXml(GetType(frmRegForm).Assembly.GetManifestResourceStream("ZIP.xml"))
        ' Selecting the default state inside GetState raises the state-changed event, which
        ' already fills the city list.
        GetState()
        readINI()
        XmlFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & BasReg.xVersion & "\lic_N.xml"
        BmpFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & BasReg.xVersion & "\Layout-View.bmp"
        GetText()
        LoadComboDisk()
    End Sub

    ''' <summary>
    ''' On success the dialog result is set and Application.Exit ends the whole program. On failure
    ''' the form stays open for corrections. Any exception is swallowed, and Finally restores the
    ''' cursor in both cases.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            If Register() = True Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Cursor = Cursors.Default
                Me.Close()
                Application.Exit()
            Else
                Me.BringToFront()
            End If
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Cancelling also ends the whole application, not just this dialog.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Lists the physical disks from WMI Win32_DiskDrive. Each is labelled by Model, or by DeviceID
    ''' when Model is empty. The label chosen here is later passed to BasReg.HardDiskSrNumber, so it
    ''' decides which disk number goes into the license.
    ''' </summary>
    Private Sub LoadComboDisk()
        '==========get HDRIVE INDEX==========================================
        Dim wmi_hd_serial As String = ""
        Try
            Dim searcher As New _
           Management.ManagementObjectSearcher( _
              "Select * from Win32_DiskDrive")
            Dim collection As Management.ManagementObjectCollection = _
               searcher.Get()

            For Each wmi_hd As Management.ManagementObject In collection
                Try
                    Dim DiskID As String = ""
                    Try
                        DiskID = wmi_hd("Model")
                    Catch ex As Exception
                    End Try
                    Try
                        If DiskID = "" Then
                            DiskID = wmi_hd("DeviceID")
                        End If
                    Catch ex As Exception
                    End Try

                    ' Signature is read before the disk is added. If reading it throws, that disk
                    ' is skipped and never appears in the list.
                    wmi_hd_serial = wmi_hd("Signature")
                    ComboBoxDisk.Items.Add(DiskID)

                    ' The disk with WMI Index 0 is preselected. If none has index 0, the combo
                    ' text stays empty.
                    If wmi_hd("Index") = 0 Then

                        ComboBoxDisk.Text = DiskID
                    End If
                Catch ex As Exception
                    If Diag = True Then
                        MsgBox("LoadComboDisk1: " & Err.Description, MsgBoxStyle.SystemModal)
                    End If
                End Try

            Next
        Catch ex As Exception
            If Diag = True Then
                MsgBox("LoadComboDisk2: " & Err.Description, MsgBoxStyle.SystemModal)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Validates the input, tries online registration, and falls back to offline registration. It
    ''' returns True when either path succeeded.
    ''' </summary>
    Private Function Register() As Boolean
        '==========User eingaben überprüfen===================================
        Dim P As String

        If check_Validation() = False Then
            Return False
        End If

        ' These two fixed serials mark a trial. Trial handling affects the duplicate-license
        ' branch in RegisterOnline and the final message below.
        If TextBoxSn.Text = "1041028" Or TextBoxSn.Text = "1041039" Then
            Trialversion = True
        End If
        '==========Onlineregistration -> Server==================
        If RegisterOnline() = True Then
            ' A non-empty argument makes CreateFile write only Register.ini, without the desktop
            ' text file.
            P = CreateFile("inionly")
            Return True
        End If
        '==========Offlineregistration -> Datei==================
        If RegisterOffline() = True Then
            P = CreateFile()
            If Trialversion = False Then
                ' 4096 + 4 is the MsgBox system-modal flag plus Yes/No. On Yes, the default mail
                ' client opens with the registration text as body.
                If MsgBox(txOnlineFailed, 4096 + 4, txTitle) = MsgBoxResult.Yes Then
                    SendMessage("license@caldatec.example", "Registration-" & TextBoxPrefix.Text & TextBoxSn.Text, P)
                End If
            Else
                MsgBox(txTrialversion, MsgBoxStyle.SystemModal, txTitle)
            End If

            Return True
        Else
            ' Only reached when both paths failed. RegisterOffline has already shown its own
            ' error, so the user sees two messages.
            MsgBox(txFailed, MsgBoxStyle.SystemModal, txTitle)
            Return False
        End If


    End Function
    ''' <summary>
    ''' Builds "key=value" lines, each ending in vbCr, from the form fields and machine data. The
    ''' desktop text file is written only when Ini is empty; Register.ini is always rewritten. The
    ''' text built so far is returned even if writing a file failed.
    ''' </summary>
    Private Function CreateFile(Optional ByVal Ini As String = "") As String
        '==========Create RegistryFile===============
        Dim OfflineText As String = ""
        Dim FName As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\AntReg_" & TextBoxPrefix.Text & TextBoxSn.Text & ".txt"
        Dim ININame As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & Me.BasReg.xVersion & "\Register.ini"
        Dim TextHead As String = ""

        Try
            ' The two vbCr characters sit inside the format string and pass through Format
            ' literally, ending the header.
            TextHead = "CALDATEC Registration-Info " & vbCrLf & "Created at " & Format(Now, "dd.MM.yyyy HH:mm" & vbCr & vbCr)

            ' The selected disk label chooses which disk number is written as HD-Number.
            Dim dHD As String = ComboBoxDisk.Text


            OfflineText = OfflineText + "Serial=" & TextBoxPrefix.Text & TextBoxSn.Text & vbCr
            OfflineText = OfflineText + "Company=" & TextBoxCompany.Text & vbCr
            OfflineText = OfflineText + "Name=" & TextBoxName.Text & vbCr
            OfflineText = OfflineText + "Add1=" & TextBoxAdd1.Text & vbCr
            OfflineText = OfflineText + "Add2=" & TextBoxAdd2.Text & vbCr
            OfflineText = OfflineText + "State=" & ComboBoxState.Text & vbCr
            OfflineText = OfflineText + "Region=" & ComboBoxRegion.Text & vbCr
            OfflineText = OfflineText + "ZIP=" & ComboBoxZIP.Text & vbCr
            OfflineText = OfflineText + "City=" & ComboBoxCity.Text & vbCr
            OfflineText = OfflineText + "Tel=" & TextBoxTel.Text & vbCr
            OfflineText = OfflineText + "Fax=" & TextBoxFax.Text & vbCr
            OfflineText = OfflineText + "Email=" & TextBoxEmail.Text & vbCr
            OfflineText = OfflineText + "Remarks=" & TextBoxRemarks.Text & vbCr
            OfflineText = OfflineText + "Computername=" & BasReg.ComputerName & vbCr
            OfflineText = OfflineText + "HD-Number=" & BasReg.HardDiskSrNumber(dHD) & vbCr
            OfflineText = OfflineText + "Decode=" & BasReg.getProcessorInfo & vbCr

            ' Deleting first makes the Append below produce a fresh file rather than add to an old
            ' one.
            If File.Exists(FName) = True Then
                File.Delete(FName)
            End If
            If Ini = "" Then
                ' File number 1 is also used by RegisterOnline and RegisterOffline. Each user must
                ' close it before another opens it.
                FileOpen(1, FName, OpenMode.Append)
                PrintLine(1, TextHead)
                PrintLine(1, OfflineText)
                FileClose(1)
            End If
            If File.Exists(ININame) = True Then
                File.Delete(ININame)
            End If
            FileOpen(1, ININame, OpenMode.Append)
            PrintLine(1, "[Registration]" & vbCr)
            PrintLine(1, OfflineText)
            FileClose(1)

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txTitle)
        End Try
        Return OfflineText
    End Function
    ''' <summary>
    ''' Opens a mailto link. With subject S and body B the link ends in "?subject=S&amp;body=B".
    ''' </summary>
    Private Sub SendMessage(ByVal sRecipient As String, Optional ByVal sSubject As String = "", Optional ByVal sBody As String = "")
        Dim sAdditional As String = ""
        If sSubject.Length > 0 Then
            AddMailParam(sAdditional, "subject=" & sSubject)
        End If
        If sBody.Length > 0 Then
            ' CR and LF are percent-encoded so the line breaks of the registration text survive in
            ' the mail body.
            AddMailParam(sAdditional, "body=" & sBody.Replace(vbLf, "%0a").Replace(vbCr, "%0d"))
        End If

        System.Diagnostics.Process.Start("mailto: " & sRecipient & sAdditional)
    End Sub
    Private Sub AddMailParam(ByRef sAllParam As String, ByVal sParam As String)
        ' The first parameter is prefixed with "?" and later ones with "&". For example, "" plus
        ' "subject=X" gives "?subject=X", then adding "body=Y" gives "?subject=X&body=Y".
        If sAllParam = String.Empty Then sAllParam = "?" & sParam Else sAllParam = sAllParam & "&" & sParam
    End Sub
    ''' <summary>
    ''' Requests a blank registration record from the service, fills it from the form and the
    ''' machine, and submits it. It then recomputes the expected license code locally and accepts
    ''' the result only if the server's LicenseCode matches. On a match it writes the license XML
    ''' and the embedded record.
    ''' </summary>
    Private Function RegisterOnline() As Boolean
        Dim steg As New zalneBex
        Dim s As New Reg.regSoapClient
        Dim regresult As Reg.dotbRegistration

        Dim DBPK As String
        Dim enkey As String
        Dim key As String

        '==========UseProxy==========================================
        Dim pr As String
        ' The proxy is used only when this registry value is exactly the string "True".
        pr = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\UseProxy")
        Dim _settings As basProxy.New_ProxyDetails
        Dim _proxy As WebProxy
        Dim _credCache As CredentialCache
        Dim _credentials As NetworkCredential
        If pr = "True" Then
            _settings = basProxy.getValues()

            ' The stored proxy user name, password and server name are decrypted with basEncrypt
            ' before use.
            _credentials = New NetworkCredential( _
                        basEncrypt.Decrypt(_settings.UserName), _
                        basEncrypt.Decrypt(_settings.Password))
            _credCache = New CredentialCache()
            _credCache.Add(New Uri("http://update.caldatec.example"), _
                "Negotiate", _credentials)
            _proxy = New WebProxy(basEncrypt.Decrypt(_settings.ServerName), _
                _settings.ServerPort)
            _proxy.Credentials = _credentials
            ' DefaultWebProxy is process-wide, so this proxy also applies to later web requests in
            ' the program.
            WebRequest.DefaultWebProxy = _proxy
        End If

        Try
            ' If the service cannot be reached, False is returned before any field is filled, and
            ' Register continues offline.
            regresult = s.getnewRegistration("", "", "<SERVICE_PASSWORD>")

        Catch ex As Exception
            Return False
        End Try


        Dim HD As String = ComboBoxDisk.Text

        With regresult
            .Add1 = TextBoxAdd1.Text
            .Add2 = TextBoxAdd2.Text
            .City = ComboBoxCity.Text
            .Type = 2
            .Company = TextBoxCompany.Text
            .Country = ComboBoxState.Text
            .Email = TextBoxEmail.Text
            .Fax = TextBoxFax.Text
            .Name = TextBoxName.Text
            .PIN = ComboBoxZIP.Text
            .Remarks = TextBoxRemarks.Text
            .State = ComboBoxRegion.Text
            .Tel = TextBoxTel.Text
            .WWW = ""
            .ComputerName = BasReg.ComputerName
            .WindowsSerialNumber = BasReg.HardDiskSrNumber(HD)
            .InstallationDate = Format(Now, "dd,MM,yyyy")
            ' The expiry is 30 days after the installation date. Both are kept as "dd,MM,yyyy"
            ' strings, the same format RegisterOffline uses.
            .ExpiryDate = CDate(.InstallationDate).AddDays(30).ToString("dd,MM,yyyy")
            .Status = 1
            .LiveUpdatePDF = 1
            .NumberOfUsers = Val("1")
            .ProcessorID = BasReg.getProcessorInfo
            .ProductCode = TextBoxPrefix.Text & TextBoxSn.Text
            .Subscription = 0
        End With

        Dim startTime As Date
        ' The elapsed time is measured only for the debug output in the Catch block.
        startTime = Now()
        Try
            regresult = s.adddoRegistration(regresult, "", "", "<SERVICE_PASSWORD>")

        Catch ex As Exception
            Dim difference As TimeSpan
            Dim milli As Long
            difference = Now() - startTime
            milli = difference.TotalMilliseconds
            Debug.Print(milli.ToString)

            ' Error number 5 is treated as "license already used". For a trial, False is returned
            ' silently so Register goes offline and shows the trial message. Otherwise the
            ' duplicate message is shown, and Register still attempts the offline path afterwards.
            If Err.Number = 5 Then 'Wenn der Schluessel bereits verwendet

                If Trialversion = True Then
                    Return False
                Else
                    MsgBox(txDouble, MsgBoxStyle.SystemModal)
                End If

            Else
                MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            End If
            Return False

        End Try
        '==========Create ICodeSTotal========================================================================
        DBPK = BasReg.GetHash4(HD)

        ' Each part is encrypted separately and concatenated in a fixed order: product code,
        ' install date, user count, expiry, computer name, disk number, processor. RegisterOffline
        ' uses the same order, and any change in order or parts changes the resulting code.
        key = basEncrypt.Encrypt(TextBoxPrefix.Text & TextBoxSn.Text) _
            & basEncrypt.Encrypt(regresult.InstallationDate) _
            & basEncrypt.Encrypt(Val("1")) _
            & basEncrypt.Encrypt(regresult.ExpiryDate) _
            & basEncrypt.Encrypt(BasReg.ComputerName) _
            & basEncrypt.Encrypt(BasReg.HardDiskSrNumber(HD)) _
            & basEncrypt.Encrypt(BasReg.getProcessorInfo)
        ' The key is MD5-hashed twice, the second time over the first hash.
        enkey = basEncrypt.DoMD5Hash(basEncrypt.DoMD5Hash(key))

        '==========Lizenz ok?==========================================================================================
        If regresult.LicenseCode <> enkey Then Return False

        '==========Create XMLFile===============
        File.Delete(XmlFile)
        ' Output mode truncates the file, and the delete before it removes any earlier license.
        FileOpen(1, XmlFile, OpenMode.Output)

        PrintLine(1, "<?xml version=""1.0"" encoding=""UTF-8""?>")
        PrintLine(1, "<Configurations>")

        ' TAB(10) and TAB(20) move the print position to those columns, which indents the XML
        ' elements.
        PrintLine(1, TAB(10), "<Information>")
        PrintLine(1, TAB(20), "<ProductCode>" & regresult.ProductCode & "</ProductCode>")
        PrintLine(1, TAB(20), "<InstallationDate>" & regresult.InstallationDate & "</InstallationDate>")
        PrintLine(1, TAB(20), "<NoOfUsers>" & regresult.NumberOfUsers & "</NoOfUsers>")
        PrintLine(1, TAB(20), "<ExpiryDate>" & regresult.ExpiryDate & "</ExpiryDate>")
        PrintLine(1, TAB(20), "<LicenseCode>" & regresult.LicenseCode & "</LicenseCode>")
        PrintLine(1, TAB(10), "</Information>")

        PrintLine(1, "</Configurations>")

        Call FileClose(1)

        With steg
            ' Twelve $-separated fields: product code, install date, 1, expiry, license code,
            ' computer, disk number, processor, today, 1, company, name. GetText relies on exactly
            ' twelve fields. A "$" inside company or name adds a field, and then nothing is
            ' restored from the bitmap.
            .Embed(BmpFile, regresult.ProductCode & "$" _
                   & regresult.InstallationDate & "$1$" _
                   & regresult.ExpiryDate & "$" _
                   & regresult.LicenseCode & "$" _
                   & BasReg.ComputerName & "$" _
                   & BasReg.HardDiskSrNumber(HD) & "$" _
                   & BasReg.getProcessorInfo & "$" _
                   & Now.ToString("dd,MM,yyyy") & "$1$" _
                   & TextBoxCompany.Text & "$" _
                   & TextBoxName.Text _
                   )
            ' Stores the full product code on the shared helper, where the splash form's instance
            ' can see it.
            Me.BasReg.productCode = TextBoxPrefix.Text & TextBoxSn.Text


            Me.Cursor = Cursors.Default
            ' The server's Re_Registration flag only selects which success message is shown.
            If regresult.Re_Registration = True Then
                MsgBox(txPreviousFound, MsgBoxStyle.SystemModal, txTitle)
            Else
                MsgBox(txRegistered, MsgBoxStyle.SystemModal, txTitle)
            End If
            Return True
        End With

    End Function
    ''' <summary>
    ''' Registers without the server. It computes the license code locally with the same recipe as
    ''' RegisterOnline, using today as the install date, then writes the same XML and record. Any
    ''' exception shows its message and returns False.
    ''' </summary>
    Private Function RegisterOffline() As Boolean
        Dim steg2 As New zalneBex
        '==========Embed HD-Index in BmpFile===========================================
        Dim lHD As String

        Try
            lHD = ComboBoxDisk.Text

            ' Today's "dd,MM,yyyy" string is reused for the install date and as the base of the
            ' 30-day expiry, so the key, the XML and the record all agree.
            Dim strDate = Format(Now, "dd,MM,yyyy")

            Dim key As String
            Dim enkey As String

            '==========Create ICodeSTotal========================================================================
            key = basEncrypt.Encrypt(TextBoxPrefix.Text & TextBoxSn.Text) & _
                basEncrypt.Encrypt(strDate) & _
                basEncrypt.Encrypt(Val("1")) & _
                basEncrypt.Encrypt(Convert.ToDateTime(strDate).AddDays(30).ToString("dd,MM,yyyy")) & _
                basEncrypt.Encrypt(BasReg.ComputerName) & _
                basEncrypt.Encrypt(BasReg.HardDiskSrNumber(lHD)) & _
                basEncrypt.Encrypt(BasReg.getProcessorInfo)
            enkey = basEncrypt.DoMD5Hash(basEncrypt.DoMD5Hash(key))

            '==========Create XMLFile===============
            File.Delete(XmlFile)
            FileOpen(1, XmlFile, OpenMode.Output)

            PrintLine(1, "<?xml version=""1.0"" encoding=""UTF-8""?>")
            PrintLine(1, "<Configurations>")

            PrintLine(1, TAB(10), "<Information>")
            PrintLine(1, TAB(20), "<ProductCode>" & TextBoxPrefix.Text & TextBoxSn.Text & "</ProductCode>")
            PrintLine(1, TAB(20), "<InstallationDate>" & strDate & "</InstallationDate>")
            PrintLine(1, TAB(20), "<NoOfUsers>" & Val("1") & "</NoOfUsers>")
            PrintLine(1, TAB(20), "<ExpiryDate>" & Convert.ToDateTime(strDate).AddDays(30).ToString("dd,MM,yyyy") & "</ExpiryDate>")
            PrintLine(1, TAB(20), "<LicenseCode>" & enkey & "</LicenseCode>")
            PrintLine(1, TAB(10), "</Information>")

            PrintLine(1, "</Configurations>")

            Call FileClose(1)

            With steg2
                ' Field 9 is "2" here where the online path writes "1". Otherwise the record
                ' layout is identical.
                .Embed(BmpFile, TextBoxPrefix.Text & TextBoxSn.Text & "$" & strDate & "$1$" & Convert.ToDateTime(strDate).AddDays(30).ToString("dd,MM,yyyy") & "$" & enkey _
                       & "$" _
                       & BasReg.ComputerName & "$" _
                       & BasReg.HardDiskSrNumber(lHD) & "$" _
                       & BasReg.getProcessorInfo & "$" _
                       & Now.ToString("dd,MM,yyyy") & "$2$" _
                       & TextBoxCompany.Text & "$" _
                       & TextBoxName.Text _
                       )
            End With

            Me.BasReg.productCode = TextBoxPrefix.Text & TextBoxSn.Text
            Return True

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txTitle)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fills the state list from the "Short" column, sorts it, and selects the third entry of the
    ''' sorted list. That selection raises SelectedIndexChanged, which loads the cities. With fewer
    ''' than three rows the selection throws, and the empty Catch hides it.
    ''' </summary>
    Private Sub GetState()
        Dim Dr As DataRow

        Try
            ComboBoxState.Items.Clear()
            For Each Dr In dsState.Tables(0).Rows
                ComboBoxState.Items.Add(Dr.Item("Short"))
            Next

            ComboBoxState.Sorted = True
            ComboBoxState.SelectedIndex = 2

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Fills the ZIP list from the rows matching a DataTable.Select filter, skipping duplicates.
    ''' drZip gets upper bound Dr.Count, so a slot exists for every row index D. For rows with ZIPs
    ''' 1000, 1000, 2000, it adds 1000 at slot 0, skips row 1 and adds 2000 at slot 2.
    ''' </summary>
    Private Sub GetZIP(ByVal Filter As String)
        Dim Dr() As DataRow

        Dim drZip() As String
        Dim D As Integer
        Dim X As String
        Try
            Dr = dsZIP.Tables(0).Select(Filter)
            ReDim drZip(Dr.Count)

            If Dr.Count > 0 Then
                ' The list is cleared only when rows were found, so a filter with no matches
                ' leaves the previous ZIPs in place.
                ComboBoxZIP.Items.Clear()

                For D = 0 To Dr.Count - 1
                    X = Dr(D).Item("ZIP")
                    If Not drZip.Contains(X) Then
                        ComboBoxZIP.Items.Add(X)
                        drZip(D) = X
                    End If
                Next

                ComboBoxZIP.Sorted = True
            End If

            ' Runs even when nothing matched. On an empty list this throws, and the empty Catch
            ' ignores it.
            ComboBoxZIP.SelectedIndex = 0

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same pattern as GetZIP, but for the City column. It is called with a state filter whenever
    ''' the state changes.
    ''' </summary>
    Private Sub GetCity(ByVal Filter As String)
        Dim Dr() As DataRow

        Dim drZip() As String
        Dim D As Integer
        Dim X As String
        Try
            Dr = dsZIP.Tables(0).Select(Filter)

            If Dr.Count > 0 Then
                ReDim drZip(Dr.Count)

                ComboBoxCity.Items.Clear()

                For D = 0 To Dr.Count - 1
                    X = Dr(D).Item("City")
                    If Not drZip.Contains(X) Then
                        ComboBoxCity.Items.Add(X)
                        drZip(D) = X
                    End If
                Next

                ComboBoxCity.Sorted = True
            End If

            ComboBoxCity.SelectedIndex = 0

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Loads the regions of the rows whose City matches the current city text. The first region is
    ''' selected only when rows were found.
    ''' </summary>
    Private Sub GetRegion()
        Dim Dr() As DataRow
        Dim drZip() As String
        Dim D As Integer
        Dim X As String

        Try
            ' Single quotes are doubled so a city such as O'X becomes O''X inside the filter
            ' literal.
            Dr = dsZIP.Tables(0).Select("City like'" & ComboBoxCity.Text.Replace("'", "''") & "'")

            If Dr.Count > 0 Then
                ReDim drZip(Dr.Count)
                ComboBoxRegion.Items.Clear()

                For D = 0 To Dr.Count - 1
                    X = Dr(D).Item("Region")
                    If Not drZip.Contains(X) Then
                        ComboBoxRegion.Items.Add(X)
                        drZip(D) = X
                    End If
                Next

                ComboBoxRegion.Sorted = True
                ComboBoxRegion.SelectedIndex = 0
            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Pre-fills the form from earlier registrations. The embedded bitmap record is read first,
    ''' then Register.ini, and later values override earlier ones. Both run after readINI, so they
    ''' also override the company and name taken from the installation INI.
    ''' </summary>
    Private Sub GetText()
        Try

            If File.Exists(BmpFile) = True Then
                stegInfo = Split(steg.Pull(BmpFile), "$")

                ' Only a record with exactly twelve $-separated fields is used. Any other count
                ' leaves the fields as they were.
                If stegInfo.Length = 12 Then
                    ' Mid(…, 4) drops the three-character prefix, so "ABC1234567" yields
                    ' "1234567".
                    TextBoxSn.Text = Mid(stegInfo(0), 4)
                    TextBoxCompany.Text = stegInfo(10)
                    TextBoxName.Text = stegInfo(11)
                End If
            End If

            Dim Path As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & BasReg.xVersion & "\Register.ini"

            If File.Exists(Path) = True Then
                Dim Ini As New BRIVETOR.Files.IniReader(Path)

                ' Reads the "Registration" section that CreateFile writes, using the same key
                ' names.
                Ini.Section = "Registration"
                TextBoxSn.Text = Mid(Ini.ReadString("Serial"), 4)
                TextBoxName.Text = Ini.ReadString("Name")
                TextBoxCompany.Text = Ini.ReadString("Company")
                TextBoxAdd1.Text = Ini.ReadString("Add1")
                TextBoxAdd2.Text = Ini.ReadString("Add2")
                ' Setting a combo's Text directly does not reload the dependent city, region or
                ' ZIP lists.
                ComboBoxCity.Text = Ini.ReadString("City")
                ComboBoxRegion.Text = Ini.ReadString("Region")
                ComboBoxZIP.Text = Ini.ReadString("ZIP")
                ComboBoxState.Text = Ini.ReadString("State")
                TextBoxTel.Text = Ini.ReadString("Tel")
                TextBoxFax.Text = Ini.ReadString("Fax")
                TextBoxEmail.Text = Ini.ReadString("Email")
                TextBoxRemarks.Text = Ini.ReadString("Remarks")

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reads installation data from LIMInfo.ini in the program folder. On Error Resume Next skips
    ''' any failing statement and goes on with the next one.
    ''' </summary>
    Private Sub readINI()
        On Error Resume Next

        If IO.File.Exists(Application.StartupPath & "\LIMInfo.ini") = True Then
            Dim Ini As New BRIVETOR.Files.IniReader(Application.StartupPath & "\LIMInfo.ini")
            Ini.Section = "Installation"

            Me.TextBoxCompany.Text = Ini.ReadString("Company")
            Me.TextBoxName.Text = Ini.ReadString("User")
            ' Only the first three characters of Prefix fill the prefix box. The full value
            ' becomes xVersion, which names the data folder used for the license paths.
            Me.TextBoxPrefix.Text = Mid(Ini.ReadString("Prefix"), 1, 3)
            ' The trial-related controls stay visible only for the PWT prefix.
            If Me.TextBoxPrefix.Text <> "PWT" Then
                Me.ToolStripStatusLabel1.Visible = False
                Me.ToolStripSplitButtonLic.Visible = False
                Me.ButtonTrialversion.Visible = False
            End If

            Me.BasReg.xVersion = Ini.ReadString("Prefix")
            ' When the installation supplies a prefix, the user cannot change it.
            If Me.BasReg.xVersion <> "" Then Me.TextBoxPrefix.Enabled = False

        End If
    End Sub

#Region "Validations"

    ''' <summary>
    ''' Returns True only when every check passes. Each failure raises an error carrying one of the
    ''' message texts, and On Error jumps to L0, which shows that text and returns False. Only the
    ''' first failing check is reported.
    ''' </summary>
    Private Function check_Validation() As Boolean
        On Error GoTo L0

        ' Both lengths are measured after trimming: the prefix must be 3 characters and the serial
        ' 7.
        If Len(Trim(TextBoxPrefix.Text)) = 3 And Len(Trim(TextBoxSn.Text)) = 7 Then
            ' An empty Then branch means an accepted prefix. Any other prefix raises the serial
            ' message.
            If TextBoxPrefix.Text = "MBA" Or _
               TextBoxPrefix.Text = "MBL" Or _
               TextBoxPrefix.Text = "LIM" Or _
               TextBoxPrefix.Text = "PRJ" Or _
               TextBoxPrefix.Text = "STB" Or _
               TextBoxPrefix.Text = "SCR" Or _
               TextBoxPrefix.Text = "PWT" Then
            Else
                Err.Raise(vbObjectError + 1013, "", txSerial)
            End If
            Dim sSerialCheckDigit As Long = 0
            Dim strNumber As String = Mid(TextBoxSn.Text, 1, 6)
            Dim i As Long
            ' Repeatedly sums the digits of the first six characters until one digit remains. For
            ' 123456 the sum is 21, then 3, so serial 1234563 passes the check below.
            Do
                For i = 1 To strNumber.Length
                    sSerialCheckDigit = sSerialCheckDigit + CLng(Mid(strNumber, i, 1))
                Next i
                If CStr(sSerialCheckDigit).Length <= 1 Then
                    Exit Do
                End If
                strNumber = sSerialCheckDigit
                sSerialCheckDigit = 0
            Loop

            ' A non-numeric seventh character makes CLng fail, which also jumps to L0 and shows
            ' the conversion error text.
            If CLng(Mid(Trim(TextBoxSn.Text), 7, 1)) <> sSerialCheckDigit Then
                Err.Raise(vbObjectError + 1013, "", txSerial)
            End If
            ' The password is derived from the untrimmed serial text and must match the entered
            ' password exactly.
            If MakePassword(TextBoxSn.Text) <> TextBoxPw.Text Then Err.Raise(vbObjectError + 1014, "", txInvalid)

        Else
            Err.Raise(vbObjectError + 1, "Validation", txSerial)
        End If

        If Trim(TextBoxName.Text) = "" Then
            Err.Raise(vbObjectError + 1, "Validation", txName)
        End If

        If Trim(TextBoxCompany.Text) = "" Then
            Err.Raise(vbObjectError + 1, "Validation", txCompany)
        End If
        If Trim(ComboBoxCity.Text) = "" Then
            Err.Raise(vbObjectError + 1, "Validation", txCity)
        End If
        If Trim(ComboBoxState.Text) = "" Then
            Err.Raise(vbObjectError + 1, "Validation", txState)
        End If
        If Trim(ComboBoxZIP.Text) = "" Then
            Err.Raise(vbObjectError + 1, "Validation", txZIP)
        End If
        If Trim(ComboBoxRegion.Text) = "" Then
            Err.Raise(vbObjectError + 1, "Validation", txRegion)
        End If

        If Trim(TextBoxEmail.Text) = "" Then
            Err.Raise(vbObjectError + 1, "Validation", txEmail)
        End If
        ' Shows the same email message as the empty check when the address does not match
        ' isEmail's pattern.
        If Not isEmail(TextBoxEmail.Text) Then
            Err.Raise(vbObjectError + 1, "Validation", txEmail)
        End If
        Return True
L0:
        MsgBox(Err.Description, MsgBoxStyle.SystemModal, txTitle)
        Return False
    End Function

    Private Function isEmail(ByVal inputEmail As String) As Boolean
        'Return true is the string is a Email
        inputEmail = inputEmail & ""
        ' The part before @ must start and end with a letter or digit. The domain is one or more
        ' labels, each followed by a dot, and must end in two or three letters. A four-letter
        ' ending therefore fails.
        Dim strRegex As String = "^([0-9a-zA-Z]([-.\w]*[0-9a-zA-Z])*@([0-9a-zA-Z][-\w]*[0-9a-zA-Z]\.)+[a-zA-Z]{2,3})$"
        Dim re As New Regex(strRegex)
        If re.IsMatch(inputEmail) Then
            Return (True)
        Else
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' Each digit at position i of an n-digit string gets weight w = n - i + 1 and becomes (digit +
    ''' w) × 3 for odd w or × 2 for even w. The results are joined, cut into two-character chunks,
    ''' and each chunk is taken modulo 10. "123" gives 12, 8, 12, so "12812"; the chunks 12, 81, 2
    ''' give "212". On an error a message is shown and the function returns Nothing.
    ''' </summary>
    Private Function MakePassword(ByVal a_str_Number As String) As String
        On Error GoTo L0

        Dim i As Long
        Dim str_Value As String = ""
        Dim Passwrd As String = ""

        For i = 1 To Len(a_str_Number)
            str_Value = str_Value & ((CLng(Mid(a_str_Number, i, 1)) + Len(a_str_Number) - i + 1) * IIf(((Len(a_str_Number) - i + 1) Mod 2) > 0, 3, 2))
        Next i

        For i = 1 To Len(str_Value) Step 2
            ' Mid returns a string, which VB converts to a number for Mod. When the joined length
            ' is odd, the last chunk has one character.
            Passwrd = Passwrd & (Mid(str_Value, i, 2) Mod 10)
        Next i

        Return Passwrd
L0:
        MsgBox(Err.Description, MsgBoxStyle.SystemModal, txTitle)
    End Function
#End Region

    Private Sub ComboBoxState_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxState.SelectedIndexChanged
        ' Reloads the cities for the newly selected state. Doubled quotes keep the filter literal
        ' valid.
        GetCity("State like '" & ComboBoxState.SelectedItem.ToString.Replace("'", "''") & "'")
    End Sub

    Private Sub ComboBoxZIP_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxZIP.SelectedIndexChanged
    End Sub

    Private Sub ComboBoxCity_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxCity.Leave
        ' Calls the selection handler on leaving the field, so a city typed by hand also refreshes
        ' regions and ZIPs.
        ComboBoxCity_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Updates the region and ZIP lists after the city changes. The show-all entry instead reloads
    ''' every city of the current state.
    ''' </summary>
    Private Sub ComboBoxCity_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxCity.SelectedIndexChanged
        Try
            Dim dur As TimeSpan
            dur = Now() - Sel

            If ComboBoxCity.Text = txShowAll Then
                Sel = Now()
                GetCity("State like '" & ComboBoxState.SelectedItem.ToString.Replace("'", "''") & "'")

            Else
                ' Skipped on the first event, which fires while the city list is filled during
                ' load.
                If Not FirstSel Then
                    Sel = Now()
                    ComboBoxRegion.Enabled = True
                    ComboBoxZIP.Enabled = True
                    Debug.Print("Get Zip from CitySelected")
                    GetRegion()
                    ' ZIPs are filtered by both city and state, because the same city name can
                    ' occur in several states.
                    GetZIP("City like '" & ComboBoxCity.Text.Replace("'", "''") & "' and State like'" & ComboBoxState.Text.Replace("'", "''") & "'")
                End If
            End If

            Sel = Now()
            FirstSel = False

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBoxRegion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxRegion.SelectedIndexChanged
    End Sub

    Private Sub TextBoxPrefix_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxPrefix.TextChanged
        ' Moves focus to the serial box as soon as three prefix characters are entered.
        If TextBoxPrefix.Text.Length = 3 Then
            TextBoxSn.Focus()
            TextBoxSn.Select()
        End If

    End Sub

    Private Sub TextBoxSn_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSn.Leave
        If TextBoxSn.Text.Length > 0 Then
            Try
                ' The parse only tests that the text is an Int32 number. A failure shows the
                ' "numbers only" message and returns focus to the box.
                Dim hh As Integer = System.Convert.ToInt32(TextBoxSn.Text)
            Catch ex As Exception
                MsgBox(txOnlyNumbers, 4096, txTitle)
                TextBoxSn.Focus()
                TextBoxSn.Select()
            End Try
        End If
    End Sub

    Private Sub TextBoxSn_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSn.TextChanged
        ' More than three digits hides the trial button and unlocks the password box. An empty
        ' serial shows the trial button again, but only for the PWT prefix.
        If TextBoxSn.Text.Length > 3 Then
            Me.ButtonTrialversion.Visible = False
            Me.TextBoxPw.ReadOnly = False
        Else
            If TextBoxSn.Text.Length = 0 Then
                If TextBoxPrefix.Text = "PWT" Then
                    Me.ButtonTrialversion.Visible = True
                End If
            End If

        End If

        ' A full seven-digit serial moves focus to the password box.
        If TextBoxSn.Text.Length = 7 Then
            TextBoxPw.Focus()
            TextBoxPw.Select()

        End If

    End Sub

    Private Sub ButtonProxy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonProxy.Click
        frmProxy.ShowDialog()
    End Sub


    Private Sub TextBoxEmail_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEmail.Leave
        ' An invalid address keeps focus in the email box until it matches isEmail.
        If Not isEmail(TextBoxEmail.Text) Then
            MsgBox(txNotEmail, 4096, txTitle)
            TextBoxEmail.Focus()
            TextBoxEmail.Select()
        End If
    End Sub

    Private Sub TextBoxPw_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxPw.Leave
        If TextBoxPw.Text.Length > 0 Then
            Try
                ' Same numeric test as for the serial, applied to the password.
                Dim hh As Integer = System.Convert.ToInt32(TextBoxPw.Text)
            Catch ex As Exception
                MsgBox(txOnlyNumbers, 4096, txTitle)
                TextBoxPw.Focus()
                TextBoxPw.Select()
            End Try

        End If
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Enables the disk list, letting the user choose which disk's number goes into the
        ' license.
        ComboBoxDisk.Enabled = True
    End Sub


    Private Sub TestversionAnfordnernToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestversionAnfordnernToolStripMenuItem.Click
        Try
            ' The link opens in the default browser, and any failure is ignored.
            System.Diagnostics.Process.Start("http://www.caldatec.example/pwttest.htm")
        Catch ex As Exception

        End Try
    End Sub


    Private Sub SoftwareKaufenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoftwareKaufenToolStripMenuItem.Click
        Try
            System.Diagnostics.Process.Start("http://www.caldatec.example/pwtbuy.htm")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Issues a trial serial for the PWT prefix. It first finds the product's install date in the
    ''' registry, then refuses if a license XML already exists or more than 60 days have passed
    ''' since installation. Otherwise it asks the service for a new serial and fills the serial and
    ''' password boxes.
    ''' </summary>
    Private Sub ButtonTrialversion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTrialversion.Click
        If Me.TextBoxPrefix.Text = "PWT" Then
            Dim wrong As Boolean = False
            Dim Datum As TimeSpan = New TimeSpan
            Me.ButtonTrialversion.Visible = False
            ' Tries two fixed uninstall keys in both the 32-bit and the native registry view. The
            ' first non-empty InstallDate is used.
            Dim RK1 As String = basRegistry.read_value(basRegistry.RegistryRoot.LocalMachine, "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall\{7B277417-5BB5-4D87-8742-471043BCC14D}\InstallDate")
            If RK1 = "" Then RK1 = basRegistry.read_value(basRegistry.RegistryRoot.LocalMachine, "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall\{6637E169-71E2-404B-B3D7-424F9C01F626}\InstallDate")
            If RK1 = "" Then RK1 = basRegistry.read_value(basRegistry.RegistryRoot.LocalMachine, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{7B277417-5BB5-4D87-8742-471043BCC14D}\InstallDate")
            If RK1 = "" Then RK1 = basRegistry.read_value(basRegistry.RegistryRoot.LocalMachine, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{6637E169-71E2-404B-B3D7-424F9C01F626}\InstallDate")
            If RK1 = "" Then
                wrong = True
                MsgBox(txWrongInstall, 4096, txTitle)
                Me.TextBoxSn.Focus()
                Me.TextBoxSn.Select()
                Return
            End If
            Dim fmt As String = "yyyyMMdd"
            Dim enUS As IFormatProvider = System.Globalization.CultureInfo.InvariantCulture
            ' The install date must be exactly yyyyMMdd. A value in any other format makes
            ' ParseExact throw.
            Dim dt As DateTime = DateTime.ParseExact(RK1, fmt, enUS)
            Datum = Now - dt

            ' Either condition blocks a new trial: an existing license XML, or more than 60 days
            ' since installation.
            If File.Exists(Me.XmlFile) = True Or Datum.TotalDays > 60 Then
                MsgBox(txAlreadyReg, 4096, txTitle)
                Me.TextBoxSn.Focus()
                Me.TextBoxSn.Select()
                Exit Sub
            End If

            ' The issued password is masked and made read-only, so it is used as issued and not
            ' edited.
            Me.TextBoxPw.UseSystemPasswordChar = True
            Dim S As String = ""
            Me.TextBoxPw.ReadOnly = True
            Dim s1 As New Reg.regSoapClient
            Dim sp As String = "<SERVER_PASSWORD>" 'serverpassword
            Dim sd As String = "<SERIAL_SERVICE_PASSWORD>"
            S = s1.getnewSerialNumber("PWT", 105, sd)

            ' An empty answer from the service falls back to a fixed serial and password pair.
            If S = "" Then
                Me.TextBoxSn.Text = "1041039"
                Me.TextBoxPw.Text = "4270130"
            Else
                ' The service answer begins with the three-character prefix, which is stripped.
                ' The password is then computed locally with MakePassword, so check_Validation
                ' accepts it.
                Dim R As String = S.Substring(3)
                Me.TextBoxSn.Text = R
                Me.TextBoxPw.Text = MakePassword(R)

            End If
            Me.TextBoxName.Focus()
            Me.TextBoxName.Select()
        End If

    End Sub
End Class
