' Stand-in for WMI (System.Management), which throws under Mono: the members TelreVia and ClsCheckReg call,
' ManagementObjectSearcher("Select * from Win32_DiskDrive" / "... Win32_Processor").Get() and the properties
' of its objects. The values are read from this machine: the disks from /sys/block (model and serial where
' readable), the processor id from /proc/cpuinfo (CPUID feature flags and signature, as WMI shows them), with
' /etc/machine-id where a value can't be read. Compiled (Friend) into each assembly that calls it.
Namespace Global.System.Management

    Friend Class ManagementObjectSearcher
        Private ReadOnly m_Class As String

        Public Sub New(ByVal queryString As String)
            m_Class = queryString.Substring(queryString.ToLowerInvariant().LastIndexOf(" from ") + 6).Trim().ToLowerInvariant()
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Select Case m_Class
                Case "win32_diskdrive" : Return DiskDrives()
                Case "win32_processor" : Return Processors()
            End Select
            Throw New NotSupportedException("WMI class " & m_Class & " is not provided")
        End Function

        Private Shared Function MachineId() As String
            For Each f As String In {"/etc/machine-id", "/var/lib/dbus/machine-id"}
                If IO.File.Exists(f) AndAlso IO.File.ReadAllText(f).Trim() <> "" Then Return IO.File.ReadAllText(f).Trim().ToUpperInvariant()
            Next
            Return Environment.MachineName.ToUpperInvariant()
        End Function

        Private Shared Function ReadSys(ByVal ParamArray paths() As String) As String
            For Each p As String In paths
                Try
                    If IO.File.Exists(p) AndAlso IO.File.ReadAllText(p).Trim() <> "" Then Return IO.File.ReadAllText(p).Trim()
                Catch ex As Exception
                End Try
            Next
            Return ""
        End Function

        ' Physical disks in name order (loop, ram, zram and other virtual devices left out).
        Private Shared Function DiskDrives() As ManagementObjectCollection
            Dim disks As New ManagementObjectCollection
            Dim names As New List(Of String)
            If IO.Directory.Exists("/sys/block") Then
                For Each d As String In IO.Directory.GetFileSystemEntries("/sys/block")
                    If IO.Directory.Exists(d & "/device") Then names.Add(IO.Path.GetFileName(d))
                Next
            End If
            names.Sort(StringComparer.Ordinal)
            For Each n As String In names
                Dim b As String = "/sys/block/" & n
                Dim serial As String = ReadSys(b & "/device/serial", b & "/serial", b & "/device/wwid")
                Dim byId As String = If(IO.Directory.Exists("/dev/disk/by-id"), IO.Directory.GetFiles("/dev/disk/by-id").FirstOrDefault(Function(l) Not IO.Path.GetFileName(l).StartsWith("wwn-") AndAlso LinkTarget(l) = n), Nothing)
                If serial = "" AndAlso byId IsNot Nothing Then serial = IO.Path.GetFileName(byId).Substring(IO.Path.GetFileName(byId).LastIndexOf("_"c) + 1)
                If serial = "" Then serial = MachineId() & "-" & n
                Dim model As String = ReadSys(b & "/device/model")
                disks.Add(New ManagementObject(New Dictionary(Of String, Object) From {
                    {"Index", disks.Count}, {"DeviceID", "/dev/" & n}, {"Model", If(model = "", n, model)}, {"SerialNumber", serial},
                    {"Signature", Nothing}, {"InterfaceType", If(n.StartsWith("hd"), "IDE", "SCSI")}}))
            Next
            If disks.Count = 0 Then
                disks.Add(New ManagementObject(New Dictionary(Of String, Object) From {
                    {"Index", 0}, {"DeviceID", "/dev/root"}, {"Model", "root"}, {"SerialNumber", MachineId()}, {"Signature", Nothing}, {"InterfaceType", "SCSI"}}))
            End If
            Return disks
        End Function

        Private Declare Function readlink Lib "libc" (ByVal path As String, ByVal buf() As Byte, ByVal size As IntPtr) As IntPtr

        ' The file name a /dev/disk/by-id link points at ("../../sda" gives "sda").
        Private Shared Function LinkTarget(ByVal link As String) As String
            Dim buf(1023) As Byte
            Dim n As Integer = readlink(link, buf, New IntPtr(buf.Length)).ToInt32()
            Return If(n > 0, IO.Path.GetFileName(Text.Encoding.UTF8.GetString(buf, 0, n)), "")
        End Function

        ' ProcessorId as WMI builds it: CPUID leaf 1 EDX (feature flags) then EAX (signature), 16 hex digits.
        Private Shared Function Processors() As ManagementObjectCollection
            Dim info As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            If IO.File.Exists("/proc/cpuinfo") Then
                For Each line As String In IO.File.ReadAllLines("/proc/cpuinfo")
                    If line.Trim() = "" Then Exit For
                    Dim p As Integer = line.IndexOf(":"c)
                    If p > 0 Then info(line.Substring(0, p).Trim()) = line.Substring(p + 1).Trim()
                Next
            End If
            Dim id As String
            If info.ContainsKey("cpu family") AndAlso info.ContainsKey("flags") Then
                Dim edxBits() As String = {"fpu", "vme", "de", "pse", "tsc", "msr", "pae", "mce", "cx8", "apic", "", "sep", "mtrr", "pge", "mca", "cmov",
                                           "pat", "pse36", "pn", "clflush", "", "dts", "acpi", "mmx", "fxsr", "sse", "sse2", "ss", "ht", "tm", "ia64", "pbe"}
                Dim flags As New HashSet(Of String)(info("flags").Split(" "c))
                Dim edx As UInteger = 0
                For i As Integer = 0 To 31
                    If edxBits(i) <> "" AndAlso flags.Contains(edxBits(i)) Then edx = edx Or (1UI << i)
                Next
                Dim family As Integer = CInt(info("cpu family")), model As Integer = CInt(info("model")), stepping As Integer = 0
                Integer.TryParse(If(info.ContainsKey("stepping"), info("stepping"), "0"), stepping)
                Dim eax As UInteger = CUInt(stepping And &HF) Or CUInt((model And &HF) << 4) Or CUInt(Math.Min(family, 15) << 8) Or
                                      CUInt((model >> 4) << 16) Or CUInt(Math.Max(family - 15, 0) << 20)
                id = edx.ToString("X8") & eax.ToString("X8")
            Else
                id = MachineId().PadRight(16, "0"c).Substring(0, 16)
            End If
            Return New ManagementObjectCollection From {New ManagementObject(New Dictionary(Of String, Object) From {{"ProcessorId", id}})}
        End Function
    End Class

    Friend Class ManagementObjectCollection
        Inherits List(Of ManagementObject)
    End Class

    Friend Class ManagementObject
        Private ReadOnly m_Properties As Dictionary(Of String, Object)

        Public Sub New(ByVal properties As Dictionary(Of String, Object))
            m_Properties = New Dictionary(Of String, Object)(properties, StringComparer.OrdinalIgnoreCase)
        End Sub

        ''' <summary>A property of the object; a name the class doesn't have throws, as WMI's "Not found".</summary>
        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                If Not m_Properties.ContainsKey(propertyName) Then Throw New ArgumentException("Not found: " & propertyName)
                Return m_Properties(propertyName)
            End Get
        End Property
    End Class

End Namespace
