' Registers ZwCAD command-line commands and LISP functions and routes each one to a helper, a form
' or a dockable palette. Most palette commands follow the same sequence. They pass a
' CheckRegistration level, build the control and its PaletteSet only on the first call, and run
' the control through TranslateForm. On later calls they reuse the stored palette and roll it out
' with OpenPaletteShort. Some commands take their input from the USERR1, USERS5, USERI5, USERI2
' and USERS2 system variables, so the caller must set these before running the command, and
' several commands clear them afterwards. Profile and sheet work is deferred: an entry point
' stores its input and starts a 200 ms WinForms timer, and the Tick handler does the work once.
Imports ZwSoft.ZwCAD
Imports ZwSoft.ZwCAD.Windows
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ANT_Trans



''' <summary>
''' Holds the language settings, the pending profile arguments and the two deferral timers as
''' instance state, so every command handled by the same instance shares them.
''' </summary>
Public Class MBACommands

    ''' <summary>
    ''' Each title is used both as the PaletteSet name and as the caption of the tab that holds the
    ''' control, so changing one renames both.
    ''' </summary>
    Private txTitleStairs As String = "CALDATEC - Treppenstufen"
    Private txTitleMacros As String = "CALDATEC - Makromanager"
    Private txTitleScrew As String = "CALDATEC - Schraubendesigner"
    Private txTitleFrame As String = "CALDATEC - Rahmendesigner"
    Private txTitleGlaze As String = "CALDATEC - Verglasung"
    Private txTitleProfile As String = "CALDATEC - Profildesigner"
    Private txTitleObjname As String = "CALDATEC - Beschriften"
    Private txTitleGirth As String = "CALDATEC - Abwicklung"
    Private txTitleAutoViewport As String = "CALDATEC - Auto-Mansfen"
    Private txTitleLayouts As String = "CALDATEC - Layoutmanager"
    Private txTitleSection As String = "CALDATEC - Schnittgenerierung"
    Private txTitleObjectExplorer As String = "CALDATEC - Objektexplorer"
    Private txTitleLayers As String = "CALDATEC - Layersteuerung"
    Private txTitlePowertools As String = "CALDATEC - Powertools"

    ''' <summary>
    ''' Starts at 4 and is overwritten from basInit.Lang each time Translate runs. TranslateForm
    ''' passes it unchanged to transLang.Init.
    ''' </summary>
    Public Lang As Integer = 4
    ''' <summary>
    ''' An empty value means the translation settings have not been loaded yet. TranslateForm uses
    ''' this emptiness as its trigger to call Translate first.
    ''' </summary>
    Public xmlpath As String = ""

    Private RegChecked As Boolean = False
    ''' <summary>
    ''' True only while MBA_FastDraw is running. It is reset on both the normal path and the
    ''' exception path.
    ''' </summary>
    Private FastDraw As Boolean = False

#Region "Misc commands"

    ''' <summary>
    ''' Both command names are bound to the same handler, so either one freezes through
    ''' basCADComDotNET.PFrieze.
    ''' </summary>
    <CommandMethod("MBA_Pfrieze"), CommandMethod("TELVOVAN_Pfrieze")> _
    Public Sub mbapfrieze()
        basCADComDotNET.PFrieze()
    End Sub

    <CommandMethod("MBA_Punfrieze"), CommandMethod("TELVOVAN_Punfrieze")> _
    Public Sub mbapthaw()
        basCADComDotNET.PThaw()
    End Sub

    ''' <summary>
    ''' CommandFlags.Session runs the command in the application context instead of a single
    ''' document's context, which lets Common.CallCmdFiles work outside one document's command.
    ''' </summary>
    <CommandMethod("MBA_CallCmdFiles", CommandFlags.Session)> _
    Public Sub CallCmd()

        Common.CallCmdFiles()

    End Sub

    <CommandMethod("MBA_SB")> _
    Public Sub StretchB()
        basCADComDotNET.StretchBlock(Nothing, Nothing)
    End Sub

    <CommandMethod("MBA_CR")> _
    Public Sub CopyRotate()
        basCADComDotNET.BlockMoveAndRotate()
    End Sub

    ''' <summary>
    ''' Rolls out an auto-hiding palette for a short moment. If AutoRollUp is off, nothing happens.
    ''' Otherwise it sets KeepFocus while AutoRollUp is briefly off, rolls the palette up, and
    ''' widens it by 200 px. For example, a width of 290 becomes 490. It then holds that state for
    ''' 300 ms, releases focus and restores the original size. Exceptions are swallowed so a failing
    ''' resize never stops the caller from going on to set Visible.
    ''' </summary>
    Private Sub OpenPaletteShort(ByVal Ps As ZwSoft.ZwCAD.Windows.PaletteSet)
        Try
            If Ps.AutoRollUp Then
                Dim OldSize As Size = Ps.Size
                Dim OldWidth As Integer = OldSize.Width
                ' KeepFocus is changed only while AutoRollUp is off, and AutoRollUp is switched
                ' back on before RolledUp is set.
                Ps.AutoRollUp = False
                Ps.KeepFocus = True
                Ps.AutoRollUp = True
                Ps.RolledUp = True
                Dim NewSize As Size = Ps.Size
                ' Only the width grows; the height taken from the current size stays as it is.
                NewSize.Width = OldWidth + 200
                Ps.Size = NewSize
                ' Sleep blocks the calling thread, which is the UI thread for these commands, for
                ' 300 ms while the widened palette is shown.
                System.Threading.Thread.Sleep(300)
                Ps.KeepFocus = False
                ' The whole OldSize is restored, so both width and height return to the values
                ' read before the change.
                Ps.Size = OldSize
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region 'Misc commands

#Region "Standards"

    <CommandMethod("MBA_Language")> _
    Public Sub Language()
        ' The command class itself is passed to Start, and the transLang object is disposed right
        ' afterwards, so Start must finish its work before it returns.
        Dim trans As New transLang
        trans.Start(Me)
        trans.Dispose()
    End Sub


    <CommandMethod("MBA_Translate")> _
    Public Sub Translate()
        Dim trans As New transLang
        ' Refreshes the cached Lang and xmlpath from basInit before translating this class, so a
        ' later TranslateForm sees a non-empty xmlpath and skips this reload.
        Lang = CalneRex.basInit.Lang
        xmlpath = CalneRex.basInit.xmlpath
        trans.Init(Lang, Me, xmlpath)
        trans.Dispose()
    End Sub

    ''' <summary>
    ''' Translates one control. If the settings have not been loaded, it loads them through
    ''' Translate first. If xmlpath is still empty after that, it skips the translation without any
    ''' message.
    ''' </summary>
    Private Sub TranslateForm(ByVal C As Control)
        Dim trans As New transLang
        If xmlpath = "" Then
            Translate()
        End If

        If xmlpath <> "" Then
            trans.Init(Lang, C, xmlpath)
        End If
        trans.Dispose()
    End Sub

    ''' <summary>
    ''' Overload for targets that are not Controls, such as basFu instances. VB chooses the Control
    ''' overload whenever the argument is typed as a Control.
    ''' </summary>
    Private Sub TranslateForm(ByVal C As Object)
        Dim trans As New transLang
        If xmlpath = "" Then
            Translate()
        End If
        If xmlpath <> "" Then
            trans.Init(Lang, C, xmlpath)
        End If
        trans.Dispose()
    End Sub

    <CommandMethod("CALDATEC-MBA")> _
    Public Sub ANTLOGMBA()

    End Sub

