Namespace ANT_INI.Files

    ''' <summary>
    ''' Reads and writes a Windows-style INI file ([Section] and Key=Value lines). Keys and sections
    ''' are matched without regard to case; a missing file, section or key reads as "".
    ''' </summary>
    Public Class IniReader

        Private ReadOnly m_Path As String

        ''' <summary>The section that ReadString looks in.</summary>
        Public Property Section As String = ""

        Public Sub New(ByVal path As String)
            m_Path = path
        End Sub

        Public Function ReadString(ByVal key As String) As String
            Dim inSection As Boolean = False
            For Each line As String In ReadLines()
                Dim t As String = line.Trim()
                If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                    inSection = String.Equals(t.Substring(1, t.Length - 2).Trim(), Section, StringComparison.OrdinalIgnoreCase)
                ElseIf inSection AndAlso t.Contains("=") AndAlso Not t.StartsWith(";") Then
                    Dim p As Integer = t.IndexOf("="c)
                    If String.Equals(t.Substring(0, p).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                        Return t.Substring(p + 1).Trim()
                    End If
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Sets key=value in the section, creating the section or key where missing; every other
        ''' line of the file stays as it was.
        ''' </summary>
        Public Sub Write(ByVal sectionName As String, ByVal key As String, ByVal value As String)
            Dim lines As New List(Of String)(ReadLines())
            Dim sectionAt As Integer = -1
            Dim insertAt As Integer = -1
            For i As Integer = 0 To lines.Count - 1
                Dim t As String = lines(i).Trim()
                If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                    If sectionAt >= 0 Then Exit For
                    If String.Equals(t.Substring(1, t.Length - 2).Trim(), sectionName, StringComparison.OrdinalIgnoreCase) Then
                        sectionAt = i
                        insertAt = i + 1
                    End If
                ElseIf sectionAt >= 0 AndAlso t <> "" Then
                    Dim p As Integer = t.IndexOf("="c)
                    If p > 0 AndAlso String.Equals(t.Substring(0, p).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                        lines(i) = key & "=" & value
                        System.IO.File.WriteAllLines(m_Path, lines)
                        Return
                    End If
                    insertAt = i + 1
                End If
            Next
            If sectionAt < 0 Then
                lines.Add("[" & sectionName & "]")
                insertAt = lines.Count
            End If
            lines.Insert(insertAt, key & "=" & value)
            System.IO.File.WriteAllLines(m_Path, lines)
        End Sub

        Private Function ReadLines() As String()
            If Not System.IO.File.Exists(m_Path) Then Return New String() {}
            Return System.IO.File.ReadAllLines(m_Path, System.Text.Encoding.Default)
        End Function

    End Class

End Namespace
