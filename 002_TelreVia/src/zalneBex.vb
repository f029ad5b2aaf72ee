Imports System.IO

''' <summary>
''' Keeps the licence marker in Layout-View.bmp: Embed writes the text (32-bit length, then UTF-8) into the
''' lowest bit of the picture's pixel bytes, Pull reads it back ("" when the picture holds none). A missing or
''' too small picture is made anew (white) before the text goes in.
''' </summary>
Public Class zalneBex

    Public Sub Embed(ByVal bmpFile As String, ByVal text As String)
        Dim data() As Byte = System.Text.Encoding.UTF8.GetBytes(text)
        Dim payload(data.Length + 3) As Byte
        BitConverter.GetBytes(data.Length).CopyTo(payload, 0)
        data.CopyTo(payload, 4)
        Dim bmp() As Byte = If(File.Exists(bmpFile), File.ReadAllBytes(bmpFile), New Byte() {})
        If PixelOffset(bmp) < 0 OrElse bmp.Length - PixelOffset(bmp) < payload.Length * 8 Then
            Using pic As New Bitmap(64, payload.Length * 8 \ (64 * 3) + 1), g As Graphics = Graphics.FromImage(pic), ms As New MemoryStream
                g.Clear(Color.White)
                pic.Save(ms, Imaging.ImageFormat.Bmp)
                bmp = ms.ToArray()
            End Using
        End If
        Dim offset As Integer = PixelOffset(bmp)
        For i As Integer = 0 To payload.Length * 8 - 1
            bmp(offset + i) = CByte((bmp(offset + i) And &HFE) Or ((payload(i \ 8) >> (7 - i Mod 8)) And 1))
        Next
        File.WriteAllBytes(bmpFile, bmp)
    End Sub

    Public Function Pull(ByVal bmpFile As String) As String
        Dim bmp() As Byte = File.ReadAllBytes(bmpFile)
        Dim offset As Integer = PixelOffset(bmp)
        If offset < 0 OrElse bmp.Length - offset < 32 Then Return ""
        Dim length As Integer = BitConverter.ToInt32(Bits(bmp, offset, 4), 0)
        If length < 0 OrElse (bmp.Length - offset) \ 8 - 4 < length Then Return ""
        Return System.Text.Encoding.UTF8.GetString(Bits(bmp, offset + 32, length))
    End Function

    ' The bytes whose bits stand in the lowest bit of count*8 pixel bytes from offset on.
    Private Function Bits(ByVal bmp() As Byte, ByVal offset As Integer, ByVal count As Integer) As Byte()
        Dim result(count - 1) As Byte
        For i As Integer = 0 To count * 8 - 1
            result(i \ 8) = CByte(result(i \ 8) Or ((bmp(offset + i) And 1) << (7 - i Mod 8)))
        Next
        Return result
    End Function

    ' Where the pixels start (BITMAPFILEHEADER.bfOffBits); -1 for no bitmap.
    Private Function PixelOffset(ByVal bmp() As Byte) As Integer
        If bmp.Length < 54 OrElse bmp(0) <> AscW("B"c) OrElse bmp(1) <> AscW("M"c) Then Return -1
        Dim offset As Integer = BitConverter.ToInt32(bmp, 10)
        Return If(offset > 0 AndAlso offset < bmp.Length, offset, -1)
    End Function

End Class

''' <summary>The same marker class under the name basRegister uses.</summary>
Public Class clsANTSTPHClass
    Inherits zalneBex
End Class
