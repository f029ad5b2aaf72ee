Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports System.ComponentModel
Imports System.Runtime.InteropServices


Public Module basRegistry

    'Volontairement bas niveau pour ne pas dépendre de l'objet RegWow64Options. Voir aide pour les niveaux.
    Public Enum RegWow64Options
        None = 0
        KEY_WOW64_64KEY = &H100
        KEY_WOW64_32KEY = &H200
    End Enum

    Private Enum RegistryRights
        ReadKey = 131097
        WriteKey = 131078
    End Enum

    Private Declare Auto Function RegOpenKeyEx Lib "advapi32.dll" (ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal ulOptions As Int32, ByVal samDesired As Int32, ByRef phkResult As IntPtr) As Int32


    ''' <summary>
    ''' Reads the non-public "hkey" field of RegistryKey by reflection. If that field is absent,
    ''' GetField returns Nothing and the next lines throw. DangerousGetHandle takes no reference, so
    ''' the handle is valid only while the key stays open.
    ''' </summary>
    Private Function GetRegistryKeyHandle(RegisteryKey As RegistryKey) As IntPtr

        'Get the Type of the registry key
        Dim KeyType As Type = Type.GetType("Microsoft.Win32.RegistryKey")

        'UAC affects the hKey of the CurrentUser, so let's get the handle
        Dim HandleInfo As Reflection.FieldInfo = KeyType.GetField("hkey", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)

        'Get the value for the IntPtr
        Dim SafeReg As SafeHandle = CType(HandleInfo.GetValue(RegisteryKey), SafeHandle)
        Dim h As IntPtr = SafeReg.DangerousGetHandle()

        'Return the Real IntPtr for the UAC-Subkey
        Return SafeReg.DangerousGetHandle()
    End Function

    ''' <summary>
    ''' Opens a subkey in the registry view chosen by Options, which is ORed into the access mask.
    ''' It throws instead of returning Nothing: a plain Exception when the parent is missing or has
    ''' a zero handle, or a Win32Exception carrying the API error code.
    ''' </summary>
    Public Function OpenSubKey(ByVal ParentKey As RegistryKey, ByVal SubKeyName As String, ByVal Writeable As Boolean, ByVal Options As RegWow64Options) As RegistryKey

        'Check the parent key
        If ParentKey Is Nothing OrElse GetRegistryKeyHandle(ParentKey).Equals(IntPtr.Zero) Then
            Throw New Exception("OpenSubKey: Parent key is not open")
        End If

        'Define the rights
        Dim Rights As Integer = RegistryRights.ReadKey
        ' Writeable replaces the read mask rather than being added to it.
        If Writeable Then
            Rights = RegistryRights.WriteKey
        End If

        'Open the subkey
        Dim SubKeyHandle As IntPtr
        Dim Result As Integer = RegOpenKeyEx(GetRegistryKeyHandle(ParentKey), SubKeyName, 0, Rights Or Options, SubKeyHandle)
        If Result <> 0 Then
            Throw New Win32Exception(Result)
        End If

        'Convert the handle to a RegistryKey
        Return PointerToRegistryKey(CType(SubKeyHandle, IntPtr), Writeable, True)
    End Function

    ''' <summary>
    ''' Wraps a raw handle in a RegistryKey through the non-public constructors
    ''' SafeRegistryHandle(IntPtr, Boolean) and RegistryKey(SafeRegistryHandle, Boolean). If either
    ''' signature is not found, GetConstructor returns Nothing and Invoke throws. ownsHandle decides
    ''' whether disposing the wrapper releases the native handle.
    ''' </summary>
    Private Function PointerToRegistryKey(ByVal hKey As IntPtr, ByVal writable As Boolean, ByVal ownsHandle As Boolean) As RegistryKey

        'Get the private constructors
        Dim privateConstructors As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic

        'Build a SafeRegistryHandle from the pointer
        Dim safeRegistryHandleType As Type = GetType(SafeHandles.SafeHandleZeroOrMinusOneIsInvalid).Assembly.GetType("Microsoft.Win32.SafeHandles.SafeRegistryHandle")
        Dim safeRegistryHandleConstructorTypes As Type() = {GetType(IntPtr), GetType(Boolean)}
        Dim safeRegistryHandleConstructor As Reflection.ConstructorInfo = safeRegistryHandleType.GetConstructor(privateConstructors, Nothing, safeRegistryHandleConstructorTypes, Nothing)
        Dim registryHandle As Object = safeRegistryHandleConstructor.Invoke(New Object() {hKey, ownsHandle})

        'Build the RegistryKey from the SafeRegistryHandle
        Dim registryKeyType As Type = GetType(RegistryKey)
        Dim registryKeyConstructorTypes As Type() = {safeRegistryHandleType, GetType(Boolean)}
        Dim registryKeyConstructor As Reflection.ConstructorInfo = registryKeyType.GetConstructor(privateConstructors, Nothing, registryKeyConstructorTypes, Nothing)
        Dim result As RegistryKey = CType(registryKeyConstructor.Invoke(New Object() {registryHandle, writable}), RegistryKey)

        Return result
    End Function

    ''' <summary>
    ''' Each public routine handles only some of these roots. Any other value falls through its
    ''' Select Case and does nothing, without raising an error.
    ''' </summary>
    Enum RegistryRoot
        ClassesRoot
        CurrentConfig
        CurrentUser
        DynData
        LocalMachine
        PerformanceData
        Users
    End Enum


    Public Sub create_Sub_Key(ByVal a_enm_RegistryVal As RegistryRoot, ByVal a_str_SubKey As String)

        'from the TELVOVAN Tool
        Dim Local_Str_Key As String = ""
        Dim a_str_WOW6432Node_SubKey As String = ""

        'Changement automatique des clefs sur les machines 64 bits ?
        If IntPtr.Size = 8 Then
            ' Only the exact casing "Software\" is rewritten. For example, "Software\App\Ver"
            ' becomes "Software\Wow6432Node\App\Ver". In a 32-bit process IntPtr.Size is 4, the
            ' string stays empty and no retry happens. If the path has no "Software\", Replace
            ' returns it unchanged and the retry uses the same path.
            a_str_WOW6432Node_SubKey = Replace(a_str_SubKey, "Software\", "Software\Wow6432Node\")
        End If

        Dim i As Integer = 0
        'use do loop to get an error at first if the key does not exist. If it exist, it start on the second try
        Do

            Try

                Select Case a_enm_RegistryVal

                    Case RegistryRoot.ClassesRoot
                        Using l_CreatedKey As RegistryKey = Registry.ClassesRoot.CreateSubKey(a_str_SubKey)
                        End Using
                    Case RegistryRoot.LocalMachine
                        Using l_CreatedKey As RegistryKey = Registry.LocalMachine.CreateSubKey(a_str_SubKey)
                        End Using
                    Case RegistryRoot.CurrentUser
                        Using l_CreatedKey As RegistryKey = Registry.CurrentUser.CreateSubKey(a_str_SubKey)
                        End Using
                End Select

            Catch ex As Exception
                If a_str_WOW6432Node_SubKey <> "" Then
                    a_str_SubKey = a_str_WOW6432Node_SubKey
                    i = i + 1
                    If i = 1 Then
                        Continue Do
                    End If
                End If

            End Try

            Exit Do
        Loop

    End Sub

    Public Function read_value(ByVal a_enm_RegistryVal As RegistryRoot, ByVal a_str_SubKey As String) As String

        'from the TELVOVAN Tool
        Dim Local_Str_Key As String = ""
        Dim a_str_WOW6432Node_SubKey As String = ""

        'Changement automatique des clefs sur les machines 64 bits ?
        If IntPtr.Size = 8 Then
            a_str_WOW6432Node_SubKey = Replace(a_str_SubKey, "Software\", "Software\Wow6432Node\")
        End If

        Dim i As Integer = 0
        'use do loop to get an error at first if the key does not exist. If it exist, it start on the second try
        Do

            Try
                Dim Key As Object = Nothing

                Select Case a_enm_RegistryVal
                    Case RegistryRoot.ClassesRoot
                        Key = Registry.ClassesRoot.OpenSubKey(GetKeyFromString(a_str_SubKey), False)
                        ' OpenSubKey returns Nothing for a missing key without throwing; the
                        ' check after this Select then starts the Wow6432Node retry.
                        If Not IsNothing(Key) Then
                            ' The path is split at its last backslash into key and value name. A
                            ' missing value yields the default "". A value that cannot convert to
                            ' String throws and is handled like any other failure.
                            Try
                                Local_Str_Key = Key.getvalue(GetSubKeyFromString(a_str_SubKey), "")
                            Finally
                                Key.close()
                            End Try
                        End If
                    Case RegistryRoot.LocalMachine
                        Key = Registry.LocalMachine.OpenSubKey(GetKeyFromString(a_str_SubKey), False)
                        If Not IsNothing(Key) Then
                            Try
                                Local_Str_Key = Key.getvalue(GetSubKeyFromString(a_str_SubKey), "")
                            Finally
                                Key.close()
                            End Try
                        End If
                    Case RegistryRoot.CurrentUser
                        Key = Registry.CurrentUser.OpenSubKey(GetKeyFromString(a_str_SubKey), False)
                        If Not IsNothing(Key) Then
                            Try
                                Local_Str_Key = Key.getvalue(GetSubKeyFromString(a_str_SubKey), "")
                            Finally
                                Key.close()
                            End Try
                        End If
                    Case RegistryRoot.Users
                        Key = Registry.Users.OpenSubKey(GetKeyFromString(a_str_SubKey), False)
                        If Not IsNothing(Key) Then
                            Try
                                Local_Str_Key = Key.getvalue(GetSubKeyFromString(a_str_SubKey), "")
                            Finally
                                Key.close()
                            End Try
                        End If
                End Select
                If IsNothing(Key) AndAlso a_str_WOW6432Node_SubKey <> "" AndAlso i = 0 Then
                    a_str_SubKey = a_str_WOW6432Node_SubKey
                    i = 1
                    Continue Do
                End If
            Catch ex As Exception
                If a_str_WOW6432Node_SubKey <> "" Then
                    a_str_SubKey = a_str_WOW6432Node_SubKey
                    i = i + 1
                    If i = 1 Then
                        Continue Do
                    End If
                End If
            End Try

            Exit Do
        Loop

        Return Local_Str_Key

    End Function

    'Inspiration : http://www.faqs.org/faqs/microsoft/win95-faq/part4/section-113.html
    ''' <summary>Set key.</summary>
    Public Sub set_Key_Value(ByVal a_enm_RegistryVal As RegistryRoot, ByVal a_str_SubKey As String, ByVal a_str_Value As String)

        'from the TELVOVAN Tool
        Dim Local_Str_Key As String = ""
        Dim a_str_WOW6432Node_SubKey As String = ""

        'Changement automatique des clefs sur les machines 64 bits ?
        If IntPtr.Size = 8 Then
            a_str_WOW6432Node_SubKey = Replace(a_str_SubKey, "Software\", "Software\Wow6432Node\")
        End If

        Dim i As Integer = 0
        'use do loop to get an error at first if the key does not exist. If it exist, it start on the second try
        Do

            Try
                Dim Key As Object

                Select Case a_enm_RegistryVal
                    Case RegistryRoot.ClassesRoot
                        ' Only an existing key is opened; a missing one returns Nothing and
                        ' nothing is written. Passing a String to SetValue stores it as a string
                        ' value.
                        Key = Registry.ClassesRoot.OpenSubKey(GetKeyFromString(a_str_SubKey), True)
                        If Not IsNothing(Key) Then
                            Key.setvalue(GetSubKeyFromString(a_str_SubKey), a_str_Value)
                            Key.close()
                        End If
                    Case RegistryRoot.LocalMachine
                        Key = Registry.LocalMachine.OpenSubKey(GetKeyFromString(a_str_SubKey), True)
                        If Not IsNothing(Key) Then
                            Key.setvalue(GetSubKeyFromString(a_str_SubKey), a_str_Value)
                            Key.close()
                        End If
                    Case RegistryRoot.CurrentUser
                        Key = Registry.CurrentUser.OpenSubKey(GetKeyFromString(a_str_SubKey), True)
                        If Not IsNothing(Key) Then
                            Key.setvalue(GetSubKeyFromString(a_str_SubKey), a_str_Value)
                            Key.close()
                        End If
                End Select
            Catch ex As Exception
                If a_str_WOW6432Node_SubKey <> "" Then
                    a_str_SubKey = a_str_WOW6432Node_SubKey
                    i = i + 1
                    If i = 1 Then
                        Continue Do
                    End If
                End If
            End Try

            Exit Do
        Loop

    End Sub

    'Une méthode de delete value vue sur le forum français semble ne marcher que pour une sousclef.
    'Donc je vais l'utiliser pour les sous-clef mais ajouter une méthode pour les clef.

    'Inspiration : http://www.vbforums.com/showthread.php?t=331137
    Public Sub delete_Key_Value(ByVal a_enm_RegistryVal As RegistryRoot, ByVal a_str_SubKey As String, ByVal a_str_Value As String)

        'a_enm_RegistryVal To allow to change HKLM/HKCU... 
        Dim l_RegistryKey As RegistryKey

        ' This routine has no Wow6432Node retry, and every exception, including a missing key, is
        ' swallowed.
        Try

            Select Case a_enm_RegistryVal

                Case RegistryRoot.ClassesRoot
                    l_RegistryKey = Registry.ClassesRoot.OpenSubKey(GetKeyFromString(a_str_SubKey), True)
                    ' The full path is passed on; DeleteValue keeps only the text after the last
                    ' backslash as the value name.
                    DeleteValue(l_RegistryKey, a_str_SubKey)
                Case RegistryRoot.LocalMachine
                    l_RegistryKey = Registry.LocalMachine.OpenSubKey(GetKeyFromString(a_str_SubKey), True)
                    DeleteValue(l_RegistryKey, a_str_SubKey)
                Case RegistryRoot.CurrentUser
                    l_RegistryKey = Registry.CurrentUser.OpenSubKey(GetKeyFromString(a_str_SubKey), True)
                    DeleteValue(l_RegistryKey, a_str_SubKey)
            End Select

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Closes the key it receives, so the caller must not use it afterwards. For
    ''' "Software\App\Version", LastIndexOf is 12, length = 20 - 12 - 1 = 7, and Substring(13, 7)
    ''' gives "Version". Without a backslash, the whole string is the name.
    ''' </summary>
    Private Sub DeleteValue(ByVal l_TempReg As RegistryKey, ByVal a_str_Value As String)
        'Defining variables
        Dim length As Integer
        Dim ValueToDelete As String
        Dim ValueNames() As String

        If Not IsNothing(l_TempReg) Then
            ValueNames = l_TempReg.GetValueNames
            length = a_str_Value.Length - a_str_Value.LastIndexOf("\") - 1
            ValueToDelete = a_str_Value.Substring(a_str_Value.LastIndexOf("\") + 1, length)
            ' RegistryKey.DeleteValue(name) throws for an absent name, so the name is checked
            ' against the existing ones first.
            If ValueNames.Contains(ValueToDelete) Then
                l_TempReg.DeleteValue(ValueToDelete)
            End If
        End If
        l_TempReg.Close()

    End Sub

    ''' <summary>Delete the subkey which must be void</summary>
    Public Sub delete_sub_Key(ByVal a_enm_RegistryVal As RegistryRoot, ByVal a_str_SubKey As String)

        'from the TELVOVAN Tool
        Dim Local_Str_Key As String = ""
        Dim a_str_WOW6432Node_SubKey As String = ""

        'Changement automatique des clefs sur les machines 64 bits ?
        If IntPtr.Size = 8 Then
            a_str_WOW6432Node_SubKey = Replace(a_str_SubKey, "Software\", "Software\Wow6432Node\")
        End If

        Dim i As Integer = 0
        'use do loop to get an error at first if the key does not exist. If it exist, it start on the second try
        Do

            Try

                Select Case a_enm_RegistryVal

                    Case RegistryRoot.ClassesRoot
                        ' DeleteSubKey throws when the key still has subkeys or does not exist,
                        ' which sends control to the retry.
                        Registry.ClassesRoot.DeleteSubKey(a_str_SubKey)
                    Case RegistryRoot.LocalMachine
                        Registry.LocalMachine.DeleteSubKey(a_str_SubKey)
                    Case RegistryRoot.CurrentUser
                        Registry.CurrentUser.DeleteSubKey(a_str_SubKey)
                End Select

            Catch ex As Exception
                If a_str_WOW6432Node_SubKey <> "" Then
                    a_str_SubKey = a_str_WOW6432Node_SubKey
                    i = i + 1
                    If i = 1 Then
                        Continue Do
                    End If
                End If

            End Try

            Exit Do
        Loop

    End Sub

    Public Sub delete_sub_KeyTree(ByVal a_enm_RegistryVal As RegistryRoot, ByVal a_str_SubKey As String)

        'from the TELVOVAN Tool
        Dim Local_Str_Key As String = ""
        Dim a_str_WOW6432Node_SubKey As String = ""

        'Changement automatique des clefs sur les machines 64 bits ?
        If IntPtr.Size = 8 Then
            a_str_WOW6432Node_SubKey = Replace(a_str_SubKey, "Software\", "Software\Wow6432Node\")
        End If

        Dim i As Integer = 0
        'use do loop to get an error at first if the key does not exist. If it exist, it start on the second try
        Do

            Try

                Select Case a_enm_RegistryVal

                    Case RegistryRoot.ClassesRoot
                        ' Removes the key together with all its descendants; a missing key throws
                        ' and is handled by the retry.
                        Registry.ClassesRoot.DeleteSubKeyTree(a_str_SubKey)
                    Case RegistryRoot.LocalMachine
                        Registry.LocalMachine.DeleteSubKeyTree(a_str_SubKey)
                    Case RegistryRoot.CurrentUser
                        Registry.CurrentUser.DeleteSubKeyTree(a_str_SubKey)
                End Select

            Catch ex As Exception
                If a_str_WOW6432Node_SubKey <> "" Then
                    a_str_SubKey = a_str_WOW6432Node_SubKey
                    i = i + 1
                    If i = 1 Then
                        Continue Do
                    End If
                End If

            End Try

            Exit Do
        Loop

    End Sub


    ''' <summary>
    ''' InStrRev is 1-based and returns 0 when there is no backslash. For "Software\App\Version",
    ''' IFind = 13 and Left(…, 12) gives "Software\App". With no backslash, the whole string is
    ''' returned, the same as from GetSubKeyFromString.
    ''' </summary>
    Friend Function GetKeyFromString(ByVal KeyString As String) As String

        Dim IFind As Integer

        Try
            'On cherche la dernière occurence de \ dans la chaine KeyString
            IFind = InStrRev(KeyString, "\")

            If IFind = 0 Then
                GetKeyFromString = KeyString
            Else
                'On retourne la partie gauche de la chaine
                GetKeyFromString = Left(KeyString, IFind - 1)
            End If
        Catch ex As Exception
            GetKeyFromString = Nothing
        End Try

    End Function

    ''' <summary>
    ''' For "Software\App\Version", this returns Right(…, 20 - 13) = "Version". A trailing backslash
    ''' yields "", which addresses the key's default value.
    ''' </summary>
    Private Function GetSubKeyFromString(ByVal KeyString As String) As String

        Dim IFind As Integer

        Try
            'On cherche la dernière occurrence de \ dans la chaine KeyString      
            IFind = InStrRev(KeyString, "\")

            If IFind = 0 Then

                GetSubKeyFromString = KeyString

            Else

                'On retourne la partie droite de la chaine
                GetSubKeyFromString = Right(KeyString, Len(KeyString) - IFind)

            End If
        Catch ex As Exception
            GetSubKeyFromString = Nothing
        End Try

    End Function

End Module
