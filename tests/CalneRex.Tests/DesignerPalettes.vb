Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Windows
Imports ZwcadStandin

''' <summary>
''' Opens the macro manager, frame designer and glazing palettes the way MBA_Macromanager,
''' MBA_Frame and MBA_Glaze do behind their licence check (new control, cev = Common.ce, TranslateForm, the
''' basInit palette and control, the palette window shown), and answers the dialogs their buttons open.
''' </summary>
Friend NotInheritable Class DesignerPalettes

    ''' <summary>
    ''' The steps of the palette commands after CheckRegistration, up to the palette window shown: the control and
    ''' palette are made once and reused later (OpenPaletteShort).
    ''' </summary>
    Private Shared Function OpenPalette(className As String, ctlField As String, psField As String, cmd As String, guid As String) As Object
        Dim cmds As Object = NewOf("MBACommands")
        If ModuleField("basInit", psField) IsNot Nothing Then
            CallMember(cmds, "OpenPaletteShort", ModuleField("basInit", psField))
            Return ModuleField("basInit", ctlField)
        End If
        Dim ctl As Object = NewOf(className)
        ctl.cev = ModuleField("Common", "ce")
        Translate(CType(ctl, Control))
        SetModuleField("basInit", ctlField, ctl)
        Dim ps As New PaletteSet(cmd, cmd, New Guid(guid))
        SetModuleField("basInit", psField, ps)
        ps.MinimumSize = New Size(300, 400)
        ctl.Dock = DockStyle.None
        ps.Add(cmd, CType(ctl, Control))
        Return ctl
    End Function

    ''' <summary>MBA_Macromanager: the palette, then the hand-off of USERR1/USERS5 (1.1 input mode, 1.2 XML-send mode).</summary>
    Shared Function Macros() As Object
        Dim ctl As Object = OpenPalette("clsMacros", "myCtrlMacro", "psMacro", "MBA_Macromanager", "988dd938-c574-44ba-9c24-8d5901f6b0ec")
        Dim Userr1 As Double = Application.GetSystemVariable("USERR1")
        Dim Users5 As String = Application.GetSystemVariable("USERS5")
        If Userr1 = 1.1 And Users5 <> "" Then
            Member(ctl, "btnExecute").Visible = False
            Member(ctl, "txtInput").Visible = True
            Member(ctl, "txtInput").Text = Users5
            Member(ctl, "btnInputSave").Visible = True
            Member(ctl, "btnInputCancel").Visible = True
        ElseIf Userr1 = 1.2 Then
            Member(ctl, "btnExecute").Visible = False
            Member(ctl, "btnXmlCancel").Visible = True
            Member(ctl, "btnXmlSend").Visible = True
        Else
            Member(ctl, "btnExecute").Visible = True
            Member(ctl, "txtInput").Visible = False
            Member(ctl, "txtInput").Text = ""
            Member(ctl, "btnInputSave").Visible = False
            Member(ctl, "btnInputCancel").Visible = False
            Member(ctl, "btnXmlCancel").Visible = False
            Member(ctl, "btnXmlSend").Visible = False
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
        Dim Users5 As String = Application.GetSystemVariable("USERS5")
        If Userr1 = 1.2 And Users5 <> "" Then Member(ctl, "txtXmlFile").Text = Users5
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
                                    seen.Add(MessageText(f))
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

    ''' <summary>Clicks the button of a message box or dialog whose text is one of texts (e.g. "OK", "Yes").</summary>
    Shared Sub Press(f As Form, ParamArray texts As String())
        Dim b As Button = Nothing
        For Each c As Control In All(f)
            If TypeOf c Is Button AndAlso texts.Contains(c.Text.Replace("&", "")) Then b = CType(c, Button) : Exit For
        Next
        If b IsNot Nothing Then f.BeginInvoke(New Action(AddressOf b.PerformClick)) Else f.BeginInvoke(New Action(AddressOf f.Close))
    End Sub

End Class
