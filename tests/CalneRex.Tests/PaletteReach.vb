Imports System.Reflection
Imports ZwSoft.ZwCAD.Windows

''' <summary>
''' Reaches the plug-in's palettes and forms from the tests (the test project does not reference the plug-in, so
''' members are found by reflection): fields, properties and methods of any visibility, button clicks, and a
''' driver that answers the modal dialogs a click opens.
''' </summary>
Friend Module PaletteReach

    Private Const Flags As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>A field or property of o (WithEvents fields are properties), searched up the base types.</summary>
    Function Member(o As Object, name As String) As Object
        Dim t As Type = o.GetType()
        Do While t IsNot Nothing
            Dim p As PropertyInfo = t.GetProperty(name, Flags Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing AndAlso p.GetIndexParameters().Length = 0 Then Return p.GetValue(o)
            Dim f As FieldInfo = t.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(o)
            t = t.BaseType
        Loop
        Throw New MissingMemberException(o.GetType().Name, name)
    End Function

    ''' <summary>Sets a field or property of o.</summary>
    Sub SetMember(o As Object, name As String, value As Object)
        Dim t As Type = o.GetType()
        Do While t IsNot Nothing
            Dim p As PropertyInfo = t.GetProperty(name, Flags Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing AndAlso p.CanWrite Then p.SetValue(o, value) : Return
            Dim f As FieldInfo = t.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then f.SetValue(o, value) : Return
            t = t.BaseType
        Loop
        Throw New MissingMemberException(o.GetType().Name, name)
    End Sub

    ''' <summary>Calls a method of o by name (the first overload with that many parameters).</summary>
    Function CallMember(o As Object, name As String, ParamArray args As Object()) As Object
        Dim t As Type = o.GetType()
        Do While t IsNot Nothing
            For Each m As MethodInfo In t.GetMethods(Flags Or BindingFlags.DeclaredOnly)
                If m.Name = name AndAlso m.GetParameters().Length = args.Length Then
                    Try
                        Return m.Invoke(o, args)
                    Catch ex As TargetInvocationException
                        Throw ex.InnerException
                    End Try
                End If
            Next
            t = t.BaseType
        Loop
        Throw New MissingMethodException(o.GetType().Name, name)
    End Function

    ''' <summary>A new object of one of the plug-in's classes.</summary>
    Function NewOf(className As String) As Object
        Return Activator.CreateInstance(Plugin.GetType("CalneRex." & className, True))
    End Function

    ''' <summary>Sets a variable of one of the plug-in's modules (WithEvents ones through their property).</summary>
    Sub SetModuleField(moduleName As String, field As String, value As Object)
        Dim t As Type = Plugin.GetType("CalneRex." & moduleName, True)
        Dim p As PropertyInfo = t.GetProperty(field, Flags)
        If p IsNot Nothing Then p.SetValue(Nothing, value) Else t.GetField(field, Flags).SetValue(Nothing, value)
    End Sub

    ''' <summary>Calls a function of one of the plug-in's modules.</summary>
    Function CallModule(moduleName As String, name As String, ParamArray args As Object()) As Object
        Dim t As Type = Plugin.GetType("CalneRex." & moduleName, True)
        For Each m As MethodInfo In t.GetMethods(Flags)
            If m.Name = name AndAlso m.GetParameters().Length = args.Length Then
                Try
                    Return m.Invoke(Nothing, args)
                Catch ex As TargetInvocationException
                    Throw ex.InnerException
                End Try
            End If
        Next
        Throw New MissingMethodException(moduleName, name)
    End Function

    ''' <summary>Applies the plug-in's language file to a palette control, as the commands' TranslateForm does.</summary>
    Sub Translate(ctl As Object)
        Dim cmds As Object = NewOf("MBACommands")
        CallMember(cmds, "TranslateForm", CType(ctl, Control))
    End Sub

    ''' <summary>Clicks a tool strip item as the user does: its Click and its tool strip's ItemClicked.</summary>
    Sub Click(item As ToolStripItem)
        Dim owner As ToolStrip = item.Owner
        item.PerformClick()
        If owner IsNot Nothing Then
            Dim m As MethodInfo = GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance)
            m.Invoke(owner, New Object() {New ToolStripItemClickedEventArgs(item)})
        End If
    End Sub

    ''' <summary>
    ''' Runs action while a timer answers the forms it opens: answer gets each new open form (with the ones open
    ''' before left alone) and closes it or clicks in it; returns the titles/names of the forms answered.
    ''' The action must finish within the time, else the test fails.
    ''' </summary>
    Function Answering(action As Action, answer As Action(Of Form), Optional seconds As Integer = 30) As List(Of String)
        Dim before As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim seen As New List(Of String)
        Dim handled As New List(Of Form)
        Dim until As Date = Now.AddSeconds(seconds)
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                    If before.Contains(f) OrElse handled.Contains(f) OrElse Not f.Visible Then Continue For
                                    handled.Add(f)
                                    seen.Add(If(f.Text <> "", f.Text, f.Name))
                                    answer(f)
                                Next
                                If Now > until Then
                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If Not before.Contains(f) AndAlso f.Modal Then f.Close()
                                    Next
                                End If
                            End Sub
        tm.Start()
        Try
            action()
        Finally
            tm.Stop()
            tm.Dispose()
        End Try
        Assert.True(Now <= until, "the dialogs were not answered in time: " & String.Join(", ", seen))
        Return seen
    End Function

    ''' <summary>The text of a message box (Mono draws it and keeps it in a field), else the form's title.</summary>
    Function MessageText(f As Form) As String
        Dim fi As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(fi IsNot Nothing, CStr(fi.GetValue(f)), f.Text)
    End Function

    ''' <summary>A control of form (or any container) by name, searched through all children.</summary>
    Function Find(parent As Control, name As String) As Control
        Dim found As Control() = parent.Controls.Find(name, True)
        Return If(found.Length > 0, found(0), Nothing)
    End Function

    ''' <summary>Lets the message loop run until done() or the time is up.</summary>
    Function PumpUntil(done As Func(Of Boolean), Optional seconds As Integer = 60) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until done()
            If Now > until Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Runs action (a licence check without a licence starts TelreVia.exe and waits for it) while a watcher ends
    ''' every TelreVia.exe that this run starts; returns whether one was started.
    ''' </summary>
    Function EndingTelreVia(action As Action) As Boolean
        Dim started As Boolean = False
        Dim running As Boolean = True
        Dim watcher As New Threading.Thread(
            Sub()
                Do While running
                    For Each p As Process In Process.GetProcesses()
                        Dim cmd As String = ""
                        Try
                            cmd = File.ReadAllText("/proc/" & p.Id & "/cmdline")
                        Catch ex As Exception
                        End Try
                        If cmd.Contains("TelreVia.exe") AndAlso DesignerPalettes.IsOurs(p.Id) Then
                            started = True
                            Try
                                p.Kill()
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                    Threading.Thread.Sleep(100)
                Loop
            End Sub)
        watcher.IsBackground = True
        watcher.Start()
        Try
            action()
        Finally
            running = False
            watcher.Join(5000)
        End Try
        Return started
    End Function

End Module
