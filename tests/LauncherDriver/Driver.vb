Imports System.Reflection

''' <summary>
''' Test helper: starts the program DRIVER_TARGET (an exe copied beside this driver, so that its
''' startup folder is this folder) through its entry point, answers its dialogs from DRIVER_SCRIPT
''' and prints every dialog it met on stdout:
'''   MSG|caption|text                        a message box (answered with its first button)
'''   SELECT|cad1,cad2|lang1,lang2|selected   the launcher's version dialog
''' DRIVER_SCRIPT holds "CAD=text;LANG=text;OK" or "CANCEL" for the version dialog.
''' DRIVER_REG seeds the registry before the start ("HKCU\key|name|value" entries separated by
''' newlines); DRIVER_DUMP lists "HKCU\key|name" entries printed afterwards as REG|key|name|value.
''' </summary>
Module Driver

    Private WithEvents Ticker As New System.Windows.Forms.Timer With {.Interval = 150}
    Private ReadOnly Seen As New List(Of Form)

    Sub Main()
        For Each entry As String In Lines("DRIVER_REG")
            Dim p() As String = entry.Split("|"c)
            Dim key As Microsoft.Win32.RegistryKey = Root(p(0)).CreateSubKey(SubKey(p(0)))
            key.SetValue(p(1), p(2))
            key.Close()
        Next
        Ticker.Start()
        Try
            Dim target As Assembly = Assembly.LoadFrom(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Environment.GetEnvironmentVariable("DRIVER_TARGET")))
            target.EntryPoint.Invoke(Nothing, If(target.EntryPoint.GetParameters().Length = 0, Nothing, New Object() {New String() {}}))
        Catch ex As Exception
            Console.WriteLine("EXCEPTION|" & ex.GetBaseException().Message)
        End Try
        For Each entry As String In Lines("DRIVER_DUMP")
            Dim p() As String = entry.Split("|"c)
            Dim key As Microsoft.Win32.RegistryKey = Root(p(0)).OpenSubKey(SubKey(p(0)))
            Console.WriteLine("REG|" & p(0) & "|" & p(1) & "|" & If(key Is Nothing, "", CStr(key.GetValue(p(1), ""))))
        Next
        Console.Out.Flush()
    End Sub

    Private Sub Ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Ticker.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Seen.Contains(f) OrElse Not f.Visible Then Continue For
            Seen.Add(f)
            Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If text IsNot Nothing Then
                Console.WriteLine("MSG|" & f.Text & "|" & CStr(text.GetValue(f)).Replace(vbCr, " ").Replace(vbLf, " "))
                Dim buttons() As Button = f.GetType().GetField("buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                buttons(0).PerformClick()
            ElseIf f.Controls.ContainsKey("ComboBox1") Then
                AnswerSelection(f)
            End If
        Next
    End Sub

    Private Sub AnswerSelection(ByVal f As Form)
        Dim cad As ComboBox = f.Controls("ComboBox1")
        Dim lang As ComboBox = f.Controls("ComboBoxLanguage")
        Console.WriteLine("SELECT|" & String.Join(",", cad.Items.Cast(Of Object).Select(Function(i) i.ToString)) & "|" &
                          String.Join(",", lang.Items.Cast(Of Object).Select(Function(i) i.ToString)) & "|" & lang.Text)
        For Each answer As String In (If(Environment.GetEnvironmentVariable("DRIVER_SCRIPT"), "CANCEL")).Split(";"c)
            If answer.StartsWith("CAD=") Then cad.SelectedItem = cad.Items.Cast(Of Object).First(Function(i) i.ToString = answer.Substring(4))
            If answer.StartsWith("LANG=") Then lang.SelectedItem = lang.Items.Cast(Of Object).First(Function(i) i.ToString = answer.Substring(5))
            If answer = "OK" Then CType(f.Controls("Button1"), Button).PerformClick()
            If answer = "CANCEL" Then CType(f.Controls("Button2"), Button).PerformClick()
        Next
    End Sub

    Private Function Lines(ByVal name As String) As String()
        Return If(Environment.GetEnvironmentVariable(name), "").Split(New Char() {ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Private Function Root(ByVal path As String) As Microsoft.Win32.RegistryKey
        Return If(path.StartsWith("HKLM"), Microsoft.Win32.Registry.LocalMachine, Microsoft.Win32.Registry.CurrentUser)
    End Function

    Private Function SubKey(ByVal path As String) As String
        Return path.Substring(5)
    End Function

End Module
