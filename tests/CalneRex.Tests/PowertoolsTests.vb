Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Windows
Imports ZwcadStandin

''' <summary>
''' The Powertools palette (MBA_Powertools / Caldatec-Powertools) and the Variables palette (MBA_VARMAN),
''' built as MBACommands builds them after its licence check, their buttons clicked on the stand-in's drawing.
''' </summary>
Public Class PowertoolsTests
    Inherits DrawingDriver

    ''' <summary>The palette control in a PaletteSet as MBACommands makes it (the control gets the event relay).</summary>
    Private Shared Function OpenPalette(className As String, title As String, cmd As String, guid As String, field As String) As UserControl
        Dim ctl As Object = NewOf(className)
        ctl.cev = ModuleField("Common", "ce")
        SetInitField("myCtrl" & field, ctl)
        Dim ps As New PaletteSet(title, cmd, New Guid(guid))
        SetInitField("ps" & field, ps)
        ps.Text = title
        ps.MinimumSize = New Size(290, 550)
        ctl.Dock = DockStyle.None
        ps.Add(title, CType(ctl, Control))
        ps.Visible = True
        Opened.Add(ps)
        Return CType(ctl, UserControl)
    End Function

    ''' <summary>basInit's palette and control variables (WithEvents: properties), as MBACommands sets them.</summary>
    Private Shared Sub SetInitField(name As String, value As Object)
        Plugin.GetType("CalneRex.basInit", True).GetProperty(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, value)
    End Sub

    Private Shared Function OpenPowertools() As UserControl
        Return OpenPalette("clsPowertools", "CALDATEC - Powertools", "MBA_POWERTOOLS", "8F47E3A6-FCFE-4E86-90C8-F0F47748D68E", "Powertools")
    End Function

    Private Shared ReadOnly Opened As New List(Of PaletteSet)

    ''' <summary>Destroys the palettes while the display is there (their finalizers would touch it at exit).</summary>
    Private Shared Sub ClosePalettes()
        For Each ps As PaletteSet In Opened
            ps.Dispose()
        Next
        Opened.Clear()
    End Sub

    Private Shared Function Combo(pt As Control) As ToolStripComboBox
        Return CType(StripItem(pt, "ToolStripComboBoxMsst"), ToolStripComboBox)
    End Function

    Private Shared Sub SelectScale(pt As Control, text As String)
        Combo(pt).SelectedIndex = Combo(pt).Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString() = text)
    End Sub

    <Fact>
    Public Sub Powertools_DimensionAndLayoutStrips_SendTheirTagCommandLines()
        If RanInChild(GetType(PowertoolsTests)) Then Return
        UseThisThreadAsHostThread()
        Dim pt As UserControl = OpenPowertools()
        ' Dimension commands run through b_lay / ml_lay; the CAD's own commands follow.
        ClickStripItem(StripItem(pt, "ToolStripButtonDimCmd1"))
        Assert.True(PumpUntil(Function() Host.NotAvailable.Contains("_dimlinear")))
        Assert.Equal("DIM_PS20", CurrentLayer())
        ClickStripItem(StripItem(pt, "ToolStripButtonDimCmd8"))
        Assert.True(PumpUntil(Function() Host.NotAvailable.Contains("_mleader")))
        Assert.Equal("ML_PS20", CurrentLayer())
        ' Layout strip: regenerate, and the section line inserted from the support path.
        ClickStripItem(StripItem(pt, "ToolStripButtonLa3"))
        Assert.True(PumpUntil(Function() Host.CommandLog.Contains("REGENALL")))
        Host.Input = New StringReader("100,50" & vbLf & vbLf & vbLf & vbLf)
        ClickStripItem(StripItem(pt, "ToolStripButtonLa4"))
        Assert.True(PumpUntil(Function() ModelEntities().OfType(Of BlockReference)().Any()))
        Dim br As BlockReference = ModelEntities().OfType(Of BlockReference)().Single()
        Assert.Equal("schnittlinie", br.Name, StringComparer.OrdinalIgnoreCase)
        ClosePalettes()
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Powertools_GatedButtons_SendTheirCommands_WhichTheLicenceCheckRefuses()
        If RanInChild(GetType(PowertoolsTests)) Then Return
        UseThisThreadAsHostThread()
        Dim pt As UserControl = OpenPowertools()
        EndingTelreVia(Sub()
                           ' 1:50 (TELVOVAN_PSDIMMAKE 0.02) and the Layers palette button.
                           ClickStripItem(StripItem(pt, "ToolStripButtonDims7"))
                           Assert.True(PumpUntil(Function() Host.NotAvailable.Contains("0.02"), 60))
                           ClickStripItem(StripItem(pt, "ToolStripButton4"))
                           Assert.True(PumpUntil(Function() Host.CommandLog.Contains("TELVOVAN_LAYERS"), 60))
                       End Sub)
        Assert.Contains("TELVOVAN_PSDIMMAKE", Host.CommandLog)
        Assert.Null(ModuleField("basInit", "psLayers"))
        Assert.Equal("ISO-25", CStr(Application.GetSystemVariable("DIMSTYLE")))
        ClosePalettes()
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Powertools_ViewportStrip_ScaleAndLock_FollowTheViewportTheSelectionAndTheView()
        If RanInChild(GetType(PowertoolsTests)) Then Return
        Dim pt As UserControl = OpenPowertools()
        Dim la5 As ToolStripItem = StripItem(pt, "ToolStripButtonLa5")
        ' The start timer hooks the drawing's events and ends the start phase.
        Assert.True(PumpUntil(Function() Not CBool(ModuleField("Common", "IsStarting"))))
        Dim vp As ObjectId = MakeViewport(0.02)
        Assert.Equal("1:50", Combo(pt).Text)
        Assert.True(Combo(pt).Enabled)
        Assert.True(la5.Enabled)
        ' 1:20 from the list: the viewport's scale; b_lay makes the first DIM_PS style (0.5), the next one follows
        ' the viewport.
        SelectScale(pt, "1:20")
        Assert.Equal(0.05, ReadViewport(vp).CustomScale, 9)
        Assert.Equal("DIM_PS20", CStr(Application.GetSystemVariable("DIMSTYLE")))
        SelectScale(pt, "1:10")
        Assert.Equal(0.1, ReadViewport(vp).CustomScale, 9)
        Assert.Equal(10.0, CDbl(Application.GetSystemVariable("DIMSCALE")), 6)
        ' Lock, then unlock the active viewport.
        ClickStripItem(la5)
        Assert.True(ReadViewport(vp).Locked)
        Assert.False(Combo(pt).Enabled)
        ClickStripItem(la5)
        Assert.False(ReadViewport(vp).Locked)
        Assert.True(Combo(pt).Enabled)
        ' A changed view (zoom/pan) shows at the next cursor input.
        Run("(MBA_ZoomXP 0.02)")
        Assert.Equal("1:10", Combo(pt).Text)
        Host.Input = New StringReader("1,1" & vbLf)
        Application.DocumentManager.MdiActiveDocument.Editor.GetPoint("Point:")
        Assert.Equal("1:50", Combo(pt).Text)
        ' Paper space: nothing to scale or lock.
        Run("PSPACE")
        Assert.False(Combo(pt).Enabled)
        Assert.False(la5.Enabled)
        ' A selected viewport: the lock button works on the selection.
        Application.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(New ObjectId() {vp})
        Assert.True(la5.Enabled)
        ClickStripItem(la5)
        Assert.True(ReadViewport(vp).Locked)
        Application.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(New ObjectId() {vp})
        Assert.False(Combo(pt).Enabled)
        ClosePalettes()
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Powertools_ClearedSelection_LeavesScaleAndLockOfTheActiveViewport()
        If RanInChild(GetType(PowertoolsTests)) Then Return
        Dim pt As UserControl = OpenPowertools()
        Dim la5 As ToolStripItem = StripItem(pt, "ToolStripButtonLa5")
        Assert.True(PumpUntil(Function() Not CBool(ModuleField("Common", "IsStarting"))))
        Dim vp As ObjectId = MakeViewport(0.02)
        ' The viewport selected, then the selection cleared (Esc) while the viewport stays active.
        Application.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(New ObjectId() {vp})
        Application.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(New ObjectId() {})
        Assert.True(la5.Enabled)
        Assert.True(Combo(pt).Enabled)
        Assert.Equal("1:50", Combo(pt).Text)
        ClosePalettes()
        Assert.Empty(Host.Errors)
    End Sub

    Private Shared Function VarList(v As Control) As ListView
        Return CType(All(v).First(Function(c) c.Name = "ListViewVariables"), ListView)
    End Function

    Private Shared Function Row(v As Control, name As String) As ListViewItem
        Return VarList(v).Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.Text = name)
    End Function

    Private Shared Function Differing(v As Control) As String()
        Return VarList(v).Items.Cast(Of ListViewItem)().Where(Function(i) i.ImageIndex = 3).Select(Function(i) i.Text).OrderBy(Function(s) s).ToArray()
    End Function

    ''' <summary>The Variables palette after its first load (2 s after it opens).</summary>
    Private Shared Function OpenVariables() As UserControl
        Dim v As UserControl = OpenPalette("clsVariables", "ANTLOG - Variablenmanager", "MBA_VARMAN", "ABFBB324-FA0E-4865-8D57-386DECF2897F", "Variables")
        Assert.True(PumpUntil(Function() VarList(v).Items.Count > 0))
        Return v
    End Function

    <Fact>
    Public Sub Variables_ListsTheDrawingAgainstTheStandardFile_SelectDiffAndSyncTheCheckedValues()
        If RanInChild(GetType(PowertoolsTests)) Then Return
        Dim v As UserControl = OpenVariables()
        ' The variables of the listing, their values and the standard of AppPathTools\ANTLOG-Variables.xml.
        Assert.Equal(22, VarList(v).Items.Count)
        Assert.Equal("4", Row(v, "LUPREC").SubItems(1).Text)
        Assert.Equal("2", Row(v, "LUPREC").SubItems(2).Text)
        Assert.Equal("", Row(v, "DIMSCALE").SubItems(2).Text)
        Assert.Equal({"ATTDIA", "LUPREC"}, Differing(v))
        Assert.Contains("22", All(v).First(Function(c) c.Name = "LabelCount").Text)
        ' Only the differing rows.
        ClickStripItem(StripItem(v, "ToolStripButtonDiff"))
        Assert.Equal(2, VarList(v).Items.Count)
        ClickStripItem(StripItem(v, "ToolStripButtonDiff"))
        Assert.Equal(22, VarList(v).Items.Count)
        ' Select checks the differing rows, Unselect clears them.
        ClickStripItem(StripItem(v, "ToolStripButtonSelect"))
        Assert.Equal({"ATTDIA", "LUPREC"}, VarList(v).CheckedItems.Cast(Of ListViewItem)().Select(Function(i) i.Text).OrderBy(Function(s) s).ToArray())
        ClickStripItem(StripItem(v, "ToolStripButtonUnselect"))
        Assert.Empty(VarList(v).CheckedItems)
        ' Sync writes the standard values of the checked rows into the drawing (after Yes).
        ClickStripItem(StripItem(v, "ToolStripButtonSelect"))
        OnNextDialog(Sub(f) f.DialogResult = DialogResult.Yes)
        ClickStripItem(StripItem(v, "ToolStripButtonSync"))
        Assert.Equal(1, CInt(Application.GetSystemVariable("ATTDIA")))
        Assert.Equal(2, CInt(Application.GetSystemVariable("LUPREC")))
        Assert.Empty(Differing(v))
        ' No: nothing is written.
        Application.SetSystemVariable("LUPREC", 6S)
        ClickStripItem(StripItem(v, "ToolStripButtonReload"))
        Row(v, "LUPREC").Checked = True
        OnNextDialog(Sub(f) f.DialogResult = DialogResult.No)
        ClickStripItem(StripItem(v, "ToolStripButtonSync"))
        Assert.Equal(6, CInt(Application.GetSystemVariable("LUPREC")))
        ClosePalettes()
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Variables_SaveAndOpenASet_ReloadFollowsTheDrawing_DoubleClickEditsAValue()
        If RanInChild(GetType(PowertoolsTests)) Then Return
        Dim v As UserControl = OpenVariables()
        Dim setFile As String = IO.Path.Combine(Home, "set.xml")
        OnNextDialog(Sub(f) ChooseFile(f, setFile))
        ClickStripItem(StripItem(v, "ToolStripButtonSave"))
        Assert.True(File.Exists(setFile))
        ' The saved set as the standard: nothing differs, until the drawing changes and the list is reloaded.
        OnNextDialog(Sub(f) ChooseFile(f, setFile))
        ClickStripItem(StripItem(v, "ToolStripButtonOpen"))
        Assert.Empty(Differing(v))
        Application.SetSystemVariable("ORTHOMODE", 1S)
        ClickStripItem(StripItem(v, "ToolStripButtonReload"))
        Assert.Equal({"ORTHOMODE"}, Differing(v))
        ' Double-click: a new value for the selected row.
        Row(v, "TEXTSIZE").Selected = True
        OnNextDialog(Sub(f) AnswerInputBox(f, "3,5"))
        DoubleClick(VarList(v))
        Assert.Equal(3.5, CDbl(Application.GetSystemVariable("TEXTSIZE")))
        Assert.Equal("3,5", Row(v, "TEXTSIZE").SubItems(1).Text)
        ' A value the drawing refuses (no such layer) is reported and not shown.
        Row(v, "TEXTSIZE").Selected = False
        Row(v, "CLAYER").Selected = True
        Dim said As String = Nothing
        OnNextDialog(Sub(f)
                         OnNextDialog(Sub(g)
                                          said = MessageOf(g)
                                          g.Close()
                                      End Sub)
                         AnswerInputBox(f, "NOLAYER")
                     End Sub)
        DoubleClick(VarList(v))
        Assert.Equal("Fehlgeschlagen", said)
        Assert.Equal("0", CurrentLayer())
        Assert.NotEqual("NOLAYER", Row(v, "CLAYER").SubItems(1).Text)
        ClosePalettes()
        Assert.Empty(Host.Errors)
    End Sub

    ''' <summary>Types the path into a file dialog's name box and presses Save/Open.</summary>
    Private Shared Sub ChooseFile(f As Form, path As String)
        Dim boxes As List(Of ComboBox) = All(f).OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).ToList()
        boxes(1).Text = path
        CType(All(f).First(Function(c) TypeOf c Is Button AndAlso (c.Text = "Save" OrElse c.Text = "Open")), Button).PerformClick()
    End Sub

    ''' <summary>The text of a message box (Mono's message box form keeps it in a field).</summary>
    Private Shared Function MessageOf(f As Form) As String
        Dim fi As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Return If(fi Is Nothing, f.Text, CStr(fi.GetValue(f)))
    End Function

    Private Shared Sub DoubleClick(c As Control)
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {EventArgs.Empty})
    End Sub

End Class