#End Region 'Standards

#Region "Fenster und Fassaden"

    <CommandMethod("MBA_CONVERTUNIT")> _
    Public Sub ConvertUnit()
        ' Shown modally, so the command waits until the dialog closes.
        Dim frm As New frmConvertUnit
        frm.ShowDialog()
    End Sub

    <CommandMethod("MBA_LAYOUTMANAGER")> _
    Public Sub Layoutmanager()
        ' Delegates to Layouts, so the same level-3 licence check and palette reuse apply.
        Layouts()
    End Sub

    <CommandMethod("MBA_MLEADEROFF")> _
    Public Sub MLeaderOff()
        ' MLeaderOff and MLeaderOn differ only in the Boolean they pass to the same helper.
        basCADComDotNET.MLeaderOnOff(False)
    End Sub

    <CommandMethod("MBA_MLEADERON")> _
    Public Sub MLeaderOn()
        basCADComDotNET.MLeaderOnOff(True)
    End Sub

    ' These commands are combined, when the C++ interface works without
    '      PROFIL3 in my lisp file, with "'" instead of ";"
    Private Args As ArrayList
    ''' <summary>
    ''' Declared WithEvents, so the Handles T1.Tick clause on StartWithTimer follows each new Timer
    ''' assigned to this field.
    ''' </summary>
    Private WithEvents T1 As System.Windows.Forms.Timer

    <CommandMethod("MBA_PROFIL3C")> _
    Public Sub MBA_Profil3c()
        '    Call arg For each element in commandline after PROFIL3

        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        ' Args is shared with StartWithTimer and the LISP entry point. A new call before the
        ' pending tick fires replaces the list that the tick will read.
        Args = New ArrayList
        Try
            Dim Arg As String
            Dim j As Integer = 0
            ' Always asks for exactly 19 values, with j running from 0 to 18. A cancelled prompt
            ' ends the command before the timer is started.
            Do While j <= 19 - 1
                Dim pr As PromptResult = ed.GetString("Enter parameter: ")
                If pr.Status <> PromptStatus.OK Then Exit Sub
                Arg = pr.StringResult
                Args.Add(Arg)
                j = j + 1
            Loop

            ' After the loop Args always holds 19 strings, so this test passes here. In
            ' MBA_Profil3 the count depends on how many values the LISP call supplied.
            If Args.Count > 18 Then
                ' Stops and disposes any timer that is still pending, so at most one deferred
                ' TelvovanProfil3 run is waiting at a time.
                If T1 IsNot Nothing Then T1.Stop() : T1.Dispose()
                T1 = New System.Windows.Forms.Timer
                ' The 200 ms interval defers the profile work until after this command returns.
                ' The tick then runs on the UI message loop.
                T1.Interval = 200
                T1.Start()
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' LISP entry point with the same deferral. Every element's Value is added as an object of any
    ''' type, in order. With 18 or fewer values, nothing is started and nothing is reported.
    ''' </summary>
    <LispFunction("MBA_PROFIL3a")> _
    Public Sub MBA_Profil3(ByVal Arg As ResultBuffer)
        '    Call arg For each element in commandline after PROFIL3

        Args = New ArrayList
        For Each td As TypedValue In Arg
            Args.Add(td.Value)
        Next td
        If Args.Count > 18 Then
            If T1 IsNot Nothing Then T1.Stop() : T1.Dispose()
            T1 = New System.Windows.Forms.Timer
            T1.Interval = 200
            T1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Stops the timer before doing the work, so each start produces a single TelvovanProfil3 call
    ''' that receives the Args list built most recently.
    ''' </summary>
    Private Sub StartWithTimer(ByVal sender As Object, ByVal e As System.EventArgs) Handles T1.Tick
        T1.Stop()
        TelvovanProfil.TelvovanProfil3(Args)
    End Sub

    ''' <summary>
    ''' Only the first LISP argument is used, and any others are ignored. The "$" and "~"
    ''' placeholders are decoded, so "A$B~C" reaches TelvovanProfil4 as "A B;C". With no arguments,
    ''' an empty string is passed on.
    ''' </summary>
    <LispFunction("MBA_PROFIL4")> _
    Public Sub MBA_Profil4(ByVal Arg As ResultBuffer)
        '    Call arg For each element in commandline after PROFIL4

        Dim j As Integer = 0
        Dim Meldung As String = ""
        ' The counter only marks the first element; the loop still runs over every element.
        For Each td As TypedValue In Arg
            If j = 0 Then Meldung = CStr(td.Value)
            j += 1
        Next td

        ' The two replacements do not interact, because neither output character is the other's
        ' input, so the order of the two lines does not matter.
        Meldung = Replace(Meldung, "$", " ")
        Meldung = Replace(Meldung, "~", ";")
        TelvovanProfil.TelvovanProfil4(Meldung)
    End Sub

#End Region 'Fenster und Fassaden

#Region "Aenderungsdienst"

    '  This command is combined, when the C++ interface works
    <CommandMethod("MBA_SetMatC")> _
    Public Sub MBA_SetMat()
        Dim Arg As String
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Dim pr As PromptResult = ed.GetString("Enter parameter: ")
        If pr.Status <> PromptStatus.OK Then Exit Sub
        Arg = pr.StringResult
        ' Same encoding as MBA_SetMatZ, because GetString without AllowSpaces ends the input at a
        ' space. A cancelled prompt ends the command.
        Arg = Replace(Arg, "$", " ")
        Arg = Replace(Arg, "~", ";")
        ' The decoded text goes to the same Common.switch_lay routine as MBA_SetMatZ, so both
        ' entry points behave the same once the input has been decoded.
        Common.switch_lay(Arg)
    End Sub

    ''' <summary>
    ''' LISP counterpart of MBA_SetMatC, and it uses only the first argument. CStr converts that
    ''' value to a string. There is no Try block here, so a value CStr cannot convert raises an
    ''' error to the caller.
    ''' </summary>
    <LispFunction("MBA_SetMatZ")> _
    Public Sub MBA_SetMatZ(ByVal Arg As ResultBuffer)
        '    Call arg For each element in commandline after SetMat
        Dim j As Integer = 0
        Dim Meldung As String = ""
        For Each td As TypedValue In Arg
            If j = 0 Then Meldung = CStr(td.Value)
            j += 1
        Next td
        Meldung = Replace(Meldung, "$", " ")
        Meldung = Replace(Meldung, "~", ";")
        Common.switch_lay(Meldung)
    End Sub

    ''' <summary>
    ''' Takes the first LISP argument as text and hands it to basLayouts.SetMansfenFactor. An empty
    ''' buffer makes AsArray()(0) throw, and that error is swallowed together with any failure
    ''' inside SetMansfenFactor.
    ''' </summary>
    <LispFunction("MBA_ZoomXP")> _
    Public Sub MBA_ZoomXP(ByVal ArgB As ResultBuffer)
        Dim S As String
        Try
            Dim clslayout As New basLayouts
            S = CStr(ArgB.AsArray()(0).Value)
            clslayout.SetMansfenFactor(S)
        Catch ex As Exception
        End Try
    End Sub

#End Region 'Aenderungsdienst

#Region "Hatch and regions"

    <CommandMethod("MBA_Hatchmenu")> _
    Public Sub Hatchmenu()
        Try
            ' The same submenu form serves several commands. Only MnuId differs, which is 3 here
            ' and 5 in Layoutmenu. The form is modeless, so the command returns at once.
            Dim frm As New frmSubmenu
            frm.MnuId = 3
            frm.Show()
        Catch ex As Exception
        End Try
    End Sub

#End Region 'Hatch and regions

#Region "Layoutmanager"

    <CommandMethod("MBA_Layoutmenu")> _
    Public Sub Layoutmenu()
        Try
            Dim frm As New frmSubmenu
            frm.MnuId = 5
            frm.Show()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Layercontrol commands"

    <CommandMethod("b_lay")> _
    Public Sub blay()
        ' b_lay is the only layer routine here that takes arguments, namely True and 0. The other
        ' layer commands call their Common routine without any.
        Common.b_lay(True, 0)
    End Sub

    <CommandMethod("ml_lay")> _
    Public Sub nllay()
        Common.ml_lay()
    End Sub

    <CommandMethod("x_lay")> _
    Public Sub xlay()
        Common.x_lay()
    End Sub

    <CommandMethod("k_lay")> _
    Public Sub klay()
        Common.k_lay()
    End Sub

    <CommandMethod("p_lay")> _
    Public Sub play()
        Common.p_lay()
    End Sub

    <CommandMethod("m_lay")> _
    Public Sub mlay()
        Common.m_lay()
    End Sub

    <CommandMethod("w_lay")> _
    Public Sub wlay()
        Common.w_lay()
    End Sub

#End Region 'Layercontrol commands

#Region "Layouts"

    <CommandMethod("MBA_PSDIM")> _
    Public Sub mba_psdim()
        ' A False result from CheckRegistration ends the command before any work. The levels used
        ' across this class are 1, 2 and 3.
        If CheckRegistration(3, False) = False Then Exit Sub
        Common.PsDim(0)
    End Sub

    <CommandMethod("MBA_PSDIMMAKE"), CommandMethod("TELVOVAN_PSDIMMAKE")> _
    Public Sub mba_psdimmake()
        If CheckRegistration(3, False) = False Then Exit Sub

        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        ' The prompt status is not checked. Whatever text comes back is normalised and then tested
        ' with IsNumeric, and text that is not numeric ends the command.
        Dim pr As PromptResult = ed.GetString("Enter scalefactor: ")
        Dim S As String = pr.StringResult

        Dim MyCommaSeparator As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ' Lets a point always serve as the decimal mark. Under a culture whose separator is a
        ' comma, "1.5" becomes "1,5" and converts to 1.5. Under a point culture, the text is left
        ' unchanged.
        S = Replace(S, ".", MyCommaSeparator)
        If Not IsNumeric(S) Then Exit Sub
        Common.psdimmake(Convert.ToDouble(S))
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    <CommandMethod("MBA_VPMAKE"), CommandMethod("TELVOVAN_VPMAKE")> _
    Public Sub mba_vpmake()
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        ' The Editor is fetched before the licence check so the Catch block can report errors on
        ' the command line.
        If CheckRegistration(3, False) = False Then Exit Sub

        'Layout erstellen, wenn noch im Model
        Try
            Dim s As String = "_-vports"
            Dim S2 As String
            ' TILEMODE 0 means a paper-space layout is current, and CVPORT above 1 means a
            ' floating viewport is active inside it. In model space, where TILEMODE is 1, neither
            ' branch runs and the command does nothing.
            Dim TileModeV As Integer = Application.GetSystemVariable("TILEMODE")
            Dim CVPort As Integer = Application.GetSystemVariable("CVPORT")

            ' Switches back to paper space first, so the viewport command that follows is sent
            ' from paper space rather than from inside a viewport.
            If TileModeV = 0 And CVPort > 1 Then
                S2 = "_pspace"
                ' The trailing vbCr acts as Enter to end the command text handed to
                ' SendCommandCom.
                SendCommandCom(S2 & vbCr)
            End If
            If TileModeV = 0 Then
                ' m_lay runs before the viewport command is sent, and only while a layout is
                ' current.
                m_lay()
                SendCommandCom(s & vbCr)
            End If
        Catch ex As Exception
            ed.WriteMessage("Error MBA_VPMAK: " & ex.Message)
        End Try
    End Sub
#End Region 'Layouts

#Region "Powertools"

    ''' <summary>
    ''' Alias command that runs the whole MBA_Powertools path, including its licence check.
    ''' </summary>
    <CommandMethod("Caldatec-Powertools")> _
    Public Sub AntPowertools()
        Powertools()
    End Sub

    <CommandMethod("MBA_Powertools")> _
      Public Sub Powertools()
        ' Palette commands fetch the Editor before the licence check, because the Catch block
        ' reports errors with WriteMessage.
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        If CheckRegistration(3, False) = False Then Exit Sub

        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.PTicon16

            ' The palette and its control are built only once and kept in psPowertools and
            ' myCtrlPowertools. Later calls only reshow them, so changes to construction take
            ' effect only after the palette set field is cleared.
            If psPowertools Is Nothing Then
                myCtrlPowertools = New clsPowertools
                myCtrlPowertools.cev = ce

                ' Translation runs before the control is added to the palette, so captions are
                ' already set when the palette first appears.
                TranslateForm(myCtrlPowertools)

                ' The fixed Guid identifies this palette set to the host, which uses it to keep
                ' the palette's layout and docking state between sessions. Every palette in this
                ' class uses its own distinct Guid.
                psPowertools = New PaletteSet(txTitlePowertools, "MBA_POWERTOOLS", New Guid("8F47E3A6-FCFE-4E86-90C8-F0F47748D68E"))
                psPowertools.Icon = ico
                psPowertools.Text = txTitlePowertools
                psPowertools.MinimumSize = New System.Drawing.Size(290, 550)
                myCtrlPowertools.Dock = DockStyle.None
                psPowertools.Add(txTitlePowertools, myCtrlPowertools)
            Else
                ' On reuse the palette is briefly rolled out. Visible is set afterwards on both
                ' paths.
                OpenPaletteShort(psPowertools)
            End If
            psPowertools.Visible = True
        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub

    <CommandMethod("MBA_VARMAN")> _
    Public Sub VarManager()
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        If CheckRegistration(3, False) = False Then Exit Sub

        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.RegistryValueforStringType_5840

            If psVariables Is Nothing Then
                myCtrlVariables = New clsVariables
                myCtrlVariables.cev = ce
                TranslateForm(myCtrlVariables)
                ' The palette name and tab name come from the control's txTitle, read after
                ' TranslateForm has run, instead of from a title field of this class.
                psVariables = New PaletteSet(myCtrlVariables.txTitle, "MBA_VARMAN", New Guid("ABFBB324-FA0E-4865-8D57-386DECF2897F"))
                psVariables.Icon = ico
                psVariables.Text = myCtrlVariables.txTitle
                psVariables.MinimumSize = New System.Drawing.Size(290, 550)
                myCtrlVariables.Dock = DockStyle.None
                psVariables.Add(myCtrlVariables.txTitle, myCtrlVariables)
            Else
                OpenPaletteShort(psVariables)
            End If
            psVariables.Visible = True
        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub

    <CommandMethod("MBA_SECTION")> _
    Public Sub Section()
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        If CheckRegistration(1, False) = False Then Exit Sub

        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.ico_sbh16

            ' Shared by MBA_SECTION, MBA_SBH and MBA_SBV, so all three commands open the same
            ' palette instance.
            If psSection Is Nothing Then
                myCtrlSection = New clsSection
                myCtrlSection.cev = ce
                TranslateForm(myCtrlSection)
                psSection = New PaletteSet(txTitleSection, "MBA_SECTION", New Guid("02670f65-90b0-4fe5-a9f7-af1d67bd8b01"))
                psSection.Icon = ico
                psSection.Text = txTitleSection
                psSection.MinimumSize = New System.Drawing.Size(290, 550)
                myCtrlSection.Dock = DockStyle.None
                psSection.Add(txTitleSection, myCtrlSection)
            Else
                OpenPaletteShort(psSection)
            End If
            psSection.Visible = True
        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub

    <CommandMethod("MBA_LAYOUTS"), CommandMethod("TELVOVAN_LAYOUTS")> _
    Public Sub Layouts()
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        If CheckRegistration(3, False) = False Then Exit Sub

        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.ico_lou0116

            If psLayout Is Nothing Then
                myCtrlLayout = New clsLayouts
                myCtrlLayout.cev = ce
                TranslateForm(myCtrlLayout)

                psLayout = New PaletteSet(txTitleLayouts, "MBA_LAYOUTS", New Guid("6b9869c4-5ded-494f-9b40-c8b38336cf34"))
                psLayout.Icon = ico
                psLayout.Text = txTitleLayouts
                psLayout.MinimumSize = New System.Drawing.Size(290, 550)
                myCtrlLayout.Dock = DockStyle.None
                psLayout.Add(txTitleLayouts, myCtrlLayout)
            Else
                ' Unlike most palettes here, the layouts control is reloaded before it is rolled
                ' out again, so its content is rebuilt on every reuse.
                myCtrlLayout.Reload()
                OpenPaletteShort(psLayout)
            End If

            psLayout.Visible = True
        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub


    <CommandMethod("MBP_MVIEW")> _
    Public Sub AutoViewport()
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        If CheckRegistration(3, False) = False Then Exit Sub

        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.ico_automansfen16

            If psAvp Is Nothing Then
                myCtrlAvp = New clsAutoViewport
                myCtrlAvp.cev = ce
                TranslateForm(myCtrlAvp)
                psAvp = New PaletteSet(txTitleAutoViewport, "MBP_MVIEW", New Guid("6d425354-36b2-4cf3-abb8-c32dd7929250"))
                psAvp.Icon = ico
                psAvp.Text = txTitleAutoViewport
                psAvp.MinimumSize = New System.Drawing.Size(290, 550)
                myCtrlAvp.Dock = DockStyle.None
                psAvp.Add(txTitleAutoViewport, myCtrlAvp)
            Else
                ' Here the rollout comes first and ReloadCombo runs afterwards, which is the
                ' reverse of the order used by Layouts and ObjectExplorer.
                OpenPaletteShort(psAvp)
                myCtrlAvp.ReloadCombo()
            End If
            psAvp.Visible = True
        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub

    <CommandMethod("MBA_OBJEXPLORER"), CommandMethod("TELVOVAN_OBJEXPLORER")> _
    Public Sub ObjectExplorer()
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        If CheckRegistration(3, False) = False Then Exit Sub

        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.ico_obex16

            If psObjExp Is Nothing Then
                myCtrlObjExp = New clsObjectExplorer
                myCtrlObjExp.cev = ce
                TranslateForm(myCtrlObjExp)
                psObjExp = New PaletteSet(txTitleObjectExplorer, "MBA_OBJEXPLORER", New Guid("0F90FBE3-AE00-471F-855C-68F8F69906DE"))
                psObjExp.Icon = ico
                psObjExp.Text = txTitleObjectExplorer
                psObjExp.MinimumSize = New System.Drawing.Size(290, 550)
                myCtrlObjExp.Dock = DockStyle.None
                psObjExp.Add(txTitleObjectExplorer, myCtrlObjExp)
            Else
                ' The explorer content is reloaded on every reuse, before the palette is rolled
                ' out.
                myCtrlObjExp.Reload()
                OpenPaletteShort(psObjExp)
            End If
            psObjExp.Visible = True

        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        Finally
        End Try
    End Sub

