Namespace Caldatec

    ''' <summary>
    ''' Adds a line to a text file (the CAD menu's .mnl) once: SearchString is appended as its own
    ''' line unless a line holding that text is already there. The file's other lines are kept.
    ''' </summary>
    Public Class FileSystem

        Public Property SearchString As String = ""

        Public Sub Add(ByVal file As String)
            Dim text As String = ""
            If System.IO.File.Exists(file) Then text = System.IO.File.ReadAllText(file, System.Text.Encoding.Default)
            For Each line As String In text.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
                If line.Trim() = SearchString Then Exit Sub
            Next
            If text <> "" AndAlso Not text.EndsWith(vbLf) Then text &= vbCrLf
            System.IO.File.WriteAllText(file, text & SearchString & vbCrLf, System.Text.Encoding.Default)
        End Sub

    End Class

End Namespace
