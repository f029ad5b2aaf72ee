Imports System.Reflection
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Windows
Imports ZwcadStandin

''' <summary>
''' Issues 12 and 14: opens the macro manager, frame designer and glazing palettes the way MBA_Macromanager,
''' MBA_Frame and MBA_Glaze do behind their licence check (new control, cev = Common.ce, TranslateForm, the
''' basInit palette and control, the palette window shown), and reaches the plug-in's members by reflection (the
''' test project does not reference the plug-in).
''' </summary>
Friend NotInheritable Class DesignerPalettes

    Private Const Flags As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>A field or property of o (WithEvents fields are properties), searched up the base types.</summary>
    Shared Function Part(o As Object, name As String) As Object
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
    Shared Sub SetPart(o As Object, name As String, value As Object)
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

    ''' <summary>Calls a method of o by name (the first one with that many parameters).</summary>
    Shared Function Calls(o As Object, name As String, ParamArray args As Object()) As Object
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

    Private Shared Sub SetModule(moduleName As String, field As String, value As Object)
        Dim t As Type = Plugin.GetType("CalneRex." & moduleName, True)
        Dim p As PropertyInfo = t.GetProperty(field, Flags)
        If p IsNot Nothing Then p.SetValue(Nothing, value) Else t.GetField(field, Flags).SetValue(Nothing, value)
    End Sub

    ''' <summary>
    ''' The steps of the palette commands after CheckRegistration, up to the palette window shown: the control and
    ''' palette are made once and reused later (OpenPaletteShort).
    ''' </summary>
    Private Shared Function OpenPalette(className As String, ctlField As String, psField As String, cmd As String, guid As String) As Object
        Dim cmds As Object = Activator.CreateInstance(Plugin.GetType("CalneRex.MBACommands", True))
        If ModuleField("basInit", psField) IsNot Nothing Then
            Calls(cmds, "OpenPaletteShort", ModuleField("basInit", psField))
            Return ModuleField("basInit", ctlField)
        End If
        Dim ctl As Object = Activator.CreateInstance(Plugin.GetType("CalneRex." & className, True))
        ctl.cev = ModuleField("Common", "ce")
        Translate(CType(ctl, Control))
        SetModule("basInit", ctlField, ctl)
        Dim ps As New PaletteSet(cmd, cmd, New Guid(guid))
        SetModule("basInit", psField, ps)
        ps.MinimumSize = New Size(300, 400)
        ctl.Dock = DockStyle.None
        ps.Add(cmd, CType(ctl, Control))
        Return ctl
    End Function

    ''' <summary>TranslateForm of the commands: the language file applied to a palette or dialog.</summary>
    Shared Sub Translate(ctl As Control)
        Calls(Activator.CreateInstance(Plugin.GetType("CalneRex.MBACommands", True)), "TranslateForm", ctl)
    End Sub

    ''' <summary>MBA_Macromanager: the palette, then the hand-off of USERR1/USERS5 (1.1 input mode, 1.2 XML-send mode).</summary>
    Shared Function Macros() As Object
        Dim ctl As Object = OpenPalette("clsMacros", "myCtrlMacro", "psMacro", "MBA_Macromanager", "988dd938-c574-44ba-9c24-8d5901f6b0ec")
        Dim Userr1 As Double = Application.GetSystemVariable("USERR1")
        Dim S As String = Application.GetSystemVariable("USERS5")
        If Userr1 = 1.1 And S <> "" Then
            Part(ctl, "btnExecute").Visible = False
            Part(ctl, "txtInput").Visible = True
            Part(ctl, "txtInput").Text = S
            Part(ctl, "btnInputSave").Visible = True
            Part(ctl, "btnInputCancel").Visible = True
        ElseIf Userr1 = 1.2 Then
            Part(ctl, "btnExecute").Visible = False
            Part(ctl, "btnXmlCancel").Visible = True
            Part(ctl, "btnXmlSend").Visible = True
        Else
            Part(ctl, "btnExecute").Visible = True
            Part(ctl, "txtInput").Visible = False
            Part(ctl, "txtInput").Text = ""
            Part(ctl, "btnInputSave").Visible = False
            Part(ctl, "btnInputCancel").Visible = False
            Part(ctl, "btnXmlCancel").Visible = False
            Part(ctl, "btnXmlSend").Visible = False
        End If
        CType(ModuleField("basInit", "psMacro"), PaletteSet).Visible = True
        ctl.ReloadWinSettings()
        ctl.AllLoaded = True
        Application.SetSystemVariable("USERR1", 0.0)
        Application.SetSystemVariable("USERS5", "")
        Return ctl
    End Function

    ''' <summary>MBA_Frame: the palette; USERR1 = 1.2 with USERS5 fills the XML frame file field.</summary>
    Shared Function Frame() As Object
        Dim ctl As Object = OpenPalette("clsFrame", "myCtrlFrame", "psFrame", "MBA_Frame", "224b16eb-d62d-4308-99b6-2c1bed738707")
        Dim Userr1 As Double = Application.GetSystemVariable("USERR1")
        Dim S As String = Application.GetSystemVariable("USERS5")
        If Userr1 = 1.2 And S <> "" Then Part(ctl, "txtXmlFile").Text = S
        CType(ModuleField("basInit", "psFrame"), PaletteSet).Visible = True
        Application.SetSystemVariable("USERR1", 0.0)
        Application.SetSystemVariable("USERS5", "")
        Return ctl
    End Function

    ''' <summary>MBA_Glaze: the palette.</summary>
    Shared Function Glazing() As Object
        Dim ctl As Object = OpenPalette("clsGlazing", "myCtrlGlaze", "psGlaze", "MBA_Glaze", "05e8c0ca-ff78-44b0-8877-c77a10bad3d4")
        CType(ModuleField("basInit", "psGlaze"), PaletteSet).Visible = True
        Return ctl
    End Function

    ''' <summary>Closes the palette windows the test opened (a child left with palette windows open can hang at exit).</summary>
    Shared Sub CloseAll()
        For Each name As String In {"psMacro", "psFrame", "psGlaze"}
            Dim ps As PaletteSet = CType(ModuleField("basInit", name), PaletteSet)
            If ps IsNot Nothing Then ps.Dispose()
        Next
    End Sub

    ''' <summary>The library database the build makes (install/Database/dbLIM.mdb), named by HKCU LIM\dbpath as dbini reads it.</summary>
    Shared Sub Library()
        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\LIM", "dbpath", IO.Path.Combine(InstallDir, "Database", "dbLIM.mdb"))
    End Sub

    ''' <summary>
    ''' Runs action (which sends a command of the licence level that refuses here) while a watcher ends the licence
    ''' program the refusal starts (TelreVia.exe, waited for); True when it was started.
    ''' </summary>
    Shared Function Refused(action As Action) As Boolean
        Return EndingTelreVia(action)
    End Function

    ''' <summary>A process started by this child run (this process among its first ancestors).</summary>
    Friend Shared Function IsOurs(pid As Integer) As Boolean
        Try
            For i As Integer = 1 To 3
                Dim stat As String = File.ReadAllText("/proc/" & pid & "/stat")
                pid = CInt(stat.Substring(stat.LastIndexOf(")"c) + 2).Split(" "c)(1))
                If pid = Process.GetCurrentProcess().Id Then Return True
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Runs action while a timer hands every form it opens (message boxes, dialogs) to answer, which clicks in it
    ''' or closes it; returns the texts of the message boxes and the titles of the other forms.
    ''' Forms still open after the time are closed and the test fails.
    ''' </summary>
    Shared Function Answering(action As Action, answer As Action(Of Form), Optional seconds As Integer = 60) As List(Of String)
        Dim before As New List(Of Form)(System.Windows.Forms.Application.OpenForms.Cast(Of Form)())
        Dim seen As New List(Of String)
        Dim handled As New List(Of Form)
        Dim until As Date = Now.AddSeconds(seconds)
        Dim late As Boolean = False
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                                    If before.Contains(f) OrElse handled.Contains(f) OrElse Not f.Visible OrElse f.GetType().Name = "PaletteForm" Then Continue For
                                    handled.Add(f)
                                    seen.Add(Said(f))
                                    answer(f)
                                Next
                                If Now > until Then
                                    late = True
                                    For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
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
            ' The dialogs are done with: disposed here, as a closed modal dialog left to the finalizer can fail at the
            ' child's exit.
            For Each f As Form In handled
                If Not f.IsDisposed Then f.Dispose()
            Next
        End Try
        Assert.False(late, "the dialogs were not answered in time: " & String.Join(" | ", seen))
        Return seen
    End Function

    ''' <summary>The text of a message box (Mono's MessageBoxForm keeps it in a field), else the form's title.</summary>
    Shared Function Said(f As Form) As String
        If f.GetType().Name <> "MessageBoxForm" Then Return f.Text
        Dim fi As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(fi Is Nothing, f.Text, CStr(fi.GetValue(f)))
    End Function

    ''' <summary>Clicks the button of a message box or dialog whose text is one of texts (e.g. "OK", "Yes").</summary>
    Shared Sub Press(f As Form, ParamArray texts As String())
        Dim b As Button = Nothing
        For Each c As Control In AllControls(f)
            If TypeOf c Is Button AndAlso texts.Contains(c.Text.Replace("&", "")) Then b = CType(c, Button) : Exit For
        Next
        If b IsNot Nothing Then f.BeginInvoke(New Action(AddressOf b.PerformClick)) Else f.BeginInvoke(New Action(AddressOf f.Close))
    End Sub

    ''' <summary>A control of a form or container by name, searched through all children.</summary>
    Shared Function Find(parent As Control, name As String) As Control
        Return parent.Controls.Find(name, True).FirstOrDefault()
    End Function

    Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        Dim list As New List(Of Control)
        For Each c As Control In parent.Controls
            list.Add(c)
            list.AddRange(AllControls(c))
        Next
        Return list
    End Function

End Class
