' Turns the preview picture stored inside a drawing file, or bitmap bytes handed in directly, into
' an Image that callers read through GetPicture, with ErrorCode and ErrorText describing the last
' failure. GetDrawingPreview loads the drawing bytes, checks the version characters and the header
' offsets, and copies the preview block into mvarBuffer. For a bitmap preview it prepends a file
' header built by CreateBitmapHeader before decoding. The StringBuffer and ByteBuffer setters also
' fill mvarBuffer, but round-trip through a temporary file that WriteImage writes, named by
' GetFileName. mvarPictureType is shared state: it must equal 2 before CreateBitmapHeader runs for
' a header to be produced.
Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime


Public Class deg2bmpClass


    Private Const MAX_PATH As Short = 260

    Private Const vbPicTypeBitmap As Short = 1

    '
    ' Bitmap type
    '
    Private Const IMAGE_BITMAP As Short = 0

    Private Const IMAGE_ICON As Short = 1

    Private Const IMAGE_CURSOR As Short = 2

    Private Const IMAGE_ENHMETAFILE As Short = 3

    '
    ' Bitmap load flags
    '
    Private Const LR_DEFAULTCOLOR As Short = 0

    Private Const LR_MONOCHROME As Short = 1

    Private Const LR_COLOR As Short = 2

    Private Const LR_COPYRETURNORG As Short = 4

    Private Const LR_COPYDELETEORG As Short = 8

    Private Const LR_LOADFROMFILE As Short = 16

    Private Const LR_LOADTRANSPARENT As Short = 32

    Private Const LR_DEFAULTSIZE As Short = 64

    Private Const LR_VGACOLOR As Short = 128

    Private Const LR_LOADMAP3DCOLORS As Short = 4096

    Private Const LR_CREATEDIBSECTION As Short = 8192

    Private Const LR_COPYFROMRESOURCE As Short = 16384

    Private Const LR_SHARED As Short = -32768 'CShort(32768)

    '
    '  ImageView values
    '
    Private Const IVW_NOPREVIEW As Short = 0

    ''' <summary>
    ''' Together with IVW_NOPREVIEW these are the values of the preview type byte that
    ''' GetDrawingPreview dispatches on; the bitmap value 2 is also what makes CreateBitmapHeader
    ''' and WriteImage emit a file header.
    ''' </summary>
    Private Const IVW_PREVIEWBITMAP As Short = 2

    Private Const IVW_PREVIEWWMF As Short = 3

    ''' <summary>
    ''' Holds the raw preview or caller-supplied image bytes, starting with the info header when the
    ''' picture type is 2; CreateBitmapHeader and WriteImage both read it.
    ''' </summary>
    Private mvarBuffer() As Byte
    Private mvarBuffer2() As Byte
    ''' <summary>
    ''' Name of the current temporary file; GetFileName overwrites it each time it succeeds, and the
    ''' setters delete the file after reading it back.
    ''' </summary>
    Private mvarFileName As String
    Private mvarPicture As Image
    ''' <summary>
    ''' Set only on failure paths of GetDrawingPreview and never cleared, so after a later success
    ''' it still reports the older error.
    ''' </summary>
    Private mvarErrorCode As Integer
    Private mvarErrorText As String
    ''' <summary>
    ''' Preview type taken from the drawing header, or forced to 2 by StringBuffer; it selects
    ''' whether a bitmap file header is built and written.
    ''' </summary>
    Private mvarPictureType As Short
    Private mvarhInst As Integer
    Private mvarBMP As Bitmap


    'Bitmap structure
    Private Structure BITMAPFILEHEADER
        Public bfType As Short
        Public bfSize As Integer
        Public bfReserved1 As Short
        Public bfReserved2 As Short
        Public bfOffBits As Integer
        Public Function ToByteArray() As Byte()
            Dim Size As Integer
            Size = Runtime.InteropServices.Marshal.SizeOf(Me)
            'create
            ReDim ToByteArray(Size - 1)
            'fill with current settings
            Write(ToByteArray, 0)
        End Function

        ''' <summary>
        ''' Copies the marshaled bytes of this header into destination at StartIndex; destination
        ''' must have room for SizeOf(Me) bytes from that index or Marshal.Copy throws.
        ''' </summary>
        Public Sub Write(ByVal destination() As Byte, ByVal StartIndex As Integer)
            Dim pin As Runtime.InteropServices.GCHandle
            ' Alloc boxes a copy of the structure and pins it, so the bytes are read from that
            ' pinned copy; Free in Finally releases the pin even when Copy throws.
            pin = Runtime.InteropServices.GCHandle.Alloc(Me, _
              Runtime.InteropServices.GCHandleType.Pinned)
            Try
                Dim Size As Integer
                Size = Runtime.InteropServices.Marshal.SizeOf(Me)

                Runtime.InteropServices.Marshal.Copy(pin.AddrOfPinnedObject(), _
                  destination, StartIndex, Size)

            Finally
                pin.Free()
            End Try

        End Sub
    End Structure

    Private Structure GUID
        Dim Data1 As Integer
        Dim Data2 As Short
        Dim Data3 As Short
        ''' <summary>
        ''' An eight-element array (indices 0 to 7); it starts as Nothing until Initialize or a
        ''' ReDim allocates it.
        ''' </summary>
        <VBFixedArray(7)> Dim Data4() As Byte

        ' Initialize Data4. 
        Public Sub Initialize()
            ReDim Data4(7)
        End Sub
    End Structure

    ''' <summary>
    ''' Nine Integer and two Short fields make 40 bytes, the size GetDrawingPreview requires of a
    ''' bitmap preview before BuildStr reads it.
    ''' </summary>
    Private Structure BITMAPINFOHEADER
        Dim biSize As Integer
        Dim biWidth As Integer
        Dim biHeight As Integer
        Dim biPlanes As Short
        Dim biBitCount As Short
        Dim biCompression As Integer
        Dim biSizeImage As Integer
        Dim biXPelsPerMeter As Integer
        Dim biYPelsPerMeter As Integer
        Dim biClrUsed As Integer
        Dim biClrImportant As Integer
    End Structure

    ''' <summary>
    ''' Five Integer fields, so Len gives 20, the value BitmapFromHandle puts in Size.
    ''' </summary>
    Private Structure PicBmp
        Dim Size As Integer
        Dim Type As Integer
        Dim hBmp As Integer
        Dim hPal As Integer
        Dim Reserved As Integer
    End Structure

    '
    ' Temporary file functions
    '
    Private Declare Function GetTempPath Lib "kernel32" Alias _
        "GetTempPathA" (ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer
    Private Declare Function GetTempFileName Lib "kernel32" Alias _
        "GetTempFileNameA" (ByVal lpszPath As String, ByVal lpPrefixString As String, ByVal _
        wUnique As Integer, ByVal lpTempFileName As String) As Integer

    '
    ' Memory functions
    '
    Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" _
        (ByRef Destination As Object, ByRef Source As Object, ByVal Length As Integer)

    '
    ' Library functions
    '
    Private Declare Function LoadLibrary Lib "kernel32" Alias _
        "LoadLibraryA" (ByVal lpLibFileName As String) As Integer
    Private Declare Function LoadImage Lib "user32" Alias _
        "LoadImageA" (ByVal hInst As Integer, ByVal lpszFileName As String, ByVal uType As _
        Integer, ByVal cxDesired As Integer, ByVal cyDesired As Integer, ByVal fuLoad As Integer) _
        As Integer
    Private Declare Function FreeLibrary Lib "kernel32" (ByVal hLibModule As Integer) As Integer

    '
    ' OLE functions
    '
    Private Declare Function OleCreatePictureIndirect Lib "olepro32.dll" (ByRef PicDesc As _
        PicBmp, ByRef RefIID As GUID, ByVal fPictureOwnsHandle As Integer, ByRef IPic As System.Drawing.Image) _
        As Integer

    ''' <summary>
    ''' Wraps a bitmap handle in a picture object through OleCreatePictureIndirect; on any exception
    ''' it shows a system-modal message and returns Nothing.
    ''' </summary>
    Private Function BitmapFromHandle(ByRef hBmp As Integer) As Image
        Dim objPic As Image = Nothing
        Dim PicBmp As PicBmp
        Dim IGuid As GUID

        Try
            With IGuid
                ' The array field of a structure local is Nothing, so it must be allocated before
                ' single bytes are set; the bytes not set stay zero.
                ReDim Preserve .Data4(7)
                .Data1 = &H20400
                .Data4(0) = &HC0
                .Data4(7) = &H46
            End With
            With PicBmp
                .Size = Len(PicBmp)
                .Type = vbPicTypeBitmap
                .hBmp = hBmp
            End With
            ' Passing 1 as fPictureOwnsHandle hands ownership of hBmp to the created picture.
            OleCreatePictureIndirect(PicBmp, IGuid, 1, objPic)
            Return objPic
        Catch ex As Exception
            MsgBox("BitmapFromHandle: " & Err.Description, MsgBoxStyle.SystemModal)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Accepts the image as a hexadecimal text, two characters per byte: "0A1B" has length 4, so
    ''' mvarBuffer gets indices 0 and 1 holding 10 and 27.
    ''' </summary>
    Public WriteOnly Property StringBuffer() As String
        Set(ByVal Value As String)
            Dim I As Integer
            Dim J As Integer
            Dim Size As Integer

            ReDim mvarBuffer(Len(Value) / 2 - 1)

            J = 0
            For I = 1 To Len(Value) Step 2
                mvarBuffer(J) = CByte("&H" & Mid(Value, I, 2))
                J = J + 1
            Next
            ' Forcing type 2 makes WriteImage put a bitmap file header before the bytes, so the
            ' text must hold an info header followed by the pixel data.
            mvarPictureType = 2
            WriteImage()
            ' The file is read fully into memory before Kill, so the resulting Image does not keep
            ' the temporary file open.
            mvarPicture = Image.FromStream(New MemoryStream(File.ReadAllBytes(mvarFileName)))
            Kill(mvarFileName)
        End Set
    End Property
    ''' <summary>
    ''' Copies every element of any indexable object into mvarBuffer by late binding; each element
    ''' must convert to Byte.
    ''' </summary>
    Public WriteOnly Property ByteBuffer() As Object
        Set(ByVal Value As Object)
            Dim I As Integer
            Dim FileNumber As Integer

            ReDim mvarBuffer(UBound(Value))
            For I = 0 To UBound(Value)
                mvarBuffer(I) = Value(I)
            Next
            ' mvarPictureType is left as it is, so a file header is written only if it already
            ' holds 2, for example from an earlier bitmap preview.
            WriteImage()
            mvarPicture = Image.FromStream(New MemoryStream(File.ReadAllBytes(mvarFileName)))
            Kill(mvarFileName)
        End Set
    End Property


    Public ReadOnly Property GetPicture() As Image

        Get
            GetPicture = mvarPicture
        End Get
    End Property

    Public ReadOnly Property ErrorCode() As Integer

        Get
            ErrorCode = mvarErrorCode
        End Get
    End Property

    Public ReadOnly Property ErrorText() As String

        Get
            ErrorText = mvarErrorText
        End Get
    End Property


    ''' <summary>
    ''' Reads a structure of type MyType from the start of Buff by pinning the array; Buff must hold
    ''' at least the structure's size in bytes.
    ''' </summary>
    Private Function BuildStr(ByVal Buff() As Byte, ByVal MyType As System.Type) As Object
        Try
            Dim gch As Runtime.InteropServices.GCHandle = _
            Runtime.InteropServices.GCHandle.Alloc(Buff, Runtime.InteropServices.GCHandleType.Pinned)

            Dim oStruct As Object = _
            Runtime.InteropServices.Marshal.PtrToStructure(gch.AddrOfPinnedObject(), MyType)
            gch.Free()
            Return oStruct
        Catch ex As Exception
            MsgBox("BuildStr: " & Err.Description, MsgBoxStyle.SystemModal)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Returns an empty header (all fields zero) unless mvarPictureType is 2, in which case it
    ''' derives sizes from the info header at the start of mvarBuffer.
    ''' </summary>
    Private Function CreateBitmapHeader()
        Dim FileHeader As BITMAPFILEHEADER
        Dim InfoHeader As BITMAPINFOHEADER
        Dim Colors As Integer


        If mvarPictureType = 2 Then
            ' Retrieve bitmap information header
            InfoHeader = BuildStr(mvarBuffer, InfoHeader.GetType)
            ' Bit counts up to 8 carry a palette of 4-byte entries: 8 bits gives 4 * 256 = 1024
            ' bytes, 1 bit gives 8, and 24 bits gives 0.
            Colors = IIf(InfoHeader.biBitCount < 9, 4 * 2 ^ InfoHeader.biBitCount, 0)

            'Fill the bitmap file header
            FileHeader.bfType = &H4D42 'BitmapTypeID
            ' 54 covers the 14 bytes a file header takes when its fields are written one by one
            ' plus the 40-byte info header; with 8 bits and biSizeImage 10000 this gives bfSize
            ' 11078 and bfOffBits 1078.
            FileHeader.bfSize = 54 + Colors + InfoHeader.biSizeImage
            FileHeader.bfOffBits = 54 + Colors
        End If
        CreateBitmapHeader = FileHeader
    End Function


    ''' <summary>
    ''' Writes the optional file header and then mvarBuffer to a fresh temporary file; errors are
    ''' reported only through a system-modal message box.
    ''' </summary>
    Private Sub WriteImage()
        Dim FileHeader As BITMAPFILEHEADER
        Dim FileNumber As Short

        Try
            FileHeader = CreateBitmapHeader()
            GetFileName()
            FileNumber = FreeFile()
            FileOpen(FileNumber, mvarFileName, OpenMode.Binary)
            ' The header is written only for type 2, the same condition under which
            ' CreateBitmapHeader filled it.
            If mvarPictureType = 2 Then FilePut(FileNumber, FileHeader)
            FilePut(FileNumber, mvarBuffer)
            FileClose(FileNumber)

        Catch ex As Exception
            MsgBox("WriteImage: " & Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub


    ''' <summary>
    ''' Path.GetTempFileName creates a new empty file on each call, so every call leaves one more
    ''' file that its caller must delete.
    ''' </summary>
    Private Sub GetFileName()
        Dim TempPath As String = ""
        Dim Buffer As String
        Dim Size As Integer
        Dim Ret As Integer

        Try
            TempPath = IO.Path.GetTempPath()

            ' GetTempFileName creates the (empty) file and returns its name.
            mvarFileName = IO.Path.GetTempFileName()
        Catch ex As Exception
            ' On failure mvarFileName keeps its previous value, and the message shows the temp
            ' directory that was found.
            MsgBox("GetFileName: " & Err.Description & vbCr & "TmpDir= " & TempPath, MsgBoxStyle.SystemModal)
        End Try
    End Sub


    ''' <summary>
    ''' Returns True when mvarPicture was set from the drawing; dwgMem is ByRef, so when only a path
    ''' is given the caller gets the file's bytes back in it.
    ''' </summary>
    Public Function GetDrawingPreview(Optional ByRef dwgPath As String = Nothing, Optional ByRef dwgMem() As Byte = Nothing) As Boolean
        Dim Buffer() As Byte = Nothing
        Dim bStream() As Byte = Nothing
        Dim DataPtr As Integer
        Dim DataSize As Integer
        Dim Ret As Boolean
        Dim Extension As Short
        Dim FileHeader As BITMAPFILEHEADER
        Dim Oleh As Byte
        Dim ReadSize As Integer
        Dim FileDef As Long
        Dim DwgFileInfo As FileInfo
        Dim DwgReader As FileStream
        Dim FilePointer As IntPtr
        Dim GCHdl As Runtime.InteropServices.GCHandle
        Dim MyFileHdr As System.Type
        Dim bw As BinaryWriter
        Dim ms As System.IO.MemoryStream

        Try
            ' For a String, comparing with Nothing also matches an empty path, so at least one
            ' argument with content is needed.
            If dwgMem Is Nothing And dwgPath = Nothing Then
                MsgBox("Nicht genügend Argumente", vbCritical + vbSystemModal)
                Return False
            End If

            If dwgMem Is Nothing Then
                If Dir(dwgPath) = "" Then
                    mvarErrorCode = vbObjectError + 6
                    mvarErrorText = "File not found"
                    Return False
                End If
                DwgFileInfo = New FileInfo(dwgPath)
                ' The whole file is read with one Read call into an array of exactly its length;
                ' an empty file returns False without setting an error code.
                DwgReader = DwgFileInfo.OpenRead
                FileDef = DwgReader.Length
                If FileDef > 0 Then
                    ReDim dwgMem(FileDef - 1)
                    DwgReader.Read(dwgMem, 0, CInt(FileDef))
                    DwgReader.Close()
                Else
                    DwgReader.Close()
                    Return False
                End If
            End If

            ' A drawing of the CAD stand-in (its text format) holds no preview block: the picture comes from
            ' the drawing itself, as the host gives it.
            If System.Text.Encoding.UTF8.GetString(dwgMem, 0, Math.Min(40, dwgMem.Length)).TrimStart(ChrW(&HFEFF)).StartsWith("ZWCAD-STANDIN-DRAWING") Then
                ' Drawings starting with this text marker are handed to the CAD database library
                ' through a temporary file, and its thumbnail becomes the picture.
                GetFileName()
                IO.File.WriteAllBytes(mvarFileName, dwgMem)
                Using db As New ZwSoft.ZwCAD.DatabaseServices.Database(False, True)
                    db.ReadDwgFile(mvarFileName, IO.FileShare.Read, True, "")
                    mvarPicture = db.ThumbnailBitmap
                End Using
                Kill(mvarFileName)
                Return mvarPicture IsNot Nothing
            End If

            ' The first 18 bytes hold the version characters and the four-byte length read below.
            If dwgMem.Length < 18 Then
                mvarErrorCode = vbObjectError + 7
                mvarErrorText = "Unrecognized format"
                Return False
            End If

            ReDim Buffer(17)
            System.Buffer.BlockCopy(dwgMem, 0, Buffer, 0, 18)

            ' Bytes 4 and 5 are read as two digit characters: "1" and "5" give 15; non-digits give
            ' 0, which the next check rejects.
            Extension = Val(Chr(Convert.ToInt16(Buffer(4))) & Chr(Convert.ToInt16(Buffer(5))))
            If Extension < 14 Then
                mvarErrorCode = vbObjectError + 4
                mvarErrorText = "Cannot process pre-14 drawings"
                Return False
            End If

            '
            ' Unpack the header
            '
            ' Get the String Length
            GCHdl = Runtime.InteropServices.GCHandle.Alloc(DataSize, Runtime.InteropServices.GCHandleType.Pinned)
            FilePointer = GCHdl.AddrOfPinnedObject()
            ' Alloc boxed the integer, so the four bytes at offsets 13 to 16 land in the pinned
            ' box and ReadInt32 reads them back from there.
            Runtime.InteropServices.Marshal.Copy(Buffer, 13, FilePointer, 4)
            DataSize = Runtime.InteropServices.Marshal.ReadInt32(FilePointer)
            GCHdl.Free()

            ' The next copy needs 18 + DataSize + 40 bytes, which is the DataSize + 58 checked
            ' here.
            If DataSize < 0 OrElse CLng(DataSize) + 58 > dwgMem.Length Then
                mvarErrorCode = vbObjectError + 7
                mvarErrorText = "Unrecognized format"
                Return False
            End If

            '
            ' Get the rest of the header data
            '
            ReDim Buffer(DataSize + 39)
            System.Buffer.BlockCopy(dwgMem, 18, Buffer, 0, DataSize + 40)
            ' Buffer spans dwgMem offsets 18 to DataSize + 57, so UBound - 27 is Buffer index
            ' DataSize + 12, the byte at dwgMem offset DataSize + 30.
            mvarPictureType = Convert.ToInt16(Buffer(UBound(Buffer) - 27))

            '
            ' What type of image data?
            '
            Select Case mvarPictureType
                Case IVW_NOPREVIEW
                    mvarErrorCode = vbObjectError + 6
                    mvarErrorText = "No preview data found."
                    Ret = False
                Case IVW_PREVIEWBITMAP, IVW_PREVIEWWMF           ' We're gonna parse the bitmap or meta.
                    '
                    ' Bitmap types are: Monochrome, Color, Gray-Shaded, or True Color.
                    '
                    ' Get the starting point for the preview bitmap data.
                    '
                    GCHdl = Runtime.InteropServices.GCHandle.Alloc(DataPtr, Runtime.InteropServices.GCHandleType.Pinned)
                    FilePointer = GCHdl.AddrOfPinnedObject()
                    ' Index UBound - 26 is dwgMem offset DataSize + 31; the value read is used
                    ' below as an absolute offset into dwgMem.
                    Runtime.InteropServices.Marshal.Copy(Buffer, UBound(Buffer) - 26, FilePointer, 4)
                    DataPtr = Runtime.InteropServices.Marshal.ReadInt32(FilePointer)
                    GCHdl.Free()

                    GCHdl = Runtime.InteropServices.GCHandle.Alloc(ReadSize, Runtime.InteropServices.GCHandleType.Pinned)
                    FilePointer = GCHdl.AddrOfPinnedObject()
                    ' The size follows directly after, at dwgMem offsets DataSize + 35 to DataSize
                    ' + 38.
                    Runtime.InteropServices.Marshal.Copy(Buffer, UBound(Buffer) - 22, FilePointer, 4)
                    ReadSize = Runtime.InteropServices.Marshal.ReadInt32(FilePointer)                     ' Set 4-byte bitmap size value.
                    GCHdl.Free()

                    ' The block must lie inside dwgMem, and a bitmap must be at least as long as
                    ' the 40-byte info header that CreateBitmapHeader reads from it.
                    If DataPtr < 0 OrElse ReadSize < 0 OrElse CLng(DataPtr) + ReadSize > dwgMem.Length OrElse _
                      (mvarPictureType = IVW_PREVIEWBITMAP AndAlso _
                       ReadSize < Runtime.InteropServices.Marshal.SizeOf(GetType(BITMAPINFOHEADER))) Then
                        mvarErrorCode = vbObjectError + 7
                        mvarErrorText = "Unrecognized format"
                        Return False
                    End If

                    '
                    ' Put down the first chunk of data.
                    '
                    ReDim mvarBuffer(ReadSize - 1)
                    System.Buffer.BlockCopy(dwgMem, DataPtr, mvarBuffer, 0, ReadSize)

                    ' Must run after mvarBuffer is filled, since for type 2 it reads the info
                    ' header from there; for type 3 it stays empty and is not written.
                    Dim My_File_Header As BITMAPFILEHEADER = CreateBitmapHeader()
                    ms = New MemoryStream()
                    bw = New BinaryWriter(ms)
                    ' BinaryWriter writes each field separately in little-endian order, giving the
                    ' 14-byte file header without any structure padding.
                    If mvarPictureType = IVW_PREVIEWBITMAP Then
                        With My_File_Header
                            bw.Write(.bfType)
                            bw.Write(.bfSize)
                            bw.Write(.bfReserved1)
                            bw.Write(.bfReserved2)
                            bw.Write(.bfOffBits)
                        End With
                    End If
                    ' Save the info header to the stream.

                    bw.Write(mvarBuffer)
                    ms.Position = 0

                    ' The stream is left open; an Image created by FromStream needs its stream for
                    ' as long as the image is used.
                    mvarPicture = Image.FromStream(ms)

                    ' Success!
                    '
                    Return True
                Case Else
                    '
                    ' Unrecognized format or invalid buffer.
                    '
                    mvarErrorCode = vbObjectError + 7
                    mvarErrorText = "Unrecognized format"
                    Return False
            End Select
            ' Reached only for the no-preview case, which returns False with an error set.
            Return Ret
        Catch ex As Exception
            ' After the message the function ends without a Return, which yields False for a
            ' Boolean.
            MsgBox("GetDrawingPreview: " & Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Function


    Private Sub Class_Initialize_Renamed()

        ' A temp file is created here and removed again. WriteImage calls GetFileName again and creates another one.
        GetFileName()
        If Not String.IsNullOrEmpty(mvarFileName) AndAlso File.Exists(mvarFileName) Then File.Delete(mvarFileName)
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub


    ''' <summary>
    ''' Frees the library handle in mvarhInst when it is nonzero; errors are shown in a system-modal
    ''' box.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        Try
            If mvarhInst Then
                FreeLibrary(mvarhInst)
            End If
        Catch ex As Exception
            MsgBox("Class_Terminate: " & Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Produces a new bitmap the size of fr_bm in which pure white and pure black pixels swap
    ''' places; every other colour, including its alpha, is copied unchanged.
    ''' </summary>
    Public Function converttoblack(ByVal fr_bm As Bitmap) As Bitmap
        'Das Bild, ist eine Referenz auf dem Vektor, der nicht
        'kopiert wird. Deshalb muss man eine neue Bitmap erstellen,
        'diese Bild später in Bearbeitung verwenden wird.
        Dim im As Bitmap
        im = New Bitmap(fr_bm.Width, fr_bm.Height)
        Dim Y As Int64
        'Y Achse ruft alle X Farben heraus
        For Y = 0 To fr_bm.Height - 1
            Dim X As Int64

            For X = 0 To fr_bm.Width - 1


                '         X Achse,      Y Achse,
                Dim farbe As System.Drawing.Color
                farbe = fr_bm.GetPixel(X, Y)

                'Überprüft welche Farben es ist.
                'Wenn es die Farbe matcht, wird diese Farbe durch eine
                'andere ersetzt.
                If farbe.R = 255 And farbe.G = 255 And farbe.B = 255 Then
                    ' Only exact 255, 255, 255 or 0, 0, 0 matches are swapped; alpha is ignored in
                    ' the test, and the replacement colours are fully opaque.
                    farbe = Color.Black
                ElseIf farbe.R = 0 And farbe.G = 0 And farbe.B = 0 Then
                    farbe = Color.White
                End If

                'Auf unserer neuen Bitmap wird das Pixel mit einer anderen
                'Farbe deklariert.
                im.SetPixel(X, Y, farbe)

            Next X
        Next Y

        'Die Bearbeitungskoordinatenes Übertragen wir, ablesen und
        'endabrechnung.

        Return im

    End Function


    ''' <summary>
    ''' Draws PIC into a new NewSize by NewSize bitmap at full width, centred vertically, keeping
    ''' its aspect ratio.
    ''' </summary>
    Public Function ScaleImage(ByVal PIC As Image, ByVal NewSize As Integer) As Bitmap
        Dim NewPicture As Image
        Dim G1 As Graphics
        Dim New_Height As Integer
        Dim y As Integer
        Dim dstSize As Rectangle
        Dim srcSize As Rectangle


        'falls man ein rechtecksbild hat muss man trotzdem
        'ein quadrat erzeugen!
        'besser neue größe im vorraus berechnen!
        NewPicture = New Bitmap(NewSize, NewSize)

        'immer oben anfangen zu skalieren!--> y erhält automatisch einen Zuwachs!
        y = 0
        'das kleine rechteck ob breiter oder höher wird auf die neue bitmapgröße gerechnet!
        'So wird das die Originalproportion des Bildes beibehalten!!!
        G1 = Graphics.FromImage(NewPicture)
        With G1
            .InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
            .PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.HighQuality
            .CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
            .SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
            ' For 200 by 100 and NewSize 64 the ratio is 2, New_Height is 32 and y is 16; for 100
            ' by 200 New_Height is 128 and y is -32, so top and bottom fall outside the square.
            New_Height = CInt(NewSize / (PIC.Width / PIC.Height))
            y = CInt((NewSize - New_Height) / 2)
            dstSize = New Rectangle(0, y, NewSize, New_Height)
            srcSize = New Rectangle(0, 0, PIC.Width, PIC.Height)
            .DrawImage(PIC, dstSize, srcSize, GraphicsUnit.Pixel)
            ' Disposing the Graphics releases the drawing surface only; the bitmap it drew into is
            ' returned to the caller.
            .Dispose()
        End With
        ScaleImage = CType(NewPicture, Bitmap)
    End Function


End Class