#End Region

#Region "ObjName & Position numbering"

    <CommandMethod("MBA_POS_SHOWLABEL")> _
    Public Sub PosShowLabel()
        Dim Label As String = ""
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Try
            ' A cancelled or empty answer leaves Label empty, and the command then ends before
            ' Common.HighlightEntity runs.
            Dim pr As PromptResult = ed.GetString("")
            If pr.Status = PromptStatus.OK Then
                Label = pr.StringResult
            End If
            If Label = "" Then Exit Sub
            Common.HighlightEntity(Label)
        Catch ex As Exception
            ed.WriteMessage("Error in command MBA_POS_SHOWLABEL: " & ex.Message)
        End Try
    End Sub

    <CommandMethod("MBA_LAYERS"), CommandMethod("TELVOVAN_LAYERS")> _
    Public Sub MBALayers()
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        If CheckRegistration(3, False) = False Then Exit Sub
        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.ico_lay16

            If psLayers Is Nothing Then
                myCtrlLayers = New clsLayers
                myCtrlLayers.cev = ce
                TranslateForm(myCtrlLayers)
                psLayers = New PaletteSet(txTitleLayers, "MBA_LAYERS", New Guid("87240070-67E6-434F-801B-4D9E48A30A08"))
                psLayers.Icon = ico
                psLayers.Text = txTitleLayers
                ' This palette allows a smaller minimum size, 200 by 350, than the 290 by 550 used
                ' by most of the other palettes.
                psLayers.MinimumSize = New System.Drawing.Size(200, 350)
                myCtrlLayers.Dock = DockStyle.None
                psLayers.Add(txTitleLayers, myCtrlLayers)
                ' The palette needs level 3, but the ToolStripSwitch depends on a second, level-2
                ' check called with True. If that check fails, only the switch is hidden and the
                ' rest of the palette stays usable.
                If Not CheckRegistration(2, True) Then myCtrlLayers.ToolStripSwitch.Visible = False
                ' Start(0) runs only when the control is first built. On reuse, Loading runs
                ' instead.
                myCtrlLayers.Start(0)
            Else
                OpenPaletteShort(psLayers)
                myCtrlLayers.Loading()
            End If
            psLayers.Visible = True
            ' The palette is rolled up right after it is made visible, on both the first-build
            ' path and the reuse path.
            psLayers.RolledUp = True

        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++

    <CommandMethod("MBA_POS_UPDATELABEL")> _
    Public Sub PosUpdate()
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        If CheckRegistration(1, False) = False Then Exit Sub
        Dim frm As New frmPosUpdate
        ' The form is translated before PosUpdate runs, so any UI the form shows uses the current
        ' language.
        TranslateForm(frm)
        frm.PosUpdate()
    End Sub

    <CommandMethod("MBA_MACROUPDATE")> _
    Public Sub Macroupdate()
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '16.01.2004 Command Makroupdate added
        If CheckRegistration(2, False) = False Then Exit Sub
        Dim frm As New frmMacroUpdate
        TranslateForm(frm)
        frm.Show()
    End Sub

    ''' <summary>
    ''' English-named alias. It calls MBA_Stairs, so the licence check and palette reuse of that
    ''' command apply. MACROMANAGER, SCREWDESIGNER, FRAME and GLAZING work the same way.
    ''' </summary>
    <CommandMethod("STAIRS")> _
    Public Sub Stairs()
        MBA_Stairs()
    End Sub


    <CommandMethod("MACROMANAGER")> _
    Public Sub Macromanager()
        MBA_Macromanager()
    End Sub

    <CommandMethod("SCREWDESIGNER")> _
    Public Sub Screwdesigner()
        MBA_Screwdesigner()
    End Sub

    <CommandMethod("FRAME")> _
    Public Sub Frame()
        MBA_Frame()
    End Sub

    <CommandMethod("GLAZING")> _
    Public Sub Glazing()
        MBA_Glaze()
    End Sub

    <CommandMethod("MBA_AN1")> _
    Public Sub MBA_AN2()
        ' Unlike the neighbouring form commands, this one has no CheckRegistration call before the
        ' form is opened.
        Dim frm As New frmAN
        TranslateForm(frm)
        frm.Show()
    End Sub

    <CommandMethod("MBP_FBLE")> _
    Public Sub MBA_FB2()
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        If CheckRegistration(2, False) = False Then Exit Sub
        Dim frm As New frmFB
        TranslateForm(frm)
        frm.Show()
    End Sub

    <CommandMethod("MBA_FU1")> _
    Public Sub MBA_FU1()
        If CheckRegistration(2, False) = False Then Exit Sub
        ' basFu goes through the Object overload of TranslateForm. MBA_FU1, MBA_FU2 and MBA_FU3
        ' differ only in the value passed to Main, which is 1, 0 and 2.
        Dim geo = New basFu
        TranslateForm(geo)
        geo.Main(1)
    End Sub

    <CommandMethod("MBA_FU2")> _
    Public Sub MBA_FU2()
        If CheckRegistration(2, False) = False Then Exit Sub
        Dim geo = New basFu
        TranslateForm(geo)
        geo.Main(0)
    End Sub

    <CommandMethod("MBA_FU3")> _
    Public Sub MBA_FU3()
        If CheckRegistration(2, False) = False Then Exit Sub
        Dim geo = New basFu
        TranslateForm(geo)
        geo.Main(2)
    End Sub

    <CommandMethod("MBA_KO")> _
    Public Sub MBA_KO()
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '31.01.2012 Command added
        If CheckRegistration(2, False) = False Then Exit Sub
        ' MBA_KO and MBP_KU open the same frmKOUpdate form after the same level-2 check.
        Dim frm As New frmKOUpdate
        TranslateForm(frm)
        frm.Show()
    End Sub

    <CommandMethod("MBP_KU")> _
    Public Sub MBP_KU()
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '! Modulname : frmKOUpdate
        If CheckRegistration(2, False) = False Then Exit Sub
        Dim frm As New frmKOUpdate
        TranslateForm(frm)
        frm.Show()
    End Sub

    <CommandMethod("MBP_LO")> _
    Public Sub MBP_LO()
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '! Description: Layoutgenerator
        If CheckRegistration(2, False) = False Then Exit Sub
        Dim frm As New frmLO1
        TranslateForm(frm)
        frm.Main()
    End Sub

