Imports System.Reflection
Imports ZwcadStandin

''' <summary>
''' Base of the tests of the drawing tools and dialogs (issues 17, 18): reaches the plug-in's controls by reflection
''' (the test project does not reference it), builds a palette as its command does behind the licence check, and
''' answers the dialogs a click opens. Members of the class, so that they shadow the helper modules of other tests.
''' </summary>
Public MustInherit Class ToolTestBase

    Private Const Any As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>A field or property of o (WithEvents fields are properties), searched up the base types.</summary>
    Protected Shared Function Get_(o As Object, name As String) As Object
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

    ''' <summary>
    ''' Calls a method of o, the first of that name whose parameters take the arguments (a handler with no arguments
    ''' given gets o and EventArgs.Empty).
    ''' </summary>
    Protected Shared Function Call_(o As Object, name As String, ParamArray args As Object()) As Object
        Dim t As Type = o.GetType()
        Do While t IsNot Nothing
            For Each m As MethodInfo In t.GetMethods(Any Or BindingFlags.DeclaredOnly)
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
    Protected Shared Function NewOf(className As String) As Object
        Return Activator.CreateInstance(Plugin.GetType("CalneRex." & className, True))
    End Function

    ''' <summary>Sets a variable of one of the plug-in's modules (WithEvents ones through their property).</summary>
    Protected Shared Sub SetModule(moduleName As String, name As String, value As Object)
        Dim t As Type = Plugin.GetType("CalneRex." & moduleName, True)
        Dim p As PropertyInfo = t.GetProperty(name, Any)
        If p IsNot Nothing Then p.SetValue(Nothing, value) Else t.GetField(name, Any).SetValue(Nothing, value)
    End Sub

    ''' <summary>Translates a control as the commands' TranslateForm does.</summary>
    Protected Shared Sub TranslateAsCommand(ctl As Object)
        Call_(NewOf("MBACommands"), "TranslateForm", ctl)
    End Sub

    ''' <summary>
    ''' A palette control as its command builds it behind the licence check: New, cev = Common.ce, TranslateForm,
    ''' a PaletteSet held in basInit's variables (psVar, ctlVar), shown.
    ''' </summary>
    Protected Shared Function OpenPalette(className As String, title As String, command As String, guid As String, psVar As String, ctlVar As String) As Object
        Dim ctl As Object = NewOf(className)
        ctl.cev = ModuleField("Common", "ce")
        TranslateAsCommand(CType(ctl, Control))
        Dim ps As New ZwSoft.ZwCAD.Windows.PaletteSet(title, command, New Guid(guid))
        SetModule("basInit", psVar, ps)
        SetModule("basInit", ctlVar, ctl)
        ctl.Dock = DockStyle.None
        ps.Add(title, CType(ctl, Control))
        ps.Visible = True
        Application.DoEvents()
        Return ctl
    End Function

    ''' <summary>Clicks a button or tool strip button with the given answers for its prompts (one per line).</summary>
    Protected Shared Sub Click(item As Object, ParamArray answers As String())
        Host.Input = New StringReader(String.Join(vbLf, answers) & vbLf)
        If TypeOf item Is ToolStripItem Then CType(item, ToolStripItem).PerformClick() Else CType(item, Button).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs action while a timer answers each form it opens (answer gets the form; it closes it or clicks in it);
    ''' returns the texts of those forms (title, controls, a message box's text). Fails if the action hangs.
    ''' </summary>
    Protected Shared Function Answering(action As Action, answer As Action(Of Form), Optional seconds As Integer = 60) As List(Of String)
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
                                        seen.Add(FormText(f))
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

    ''' <summary>The title and the texts of a form (a message box's text is drawn; Mono keeps it in a field).</summary>
    Protected Shared Function FormText(f As Form) As String
        Dim texts As New List(Of String) From {f.Text}
        For Each c As Control In Controls(f)
            If c.Text <> "" Then texts.Add(c.Text)
        Next
        Dim fi As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If fi IsNot Nothing Then texts.Add(CStr(fi.GetValue(f)))
        Return String.Join(" / ", texts)
    End Function

    ''' <summary>A control's children, depth first.</summary>
    Protected Shared Function Controls(c As Control) As List(Of Control)
        Dim list As New List(Of Control)
        For Each ch As Control In c.Controls
            list.Add(ch)
            list.AddRange(Controls(ch))
        Next
        Return list
    End Function

    ''' <summary>Clicks the form's button whose text is one of texts (e.g. "OK", "Yes", "Ja"), else closes it.</summary>
    Protected Shared Sub Press(f As Form, ParamArray texts As String())
        For Each b As Button In Controls(f).OfType(Of Button)()
            If texts.Any(Function(t) String.Equals(b.Text.Replace("&", ""), t, StringComparison.OrdinalIgnoreCase)) Then b.PerformClick() : Return
        Next
        f.Close()
    End Sub

    ''' <summary>The COM view of the active drawing.</summary>
    Protected Shared ReadOnly Property AcDoc As ZWCAD.ZcadDocument
        Get
            Return CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument)
        End Get
    End Property

    ''' <summary>The model space entities of the active drawing whose COM object name is objectName.</summary>
    Protected Shared Function Entities(objectName As String) As List(Of ZWCAD.ZcadEntity)
        Return AcDoc.ModelSpace.Cast(Of ZWCAD.ZcadEntity)().Where(Function(e) e.ObjectName = objectName).ToList()
    End Function

End Class
