''' <summary>Reads the licence file lic_N.xml.</summary>
Module XmlRead

    ''' <summary>ProductCode|ExpiryDate|InstallationDate|NoOfUsers|LicenseCode of the file's Information.</summary>
    Public Function readElement(ByVal path As String) As String
        Dim info As XElement = XDocument.Load(path).Root.Element("Information")
        ' Each missing field yields an empty slot, so the result always has five parts:
        ' ProductCode 12 and NoOfUsers 3 alone give "12|||3|".
        Return String.Join("|", {"ProductCode", "ExpiryDate", "InstallationDate", "NoOfUsers", "LicenseCode"}.Select(Function(n) If(info.Element(n) Is Nothing, "", info.Element(n).Value.Trim())))
    End Function

End Module