#End Region 'ObjName & Position numbering

#Region "ProfileGenerator"

    '+++++++++++++++++++++++++++++++++++++++++++++++
    <CommandMethod("MBA_SBH")> _
    Public Sub MBA_SBH()
        ' MBA_SBH and MBA_SBV both open the shared section palette through Section, which has its
        ' own level-1 check.
        Section()
    End Sub

    <CommandMethod("MBA_SBV")> _
    Public Sub MBA_SBV()
        Section()
    End Sub

    ''' <summary>
    ''' Second deferral timer, bound to StartSheetWithTimer through WithEvents in the same way T1 is
    ''' bound to StartWithTimer.
    ''' </summary>
    Private WithEvents T2 As System.Windows.Forms.Timer

    <CommandMethod("MBA_Sheet3")> _
    Public Sub MBA_SheetProfile()

        ' Any pending sheet timer is stopped and disposed first, so repeated calls lead to a
        ' single MbaProfil.MBA_Sheet2 run.
        If T2 IsNot Nothing Then T2.Stop() : T2.Dispose()
        T2 = New System.Windows.Forms.Timer
        T2.Interval = 200
        T2.Start()
    End Sub

    Private Sub StartSheetWithTimer(ByVal sender As Object, ByVal e As System.EventArgs) Handles T2.Tick
        ' The timer is stopped before the work, so each start of the timer leads to exactly one
        ' call.
        T2.Stop()
        MbaProfil.MBA_Sheet2()
    End Sub


    <CommandMethod("MBA_OBJNAME")> _
    Public Sub MBA_Objname()

        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        If CheckRegistration(2, False) = False Then Exit Sub
        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.ico_blktext16

            If psObjname Is Nothing Then
                myCtrlObjname = New clsObjName
                myCtrlObjname.cev = ce
                TranslateForm(myCtrlObjname)
                psObjname = New PaletteSet(txTitleObjname, "MBA_OBJNAME", New Guid("e8855010-337d-41c0-b0a1-936b851650f8"))
                psObjname.Icon = ico
                psObjname.Text = txTitleObjname
                ' This palette needs a wider minimum size, 360 by 400, than the 300-wide palettes
                ' in this region.
                psObjname.MinimumSize = New System.Drawing.Size(360, 400)
                myCtrlObjname.Dock = DockStyle.None
                psObjname.Add(txTitleObjname, myCtrlObjname)
            Else
                OpenPaletteShort(psObjname)
            End If
            psObjname.Visible = True
        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub

    <CommandMethod("MBA_Stairs")> _
    Public Sub MBA_Stairs()
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        If CheckRegistration(2, False) = False Then Exit Sub
        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.ico_tp16

            If psStairs Is Nothing Then
                myCtrlStair = New clsStair1
                myCtrlStair.cev = ce
                TranslateForm(myCtrlStair)
                psStairs = New PaletteSet(txTitleStairs, "MBA_Stairs", New Guid("0656e4ef-20ab-435f-928d-a23e9ac058e8"))
                psStairs.Icon = ico
                psStairs.Text = txTitleStairs
                psStairs.MinimumSize = New System.Drawing.Size(300, 300)
                myCtrlStair.Dock = DockStyle.None
                psStairs.Add(txTitleStairs, myCtrlStair)
            Else
                OpenPaletteShort(psStairs)
            End If
            psStairs.Visible = True
        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub


    <CommandMethod("MBA_Macromanager"), CommandMethod("TELVOVAN_Macromanager")> _
    Public Sub MBA_Macromanager()
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        If CheckRegistration(2, False) = False Then Exit Sub

        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.ico_macroman16

            If psMacro Is Nothing Then
                myCtrlMacro = New clsMacros
                myCtrlMacro.cev = ce
                TranslateForm(myCtrlMacro)
                psMacro = New PaletteSet(txTitleMacros, "MBA_Macromanager", New Guid("988dd938-c574-44ba-9c24-8d5901f6b0ec"))
                psMacro.Icon = ico
                psMacro.Text = txTitleMacros
                psMacro.MinimumSize = New System.Drawing.Size(300, 300)
                myCtrlMacro.Dock = DockStyle.None
                psMacro.Add(txTitleMacros, myCtrlMacro)
            Else
                OpenPaletteShort(psMacro)
            End If


            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '! Description: Automatisches anwählen der Eingabe- und XML-Senderegion
            Dim Userr1 As Double = Application.GetSystemVariable("USERR1")
            Dim S As String = Application.GetSystemVariable("USERS5")
            ' Exact Double equality is used, so the caller must store the same value, 1.1 or 1.2,
            ' in USERR1 for a branch to match.
            If Userr1 = 1.1 And S <> "" Then
                myCtrlMacro.btnExecute.Visible = False
                myCtrlMacro.txtInput.Visible = True
                myCtrlMacro.txtInput.Text = S
                myCtrlMacro.btnInputSave.Visible = True
                myCtrlMacro.btnInputCancel.Visible = True
            ElseIf Userr1 = 1.2 Then   'xml file
                ' The 1.2 branch only switches the Execute and XML buttons. txtInput and the input
                ' buttons keep whatever visibility they had from the previous call.
                myCtrlMacro.btnExecute.Visible = False
                myCtrlMacro.btnXmlCancel.Visible = True
                myCtrlMacro.btnXmlSend.Visible = True
            Else
                myCtrlMacro.btnExecute.Visible = True
                myCtrlMacro.txtInput.Visible = False
                myCtrlMacro.txtInput.Text = ""
                myCtrlMacro.btnInputSave.Visible = False
                myCtrlMacro.btnInputCancel.Visible = False
                myCtrlMacro.btnXmlCancel.Visible = False
                myCtrlMacro.btnXmlSend.Visible = False
            End If
            psMacro.Visible = True
            ' The window settings are reloaded after the palette is made visible, and AllLoaded is
            ' set only after that reload.
            myCtrlMacro.ReloadWinSettings()

            myCtrlMacro.AllLoaded = True
            ' Both hand-off variables are cleared, so the next plain call opens in normal mode. If
            ' an exception occurs before this point, they are left as they were.
            Application.SetSystemVariable("USERR1", 0.0)
            Application.SetSystemVariable("USERS5", "")

        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub

    <CommandMethod("MBA_Screwdesigner")> _
    Public Sub MBA_Screwdesigner()
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        If CheckRegistration(1, False) = False Then Exit Sub

        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.ico_scrnew16

            If psScrew Is Nothing Then
                myCtrlScrew = New clsScrewdesigner
                myCtrlScrew.cev = ce
                TranslateForm(myCtrlScrew)
                psScrew = New PaletteSet(txTitleScrew, "MBA_Screwdesigner", New Guid("b1602eca-80f2-46a5-8a55-5204d3620c02"))
                psScrew.Icon = ico
                psScrew.Text = txTitleScrew
                psScrew.MinimumSize = New System.Drawing.Size(300, 400)
                myCtrlScrew.Dock = DockStyle.None
                psScrew.Add(txTitleScrew, myCtrlScrew)
            Else
                OpenPaletteShort(psScrew)
            End If
            psScrew.Visible = True
        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub

    <CommandMethod("MBA_Frame"), CommandMethod("TELVOVAN_Frame")> _
    Public Sub MBA_Frame()
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        If CheckRegistration(1, False) = False Then Exit Sub

        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.ico_ansicht16

            If psFrame Is Nothing Then

                myCtrlFrame = New clsFrame
                myCtrlFrame.cev = ce
                TranslateForm(myCtrlFrame)
                psFrame = New PaletteSet(txTitleFrame, "MBA_Frame", New Guid("224b16eb-d62d-4308-99b6-2c1bed738707"))
                psFrame.Icon = ico
                psFrame.Text = txTitleFrame
                psFrame.MinimumSize = New System.Drawing.Size(300, 400)
                myCtrlFrame.Dock = DockStyle.None
                psFrame.Add(txTitleFrame, myCtrlFrame)
            Else
                OpenPaletteShort(psFrame)
            End If


            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '! Description: Bei Execute Montieren wird die Palette aktiviert und
            '               automatisch das XML File angewählt
            Dim Userr1 As Double = Application.GetSystemVariable("USERR1")
            Dim S As String = Application.GetSystemVariable("USERS5")
            ' Uses the same USERR1 value of 1.2 and the same USERS5 hand-off as the macro manager.
            ' Whichever of the two commands runs first clears the variables, so the other then
            ' sees no hand-off.
            If Userr1 = 1.2 And S <> "" Then
                myCtrlFrame.txtXmlFile.Text = S
            End If
            psFrame.Visible = True
            Application.SetSystemVariable("USERR1", 0.0)
            Application.SetSystemVariable("USERS5", "")

        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub

    <CommandMethod("MBA_Glaze")> _
    Public Sub MBA_Glaze()
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        If CheckRegistration(2, False) = False Then Exit Sub

        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.ico_gl16

            If psGlaze Is Nothing Then
                myCtrlGlaze = New clsGlazing
                myCtrlGlaze.cev = ce
                TranslateForm(myCtrlGlaze)
                psGlaze = New PaletteSet(txTitleGlaze, "MBA_Glaze", New Guid("05e8c0ca-ff78-44b0-8877-c77a10bad3d4"))
                psGlaze.Icon = ico
                psGlaze.Text = txTitleGlaze
                psGlaze.MinimumSize = New System.Drawing.Size(300, 400)
                myCtrlGlaze.Dock = DockStyle.None
                psGlaze.Add(txTitleGlaze, myCtrlGlaze)
            Else
                OpenPaletteShort(psGlaze)
            End If
            psGlaze.Visible = True
        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub

    <CommandMethod("MBA_Profile")> _
        Public Sub MBA_Profile()
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Dim doc As Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If CheckRegistration(2, False) = False Then Exit Sub

        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.ico_profil16

            If psProfile Is Nothing Then
                myCtrlProfile = New clsProfileDesigner
                myCtrlProfile.cev = ce
                TranslateForm(myCtrlProfile)
                psProfile = New PaletteSet(txTitleProfile, "MBA_Profile", New Guid("e7414b85-bef0-4fcf-be7b-0149a3c55d12"))
                psProfile.Icon = ico
                psProfile.Text = txTitleProfile
                psProfile.MinimumSize = New System.Drawing.Size(350, 600)
                myCtrlProfile.Dock = DockStyle.None
                psProfile.Add(txTitleProfile, myCtrlProfile)

            Else
                OpenPaletteShort(psProfile)
            End If
            psProfile.Visible = True

            ' A USERI5 above 0 selects sheet mode. That mode disables Button4 and Button2 and
            ' shows tab 1. Button3 keeps its previous state there, while frame mode enables all
            ' three buttons and shows tab 0.
            Dim Flat As Integer = Application.GetSystemVariable("USERI5")
            If Flat > 0 Then
                'Yes, that means Sheet sides, thats 3a or 3b
                myCtrlProfile.Button4.Enabled = False
                myCtrlProfile.Button2.Enabled = False
                myCtrlProfile.TabControl1.SelectedIndex = 1
            Else
                'No, thats frames...
                myCtrlProfile.Button4.Enabled = True
                myCtrlProfile.Button3.Enabled = True
                myCtrlProfile.Button2.Enabled = True
                myCtrlProfile.TabControl1.SelectedIndex = 0
            End If
            ' The tree-view panel is collapsed on every call, in both modes.
            myCtrlProfile.SplitContainerTreeView.Panel1Collapsed = True
            'Profile designer should read the subcategoryID
            ' and select the profile which is described there 

            Dim SubCatID As Integer = Application.GetSystemVariable("USERI2")
            If SubCatID > 0 Then myCtrlProfile.lblSubCategoryID.Text = SubCatID.ToString()

            Dim S3 As String = Application.GetSystemVariable("USERS2")
            ' A non-empty USERS2 names a drawing without its extension, so "P100" becomes
            ' "P100.dwg" for JumpToDWG. When USERI5 is exactly 2, AutoEx is set before the jump.
            If S3 <> "" Then
                If Flat = 2 Then myCtrlProfile.AutoEx = True
                myCtrlProfile.JumpToDWG(S3 & ".dwg")
            End If

            ' Only USERS2 is cleared here. USERI5 and USERI2 keep their values for later commands.
            Application.SetSystemVariable("USERS2", "")

        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub
    '+++++++++++++++++++++++++++++++++++++++++++++++++++

    <CommandMethod("MBA_Pailings")> _
    Public Sub MBA_Pailings()
        If CheckRegistration(2, False) = False Then Exit Sub
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Dim doc As Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument

        Try
            ' Forces sheet mode in MBA_Profile, which checks the licence again. USERI5 is set back
            ' to 0 afterwards, so a later MBA_Profile call opens in frame mode. Exceptions are
            ' swallowed.
            Application.SetSystemVariable("USERI5", 1)
            MBA_Profile()
            Application.SetSystemVariable("USERI5", 0)
        Catch ex As Exception
        End Try


    End Sub


    <CommandMethod("MBA_FastDraw")> _
    Public Sub MBA_FastDraw()
        If CheckRegistration(2, False) = False Then Exit Sub
        Try
            FastDraw = True
            ' A fresh designer control is created and translated for this one call and is not
            ' added to any palette. The FastDraw flag stays True until FastDraw returns or throws.
            Dim SC As New clsProfileDesigner
            TranslateForm(SC)
            SC.FastDraw()
            FastDraw = False
        Catch ex As Exception
            FastDraw = False
            ' Errors are shown in a message box built from Err.Description rather than written to
            ' the command line.
            MsgBox("MBA_FastDraw: " & Err.Description)
        End Try
    End Sub

    <CommandMethod("MBA_Profile2")> _
    Public Sub MBA_Profile2()

        If CheckRegistration(2, False) = False Then Exit Sub

        Try
            With ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
                ' Reads two answers in a fixed order, first the category and then the subcategory.
                ' vbCr is used as the prompt text for both.
                Dim pr As PromptResult = .Editor.GetString(vbCr)
                Dim pr2 As PromptResult = .Editor.GetString(vbCr)
                Dim cat As String = pr.StringResult
                ' Convert.ToInt16 accepts only whole numbers from -32768 to 32767, so "12" becomes
                ' 12. Any other text throws, and the swallowed exception ends the command without
                ' calling Profile2.
                Dim subcat As Integer = Convert.ToInt16(pr2.StringResult)
                Dim SC As New clsProfileDesigner
                TranslateForm(SC)
                SC.Profile2(cat, subcat)
            End With
        Catch ex As Exception
        End Try
    End Sub

    <CommandMethod("MBA_FastText")> _
    Public Sub MBA_FastText()

        Try
            ' The licence check sits inside the Try block here, so an exception it raises is
            ' reported in the same message box as a FastText error.
            If CheckRegistration(2, False) = False Then Exit Sub
            Dim SD As New clsObjName
            SD.FastText()
        Catch ex As Exception
            MsgBox("MBA_FastText: " & Err.Description)
        End Try
    End Sub

    <CommandMethod("MBA_FastLeader")> _
    Public Sub MBA_FastLeader()
        Try
            If CheckRegistration(2, False) = False Then Exit Sub
            Dim SD As New clsObjName
            ' A new clsObjName instance is created for each call, so no state carries over between
            ' FastLeader runs. MBA_FastText and MBA_FastPos follow the same pattern.
            SD.FastLeader()
        Catch ex As Exception
            MsgBox("MBA_FastLeader: " & Err.Description)
        End Try
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++

    <CommandMethod("MBA_FastPos")> _
    Public Sub MBA_FastPos()

        Try
            If CheckRegistration(2, False) = False Then Exit Sub
            Dim SD As New clsObjName
            SD.FastPos()
        Catch ex As Exception
            MsgBox("MBA_FastLeader: " & Err.Description)
        End Try
    End Sub


    <CommandMethod("MBA_Girth")> _
    Public Sub MBA_Girth()
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Dim doc As Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If CheckRegistration(2, False) = False Then Exit Sub

        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.ico_sheetflat16

            If psGirth Is Nothing Then
                myCtrlGirth = New clsGirth
                myCtrlGirth.cev = ce
                TranslateForm(myCtrlGirth)
                psGirth = New PaletteSet(txTitleGirth, "MBA_Girth", New Guid("1c045108-0301-42ab-a575-2b963566134d"))
                psGirth.Icon = ico
                psGirth.Text = txTitleGirth
                ' Girth and GlassRailing share the larger minimum size of 350 by 600 used by the
                ' profile designer.
                psGirth.MinimumSize = New System.Drawing.Size(350, 600)
                myCtrlGirth.Dock = DockStyle.None
                psGirth.Add(txTitleGirth, myCtrlGirth)
            Else
                OpenPaletteShort(psGirth)
            End If
            psGirth.Visible = True
        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub

    <CommandMethod("MBA_GlassRailing")> _
    Public Sub MBA_GlassRailing()

        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Dim doc As Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If CheckRegistration(1, False) = False Then Exit Sub

        Try
            Dim ico As System.Drawing.Icon
            ico = My.Resources.ico_glassrailing16

            If psGlassRailing Is Nothing Then

                myCtrlGlassRailing = New clsGlassRailing
                myCtrlGlassRailing.cev = ce
                TranslateForm(myCtrlGlassRailing)
                ' The palette name and tab name come from the control's txModulName, read after
                ' TranslateForm, like txTitle in VarManager.
                psGlassRailing = New PaletteSet(myCtrlGlassRailing.txModulName, "MBA_GlassRailing", New Guid("28C6841D-7B97-4D55-958E-0A0E13B784FD"))
                psGlassRailing.Icon = ico
                psGlassRailing.Text = myCtrlGlassRailing.txModulName
                psGlassRailing.MinimumSize = New System.Drawing.Size(350, 600)
                myCtrlGlassRailing.Dock = DockStyle.None
                psGlassRailing.Add(myCtrlGlassRailing.txModulName, myCtrlGlassRailing)
            Else
                OpenPaletteShort(psGlassRailing)
            End If
            psGlassRailing.Visible = True
        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub

    <CommandMethod("MBA_GirthTable")> _
    Public Sub MBA_GirthTable()
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor

        Try
            ' The girth table is a modal dialog with no licence check. Errors are reported on the
            ' command line.
            Dim frm As New frmGirthTable
            TranslateForm(frm)
            frm.ShowDialog()
        Catch ex As Exception
            ed.WriteMessage("Error in Palette command: " & ex.Message)
        End Try
    End Sub


    <LispFunction("MBA_PAttrib")> _
    Public Sub MBA_PAttrib(ByVal args As ResultBuffer)

    End Sub

    <CommandMethod("MBA_Projects")> _
    Public Sub MBA_Projects()
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Projekt auslesen und Fliessbandfenster starten
        Dim AppPath As String
        AppPath = Common.GetPrjAppPath()
        ' No separator is added, so GetPrjAppPath must return a path ending in a backslash. If the
        ' file does not exist, the command says so on the command line.
        Dim AppName As String = AppPath & "CALDATEC Projects.exe"
        If System.IO.File.Exists(AppName) Then
            ' The path is wrapped in quotes because the file name contains a space. Without the
            ' quotes, Shell would split the command at that space.
            Shell(Chr(34) & AppName & Chr(34), vbNormalFocus)
        Else
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & AppName & ": nicht gefunden")
        End If
    End Sub

#End Region 'ProfileGenerator

End Class

