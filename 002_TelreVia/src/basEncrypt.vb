''' <summary>
''' Encryption of the licence fields and of the proxy settings. TelreVia (client) and DORNERIO's
''' registration manager (server) compile this one file, so both compute the same licence hash.
''' </summary>
Module basEncrypt

    ''' <summary>Shifts every character by 10 in the ANSI code, the rule of DORNERIO's getEncryptString (so the
    ''' text stays storable in the ANSI fields of Ant112.dat).</summary>
    Public Function Encrypt(ByVal text As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In If(text, "")
            sb.Append(Chr(Asc(c) + 10))
        Next
        Return sb.ToString
    End Function

    ''' <summary>The reverse of Encrypt; the padding of a fixed-length field (Ant112.dat) is no part of the text.</summary>
    Public Function Decrypt(ByVal text As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In If(text, "").TrimEnd(" "c, ChrW(0))
            sb.Append(Chr(Asc(c) - 10))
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
