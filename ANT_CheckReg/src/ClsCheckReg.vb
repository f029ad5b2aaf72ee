Imports System.IO
Imports System.Management

''' <summary>
''' The licence check of the plug-ins (and of TelreVia's start): reads lic_N.xml as TelreVia writes it. The
''' serial counts only when the licence code equals the hash over the file's fields and this machine's
''' fingerprint (computer name, one of its disks, processor id) and the licence has not expired.
''' </summary>
Public Class ClsCheckReg

    ''' <summary>The licensed serial (prefix and 7 digits), or "0" for no valid licence.</summary>
    Public Function GetSerial(ByVal licFile As String) As String
        Try
            Dim info As Dictionary(Of String, String) = ReadLicense(licFile)
            If GetExpiryDate(licFile) < Today Then Return "0"
            Dim cpu As String = ""
            For Each objItem As ManagementObject In New ManagementObjectSearcher("Select * from Win32_Processor").Get()
                cpu = Trim(objItem.Item("ProcessorId"))
                If cpu <> "" Then Exit For
            Next
            For Each disk As String In DiskNumbers()
                Dim key As String = Encrypt(info("ProductCode")) & Encrypt(info("InstallationDate")) & Encrypt(info("NoOfUsers")) _
                    & Encrypt(info("ExpiryDate")) & Encrypt(ComputerName()) & Encrypt(disk) & Encrypt(cpu)
                If info("LicenseCode") <> "" AndAlso DoMD5Hash(DoMD5Hash(key)) = info("LicenseCode") Then Return info("ProductCode")
            Next
        Catch ex As Exception
        End Try
        Return "0"
    End Function

    ''' <summary>The expiry date written in lic_N.xml (dd,MM,yyyy); Date.MinValue when there is none.</summary>
    Public Function GetExpiryDate(ByVal licFile As String) As Date
        Dim d As Date
        Try
            Date.TryParseExact(ReadLicense(licFile)("ExpiryDate"), "dd,MM,yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d)
        Catch ex As Exception
        End Try
        Return d
    End Function

    ' The five values of <Configurations><Information> in lic_N.xml.
    Private Function ReadLicense(ByVal licFile As String) As Dictionary(Of String, String)
        Dim info As New Dictionary(Of String, String)
        Dim xInfo As XElement = XDocument.Load(licFile).Root.Element("Information")
        For Each name As String In {"ProductCode", "InstallationDate", "NoOfUsers", "ExpiryDate", "LicenseCode"}
            info(name) = If(xInfo.Element(name) Is Nothing, "", xInfo.Element(name).Value.Trim())
        Next
        Return info
    End Function

    ' As TelreVia's registration reads it: HKLM ComputerName, else the machine's name.
    Private Function ComputerName() As String
        ComputerName = basRegistry.read_value(basRegistry.RegistryRoot.LocalMachine, "SYSTEM\CurrentControlSet\Control\ComputerName\ComputerName\ComputerName")
        If ComputerName = "" Then ComputerName = Environment.MachineName
    End Function

    ' The number TelreVia's registration takes for each disk of this machine: its signature, else its serial
    ' number (disk 0 without either: 00000000).
    Private Function DiskNumbers() As List(Of String)
        Dim numbers As New List(Of String)
        For Each objItem As ManagementObject In New ManagementObjectSearcher("Select * from Win32_DiskDrive").Get()
            Dim nr As String = objItem.Item("Signature")
            If nr = "" Then nr = objItem.Item("SerialNumber")
            If nr = "" AndAlso objItem.Item("Index") = 0 Then nr = "00000000"
            numbers.Add(nr)
        Next
        Return numbers
    End Function

End Class
