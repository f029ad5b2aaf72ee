' Keeps proxy connection settings in one fixed-length random-access record in Ant112.dat, inside
' the ANTLOG folder under common application data. getValues first copies the file from beside the
' executable if no ANTLOG copy exists yet, then reads record 1 back. writeValues overwrites record
' 1 with text fields passed through basEncrypt.Encrypt and then resets the file's timestamps.
' writeValues only updates a file that already exists. Both methods use file number 1, so neither
' can run while the other holds it open.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO


Imports System.Data.Sql

Module basProxy
    Public Structure ProxyDetails
        <VBFixedString(250)> Public ServerName As String
        Public ServerPort As Integer
        <VBFixedString(250)> Public UserName As String
        <VBFixedString(250)> Public Password As String
        <VBFixedString(250)> Public Domain As String
        Public EnableProxy As Boolean
    End Structure


    ''' <summary>
    ''' Record layout for the data file: fields are stored in declaration order and each string is
    ''' padded to 250 characters, so reordering or resizing fields changes the record length and
    ''' breaks reading existing files.
    ''' </summary>
    Public Structure New_ProxyDetails
        <VBFixedString(250)> Public ServerName As String
        Public ServerPort As Integer
        <VBFixedString(250)> Public UserName As String
        <VBFixedString(250)> Public Password As String
        <VBFixedString(250)> Public Domain As String
        Public EnableProxy As Boolean


        <VBFixedString(250)> Public VersionNumber As String
        <VBFixedString(250)> Public Extra1 As String
        <VBFixedString(250)> Public Extra2 As String
    End Structure

    ''' <summary>
    ''' Returns a default-valued structure when the file is missing or empty; otherwise it returns
    ''' record 1 as stored, without decrypting it.
    ''' </summary>
    Public Function getValues() As New_ProxyDetails
        Dim v_Proxy As New ProxyDetails
        Dim v_New_Proxy As New New_ProxyDetails
        Dim v_Store_Record As Long = 1
        Dim v_File_R As New FileInfo(Application.StartupPath & "\Ant112.dat")
        Dim v_txt_file_path1 As String
        v_txt_file_path1 = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\ANTLOG"
        Dim v_File_ProgramData As New FileInfo(v_txt_file_path1 + "\Ant112.dat")

        ' The ANTLOG copy is created only once and is never overwritten by the copy beside the
        ' executable.
        If v_File_R.Exists = True Then
            If v_File_ProgramData.Exists = True Then
            Else
                Directory.CreateDirectory(v_txt_file_path1)
                v_File_R.CopyTo(v_txt_file_path1 + "\Ant112.dat")
            End If
        End If
        If Dir(v_txt_file_path1 + "\Ant112.dat", FileAttribute.Normal) <> "" Then
            FileOpen(1, v_txt_file_path1 + "\Ant112.dat", OpenMode.Random, , , Len(v_New_Proxy))
            Try
            ' The loop body runs at most once, because it reads record 1, closes the file and
            ' returns.
            Do While Not EOF(1)
                FileGet(1, v_New_Proxy, v_Store_Record)
                FileClose(1)
                Return v_New_Proxy
            Loop
            FileClose(1)
            Catch
                FileClose(1)
                Throw
            End Try
        End If
    End Function


    Public Sub writeValues(ByVal a_str_ServerName As String, ByVal a_int_ServerPort As Integer, ByVal a_str_UserName As String, ByVal a_str_Password As String, _
                           ByVal a_str_Domain As String, ByVal a_bln_EnableProxy As Boolean)
        Dim v_Proxy As New New_ProxyDetails
        Dim v_File1_Date As New Date(2002, 12, 12)
        Dim v_txt_file_path1 As String
        v_txt_file_path1 = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\ANTLOG"
        If File.Exists(v_txt_file_path1 + "\Ant112.dat") Then
            FileOpen(1, v_txt_file_path1 + "\Ant112.dat", OpenMode.Random, , , Len(v_Proxy))
            Dim v_File_R As New FileInfo(v_txt_file_path1 + "\Ant112.dat")
            Try
            v_Proxy.ServerName = basEncrypt.Encrypt(a_str_ServerName)
            v_Proxy.ServerPort = a_int_ServerPort
            v_Proxy.UserName = basEncrypt.Encrypt(a_str_UserName)
            v_Proxy.Password = basEncrypt.Encrypt(a_str_Password)
            v_Proxy.Domain = basEncrypt.Encrypt(a_str_Domain)
            v_Proxy.EnableProxy = a_bln_EnableProxy
            v_Proxy.VersionNumber = basEncrypt.Encrypt(Application.ProductVersion)
            v_Proxy.Extra1 = ""
            v_Proxy.Extra2 = ""
            ' With no record number, FilePut writes at the position just after opening, which is
            ' record 1, so it replaces the stored settings.
            FilePut(1, v_Proxy)
            FileClose(1)
            Catch
                FileClose(1)
                Throw
            End Try
            ' The timestamps are set after FileClose so the close does not replace them, and all
            ' three are given the same fixed date.
            v_File_R.CreationTime = v_File1_Date
            v_File_R.LastWriteTime = v_File1_Date
            v_File_R.LastAccessTime = v_File1_Date
        End If
    End Sub


End Module
