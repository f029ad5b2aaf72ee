''' <summary>
''' Encryption of the licence fields and of the proxy settings. TelreVia (client) and DORNERIO's
''' registration manager (server) compile this one file, so both compute the same licence hash.
''' </summary>
Module basEncrypt

    ''' <summary>Shifts every character by 10, the rule of DORNERIO's getEncryptString.</summary>
    Public Function Encrypt(ByVal text As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In If(text, "")
            sb.Append(ChrW(AscW(c) + 10))
        Next
        Return sb.ToString
    End Function

    Public Function Decrypt(ByVal text As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In If(text, "")
            sb.Append(ChrW(AscW(c) - 10))
        Next
        Return sb.ToString
    End Function

    ''' <summary>MD5 of the UTF-8 bytes, as 32 lower-case hex digits.</summary>
    Public Function DoMD5Hash(ByVal text As String) As String
        Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            Dim hash() As Byte = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(If(text, "")))
            Return String.Concat(hash.Select(Function(b) b.ToString("x2")))
        End Using
    End Function

End Module
