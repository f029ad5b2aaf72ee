Imports System.Reflection

''' <summary>
''' Reaches the members of the screw designer and section palettes from their tests (the test project loads the
''' plug-in by reflection): members of any visibility, handlers, modal dialogs answered by a timer.
''' </summary>
Friend Module DesignerReach

    Private Const Any As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>A field or property of o (WithEvents fields are properties).</summary>
    Function Part(o As Object, name As String) As Object
        Dim t As Type = o.GetType()
        Do While t IsNot Nothing
            Dim p As PropertyInfo = t.GetProperty(name, Any Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing AndAlso p.GetIndexParameters().Length = 0 Then Return p.GetValue(o)
            Dim f As FieldInfo = t.GetField(name, Any Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(o)
            t = t.BaseType
        Loop
        Throw New MissingMemberException(o.GetType().Name, name)
    End Function

    ''' <summary>Sets a field of o.</summary>
    Sub SetPart(o As Object, name As String, value As Object)
        Dim t As Type = o.GetType()
        Do While t IsNot Nothing
            Dim p As PropertyInfo = t.GetProperty(name, Any Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing AndAlso p.CanWrite Then p.SetValue(o, value) : Return
            Dim f As FieldInfo = t.GetField(name, Any Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then f.SetValue(o, value) : Return
            t = t.BaseType
        Loop
        Throw New MissingMemberException(o.GetType().Name, name)
    End Sub

    ''' <summary>Calls a method of o (a handler gets sender and EventArgs.Empty when no arguments are given).</summary>
    Function Invoke(o As Object, name As String, ParamArray args As Object()) As Object
        Dim t As Type = o.GetType()
        Do While t IsNot Nothing
            For Each m As MethodInfo In t.GetMethods(Any Or BindingFlags.DeclaredOnly)
                If m.Name <> name Then Continue For
                Dim a As Object() = args
                Dim ps As ParameterInfo() = m.GetParameters()
                If a.Length = 0 AndAlso ps.Length = 2 AndAlso GetType(EventArgs).IsAssignableFrom(ps(1).ParameterType) Then a = New Object() {o, EventArgs.Empty}
                If ps.Length <> a.Length Then Continue For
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
    Function PluginNew(className As String) As Object
        Return Activator.CreateInstance(Plugin.GetType("CalneRex." & className, True))
    End Function

    ''' <summary>Sets a variable of one of the plug-in's modules (WithEvents ones through their property).</summary>
    Sub SetModuleVar(moduleName As String, name As String, value As Object)
        Dim t As Type = Plugin.GetType("CalneRex." & moduleName, True)
        Dim p As PropertyInfo = t.GetProperty(name, Any)
        If p IsNot Nothing Then p.SetValue(Nothing, value) Else t.GetField(name, Any).SetValue(Nothing, value)
    End Sub

    ''' <summary>Translates a palette control as the commands' TranslateForm does.</summary>
    Sub Translated(ctl As Control)
        Invoke(PluginNew("MBACommands"), "TranslateForm", ctl)
    End Sub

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
    ''' Runs action while a timer answers each dialog it opens (answer gets the new form and closes it or clicks in
    ''' it); returns the texts of the dialogs' labels (message boxes) or their titles. Fails if the action hangs.
    ''' </summary>
    Function Answered(action As Action, answer As Action(Of Form), Optional seconds As Integer = 60) As List(Of String)
        Dim before As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim seen As New List(Of String)
        Dim handled As New List(Of Form)
        Dim until As Date = Now.AddSeconds(seconds)
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                    If before.Contains(f) OrElse handled.Contains(f) OrElse Not f.Visible Then Continue For
                                    handled.Add(f)
                                    seen.Add(DialogText(f))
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
        Assert.True(Now <= until, "dialogs not answered in time: " & String.Join(" | ", seen))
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

    ''' <summary>A dialog's control and its children, depth first.</summary>
    Function All(c As Control) As IEnumerable(Of Control)
        Dim list As New List(Of Control)
        For Each ch As Control In c.Controls
            list.Add(ch)
            list.AddRange(All(ch))
        Next
        Return list
    End Function

    ''' <summary>Answers a message box with the button whose text is one of texts (e.g. "OK", "Yes", "Ja").</summary>
    Sub Press(f As Form, ParamArray texts As String())
        For Each b As Button In All(f).OfType(Of Button)()
            If texts.Any(Function(t) String.Equals(b.Text.Replace("&", ""), t, StringComparison.OrdinalIgnoreCase)) Then b.PerformClick() : Return
        Next
        f.Close()
    End Sub

End Module
