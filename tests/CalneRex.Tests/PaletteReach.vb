Imports System.Reflection
Imports ZwSoft.ZwCAD.Windows

''' <summary>
''' Reaches the plug-in's palettes and forms from the tests (the test project does not reference the plug-in, so
''' members are found by reflection): fields, properties and methods of any visibility, module functions, button
''' clicks and raised events, and drivers that answer the modal dialogs a click opens.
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

    ''' <summary>
    ''' Calls a method of o, the first of that name whose parameters take the arguments (a handler with no arguments
    ''' given gets o and EventArgs.Empty).
    ''' </summary>
    Function CallMember(o As Object, name As String, ParamArray args As Object()) As Object
        Dim t As Type = o.GetType()
        Do While t IsNot Nothing
            For Each m As MethodInfo In t.GetMethods(Flags Or BindingFlags.DeclaredOnly)
                If m.Name <> name Then Continue For
                Dim a As Object() = args
                Dim ps As ParameterInfo() = m.GetParameters()
                If a.Length = 0 AndAlso ps.Length = 2 AndAlso GetType(EventArgs).IsAssignableFrom(ps(1).ParameterType) Then a = New Object() {o, EventArgs.Empty}
                If ps.Length <> a.Length Then Continue For
                If Enumerable.Range(0, a.Length).Any(Function(i) a(i) IsNot Nothing AndAlso Not ps(i).ParameterType.IsInstanceOfType(a(i)) AndAlso Not ps(i).ParameterType.IsByRef) Then Continue For
                Try
                    Return m.Invoke(o, a)
                Catch ex As TargetInvocationException
                    Throw ex.InnerException
                End Try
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

    ''' <summary>Calls a method of one of the plug-in's modules (e.g. Common.psdimmake); optional parameters not given get their defaults.</summary>
    Function CallModule(moduleName As String, method As String, ParamArray args As Object()) As Object
        Dim t As Type = Plugin.GetType("CalneRex." & moduleName, True)
        Dim types As Type() = args.Select(Function(a) a.GetType()).ToArray()
        Dim m As MethodInfo = t.GetMethod(method, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static, Nothing, types, Nothing)
        If m Is Nothing Then m = t.GetMethod(method, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
        Dim full As Object() = args
        If m.GetParameters().Length > args.Length Then
            full = m.GetParameters().Select(Function(p, i) If(i < args.Length, args(i), p.DefaultValue)).ToArray()
        End If
        Try
            Return m.Invoke(Nothing, full)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>Applies the plug-in's language file to a palette control or form, as the commands' TranslateForm does.</summary>
    Sub Translate(ctl As Object)
        CallMember(NewOf("MBACommands"), "TranslateForm", ctl)
    End Sub

    ''' <summary>
    ''' A palette control as its command builds it behind the licence check: New, cev = Common.ce, TranslateForm,
    ''' a PaletteSet held in basInit's variables (psVar, ctlVar) with the command's minimum size, shown.
    ''' </summary>
    Function OpenPalette(className As String, title As String, command As String, guid As String, psVar As String, ctlVar As String, Optional minimum As Size = Nothing) As Object
        Dim ctl As Object = NewOf(className)
        ctl.cev = ModuleField("Common", "ce")
        Translate(ctl)
        Dim ps As New PaletteSet(title, command, New Guid(guid))
        SetModuleField("basInit", psVar, ps)
        SetModuleField("basInit", ctlVar, ctl)
        ps.MinimumSize = minimum
        ctl.Dock = DockStyle.None
        ps.Add(title, CType(ctl, Control))
        ps.Visible = True
        Application.DoEvents()
        Return ctl
    End Function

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
    ''' Answered, which returns the titles (else names) of the forms answered; the action must finish within 30 s.
    ''' </summary>
    Function Answering(action As Action, answer As Action(Of Form), Optional seconds As Integer = 30) As List(Of String)
        Return Answered(action, answer, seconds, Function(f) If(f.Text <> "", f.Text, f.Name))
    End Function

    ''' <summary>Raises a protected On... event method of a control (e.g. "OnClick", "OnLeave").</summary>
    Sub Raise(c As Object, onEvent As String, e As EventArgs)
        Dim t As Type = c.GetType()
        Do While t IsNot Nothing
            Dim m As MethodInfo = t.GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            If m IsNot Nothing Then m.Invoke(c, New Object() {e}) : Return
            t = t.BaseType
        Loop
        Throw New MissingMethodException(c.GetType().Name, onEvent)
    End Sub

    ''' <summary>
    ''' Runs action while a timer answers each form it opens (answer gets the form; it closes it or clicks in it);
    ''' returns the texts of those forms (title, controls, a message box's text; or what describe gives). Fails if
    ''' the action hangs.
    ''' </summary>
    Function Answered(action As Action, answer As Action(Of Form), Optional seconds As Integer = 60, Optional describe As Func(Of Form, String) = Nothing) As List(Of String)
        Dim before As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim seen As New List(Of String)
        Dim handled As New List(Of Form)
        Dim until As Date = Now.AddSeconds(seconds)
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                    If before.Contains(f) OrElse handled.Contains(f) OrElse Not f.Visible Then Continue For
                                    handled.Add(f)
                                    Try
                                        seen.Add(If(describe Is Nothing, DialogText(f), describe(f)))
                                        answer(f)
                                    Catch ex As Exception
                                        seen.Add("failed to answer: " & ex.ToString())
                                        f.Close()
                                    End Try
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
        Assert.True(Now <= until, "forms not answered in time: " & String.Join(" | ", seen))
        Return seen
    End Function

    ''' <summary>The title and all texts of a dialog (a message box's text is drawn, Mono keeps it in a field).</summary>
    Function DialogText(f As Form) As String
        Dim texts As New List(Of String) From {f.Text}
        For Each c As Control In All(f)
            If c.Text <> "" Then texts.Add(c.Text)
        Next
        Dim fi As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If fi IsNot Nothing Then texts.Add(CStr(fi.GetValue(f)))
        Return String.Join(" / ", texts)
    End Function

    ''' <summary>A control's children, depth first.</summary>
    Function All(c As Control) As List(Of Control)
        Dim list As New List(Of Control)
        For Each ch As Control In c.Controls
            list.Add(ch)
            list.AddRange(All(ch))
        Next
        Return list
    End Function

    ''' <summary>Clicks the form's button whose text is one of texts (e.g. "OK", "Yes", "Ja"), else closes it.</summary>
    Sub Press(f As Form, ParamArray texts As String())
        For Each b As Button In All(f).OfType(Of Button)()
            If texts.Any(Function(t) String.Equals(b.Text.Replace("&", ""), t, StringComparison.OrdinalIgnoreCase)) Then b.PerformClick() : Return
        Next
        f.Close()
    End Sub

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
    Function PumpUntil(done As Func(Of Boolean), Optional seconds As Double = 60) As Boolean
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
