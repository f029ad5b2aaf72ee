' Registers the add-in's CAD commands and Lisp functions and routes each one to a module routine,
' a form or a dockable palette. Most palette commands follow one pattern. They check the licence
' level with CheckRegistration, build the control and its PaletteSet on first use and keep both in
' the ps… and myCtrl… variables, reopen the kept palette through OpenPaletteShort on later calls,
' and then make it visible. Forms and controls pass through TranslateForm before they are shown,
' and it loads the language number and XML path from basInit when needed. Some commands take input
' from other commands through the USERR1, USERS2, USERS5, USERI2 and USERI5 system variables, and
' several of these are reset after use. Two entry points move their work into a Windows Forms
' timer tick so that it runs after the entry point has returned.
Imports GrxCAD.EditorInput
Imports GrxCAD.Runtime
Imports GrxCAD.Interop
Imports GrxCAD.GraphicsInterface
Imports GrxCAD.Geometry
Imports GrxCAD.DatabaseServices
Imports GrxCAD.ApplicationServices
Imports GrxCAD.Windows
Imports ANT_Trans
Imports System.Globalization
Imports System.Threading

Namespace CalneRex


    Public Class TELVOVANCommands
        ''' <summary>
        ''' Default captions. Each palette uses one as its title, its display text and the name of
        ''' its only tab. Translate passes this instance to transLang before any palette is built,
        ''' so these values are available to that step.
        ''' </summary>
        Dim txTitleStairs As String = "ANTLOG - Treppenstufen"
        Dim txTitleMacros As String = "ANTLOG - Makromanager"
        Dim txTitleScrew As String = "ANTLOG - Schraubendesigner"
        Dim txTitleFrame As String = "ANTLOG - Rahmendesigner"
        Dim txTitleGlaze As String = "ANTLOG - Verglasung"
        Dim txTitleProfile As String = "ANTLOG - Profildesigner"
        Dim txTitleObjname As String = "ANTLOG - Beschriften"
        Dim txTitleGirth As String = "ANTLOG - Abwicklung"
        Dim txTitleAutoViewport As String = "ANTLOG - Auto-Mansfen"
        Dim txTitleLayouts As String = "ANTLOG - Layoutmanager"
        Dim txTitleSection As String = "ANTLOG - Schnittgenerierung"
        Dim txTitleObjectExplorer As String = "ANTLOG - Objektexplorer"
        Dim txTitleLayers As String = "ANTLOG - Layersteuerung"
        Dim txTitlePowertools As String = "ANTLOG - Powertools"
        ''' <summary>
        ''' Language number handed to transLang.Init. Translate overwrites it with basInit.Lang.
        ''' </summary>
        Public Lang As Integer = 4
        ''' <summary>
        ''' Path of the translation XML. While it is empty, TranslateForm calls Translate first to
        ''' load it from basInit.
        ''' </summary>
        Public xmlpath As String = ""
        Dim RegChecked As Boolean = False
        ''' <summary>
        ''' True only while TELVOVAN_FastDraw runs. It is reset on both the success path and the
        ''' error path.
        ''' </summary>
        Dim FastDraw As Boolean = False
        ''' <summary>
        ''' T1 and T2 are declared WithEvents, so assigning a new Timer wires it to the matching
        ''' Handles method: T1 to StartWithTimer, T2 to StartSheetWithTimer.
        ''' </summary>
        WithEvents T1 As System.Windows.Forms.Timer
        WithEvents T2 As System.Windows.Forms.Timer

        ''' <summary>
        ''' Holds the values of the last TELVOVAN_PROFIL3c call until the timer tick uses them.
        ''' </summary>
        Dim Args As ArrayList
        <CommandMethod("TELVOVAN_Pfrieze")> _
        Public Sub mbapfrieze()
            ' Hands the work to basCADComDotNET.PFrieze with no arguments. The counterpart below
            ' calls PThaw.
            basCADComDotNET.PFrieze()
        End Sub
        <CommandMethod("TELVOVAN_Punfrieze")> _
        Public Sub mbapthaw()
            basCADComDotNET.PThaw()
        End Sub


        <CommandMethod("TELVOVAN_CallCmdFiles", CommandFlags.Session)> _
        Public Sub CallCmd()
            ' Registered with CommandFlags.Session, so it runs in the application context rather
            ' than in a single document.
            Call Common.CallCmdFiles()
        End Sub

        <CommandMethod("TELVOVAN_SB")> _
        Public Sub StretchB()


            ' All selection and editing happens inside basCADComDotNET.StretchBlock. This command
            ' is only its entry point.
            basCADComDotNET.StretchBlock()
        End Sub


        <CommandMethod("TELVOVAN_CR")> _
        Public Sub CopyRotate()
            basCADComDotNET.BlockMoveAndRotate()

        End Sub

        ''' <summary>
        ''' Makes an auto-hiding palette show itself briefly when its command is run again. Nothing
        ''' happens unless AutoRollUp is on. The palette keeps focus, is rolled up, is widened by
        ''' 200 pixels, and after 300 ms loses focus again and gets back its stored size. Example:
        ''' width 290 becomes 490 for the pause, then returns to 290. Any exception is swallowed, so
        ''' a failure here never stops the caller from setting Visible.
        ''' </summary>
        Private Sub OpenPaletteShort(ByVal Ps As PaletteSet)
            Try
                If Ps.AutoRollUp Then
                    ' Size is a structure, so sz keeps the original width and height for the
                    ' restore at the end.
                    Dim sz As Size = Ps.Size
                    Dim spez_w As Integer = sz.Width
                    ' AutoRollUp is turned off and on again around the KeepFocus change. The
                    ' palette ends in auto-hide mode as before, but with focus held.
                    Ps.AutoRollUp = False
                    Ps.KeepFocus = True
                    Ps.AutoRollUp = True
                    Ps.RolledUp = True
                    Dim sza As Size = Ps.Size
                    sza.Width = spez_w + 200
                    Ps.Size = sza
                    ' Blocks the UI thread for 300 ms while the palette is widened.
                    System.Threading.Thread.Sleep(300)
                    Ps.KeepFocus = False
                    Ps.Size = sz

                End If
            Catch ex As Exception

            End Try

        End Sub

        <CommandMethod("TELVOVAN_Ptype")> _
        Public Sub Mptype()

            ' Acts only when xCAD is "acad". Under any other value the command does nothing.
            If xCAD = "acad" Then
                Dim thisdocument As Document = Application.DocumentManager.MdiActiveDocument
                If thisdocument Is Nothing Then
                    Exit Sub
                End If

                Dim vers As String
                vers = Application.GetSystemVariable("ACADVER")
                ' ACADVER is compared as text with "19.1". Newer versions receive _ptype and older
                ' ones _ddptype. The trailing space in the string ends the command input.
                If vers > "19.1" Then
                    thisdocument.SendStringToExecute("_ptype ", True, False, False)
                Else
                    thisdocument.SendStringToExecute("_ddptype ", True, False, False)
                End If
            End If
        End Sub
        <CommandMethod("TELVOVAN_LoadPowertoolsCui")> _
        Public Sub PwtCui()

        End Sub

        <CommandMethod("TELVOVAN_Language")> _
        Public Sub Language()
            Dim myLang As New transLang
            ' transLang.Start receives this instance. The language choice happens inside
            ' transLang.
            myLang.Start(Me)
            myLang.Dispose()
        End Sub
        <CommandMethod("TELVOVAN_Translate")> _
        Public Sub Translate()

            Dim myLang As New transLang

            ' Copies the language and XML path from basInit into this instance. Later
            ' TranslateForm calls then find xmlpath filled in and skip this step.
            Lang = basInit.Lang
            xmlpath = basInit.xmlpath
            myLang.Init(Lang, Me, xmlpath)
            myLang.Dispose()
        End Sub


        ''' <summary>
        ''' Translates a form or control. The overload taking Control is chosen for Windows Forms
        ''' controls, and the Object overload covers classes such as basFu. If xmlpath is still
        ''' empty after Translate, the control is left untranslated rather than raising an error.
        ''' </summary>
        Private Sub TranslateForm(ByVal C As Windows.Forms.Control)

            Dim myLang As New transLang

            If xmlpath = "" Then
                Translate()
            End If
            If xmlpath <> "" Then
                myLang.Init(Lang, C, xmlpath)
            End If
            myLang.Dispose()

        End Sub
        ''' <summary>
        ''' Same flow as the Control overload, for targets typed as Object.
        ''' </summary>
        Private Sub TranslateForm(ByVal C As Object)

            Dim myLang As New transLang

            If xmlpath = "" Then
                Translate()
            End If
            If xmlpath <> "" Then
                myLang.Init(Lang, C, xmlpath)
            End If
            myLang.Dispose()

        End Sub

        <CommandMethod("ANTLOG-TELVOVAN")>
        Public Sub ANTLOGMBA()

        End Sub

        <CommandMethod("TELVOVAN_CONVERTUNIT")> _
        Public Sub ConvertUnit()
            ' Shown modally, so the command returns only after the dialog is closed.
            Dim myConvertUnit As New frmConvertUnit()

            myConvertUnit.ShowDialog()

        End Sub

        <CommandMethod("TELVOVAN_LAYOUTMANAGER")> _
        Public Sub Layoutmanager()

            ' Same palette as TELVOVAN_LAYOUTS, including its licence check.
            Layouts()
        End Sub
        <CommandMethod("TELVOVAN_MLEADEROFF")> _
        Public Sub MLeaderOff()
            ' The same basCADComDotNET routine serves both commands. The flag passed in chooses
            ' off (False) or on (True).
            basCADComDotNET.MLeaderOnOff(False)
        End Sub
        <CommandMethod("TELVOVAN_MLEADERON")> _
        Public Sub MLeaderOn()
            basCADComDotNET.MLeaderOnOff(True)
        End Sub
        ''' <summary>
        ''' Lisp entry point. It collects every value of the argument list into Args. When there are
        ''' more than 18 values, it defers TelvovanProfil.TelvovanProfil3 to a 200 ms timer tick, so
        ''' the Lisp call returns before the work starts. With 18 or fewer values, nothing is drawn.
        ''' </summary>
        <LispFunction("TELVOVAN_PROFIL3c")> _
        Public Sub TELVOVAN_Profil3(ByVal Arg As ResultBuffer)


            Dim tv As TypedValue
            Dim e As IEnumerator
            e = Arg.GetEnumerator()
            ' Args is replaced on every call. The pending tick reads whatever Args holds when it
            ' fires.
            Args = New ArrayList

            Dim strArgs As String = ""
            While e.MoveNext()
                Dim val As TypedValue
                ' A Nothing entry falls back to tv, which was never assigned, so the default
                ' TypedValue's Value is added at that position. The positions of later values stay
                ' the same.
                If e.Current Is Nothing Then
                    val = CType(tv, TypedValue)
                Else
                    val = CType(e.Current, TypedValue)
                End If
                Dim tvl As TypedValue = val
                Args.Add(tvl.Value)
            End While

            If Args.Count > 18 Then
                ' Stops and disposes any timer still pending from an earlier call. Only one tick
                ' then runs, using the newest Args. Example: two calls with 19 values each within
                ' 200 ms lead to a single TelvovanProfil3 run.
                If T1 IsNot Nothing Then T1.Stop() : T1.Dispose()
                T1 = New System.Windows.Forms.Timer()
                T1.Interval = 200
                T1.Start()
            End If

        End Sub
        ''' <summary>
        ''' Stops T1 before the work starts, so the tick fires only once per Start even if
        ''' TelvovanProfil3 takes longer than the interval.
        ''' </summary>
        Private Sub StartWithTimer(ByVal sender As Object, ByVal e As System.EventArgs) Handles T1.Tick
            T1.Stop()
            TelvovanProfil.TelvovanProfil3(Args)

        End Sub

        ''' <summary>
        ''' Lisp entry point that keeps only the first value of the argument list. Any further
        ''' values are counted and then dropped.
        ''' </summary>
        <LispFunction("TELVOVAN_PROFIL4")> _
        Public Sub TELVOVAN_Profil4(ByVal Arg As ResultBuffer)
            Dim tv As TypedValue
            Dim e As IEnumerator
            e = Arg.GetEnumerator()

            Dim strArgs As String
            Dim intCount As Integer = 0
            strArgs = ""
            While e.MoveNext()
                Dim val As TypedValue
                If e.Current Is Nothing Then
                    val = CType(tv, TypedValue)
                Else
                    val = CType(e.Current, TypedValue)
                End If
                Dim tvl As TypedValue = val

                If intCount = 0 Then
                    strArgs = CType(tvl.Value, String)
                End If
                intCount += 1
            End While

            ' Lisp callers write "$" for a space and "~" for a semicolon. Example: "A$B~C" arrives
            ' at TelvovanProfil4 as "A B;C".
            strArgs = Replace(strArgs, "$", " ")
            strArgs = Replace(strArgs, "~", ";")
            TelvovanProfil.TelvovanProfil4(strArgs)
        End Sub
        ''' <summary>
        ''' Command-line version of TELVOVAN_SetMatZ. The text is read with a prompt, decoded with
        ''' the same "$" and "~" rules, and passed to switch_lay. The prompt status is not checked,
        ''' so a cancelled prompt passes on whatever StringResult holds.
        ''' </summary>
        <CommandMethod("TELVOVAN_SetMatC")> _
        Public Sub TELVOVAN_SetMat()
            Dim ed As Editor
            Dim strArgs As String
            ed = Application.DocumentManager.MdiActiveDocument.Editor()
            Dim pres As PromptResult

            pres = ed.GetString("Enter parameter: ")
            strArgs = pres.StringResult
            strArgs = Replace(strArgs, "$", " ")
            strArgs = Replace(strArgs, "~", ";")
            switch_lay(strArgs)
        End Sub
        <LispFunction("TELVOVAN_SetMatZ")> _
        Public Sub TELVOVAN_SetMatZ(ByVal Arg As ResultBuffer)
            Dim tv As TypedValue
            Dim e As IEnumerator
            e = Arg.GetEnumerator()

            Dim strArgs As String
            Dim intCount As Integer = 0
            strArgs = ""
            While e.MoveNext()
                Dim val As TypedValue
                If e.Current Is Nothing Then
                    val = CType(tv, TypedValue)
                Else
                    val = CType(e.Current, TypedValue)
                End If
                Dim tvl As TypedValue = val

                ' As in TELVOVAN_PROFIL4, only the first value counts.
                If intCount = 0 Then
                    strArgs = CType(tvl.Value, String)
                End If
                intCount += 1
            End While

            ' Example: "Layer$1~X" reaches switch_lay as "Layer 1;X".
            strArgs = Replace(strArgs, "$", " ")
            strArgs = Replace(strArgs, "~", ";")
            switch_lay(strArgs)
        End Sub

        <CommandMethod("b_lay")> _
        Public Sub blay()


            ' The commands from here down to w_lay each run the routine of the same name with no
            ' extra checks. The method names differ from the routine names to avoid a clash.
            b_lay()

        End Sub

        <CommandMethod("ml_lay")> _
        Public Sub nllay()


            ml_lay()

        End Sub
        <CommandMethod("x_lay")> _
        Public Sub xlay()

            x_lay()

        End Sub
        <CommandMethod("k_lay")> _
        Public Sub klay()

            k_lay()

        End Sub
        <CommandMethod("p_lay")> _
        Public Sub play()

            p_lay()

        End Sub
        <CommandMethod("m_lay")> _
        Public Sub mlay()

            m_lay()

        End Sub
        <CommandMethod("w_lay")> _
        Public Sub wlay()

            w_lay()

        End Sub
        <CommandMethod("TELVOVAN_PSDIM")> _
        Public Sub telvovan_psdim()
            ' The registration level passed to CheckRegistration is 3 here, as in most palette
            ' commands. Others below pass 1 or 2.
            If CheckRegistration(3) = False Then
                Exit Sub
            End If
            PsDim()

        End Sub

        ''' <summary>
        ''' Reads a scale factor as text and calls psdimmake only when the text is numeric. Any
        ''' other input ends the command silently.
        ''' </summary>
        <CommandMethod("TELVOVAN_PSDIMMAKE")> _
        Public Sub telvovan_psdimmake()
            Dim txt As String
            If CheckRegistration(3) = False Then
                Exit Sub
            End If
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()
            Dim pres As PromptResult
            Dim strArgs As String
            Dim scale As Double
            pres = ed.GetString("Enter scalefactor: ")
            strArgs = pres.StringResult
            ' The point is replaced with the decimal separator of the current culture, so "2.5"
            ' parses as 2.5 under a culture that uses a comma. Under a point culture the text is
            ' left as it is.
            txt = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            strArgs = Replace(strArgs, ".", txt)
            If IsNumeric(strArgs) Then
                scale = Convert.ToDouble(strArgs)
                psdimmake(scale)
            End If
        End Sub
        <CommandMethod("TELVOVAN_VPMAKE")> _
        Public Sub telvovan_vpmake()
            Dim ed As Editor
            Dim mytcmd, myOr As String
            ed = Application.DocumentManager.MdiActiveDocument.Editor()
            Dim imp As Integer
            Dim cvp As Integer
            ' The Editor is fetched before the licence check, so an active document must exist
            ' even when the check fails.
            If CheckRegistration(3) = False Then
                Exit Sub
            End If

            Try
                mytcmd = "_-vports"
                ' TILEMODE 0 means a layout tab is current. In a layout, CVPORT above 1 means a
                ' floating viewport is active, so the command first returns to paper space with
                ' _pspace. Chr(13) acts as Enter.
                imp = Application.GetSystemVariable("TILEMODE")
                cvp = Application.GetSystemVariable("CVPORT")

                If imp = 0 And cvp > 1 Then
                    myOr = "_pspace"
                    SendCommand(myOr & Chr(13))
                End If

                ' On the Model tab (TILEMODE 1) nothing is sent. In a layout, m_lay runs before
                ' _-vports so that the new viewports are created after it.
                If imp = 0 Then
                    m_lay()
                    SendCommand(mytcmd & Chr(13))
                End If

            Catch ex As Exception
                ed.WriteMessage("Error TELVOVAN_VPMAK: " & ex.Message)
            End Try
        End Sub
        <CommandMethod("Antlog-Powertools")> _
        Public Sub AntPowertools()
            ' Alias that shares the Powertools palette and its licence check.
            Powertools()
        End Sub

        <CommandMethod("TELVOVAN_Powertools")> _
        Public Sub Powertools()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()
            If CheckRegistration(3) = False Then
                Exit Sub
            End If

            Try
                ' First call: builds the control, sets cev, translates it, then creates the
                ' PaletteSet with a fixed Guid and adds the control as its only tab. The same
                ' build order is used by the palette commands below.
                Dim myIcon As System.Drawing.Icon = My.Resources.PTicon16
                If psPowertools Is Nothing Then
                    myCtrlPowertools = New clsPowertools()
                    myCtrlPowertools.cev = ce
                    Call TranslateForm(myCtrlPowertools)
                    psPowertools = New PaletteSet(txTitlePowertools, "TELVOVAN_POWERTOOLS", New Guid("8F47E3A6-FCFE-4E86-90C8-F0F47748D68E"))
                    psPowertools.Icon = myIcon
                    psPowertools.Text = txTitlePowertools
                    psPowertools.MinimumSize = New System.Drawing.Size(290, 550)
                    myCtrlPowertools.Dock = DockStyle.None
                    psPowertools.Add(txTitlePowertools, myCtrlPowertools)
                Else
                    ' Later calls only bring back the existing palette. The control is not rebuilt
                    ' or translated again.
                    OpenPaletteShort(psPowertools)
                End If
                psPowertools.Visible = True
            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try
        End Sub

        <CommandMethod("TELVOVAN_VARMAN")> _
        Public Sub VarManager()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()
            If CheckRegistration(3) = False Then
                Exit Sub
            End If

            Try
                Dim myIcon As System.Drawing.Icon = My.Resources.RegistryValueforStringType_5840
                ' The title comes from the control's own txTitle, read after TranslateForm,
                ' instead of a field of this class.
                If psVariables Is Nothing Then
                    myCtrlVariables = New clsVariables()
                    myCtrlVariables.cev = ce
                    Call TranslateForm(myCtrlVariables)
                    psVariables = New PaletteSet(myCtrlVariables.txTitle, "TELVOVAN_VARMAN", New Guid("ABFBB324-FA0E-4865-8D57-386DECF2897F"))
                    psVariables.Icon = myIcon
                    psVariables.Text = myCtrlVariables.txTitle
                    psVariables.MinimumSize = New System.Drawing.Size(290, 550)
                    myCtrlVariables.Dock = DockStyle.None
                    psVariables.Add(myCtrlVariables.txTitle, myCtrlVariables)
                Else
                    OpenPaletteShort(psVariables)
                End If
                psVariables.Visible = True
            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try
        End Sub

        <CommandMethod("TELVOVAN_SECTION")> _
        Public Sub Section()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()
            ' The section palette is guarded by registration level 1.
            If CheckRegistration(1) = False Then
                Exit Sub
            End If

            Try
                Dim myIcon As System.Drawing.Icon = My.Resources.ico_sbh16
                If psSection Is Nothing Then
                    myCtrlSection = New clsSection()
                    myCtrlSection.cev = ce
                    TranslateForm(myCtrlSection)
                    psSection = New PaletteSet(txTitleSection, "TELVOVAN_SECTION", New Guid("02670f65-90b0-4fe5-a9f7-af1d67bd8b01"))
                    psSection.Icon = myIcon
                    psSection.Text = txTitleSection
                    psSection.MinimumSize = New System.Drawing.Size(290, 550)
                    myCtrlSection.Dock = DockStyle.None
                    psSection.Add(txTitleSection, myCtrlSection)
                Else
                    OpenPaletteShort(psSection)
                End If
                psSection.Visible = True
            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try
        End Sub


        <CommandMethod("TELVOVAN_LAYOUTS")> _
        Public Sub Layouts()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()
            If CheckRegistration(3) = False Then
                Exit Sub
            End If

            Try
                Dim myIcon As System.Drawing.Icon = My.Resources.ico_lou0116
                If psLayout Is Nothing Then
                    myCtrlLayout = New clsLayouts()
                    myCtrlLayout.cev = ce
                    TranslateForm(myCtrlLayout)
                    psLayout = New PaletteSet(txTitleLayouts, "TELVOVAN_LAYOUTS", New Guid("6b9869c4-5ded-494f-9b40-c8b38336cf34"))
                    psLayout.Icon = myIcon
                    psLayout.Text = txTitleLayouts
                    psLayout.MinimumSize = New System.Drawing.Size(290, 550)
                    myCtrlLayout.Dock = DockStyle.None
                    psLayout.Add(txTitleLayouts, myCtrlLayout)
                Else
                    ' The layout list is refreshed before the palette is shown again, so layouts
                    ' added since the last open appear.
                    myCtrlLayout.Reload()
                    OpenPaletteShort(psLayout)
                End If
                psLayout.Visible = True
            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Builds or reopens the automatic viewport palette. On reopening, the combo box is
        ''' refilled after the palette has been shown.
        ''' </summary>
        <CommandMethod("MBP_MVIEW")> _
        Public Sub AutoViewport()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()

            If CheckRegistration(3) = False Then
                Exit Sub
            End If

            Try
                Dim myIcon As System.Drawing.Icon = My.Resources.ico_automansfen16
                If psAvp Is Nothing Then
                    myCtrlAvp = New clsAutoViewport
                    myCtrlAvp.cev = ce
                    TranslateForm(myCtrlAvp)
                    psAvp = New PaletteSet(txTitleAutoViewport, "MBP_MVIEW", New Guid("6d425354-36b2-4cf3-abb8-c32dd7929250"))
                    psAvp.Icon = myIcon
                    psAvp.Text = txTitleAutoViewport
                    psAvp.MinimumSize = New System.Drawing.Size(290, 550)
                    myCtrlAvp.Dock = DockStyle.None
                    psAvp.Add(txTitleAutoViewport, myCtrlAvp)
                Else

                    OpenPaletteShort(psAvp)

                    myCtrlAvp.ReloadCombo()
                End If
                psAvp.Visible = True
            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try
        End Sub
        <CommandMethod("TELVOVAN_OBJEXPLORER")> _
        Public Sub ObjectExplorer()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()

            If CheckRegistration(3) = False Then
                Exit Sub
            End If

            Try
                ' PaletteLoading is True only while the explorer is being built or reloaded. The
                ' Finally block resets it even when an error is written.
                PaletteLoading = True
                Dim myIcon As System.Drawing.Icon = My.Resources.ico_obex16
                If psObjExp Is Nothing Then
                    myCtrlObjExp = New clsObjectExplorer
                    myCtrlObjExp.cev = ce
                    TranslateForm(myCtrlObjExp)
                    psObjExp = New PaletteSet(txTitleObjectExplorer, "TELVOVAN_OBJEXPLORER", New Guid("0F90FBE3-AE00-471F-855C-68F8F69906DE"))
                    psObjExp.Icon = myIcon
                    psObjExp.Text = txTitleObjectExplorer
                    psObjExp.MinimumSize = New System.Drawing.Size(290, 550)
                    myCtrlObjExp.Dock = DockStyle.None
                    psObjExp.Add(txTitleObjectExplorer, myCtrlObjExp)
                Else
                    ' The explorer content is reloaded before the palette reappears.
                    myCtrlObjExp.Reload()
                    OpenPaletteShort(psObjExp)
                End If
                psObjExp.Visible = True
            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            Finally
                PaletteLoading = False

            End Try
        End Sub
        ''' <summary>
        ''' Reads an entity key from the command line with an empty prompt and highlights it. A
        ''' cancelled or empty answer leaves ent empty and ends the command.
        ''' </summary>
        <CommandMethod("TELVOVAN_POS_SHOWLABEL")>
        Public Sub PosShowLabel()
            Dim ent As String = ""
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim oPrec As PromptResult

            Try
                oPrec = ed.GetString("")
                If oPrec.Status = PromptStatus.OK Then ent = CStr(oPrec.StringResult)
                If ent = "" Then Exit Sub
                Call HighlightEntity(ent)
            Catch ex As System.Exception
                ed.WriteMessage("Error in command TELVOVAN_POS_SHOWLABEL: " & ex.Message)
            End Try
        End Sub
        <CommandMethod("TELVOVAN_LAYERS")> _
        Public Sub TELVOVANLayers()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()

            If CheckRegistration(3) = False Then
                Exit Sub
            End If

            Try
                Dim myIcon As System.Drawing.Icon = My.Resources.ico_lay16
                If psLayers Is Nothing Then
                    myCtrlLayers = New clsLayers
                    myCtrlLayers.cev = ce

                    ' The layer palette gets a smaller minimum size than the others.
                    TranslateForm(myCtrlLayers)
                    psLayers = New PaletteSet(txTitleLayers, "TELVOVAN_LAYERS", New Guid("87240070-67E6-434F-801B-4D9E48A30A08"))
                    psLayers.Icon = myIcon
                    psLayers.Text = txTitleLayers
                    psLayers.MinimumSize = New System.Drawing.Size(200, 350)
                    myCtrlLayers.Dock = DockStyle.None
                    psLayers.Add(txTitleLayers, myCtrlLayers)
                    ' Checks a second registration level with the extra True argument. When that
                    ' check fails, the ToolStripSwitch is hidden and the palette itself still
                    ' opens.
                    If CheckRegistration(2, True) = False Then
                        myCtrlLayers.ToolStripSwitch.Visible = False
                    End If
                    ' Start runs once, after the control has been added to the palette. Later
                    ' opens call Loading instead.
                    myCtrlLayers.Start()
                Else

                    OpenPaletteShort(psLayers)

                    myCtrlLayers.Loading()
                End If
                psLayers.Visible = True
            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try
        End Sub
        <CommandMethod("TELVOVAN_POS_UPDATELABEL")> _
        Public Sub PosUpdate()

            If CheckRegistration(1) = False Then
                Exit Sub
            End If

            ' The form is translated and PosUpdate is called on it directly. The form is never
            ' shown here.
            Dim formPos As New frmPosUpdate
            TranslateForm(formPos)
            formPos.PosUpdate()
        End Sub
        <CommandMethod("TELVOVAN_MACROUPDATE")> _
        Public Sub Macroupdate()

            If CheckRegistration(2) = False Then
                Exit Sub
            End If

            Dim form As New frmMacroUpdate
            TranslateForm(form)
            ' Shown modelessly, so the command returns while the form stays open.
            form.Show()
        End Sub
        ''' <summary>
        ''' Short alias for TELVOVAN_Stairs; the licence check happens there.
        ''' </summary>
        <CommandMethod("STAIRS")> _
        Public Sub Stairs()
            TELVOVAN_Stairs()
        End Sub


        <CommandMethod("MACROMANAGER")> _
        Public Sub Macromanager()
            ' Short alias for TELVOVAN_Macromanager, which does the licence check.
            TELVOVAN_Macromanager()
        End Sub

        <CommandMethod("SCREWDESIGNER")> _
        Public Sub Screwdesigner()
            ' Short alias for TELVOVAN_Screwdesigner, which does the licence check.
            TELVOVAN_Screwdesigner()
        End Sub

        <CommandMethod("FRAME")> _
        Public Sub Frame()
            ' Short alias for TELVOVAN_Frame, which does the licence check.
            TELVOVAN_Frame()
        End Sub


        <CommandMethod("GLAZING")> _
        Public Sub Glazing()
            ' Short alias for TELVOVAN_Glaze, which does the licence check.
            TELVOVAN_Glaze()
        End Sub

        <CommandMethod("TELVOVAN_AN1")> _
        Public Sub TELVOVAN_AN2()

            ' Opens frmAN modelessly with no registration check.
            Dim frm As New frmAN
            TranslateForm(frm)
            frm.Show()
        End Sub
        <CommandMethod("MBP_FBLE")> _
        Public Sub TELVOVAN_FB2()
            If CheckRegistration(2) = False Then
                Exit Sub
            End If
            Dim frm As New frmFB
            TranslateForm(frm)
            frm.Show()
        End Sub
        <CommandMethod("TELVOVAN_FU1")> _
        Public Sub TELVOVAN_FU1()
            If CheckRegistration(2) = False Then
                Exit Sub
            End If
            ' The three TELVOVAN_FU commands differ only in the argument passed to basFu.Main: 1
            ' here, none for FU2 and 2 for FU3.
            Dim clsFu As New basFu
            TranslateForm(clsFu)

            clsFu.Main(1)
        End Sub
        <CommandMethod("TELVOVAN_FU2")> _
        Public Sub TELVOVAN_FU2()
            If CheckRegistration(2) = False Then
                Exit Sub
            End If
            Dim clsFu As New basFu
            TranslateForm(clsFu)

            clsFu.Main()
        End Sub

        <CommandMethod("TELVOVAN_FU3")> _
        Public Sub TELVOVAN_FU3()
            If CheckRegistration(2) = False Then
                Exit Sub
            End If
            Dim clsFu As New basFu
            TranslateForm(clsFu)

            clsFu.Main(2)
        End Sub
        <CommandMethod("TELVOVAN_KO")> _
        Public Sub TELVOVAN_KO()
            If CheckRegistration(2) = False Then
                Exit Sub
            End If
            ' TELVOVAN_KO and MBP_KU run the same code: a licence check at level 2, then a
            ' translated frmKOUpdate shown modelessly.
            Dim frmKOup As New frmKOUpdate
            TranslateForm(frmKOup)
            frmKOup.Show()
        End Sub

        <CommandMethod("MBP_KU")> _
        Public Sub MBP_KU()
            If CheckRegistration(2) = False Then
                Exit Sub
            End If
            Dim frmKOup As New frmKOUpdate
            TranslateForm(frmKOup)
            frmKOup.Show()
        End Sub
        <CommandMethod("MBP_LO")>
        Public Sub MBP_LO()
            If CheckRegistration(2) = False Then
                Exit Sub
            End If
            Dim frm As New frmLO1

            TranslateForm(frm)
            ' frmLO1 is translated and its Main is run. Whether it is shown is decided inside
            ' Main.
            frm.Main()
        End Sub

        <CommandMethod("TELVOVAN_SBH")> _
        Public Sub TELVOVAN_SBH()
            ' TELVOVAN_SBH and TELVOVAN_SBV both open the same section palette. Neither passes an
            ' orientation.
            Section()
        End Sub
        <CommandMethod("TELVOVAN_SBV")> _
        Public Sub TELVOVAN_SBV()
            Section()
        End Sub

        <CommandMethod("TELVOVAN_Sheet3")> _
        Public Sub TELVOVAN_SheetProfile()
            ' Defers TelvovanProfil.TELVOVAN_Sheet2 to a 200 ms timer tick, so this command
            ' returns first. A new Timer is assigned to T2 on every call.
            T2 = New System.Windows.Forms.Timer()
            T2.Interval = 200
            T2.Start()

        End Sub
        Private Sub StartSheetWithTimer(ByVal sender As Object, ByVal e As System.EventArgs) Handles T2.Tick
            ' Stops T2 before the work so the sheet routine runs once per command.
            T2.Stop()
            TelvovanProfil.TELVOVAN_Sheet2()
        End Sub
        <CommandMethod("TELVOVAN_OBJNAME")> _
        Public Sub TELVOVAN_Objname()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()

            If CheckRegistration(2) = False Then
                Exit Sub
            End If

            Try
                Dim myIcon As System.Drawing.Icon = My.Resources.ico_blktext16
                If psObjname Is Nothing Then
                    myCtrlObjname = New clsObjName
                    myCtrlObjname.cev = ce

                    TranslateForm(myCtrlObjname)
                    psObjname = New PaletteSet(txTitleObjname, "TELVOVAN_OBJNAME", New Guid("e8855010-337d-41c0-b0a1-936b851650f8"))
                    psObjname.Icon = myIcon
                    psObjname.Text = txTitleObjname
                    ' Minimum size is 360 by 400. The other palettes use different sizes.
                    psObjname.MinimumSize = New System.Drawing.Size(360, 400)
                    myCtrlObjname.Dock = DockStyle.None
                    psObjname.Add(txTitleObjname, myCtrlObjname)
                Else

                    OpenPaletteShort(psObjname)
                End If
                psObjname.Visible = True
            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Palette behind the STAIRS alias, guarded by registration level 2.
        ''' </summary>
        <CommandMethod("TELVOVAN_Stairs")> _
        Public Sub TELVOVAN_Stairs()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()

            If CheckRegistration(2) = False Then
                Exit Sub
            End If

            Try
                Dim myIcon As System.Drawing.Icon = My.Resources.ico_tp16
                If psStairs Is Nothing Then
                    myCtrlStair = New clsStair1
                    myCtrlStair.cev = ce

                    TranslateForm(myCtrlStair)
                    psStairs = New PaletteSet(txTitleStairs, "TELVOVAN_Stairs", New Guid("0656e4ef-20ab-435f-928d-a23e9ac058e8"))
                    psStairs.Icon = myIcon
                    psStairs.Text = txTitleStairs
                    psStairs.MinimumSize = New System.Drawing.Size(300, 300)
                    myCtrlStair.Dock = DockStyle.None
                    psStairs.Add(txTitleStairs, myCtrlStair)
                Else

                    OpenPaletteShort(psStairs)
                End If
                psStairs.Visible = True
            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try
        End Sub
        <CommandMethod("TELVOVAN_Macromanager")> _
        Public Sub TELVOVAN_Macromanager()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()
            If CheckRegistration(2) = False Then
                Exit Sub
            End If
            Try
                Dim myIcon As System.Drawing.Icon = My.Resources.ico_macroman16
                If psMacro Is Nothing Then
                    myCtrlMacro = New clsMacros
                    myCtrlMacro.cev = ce
                    TranslateForm(myCtrlMacro)
                    psMacro = New PaletteSet(txTitleMacros, "TELVOVAN_Macromanager", New Guid("988dd938-c574-44ba-9c24-8d5901f6b0ec"))
                    psMacro.Icon = myIcon
                    psMacro.Text = txTitleMacros
                    psMacro.MinimumSize = New System.Drawing.Size(300, 300)
                    myCtrlMacro.Dock = DockStyle.None
                    psMacro.Add(txTitleMacros, myCtrlMacro)
                Else

                    OpenPaletteShort(psMacro)
                End If
                ' USERR1 and USERS5 hand a mode and a text from another command to this palette.
                ' 1.1 with a text fills txtInput and shows the save and cancel buttons. 1.2 shows
                ' the XML send and cancel buttons. Any other value restores the normal Execute
                ' layout and hides the input and XML buttons.
                Dim Purge As Double = Application.GetSystemVariable("USERR1")
                Dim s5 As String = Application.GetSystemVariable("USERS5")
                If Purge = 1.1 And s5 <> "" Then

                    myCtrlMacro.btnExecute.Visible = False
                    myCtrlMacro.txtInput.Visible = True
                    myCtrlMacro.txtInput.Text = s5

                    myCtrlMacro.btnInputSave.Visible = True
                    myCtrlMacro.btnInputCancel.Visible = True

                Else
                    ' In the 1.2 branch only btnExecute and the XML buttons are set. txtInput and
                    ' the input buttons keep their state from earlier opens.
                    If Purge = 1.2 Then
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
                End If
                psMacro.Visible = True
                ' Runs after the mode has been applied and the palette is visible. AllLoaded is
                ' then set to True.
                myCtrlMacro.ReloadWinSettings()
                myCtrlMacro.AllLoaded = True
                ' Clearing both variables makes the next open without a handoff use the normal
                ' layout. Example: USERR1 1.1 and USERS5 "abc" give input mode once, then USERR1
                ' 0.0 and USERS5 "".
                Application.SetSystemVariable("USERR1", 0.0)
                Application.SetSystemVariable("USERS5", "")
            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try

        End Sub
        <CommandMethod("TELVOVAN_Screwdesigner")> _
        Public Sub TELVOVAN_Screwdesigner()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()
            ' The screw designer is guarded by registration level 1.
            If CheckRegistration(1) = False Then
                Exit Sub
            End If

            Try
                Dim myIcon As System.Drawing.Icon = My.Resources.ico_scrnew16
                If psScrew Is Nothing Then
                    myCtrlScrew = New clsScrewdesigner
                    myCtrlScrew.cev = ce
                    TranslateForm(myCtrlScrew)
                    psScrew = New PaletteSet(txTitleScrew, "TELVOVAN_Screwdesigner", New Guid("b1602eca-80f2-46a5-8a55-5204d3620c02"))
                    psScrew.Icon = myIcon
                    psScrew.Text = txTitleScrew
                    psScrew.MinimumSize = New System.Drawing.Size(300, 400)
                    myCtrlScrew.Dock = DockStyle.None
                    psScrew.Add(txTitleScrew, myCtrlScrew)
                Else

                    OpenPaletteShort(psScrew)
                End If
                psScrew.Visible = True

            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try

        End Sub
        <CommandMethod("TELVOVAN_Frame")> _
        Public Sub TELVOVAN_Frame()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()
            If CheckRegistration(1) = False Then
                Exit Sub
            End If
            Try
                Dim myIcon As System.Drawing.Icon = My.Resources.ico_ansicht16
                If psFrame Is Nothing Then
                    myCtrlFrame = New clsFrame
                    myCtrlFrame.cev = ce
                    TranslateForm(myCtrlFrame)
                    psFrame = New PaletteSet(txTitleFrame, "TELVOVAN_Frame", New Guid("224b16eb-d62d-4308-99b6-2c1bed738707"))
                    psFrame.Icon = myIcon
                    psFrame.Text = txTitleFrame
                    psFrame.MinimumSize = New System.Drawing.Size(300, 400)
                    myCtrlFrame.Dock = DockStyle.None
                    psFrame.Add(txTitleFrame, myCtrlFrame)
                Else

                    OpenPaletteShort(psFrame)
                End If
                ' When USERR1 is 1.2 and USERS5 holds text, that text becomes the XML file path.
                ' Both variables are reset afterwards, even when they were not used.
                Dim Purge As Double = Application.GetSystemVariable("USERR1")
                Dim s5 As String = Application.GetSystemVariable("USERS5")
                If Purge = 1.2 And s5 <> "" Then
                    myCtrlFrame.txtXmlFile.Text = s5
                End If
                psFrame.Visible = True
                Application.SetSystemVariable("USERR1", 0.0)
                Application.SetSystemVariable("USERS5", "")
            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try

        End Sub
        <CommandMethod("TELVOVAN_Glaze")> _
        Public Sub TELVOVAN_Glaze()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()
            If CheckRegistration(2) = False Then
                Exit Sub
            End If

            Try
                Dim myIcon As System.Drawing.Icon = My.Resources.ico_gl16
                If psGlaze Is Nothing Then
                    myCtrlGlaze = New clsGlazing
                    myCtrlGlaze.cev = ce
                    TranslateForm(myCtrlGlaze)
                    psGlaze = New PaletteSet(txTitleGlaze, "TELVOVAN_Glaze", New Guid("05e8c0ca-ff78-44b0-8877-c77a10bad3d4"))
                    psGlaze.Icon = myIcon
                    psGlaze.Text = txTitleGlaze
                    psGlaze.MinimumSize = New System.Drawing.Size(300, 400)
                    myCtrlGlaze.Dock = DockStyle.None
                    psGlaze.Add(txTitleGlaze, myCtrlGlaze)
                Else

                    OpenPaletteShort(psGlaze)
                End If
                psGlaze.Visible = True
            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try
        End Sub
        <CommandMethod("TELVOVAN_Profile")> _
        Public Sub TELVOVAN_Profile()
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor()
            Dim thisdocument As Document = Application.DocumentManager.MdiActiveDocument
            If CheckRegistration(2) = False Then
                Exit Sub
            End If
            Try
                Dim myIcon As System.Drawing.Icon = My.Resources.ico_profil16
                If psProfile Is Nothing Then
                    myCtrlProfile = New clsProfileDesigner
                    myCtrlProfile.cev = ce
                    TranslateForm(myCtrlProfile)
                    psProfile = New PaletteSet(txTitleProfile, "TELVOVAN_Profile", New Guid("e7414b85-bef0-4fcf-be7b-0149a3c55d12"))
                    psProfile.Icon = myIcon
                    psProfile.Text = txTitleProfile
                    psProfile.MinimumSize = New System.Drawing.Size(350, 600)
                    myCtrlProfile.Dock = DockStyle.None
                    psProfile.Add(txTitleProfile, myCtrlProfile)
                Else

                    OpenPaletteShort(psProfile)
                End If
                psProfile.Visible = True
                Dim ol As Integer = Application.GetSystemVariable("USERI5")
                ' Example: USERI5 = 1 disables Button4 and Button2 and selects tab index 1. USERI5
                ' = 0 enables Button2, Button3 and Button4 and selects tab index 0. Button3 is set
                ' only in the unrestricted branch.
                If ol > 0 Then
                    myCtrlProfile.Button4.Enabled = False
                    myCtrlProfile.Button2.Enabled = False
                    myCtrlProfile.TabControl1.SelectedIndex = 1
                Else
                    myCtrlProfile.Button4.Enabled = True
                    myCtrlProfile.Button3.Enabled = True
                    myCtrlProfile.Button2.Enabled = True
                    myCtrlProfile.TabControl1.SelectedIndex = 0
                End If
                ' The tree view panel is collapsed on every open, whatever the mode.
                myCtrlProfile.SplitContainerTreeView.Panel1Collapsed = True
                Dim s As Integer = Application.GetSystemVariable("USERI2")
                If s > 0 Then
                    myCtrlProfile.lblSubCategoryID.Text = s.ToString
                End If
                Dim s5 As String = Application.GetSystemVariable("USERS2")
                If s5 <> "" Then
                    ' AutoEx is set only when USERI5 is exactly 2. It must be set before JumpToDWG
                    ' is called.
                    If ol = 2 Then myCtrlProfile.AutoEx = True
                    ' Example: USERS2 = "P100" leads to JumpToDWG("P100.dwg").
                    myCtrlProfile.JumpToDWG(s5 & ".dwg")

                End If
                Application.SetSystemVariable("USERS2", "")
            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try

        End Sub
        ''' <summary>
        ''' Opens the profile designer in restricted mode through the USERI5 handoff. Errors from
        ''' the palette are swallowed.
        ''' </summary>
        <CommandMethod("TELVOVAN_Pailings")> _
        Public Sub TELVOVAN_Pailings()
            If CheckRegistration(2) = False Then
                Exit Sub
            End If
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor()
            Dim thisdocument As Document = Application.DocumentManager.MdiActiveDocument

            Try
                ' USERI5 = 1 makes TELVOVAN_Profile open in its restricted mode. The licence is
                ' checked again there at the same level. USERI5 is set back to 0 afterwards, so a
                ' later TELVOVAN_Profile opens unrestricted.
                Application.SetSystemVariable("USERI5", 1)
                TELVOVAN_Profile()
                ' Not reached if TELVOVAN_Profile throws past its own handler. USERI5 then stays
                ' at 1 until it is set again.
                Application.SetSystemVariable("USERI5", 0)
            Catch ex As System.Exception

            End Try
        End Sub


        <CommandMethod("TELVOVAN_FastDraw")> _
        Public Sub TELVOVAN_FastDraw()
            If CheckRegistration(2) = False Then
                Exit Sub
            End If
            Try
                FastDraw = True

                ' A fresh designer control, never added to a palette, is created for the quick
                ' draw. It is translated first so that any text it shows is in the current
                ' language.
                Dim myCtrlProfile As New clsProfileDesigner
                TranslateForm(myCtrlProfile)
                myCtrlProfile.FastDraw()
                FastDraw = False
            Catch ex As Exception
                FastDraw = False
                ' Errors are reported in a message box using Err.Description rather than
                ' ex.Message.
                MsgBox("TELVOVAN_FastDraw: " & Err.Description)
            End Try

        End Sub
        <CommandMethod("TELVOVAN_FastText")> _
        Public Sub TELVOVAN_FastText()
            Try
                If CheckRegistration(2) = False Then
                    Exit Sub
                End If
                ' The three Fast commands each create a fresh clsObjName without adding it to a
                ' palette and call one of its methods: FastText, FastLeader or FastPos.
                Dim myCtrlObjName As New clsObjName
                Call myCtrlObjName.FastText()
            Catch ex As System.Exception
                MsgBox("TELVOVAN_FastText: " & Err.Description)
            End Try
        End Sub
        <CommandMethod("TELVOVAN_FastLeader")> _
        Public Sub TELVOVAN_FastLeader()
            Try
                If CheckRegistration(2) = False Then
                    Exit Sub
                End If
                Dim myCtrlObjName As New clsObjName
                Call myCtrlObjName.FastLeader()
            Catch ex As System.Exception
                MsgBox("TELVOVAN_FastLeader: " & Err.Description)
            End Try
        End Sub
        <CommandMethod("TELVOVAN_FastPos")> _
        Public Sub TELVOVAN_FastPos()
            Try
                If CheckRegistration(2) = False Then
                    Exit Sub
                End If
                Dim myCtrlObjName As New clsObjName
                Call myCtrlObjName.FastPos()
            Catch ex As System.Exception
                MsgBox("TELVOVAN_FastPos: " & Err.Description)
            End Try
        End Sub
        <CommandMethod("TELVOVAN_Girth")> _
        Public Sub TELVOVAN_Girth()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()
            Dim thisdocument As Document = Application.DocumentManager.MdiActiveDocument
            If CheckRegistration(2) = False Then
                Exit Sub
            End If

            Try
                Dim myIcon As System.Drawing.Icon = My.Resources.ico_sheetflat16
                If psGirth Is Nothing Then
                    ' The girth palette is built with the same steps as the others. It has a 350
                    ' by 600 minimum size.
                    myCtrlGirth = New clsGirth
                    myCtrlGirth.cev = ce
                    TranslateForm(myCtrlGirth)
                    psGirth = New PaletteSet(txTitleGirth, "TELVOVAN_Girth", New Guid("1c045108-0301-42ab-a575-2b963566134d"))
                    psGirth.Icon = myIcon
                    psGirth.Text = txTitleGirth
                    psGirth.MinimumSize = New System.Drawing.Size(350, 600)
                    myCtrlGirth.Dock = DockStyle.None
                    psGirth.Add(txTitleGirth, myCtrlGirth)
                Else

                    OpenPaletteShort(psGirth)
                End If
                psGirth.Visible = True
            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try
        End Sub
        <CommandMethod("TELVOVAN_GlassRailing")> _
        Public Sub TELVOVAN_GlassRailing()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()
            Dim thisdocument As Document = Application.DocumentManager.MdiActiveDocument
            If CheckRegistration(1) = False Then
                Exit Sub
            End If

            Try
                Dim myIcon As System.Drawing.Icon = My.Resources.ico_glassrailing161
                If psGlassRailing Is Nothing Then
                    myCtrlGlassRailing = New clsGlassRailing()
                    myCtrlGlassRailing.cev = ce
                    TranslateForm(myCtrlGlassRailing)
                    ' The title, palette name and tab caption come from the control's txModulName,
                    ' read after translation.
                    psGlassRailing = New PaletteSet(myCtrlGlassRailing.txModulName, "TELVOVAN_GlassRailing", New Guid("28C6841D-7B97-4D55-958E-0A0E13B784FD"))
                    psGlassRailing.Icon = myIcon
                    psGlassRailing.Text = myCtrlGlassRailing.txModulName
                    psGlassRailing.MinimumSize = New System.Drawing.Size(350, 600)
                    myCtrlGlassRailing.Dock = DockStyle.None
                    psGlassRailing.Add(myCtrlGlassRailing.txModulName, myCtrlGlassRailing)
                Else

                    OpenPaletteShort(psGlassRailing)
                End If
                psGlassRailing.Visible = True
            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try
        End Sub

        <CommandMethod("TELVOVAN_GirthTable")> _
        Public Sub TELVOVAN_GirthTable()
            Dim ed As Editor
            ed = Application.DocumentManager.MdiActiveDocument.Editor()
            Try

                ' Translated and shown modally. There is no registration check, and any error is
                ' written to the command line.
                Dim myform As New frmGirthTable
                TranslateForm(myform)
                myform.ShowDialog()

            Catch ex As System.Exception
                ed.WriteMessage("Error in Palette command: " & ex.Message)
            End Try
        End Sub
        <CommandMethod("TELVOVAN_PAttrib")> _
        Public Sub TELVOVAN_PAttrib(ByVal args As ResultBuffer)
        End Sub

        <CommandMethod("TELVOVAN_Projects")> _
        Public Sub TELVOVAN_Projects()

            ' GetPrjAppPath is joined directly to the file name, so it must end with a path
            ' separator. Example: "C:\Apps\" gives "C:\Apps\ANTLOG Projects.exe".
            Dim path As String = GetPrjAppPath()

            Dim ProjectPath As String = path & "ANTLOG Projects.exe"
            ' The program is started only if the file exists. A missing file ends the command
            ' silently.
            If IO.File.Exists(ProjectPath) Then
                Call Shell(ProjectPath, AppWinStyle.NormalFocus)
            End If

        End Sub
    End Class
End Namespace
