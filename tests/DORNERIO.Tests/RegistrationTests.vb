Imports Xunit

''' <summary>The licence server's registrations (dotbRegistrationmanager) in tbRegistration.</summary>
Public Class RegistrationTests

    ''' <summary>
    ''' Every required field is filled so adddotbRegistration accepts the record; ErrorTests blanks
    ''' City on one to get error 10002. InstallationDate and ExpiryDate are comma-separated text,
    ''' not Date values, and go into the licence hash.
    ''' </summary>
    Friend Shared Function NewRegistration(ByVal m As dotbRegistrationmanager, ByVal product As String) As dotbRegistration
        Dim r As dotbRegistration = m.getNewdotbRegistration()
        r.Type = 2
        r.Name = "Muster"
        r.Company = "Metallbau Muster GmbH"
        r.Add1 = "Hauptstraße 1"
        r.Add2 = ""
        r.City = "München"
        r.State = "BY"
        r.PIN = "80331"
        r.Country = "D"
        r.Tel = "089 1234"
        r.Fax = ""
        r.Email = "info@muster.example"
        r.WWW = ""
        r.Remarks = ""
        r.ProductCode = product
        r.RegistrationDate = New Date(2026, 12, 14)
        r.InstallationDate = "14,12,2026"
        r.NumberOfUsers = 1
        r.ExpiryDate = "13,01,2027"
        r.ComputerName = "WS01"
        r.ProcessorID = "BFEBFBFF000906EA"
        r.WindowsSerialNumber = "5A3C-19F0"
        r.LicenseCode = ""
        r.Status = 1
        r.LiveUpdatePDF = 1
        r.ApplicationMajor = 10
        Return r
    End Function

    ''' <summary>The licence hash as the client (TelreVia) computes it: MD5 over MD5 over the shifted fields.</summary>
    Private Shared Function ClientHash(ByVal ParamArray fields() As String) As String
        ' Each character's code is raised by 10, so "1" (49) becomes ";" (59). The fields are then
        ' joined in the order given, so the argument order changes the hash.
        Dim shifted As String = String.Concat(fields.Select(Function(f) New String(f.Select(Function(c) ChrW(AscW(c) + 10)).ToArray())))
        ' The inner MD5 yields a 32-character lowercase hex string, which is hashed again.
        Return Md5(Md5(shifted))
    End Function

    Private Shared Function Md5(ByVal s As String) As String
        Using h As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
            ' Each byte is written as two lowercase hex digits with "x2", giving 32 characters for
            ' the 16-byte digest.
            Return String.Concat(h.ComputeHash(Text.Encoding.UTF8.GetBytes(s)).Select(Function(b) b.ToString("x2")))
        End Using
    End Function

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub AddComputesLicenceAndRefusesDuplicate(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type, serverDefault:=True)
            Dim m As dotbRegistrationmanager = db.MD.RegistrationManager
            Dim added As dotbRegistration = m.adddotbRegistration(NewRegistration(m, "PWT1051234"))
            ' The first registration in the empty tbRegistration table gets id 1.
            Assert.Equal(1, added.RegistrationIDP)
            Assert.Equal(ClientHash("PWT1051234", "14,12,2026", "1", "13,01,2027", "WS01", "5A3C-19F0", "BFEBFBFF000906EA"), added.LicenseCode)

            Dim got As dotbRegistration = m.getdotbRegistration(1)
            Assert.Equal(added.LicenseCode, got.LicenseCode)
            Assert.Equal("14,12,2026", got.InstallationDate)
            Assert.Equal("München", got.City)
            ' The SQL Server branch stamps the registration with the server's time.
            Assert.Equal(If(type = doMD.DataBase.SQLSERVER, Date.Today, New Date(2026, 12, 14)), got.RegistrationDate.Date)
            Assert.Equal(1, m.searchdotbRegistration("ProductCode='PWT1051234'").RegistrationIDP)

            ' A second add with the same product code must be refused, and the row count stays at
            ' 1.
            Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() m.adddotbRegistration(NewRegistration(m, "PWT1051234")))
            Assert.Contains("Duplicate record found", ex.Message)
            Assert.Equal(1L, db.Scalar("SELECT COUNT(*) FROM tbRegistration"))
        End Using
    End Sub

End Class
