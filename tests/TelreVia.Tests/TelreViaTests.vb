Imports System.IO
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' What the registration program does, run as the program runs (its entry point, its forms, its message boxes
''' answered from a timer; TelreVia.exe renew as a process) against the licence-server stand-in, which always
''' refuses. Each test runs in processes of its own (ProgramRun). Every licence here is written by the program's
''' own offline registration with the trial serial the program itself hands out.
''' </summary>
Public Class TelreViaTests

    ''' <summary>
    ''' These texts are compared verbatim with recorded message-box text or with the status label,
    ''' so any change in the program's wording, punctuation or umlauts breaks the assertions that
    ''' use them. In this file, txRefused and txSpezReg are always expected together, in that order.
    ''' </summary>
    Private Const txNotRegistered As String = "Die Software ist nicht registriert"
    Private Const txTrialversion As String = "Die Anwendung wurde als Testversion für 30 Tage aktiviert"
    Private Const txRefused As String = "ErrorRefreshlicense: Die Registrierung wurde vom Lizenzserver abgelehnt."
    Private Const txSpezReg As String = "Die Lizenz kann nicht verlängert werden. Vielleicht handelt es sich um eine Spezial-Registrierung. Bitte fragen Sie Ihren Support."
    Private Const txAlreadyReg As String = "Diese Installation wurde bereits registriert, bitte beantragen Sie eine neue Seriennummer"

    ''' <summary>
    ''' Ui.Ctl searches the whole control tree and calls Single, so a name that matches no control,
    ''' or matches two, throws here instead of returning Nothing.
    ''' </summary>
    Private Shared Function T(ByVal f As Form, ByVal name As String) As Control
        Return Ui.Ctl(f, name)
    End Function

    Private Shared Sub Click(ByVal f As Form, ByVal name As String)
        ' The cast throws InvalidCastException when the named control is not a Button.
        CType(T(f, name), Button).PerformClick()
    End Sub

    Private Shared Function StatusText(ByVal f As Form) As String
        ' The text comes from the item keyed ToolStripStatusLabelInfo inside StatusStripTop. A
        ' missing key gives Nothing, and the Text access then throws.
        Return CType(T(f, "StatusStripTop"), StatusStrip).Items("ToolStripStatusLabelInfo").Text
    End Function

    Private Shared Function Items(ByVal f As Form, ByVal name As String) As String()
        ' Each item is turned into a string with ToString, so a combo box filled with objects of
        ' any type can be compared with a plain string array, in list order.
        Return CType(T(f, name), ComboBox).Items.Cast(Of Object)().Select(Function(x) x.ToString()).ToArray()
    End Function

    ''' <summary>The trial serial from the program (prefix PWT; the server refuses, the program hands out its own).</summary>
    Private Shared Sub GetTrialSerial(ByVal f As Form)
        Click(f, "ButtonTrialversion")
    End Sub

    Private Shared Sub FillIn(ByVal f As Form)
        ' Every value set here passes the program's checks. RegisterShowsTheMessageOfEachBadField
        ' relies on this: it spoils one field after this call, so exactly one validation message
        ' results.
        T(f, "TextBoxName").Text = "Erika Muster"
        T(f, "TextBoxCompany").Text = "Muster Metallbau AG"
        T(f, "ComboBoxCity").Text = "Zürich"
        T(f, "ComboBoxRegion").Text = "ZH"
        T(f, "ComboBoxZIP").Text = "8001"
        T(f, "TextBoxEmail").Text = "erika@muster.example.com"
    End Sub

    Private Shared Sub FillAndOk(ByVal f As Form)
        FillIn(f)
        Click(f, "OK_Button")
    End Sub

    ''' <summary>Registers as a user of a fresh installation does: trial serial, the form filled in, OK.</summary>
    Private Shared Function RegisterTrial() As Ui
        SetInstallDate(0)
        Dim ui As New Ui
        ' Both form steps match the same open registration form. The first clicks the trial-serial
        ' button, and because the form stays visible, a later timer tick hands it to FillAndOk.
        ' The OK press then raises the message box that the Answer step records and confirms.
        ui.OnForm("frmRegForm", AddressOf GetTrialSerial).OnForm("frmRegForm", AddressOf FillAndOk).Answer("OK")
        ui.RunProgram()
        ' Done is true once every queued step has matched a window. A step still queued means a
        ' form or message box the test expected never appeared before the entry point returned.
        Assert.True(ui.Done, "steps left")
        ' Ui also appends unqueued message boxes to Messages, so this equality proves the trial
        ' message was the only box shown during the whole registration.
        Assert.Equal({txTrialversion}, ui.Messages)
        Assert.True(File.Exists(LicFile))
        Return ui
    End Function

    Private Shared Function Check() As ANT_CheckReg.ClsCheckReg
        Return New ANT_CheckReg.ClsCheckReg
    End Function

    <Fact>
    Public Sub StartWithoutLicenceOpensTheRegistrationForm()
        ' The test body runs only when RanInChild returns False. On True, the method ends here
        ' without any assertion.
        If RanInChild(GetType(TelreViaTests)) Then Return
        Dim state As String = Nothing, prefix As String = Nothing, prefixLocked As Boolean
        Dim ui As New Ui
        ' RunProgram returns only when the entry point does, so this step relies on Cancel ending
        ' the program after the status and prefix have been read.
        ui.OnForm("frmRegForm", Sub(f)
                                    state = StatusText(f)
                                    prefix = T(f, "TextBoxPrefix").Text
                                    prefixLocked = Not T(f, "TextBoxPrefix").Enabled
                                    Click(f, "Cancel_Button")
                                End Sub)
        ui.RunProgram()
        Assert.True(ui.Done)
        Assert.Empty(ui.Unexpected)
        Assert.Equal(txNotRegistered, state)
        Assert.Equal("PWT", prefix)
        Assert.True(prefixLocked)
        ' The log must exist after a single start without a licence. ReadAllText throws if it does
        ' not, failing the test before the Contains checks.
        Dim log As String = File.ReadAllText(Path.Combine(LicFolder, "reg_sym_lic.log.txt"))
        Assert.Contains("CALDATEC-MBA Reg:", log)
        Assert.Contains(txNotRegistered, log)
        Assert.False(File.Exists(LicFile))
    End Sub

    ''' <summary>The program's own licence runs 30 days, so a valid licence is always near its end: renewal is offered.</summary>
    <Fact>
    Public Sub ValidLicenceOffersRenewalAndIsShownOnTheSplash()
        ' phases:=2 splits the test. Phase 1 only registers and returns, so phase 2 starts the
        ' program again from its entry point and finds the licence that phase 1 wrote.
        If RanInChild(GetType(TelreViaTests), phases:=2) Then Return
        If Phase = 1 Then RegisterTrial() : Return
        Dim info As String = Nothing
        Dim ui As New Ui
        ' Steps match strictly in order. Yes accepts the renewal question, the two OK answers
        ' confirm the refusal and the follow-up notice, and only then is the splash expected. Its
        ' label is read before Close, while the form still exists.
        ui.Answer("Yes").Answer("OK").Answer("OK").OnForm("frmRegSplash", Sub(f)
                                                                            info = T(f, "LabelInfo").Text
                                                                            f.Close()
                                                                        End Sub)
        ui.RunProgram()
        Assert.True(ui.Done)
        ' A licence written today runs 30 days, so the question counts exactly 30 remaining days.
        ' Its two lines are joined by vbCrLf, and the join must match exactly.
        Assert.Equal({"Die Lizenz läuft in 30 Tagen ab..." & vbCrLf & "Möchten Sie die Lizenz jetzt erneuern?", txRefused, txSpezReg}, ui.Messages)
        Assert.Equal(1, ServerLogged("getnewRegistration: refused"))
        ' The splash shows dates as dd.MM.yyyy with dots, while the licence file stores them with
        ' commas (see the offline-registration test). Both sides derive from Today, so they agree
        ' when registration and assertion fall on the same day.
        Assert.Equal("Lizenziert für: Muster Metallbau AG" & vbCrLf & "Seriennummer: PWT1041039" & vbCrLf & "Lizenz gültig bis: " & Today.AddDays(30).ToString("dd.MM.yyyy"), info)
        Assert.Equal(Today.ToString("dd.MM.yyyy"), Registry.CurrentUser.OpenSubKey("Software\CALDATEC\" & Prefix & "\Reg").GetValue("Datum"))
        ' The refused renewal must leave the licence readable by ClsCheckReg with its original
        ' serial.
        Assert.Equal("PWT1041039", Check().GetSerial(LicFile))
    End Sub

    <Fact>
    Public Sub ChangedLicenceOpensTheFormAndAnExpiredOneIsRenewed()
        If RanInChild(GetType(TelreViaTests), phases:=3) Then Return
        ' The copy is kept in TestDir so that phases 2 and 3 can rebuild a tampered licence from
        ' it after they overwrite LicFile.
        Dim original As String = Path.Combine(TestDir, "lic_N.xml")
        Select Case Phase
            Case 1
                RegisterTrial()
                File.Copy(LicFile, original)
            Case 2
                ' String.Replace is literal. If the program writes NoOfUsers differently, nothing
                ' is replaced, the licence stays unchanged, and the status assertion below fails
                ' instead.
                File.WriteAllText(LicFile, File.ReadAllText(original).Replace("<NoOfUsers>1</NoOfUsers>", "<NoOfUsers>5</NoOfUsers>"))
                Dim state As String = Nothing, sn As String = Nothing, company As String = Nothing
                Dim ui As New Ui
                ui.OnForm("frmRegForm", Sub(f)
                                            state = StatusText(f)
                                            sn = T(f, "TextBoxSn").Text
                                            company = T(f, "TextBoxCompany").Text
                                            Click(f, "Cancel_Button")
                                        End Sub)
                ui.RunProgram()
                Assert.True(ui.Done)
                ' Changing only the user count must make the program reject the file and open the
                ' form with this status.
                Assert.Equal("Die Lizenzdatei ist ungültig", state)
                ' The form is filled in from the earlier registration (marker picture, Register.ini).
                Assert.Equal({"1041039", "Muster Metallbau AG"}, {sn, company})
            Case 3
                ' Commas as separators match the format in which the licence stores its dates, as
                ' the offline-registration test reads back.
                Dim past As String = Today.AddDays(-1).ToString("dd,MM,yyyy")
                ' Without RegexOptions.Singleline the dot stops at line ends, so only an
                ' ExpiryDate element written on a single line is replaced; the rest of the file
                ' stays as the program wrote it.
                File.WriteAllText(LicFile, Text.RegularExpressions.Regex.Replace(File.ReadAllText(original), "<ExpiryDate>.*</ExpiryDate>", "<ExpiryDate>" & past & "</ExpiryDate>"))
                Dim ui As New Ui
                ' An expired but otherwise untouched licence goes straight to a renewal attempt
                ' with no question, so only the two OK answers are queued before the splash.
                ui.Answer("OK").Answer("OK").OnForm("frmRegSplash", Sub(f) f.Close())
                ui.RunProgram()
                Assert.True(ui.Done)
                Assert.Equal({txRefused, txSpezReg}, ui.Messages)
                Assert.Equal(1, ServerLogged("getnewRegistration: refused"))
        End Select
    End Sub

    ''' <summary>TelreVia.exe renew, as a process of its own.</summary>
    <Fact>
    Public Sub RenewAsksTheServerAndShowsItsRefusal()
        If RanInChild(GetType(TelreViaTests), phases:=2) Then Return
        If Phase = 1 Then RegisterTrial() : Return
        ' RunProgramProcess runs the renew command as a separate process and yields the message
        ' texts it showed. A refused renewal gives the same two messages as the in-process runs.
        Assert.Equal({txRefused, txSpezReg}, RunProgramProcess("renew"))
        Assert.Equal(1, ServerLogged("getnewRegistration: refused"))
        Assert.Equal("PWT1041039", Check().GetSerial(LicFile))

        ' Without the marked picture there is nothing to ask the server with.
        File.Delete(BmpFile)
        Dim messages As List(Of String) = RunProgramProcess("renew")
        ' Without the picture, the first message differs and is checked by prefix only, since its
        ' text continues after the ellipsis. The same support notice follows it.
        Assert.Equal(2, messages.Count)
        Assert.StartsWith("Die Lizenz kann zur Zeit nicht erneuert werden, möglicherweise gibt es ein technisches Problem...", messages(0))
        Assert.Equal(txSpezReg, messages(1))
        ' The expected count is the same as after the first run, so the second run must add no
        ' refused request to the server log.
        Assert.Equal(1, ServerLogged("getnewRegistration: refused"))
    End Sub

    <Fact>
    Public Sub RegisterShowsTheMessageOfEachBadField()
        If RanInChild(GetType(TelreViaTests)) Then Return
        SetInstallDate(0)
        Dim sn As String = Nothing, pw As String = Nothing
        Dim ui As New Ui
        ui.OnForm("frmRegForm", Sub(f)
                                    GetTrialSerial(f)
                                    sn = T(f, "TextBoxSn").Text : pw = T(f, "TextBoxPw").Text
                                End Sub)
        ' Each case spoils exactly one field of an otherwise valid entry, in the order of the
        ' expected messages. A wrong prefix yields the serial message. The serial case changes
        ' only the seventh digit: for 1041039, (9 + 1) Mod 10 gives 1041030, which needs a serial
        ' of at least seven characters. A single space counts as a missing company. An address
        ' without @ gets the same message as an empty one.
        Dim cases As New List(Of Action(Of Form)) From {
            Sub(f) T(f, "TextBoxPrefix").Text = "XYZ",
            Sub(f) T(f, "TextBoxSn").Text = sn.Substring(0, 6) & ((CInt(sn.Substring(6)) + 1) Mod 10),
            Sub(f) T(f, "TextBoxPw").Text = StrReverse(pw),
            Sub(f) T(f, "TextBoxName").Text = "",
            Sub(f) T(f, "TextBoxCompany").Text = " ",
            Sub(f) T(f, "ComboBoxCity").Text = "",
            Sub(f) T(f, "ComboBoxZIP").Text = "",
            Sub(f) T(f, "ComboBoxRegion").Text = "",
            Sub(f) T(f, "TextBoxEmail").Text = "",
            Sub(f) T(f, "TextBoxEmail").Text = "erika(at)muster.example.com"}
        For Each c As Action(Of Form) In cases
            ' Each closure captures its own local copy of the case, so each step spoils the field
            ' that its case names.
            Dim spoil As Action(Of Form) = c
            ' Each step first restores the serial, password and address, so a spoilt field from
            ' the previous case cannot carry over. The Answer that follows records the one
            ' validation message and closes it.
            ui.OnForm("frmRegForm", Sub(f)
                                        T(f, "TextBoxPrefix").Text = "PWT"
                                        T(f, "TextBoxSn").Text = sn
                                        T(f, "TextBoxPw").Text = pw
                                        FillIn(f)
                                        spoil(f)
                                        Click(f, "OK_Button")
                                    End Sub).Answer("OK")
        Next
        ' The form is still open after the last validation message. Cancel ends the program so
        ' that RunProgram returns.
        ui.OnForm("frmRegForm", Sub(f) Click(f, "Cancel_Button"))
        ui.RunProgram()
        Assert.True(ui.Done)
        Assert.Equal({"Bitte geben Sie eine gültige Seriennummer ein", "Bitte geben Sie eine gültige Seriennummer ein", "Ungültiges Passwort",
                      "Name ist erforderlich", "Name der Firma ist erforderlich", "Eingabe Ort ist erforderlich", "Eingabe der PLZ ist erforderlich",
                      "Eingabe Region ist erforderlich", "Eingabe Email ist erforderlich", "Eingabe Email ist erforderlich"}, ui.Messages)
        ' Failing validation must stop the program before any registration request reaches the
        ' server, and no licence file may be written.
        Assert.DoesNotContain("getnewRegistration: refused", ServerLog)
        Assert.False(File.Exists(LicFile))
    End Sub

    <Fact>
    Public Sub OnlineRegistrationRefusedTheProgramRegistersOffline()
        If RanInChild(GetType(TelreViaTests)) Then Return
        RegisterTrial()
        ' The online registration must have been refused once, and no adddoRegistration refusal
        ' may appear in the log before the program writes the licence offline.
        Assert.Equal(1, ServerLogged("getnewRegistration: refused"))
        Assert.DoesNotContain("adddoRegistration: refused", ServerLog)

        Dim lic As XElement = XDocument.Load(LicFile).Root.Element("Information")
        ' The offline licence holds the serial with its prefix, today as installation date, a
        ' single user and an expiry exactly 30 days later, all as dd,MM,yyyy.
        Assert.Equal({"PWT1041039", Today.ToString("dd,MM,yyyy"), "1", Today.AddDays(30).ToString("dd,MM,yyyy")},
                     {lic.Element("ProductCode").Value, lic.Element("InstallationDate").Value, lic.Element("NoOfUsers").Value, lic.Element("ExpiryDate").Value})
        ' The marker picture: serial, dates, licence code, this computer, marker 2 (offline), company, name.
        Dim marker() As String = New TelreVia.zalneBex().Pull(BmpFile).Split("$"c)
        Assert.Equal(12, marker.Length)
        ' Field 4 must equal the licence's LicenseCode, so the picture and the XML licence come
        ' from the same registration. Field 9 holds 2 on the offline path.
        Assert.Equal({"PWT1041039", lic.Element("LicenseCode").Value, Environment.MachineName, "2", "Muster Metallbau AG", "Erika Muster"},
                     {marker(0), marker(4), marker(5), marker(9), marker(10), marker(11)})
        ' The changed-licence test relies on these stored values to prefill the form.
        Dim ini As New ANT_INI.Files.IniReader(Path.Combine(LicFolder, "Register.ini")) With {.Section = "Registration"}
        Assert.Equal({"PWT1041039", "erika@muster.example.com"}, {ini.ReadString("Serial"), ini.ReadString("Email")})
        ' The request the user can mail, on the desktop.
        Dim request As String = File.ReadAllText(Path.Combine(Desktop, "AntReg_PWT1041039.txt"))
        ' The file name embeds the full serial with its prefix. ReadAllText throws if the request
        ' was not written to the desktop.
        Assert.Contains("Serial=PWT1041039", request)
        Assert.Contains("Computername=" & Environment.MachineName, request)
    End Sub

    <Fact>
    Public Sub TrialSerialButtonAsksTheServerThenTakesTheProgramsTrialSerial()
        If RanInChild(GetType(TelreViaTests)) Then Return
        ' With no install date set, the first press is expected to end in the faulty-registration
        ' message.
        SetInstallDate(Nothing)
        ' Each try empties the serial, which shows the button again.
        Dim again As Action(Of Form) = Sub(f)
                                           T(f, "TextBoxSn").Text = "1"
                                           T(f, "TextBoxSn").Text = ""
                                           GetTrialSerial(f)
                                       End Sub
        Dim sn As String = Nothing, pw As String = Nothing, pwHidden As Boolean
        Dim ui As New Ui
        ' Four presses run, each in its own step. The first three each expect one message box and
        ' the fourth none, matching the three expected messages.
        ui.OnForm("frmRegForm", AddressOf GetTrialSerial).Answer("OK")
        ui.OnForm("frmRegForm", Sub(f)
                                    ' The install date is changed inside the step, before the
                                    ' press, so the program reads the new value during that press.
                                    SetInstallDate(61)
                                    again(f)
                                End Sub).Answer("OK")
        ui.OnForm("frmRegForm", Sub(f)
                                    SetInstallDate(59)
                                    File.WriteAllText(LicFile, "<Configurations/>")
                                    again(f)
                                End Sub).Answer("OK")
        ui.OnForm("frmRegForm", Sub(f)
                                    ' Only with no licence file does the press hand out the trial
                                    ' serial and password. The password box then masks its text.
                                    File.Delete(LicFile)
                                    again(f)
                                    sn = T(f, "TextBoxSn").Text : pw = T(f, "TextBoxPw").Text
                                    pwHidden = CType(T(f, "TextBoxPw"), TextBox).UseSystemPasswordChar
                                    Click(f, "Cancel_Button")
                                End Sub)
        ui.RunProgram()
        Assert.True(ui.Done)
        Assert.Equal({"Fehlerhafte Registrierung. Bitte installieren Sie die Software neu oder beantragen Sie eine neue Seriennummer", txAlreadyReg, txAlreadyReg}, ui.Messages)
        ' Across the four presses, exactly one refused request for a new serial is expected in the
        ' server log.
        Assert.Equal(1, ServerLogged("getnewSerialNumber: refused"))
        ' Serial and password boxes hold digits only; the PWT prefix sits in its own box.
        Assert.Equal({"1041039", "4270130"}, {sn, pw})
        Assert.True(pwHidden)
    End Sub

    <Fact>
    Public Sub ProxySettingsAreStoredAndTheClientGoesThroughTheProxy()
        If RanInChild(GetType(TelreViaTests), proxyFile:=True) Then Return
        SetInstallDate(0)
        ' Port 0 lets the operating system pick a free loopback port, which is read back from
        ' LocalEndpoint.
        Dim proxy As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        proxy.Start()
        Dim port As Integer = CType(proxy.LocalEndpoint, Net.IPEndPoint).Port
        Dim requestLine As String = Nothing
        ' A listener acting as the proxy accepts one connection, keeps the request's first line
        ' and answers 502 with an empty body and Connection: close, so the client fails at once
        ' instead of waiting.
        Dim proxyTask As Task = Task.Run(Sub()
                                             Using c As Net.Sockets.TcpClient = proxy.AcceptTcpClient(), s As Net.Sockets.NetworkStream = c.GetStream()
                                                 requestLine = New StreamReader(s).ReadLine()
                                                 Dim reply() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.1 502 Bad Gateway" & vbCrLf & "Content-Length: 0" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                                                 s.Write(reply, 0, reply.Length)
                                             End Using
                                         End Sub)
        Dim first As String() = Nothing, shown As String() = Nothing
        ' The six settings are read in a fixed order, with the checkbox as True or False, so both
        ' snapshots compare with plain string arrays.
        Dim fields As Func(Of Form, String()) = Function(f) {T(f, "TextBoxServer").Text, T(f, "TextBoxPort").Text, T(f, "TextBoxUser").Text, T(f, "TextBoxPassword").Text,
                                                             T(f, "TextBoxDomain").Text, CType(T(f, "CheckBoxUseProxy"), CheckBox).Checked.ToString()}
        Dim ui As New Ui
        ' The steps open the dialog, save new settings, reopen it to see them reloaded, cancel,
        ' and finally register through the proxy.
        ui.OnForm("frmRegForm", Sub(f) Click(f, "ButtonProxy"))
        ui.OnForm("frmProxy", Sub(f)
                                  first = fields(f)
                                  T(f, "TextBoxServer").Text = "127.0.0.1"
                                  T(f, "TextBoxPort").Text = port.ToString()
                                  T(f, "TextBoxUser").Text = "max"
                                  T(f, "TextBoxPassword").Text = "geheim"
                                  T(f, "TextBoxDomain").Text = "MUSTER"
                                  CType(T(f, "CheckBoxUseProxy"), CheckBox).Checked = True
                                  Click(f, "OK_Button")
                              End Sub)
        ui.OnForm("frmRegForm", Sub(f) Click(f, "ButtonProxy"))
        ui.OnForm("frmProxy", Sub(f)
                                  shown = fields(f)
                                  Click(f, "Cancel_Button")
                              End Sub)
        ui.OnForm("frmRegForm", AddressOf GetTrialSerial).OnForm("frmRegForm", AddressOf FillAndOk).Answer("OK")
        Try
            ui.RunProgram()
            ' Wait returns False after 30 seconds instead of throwing. A missing connection shows
            ' up as a Nothing requestLine in the assertion below.
            proxyTask.Wait(30000)
        Finally
            ' Stopping in Finally releases the port even when the run throws. If no client ever
            ' connected, AcceptTcpClient then fails inside the task.
            proxy.Stop()
        End Try
        Assert.True(ui.Done)
        ' The first time, the dialog shows the settings file the program brings along (empty).
        Assert.Equal({"", "", "", "", "", "False"}, first)
        Assert.Equal({"127.0.0.1", port.ToString(), "max", "geheim", "MUSTER", "True"}, shown)
        Assert.Equal("True", Registry.CurrentUser.OpenSubKey("Software\CALDATEC").GetValue("UseProxy"))
        ' The file is read with the system's default encoding, and the password must not appear in
        ' it as plain text.
        Assert.DoesNotContain("geheim", File.ReadAllText(ProxyFile, Text.Encoding.Default))
        ' The registration asked the proxy for the server, which was never reached; then the offline registration.
        Assert.Equal("POST " & Endpoint & " HTTP/1.1", requestLine)
        ' The 502 reply means the server never received the registration, yet the program still
        ' completes offline with the trial message.
        Assert.DoesNotContain("getnewRegistration: refused", ServerLog)
        Assert.Equal({txTrialversion}, ui.Messages)
    End Sub

    <Fact>
    Public Sub AddressPickersFollowStateAndCity()
        If RanInChild(GetType(TelreViaTests)) Then Return
        Dim states As String() = Nothing, cities As String() = Nothing, regions As String() = Nothing, zips As String() = Nothing
        Dim firstState As String = Nothing, firstCities As String() = Nothing
        Dim ui As New Ui
        ' The three steps act on the same form on successive timer ticks, so each reads the lists
        ' as they stand after the previous step's selection.
        ui.OnForm("frmRegForm", Sub(f)
                                    states = Items(f, "ComboBoxState")
                                    firstState = T(f, "ComboBoxState").Text
                                    firstCities = Items(f, "ComboBoxCity")
                                    CType(T(f, "ComboBoxState"), ComboBox).SelectedItem = "CH"
                                End Sub)
        ui.OnForm("frmRegForm", Sub(f)
                                    cities = Items(f, "ComboBoxCity")
                                    CType(T(f, "ComboBoxCity"), ComboBox).SelectedItem = "Zürich"
                                End Sub)
        ui.OnForm("frmRegForm", Sub(f)
                                    regions = Items(f, "ComboBoxRegion")
                                    zips = Items(f, "ComboBoxZIP")
                                    Click(f, "Cancel_Button")
                                End Sub)
        ui.RunProgram()
        Assert.True(ui.Done)
        Assert.Empty(ui.Unexpected)
        ' The state list is sorted, and the form starts on DE with that state's cities already
        ' loaded.
        Assert.Equal({"AT", "CH", "DE", "FR", "IT", "LI"}, states)
        Assert.Equal("DE", firstState)
        Assert.Contains("Dresden", firstCities)
        ' Choosing CH replaces the city list with the Swiss one; choosing Zürich then narrows
        ' region to one entry and ZIP to two.
        Assert.Equal({"Aarau", "Basel", "Bern", "Genève", "Lugano", "Luzern", "St. Gallen", "Winterthur", "Zürich"}, cities)
        Assert.Equal({"ZH"}, regions)
        Assert.Equal({"8001", "8004"}, zips)
    End Sub

    <Fact>
    Public Sub LinksAndTheDiskChoice()
        If RanInChild(GetType(TelreViaTests)) Then Return
        Dim disks As String() = Nothing, chosen As String = Nothing, lockedFirst As Boolean, unlocked As Boolean
        Dim links As String() = Nothing, linksShown As Boolean
        Dim ui As New Ui
        ui.OnForm("frmRegForm", Sub(f)
                                    ' ComboBoxDisk starts disabled with its first item shown.
                                    ' Pressing Button1 enables it.
                                    Dim combo As ComboBox = CType(T(f, "ComboBoxDisk"), ComboBox)
                                    disks = Items(f, "ComboBoxDisk")
                                    chosen = combo.Text
                                    lockedFirst = Not combo.Enabled
                                    Click(f, "Button1")
                                    unlocked = combo.Enabled
                                    ' The split button is an item of the status strip, not a
                                    ' control of the form, so it is found by key in the strip's
                                    ' Items rather than through T.
                                    Dim lic As ToolStripSplitButton = CType(CType(T(f, "StatusStripTop"), StatusStrip).Items("ToolStripSplitButtonLic"), ToolStripSplitButton)
                                    linksShown = lic.Visible
                                    links = {lic.DropDownItems("TestversionAnfordnernToolStripMenuItem").Text, lic.DropDownItems("SoftwareKaufenToolStripMenuItem").Text}
                                    ' Opening the pages needs the desktop's URL handler (Mono has none here); the code goes on quietly.
                                    lic.DropDownItems("TestversionAnfordnernToolStripMenuItem").PerformClick()
                                    ' These clicks must not raise an unhandled exception: Ui would
                                    ' record the exception dialog in Unexpected, failing the
                                    ' assertion below.
                                    lic.DropDownItems("SoftwareKaufenToolStripMenuItem").PerformClick()
                                    Click(f, "Cancel_Button")
                                End Sub)
        ui.RunProgram()
        Assert.True(ui.Done)
        Assert.Empty(ui.Unexpected)
        Assert.NotEmpty(disks)
        Assert.Equal(disks(0), chosen)
        Assert.True(lockedFirst)
        Assert.True(unlocked)
        Assert.True(linksShown)
        Assert.Equal({"Testversion anfordnern", "Software kaufen"}, links)
    End Sub

    <Fact>
    Public Sub ClsCheckRegAcceptsOnlyTheProgramsLicenceForThisMachine()
        If RanInChild(GetType(TelreViaTests)) Then Return
        ' Before any registration, GetSerial answers 0 and GetExpiryDate answers Date.MinValue,
        ' rather than throwing.
        Assert.Equal("0", Check().GetSerial(LicFile))
        Assert.Equal(Date.MinValue, Check().GetExpiryDate(LicFile))

        RegisterTrial()
        Assert.Equal("PWT1041039", Check().GetSerial(LicFile))
        Assert.Equal(Today.AddDays(30), Check().GetExpiryDate(LicFile))

        ' The unmodified XML is kept so that each later case starts from the program's own file
        ' and changes only one thing.
        Dim xml As String = File.ReadAllText(LicFile)
        File.WriteAllText(LicFile, xml.Replace("PWT1041039", "PWT1041028"))
        Assert.Equal("0", Check().GetSerial(LicFile))

        Dim past As String = Today.AddDays(-1).ToString("dd,MM,yyyy")
        ' Built from xml rather than the current file, so the serial change above is undone and
        ' only the date is stale.
        File.WriteAllText(LicFile, Text.RegularExpressions.Regex.Replace(xml, "<ExpiryDate>.*</ExpiryDate>", "<ExpiryDate>" & past & "</ExpiryDate>"))
        Assert.Equal("0", Check().GetSerial(LicFile))
        ' GetExpiryDate still reports the stored date of an expired licence, even though GetSerial
        ' rejects it.
        Assert.Equal(Today.AddDays(-1), Check().GetExpiryDate(LicFile))

        ' The program's file, read on a computer of another name.
        File.WriteAllText(LicFile, xml)
        ' With OTHER-PC in this registry value, the unchanged licence file must yield 0.
        Using k As RegistryKey = Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Control\ComputerName\ComputerName")
            k.SetValue("ComputerName", "OTHER-PC")
        End Using
        Assert.Equal("0", Check().GetSerial(LicFile))
    End Sub

End Class
