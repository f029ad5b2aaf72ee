Imports System.Reflection
Imports Microsoft.Win32
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Windows
Imports ZwcadStandin

''' <summary>The Layers palette (MBA_LAYERS, clsLayers) on the stand-in's drawing.</summary>
Public Class LayersPaletteTests

    ''' <summary>The palette as MBA_LAYERS builds it behind its licence check (level 3).</summary>
    Private Shared Function OpenLayers(Optional licenceCheck As Boolean = False) As Object
        Dim ctl As Object = NewOf("clsLayers")
        ctl.cev = ModuleField("Common", "ce")
        Translate(ctl)
        Dim ps As New PaletteSet("Layer", "MBA_LAYERS", New Guid("87240070-67E6-434F-801B-4D9E48A30A08"))
        SetModuleField("basInit", "psLayers", ps)
        SetModuleField("basInit", "myCtrlLayers", ctl)
        ps.MinimumSize = New Size(200, 350)
        ctl.Dock = DockStyle.None
        ps.Add("Layer", CType(ctl, Control))
        If licenceCheck Then
            Assert.True(EndingTelreVia(Sub() If Not CBool(CallModule("Common", "CheckRegistration", 2, True)) Then CType(Member(ctl, "ToolStripSwitch"), ToolStrip).Visible = False))
        End If
        ctl.Start(0)
        ps.Visible = True
        ps.RolledUp = True
        ' Timer2 (started by Start(0), 2.5 s) sees the drawing: loads the list and hooks the drawing's events.
        Assert.True(PumpUntil(Function() List(ctl).Items.Count > 0, 15))
        Return ctl
    End Function

    Private Shared Function List(ctl As Object) As ListView
        Return CType(Member(ctl, "ListViewLayers"), ListView)
    End Function

    Private Shared Function Item(ctl As Object, name As String) As ListViewItem
        Return List(ctl).Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) CStr(i.Tag) = name)
    End Function

    Private Shared Function Names(ctl As Object) As List(Of String)
        Return List(ctl).Items.Cast(Of ListViewItem)().Select(Function(i) CStr(i.Tag)).ToList()
    End Function

    Private Shared Sub Press(c As Control, key As Keys)
        Raise(c, "OnKeyDown", New KeyEventArgs(key))
    End Sub

    Private Shared Sub DoubleClickOn(ctl As Object, name As String)
        Dim lv As ListView = List(ctl)
        Dim it As ListViewItem = Item(ctl, name)
        lv.SelectedItems.Clear()
        it.Selected = True
        lv.FocusedItem = it
        Raise(lv, "OnDoubleClick", EventArgs.Empty)
    End Sub

    Private Shared Function EntityLayer(id As ObjectId) As String
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Return CType(tr.GetObject(id, OpenMode.ForRead), Entity).Layer
        End Using
    End Function

    Private Shared Function Users(n As Integer) As String
        Return CStr(Application.GetSystemVariable("USERS" & n))
    End Function

    ''' <summary>The text box of the current layer strip (the layer's name and description).</summary>
    Private Shared Function CurrentLayerStrip(ctl As Object, tag As String) As Control
        Return CType(Member(ctl, "TextBoxCLayer"), Control).Controls.Cast(Of Control)().First(Function(c) CStr(c.Tag) = tag)
    End Function

    <Fact>
    Public Sub ListAndTable_ShowTheLayers_AndTheirButtonsSwitchTheLayersInTheDrawing()
        If RanInChild(GetType(LayersPaletteTests)) Then Return
        AddLine("ST_EDGE")
        AddLine("AL_HIDD")
        Dim ctl As Object = OpenLayers()
        ' The drawing's layers, and the standard's (CALDATEC-Layers.xml) not yet drawn in grey; a drawing layer
        ' without a description takes the standard's.
        Assert.Equal(Color.LightGray, Item(ctl, "ST_CONT").ForeColor)
        Assert.NotEqual(Color.LightGray, Item(ctl, "ST_EDGE").ForeColor)
        Assert.Equal(0, Item(ctl, "ST_EDGE").StateImageIndex)
        Assert.Equal("Stahl Ansichtskante", Layer("ST_EDGE").Description)
        Assert.Equal("Stahl Ansichtskante", Item(ctl, "ST_EDGE").SubItems(1).Text)
        Assert.Equal(Color.LightBlue, Item(ctl, "0").BackColor)
        ' List buttons work on the marked layers.
        List(ctl).SelectedItems.Clear()
        Item(ctl, "ST_EDGE").Selected = True
        Item(ctl, "AL_HIDD").Selected = True
        Click(CType(Member(ctl, "ToolStripButtonLayOffL"), ToolStripItem))
        Click(CType(Member(ctl, "ToolStripButtonLayFreezeL"), ToolStripItem))
        Click(CType(Member(ctl, "ToolStripButtonLayLockL"), ToolStripItem))
        Click(CType(Member(ctl, "ToolStripButtonLayUnprintableL"), ToolStripItem))
        For Each n As String In {"ST_EDGE", "AL_HIDD"}
            Assert.True(Layer(n).IsOff AndAlso Layer(n).IsFrozen AndAlso Layer(n).IsLocked AndAlso Not Layer(n).IsPlottable, n)
        Next
        ' The table: rows are the materials, columns the line kinds; a cell is the layer row_column.
        CType(Member(ctl, "TabControl1"), TabControl).SelectedIndex = 1
        Dim grid As DataGridView = CType(Member(ctl, "DataGridViewLayertable"), DataGridView)
        Assert.Contains("ST", grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Tag)))
        Assert.Contains("EDGE", grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.HeaderText))
        Dim cell As DataGridViewCell = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Tag) = "ST").Cells("EDGE")
        Assert.Equal("ST_EDGE", CStr(cell.Tag))
        Assert.StartsWith("ST_EDGE (Stahl Ansichtskante)", cell.ToolTipText)
        grid.ClearSelection()
        cell.Selected = True
        For Each b As String In {"ToolStripButtonLayOn", "ToolStripButtonLayThaw", "ToolStripButtonLayUnlock", "ToolStripButtonLayPrintable"}
            Click(CType(Member(ctl, b), ToolStripItem))
        Next
        Assert.False(Layer("ST_EDGE").IsOff OrElse Layer("ST_EDGE").IsFrozen OrElse Layer("ST_EDGE").IsLocked OrElse Not Layer("ST_EDGE").IsPlottable)
        Assert.True(Layer("AL_HIDD").IsOff)
        ' The current layer strip shows its name, description and colour.
        CallModule("basLayertools", "SetCurrentLayer", "ST_EDGE")
        ctl.Loading()
        Assert.Equal("ST_EDGE (Stahl Ansichtskante)", CurrentLayerStrip(ctl, "CLAYER").Text)
        Assert.Equal(Layer("ST_EDGE").Color.ColorValue.ToArgb(), CurrentLayerStrip(ctl, "ImageX").BackColor.ToArgb())
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub FilterCombo_TextFilter_AndF5_ChooseWhatIsListed()
        If RanInChild(GetType(LayersPaletteTests)) Then Return
        AddLine("ST_EDGE")
        AddLine("AL_HIDD")
        Dim ctl As Object = OpenLayers()
        Dim combo As ComboBox = CType(Member(ctl, "MyCombo"), ComboBox)
        ' Entries carry their filter in the tag: "ST_" keeps names with it, "/0" hides them, "*" shows all.
        combo.SelectedItem = combo.Items.Cast(Of Object)().First(Function(i) CStr(i.Tag) = "ST_")
        Assert.True(Names(ctl).All(Function(n) n.Contains("ST_")))
        Assert.Contains("ST_EDGE", Names(ctl))
        combo.SelectedItem = combo.Items.Cast(Of Object)().First(Function(i) CStr(i.Tag) = "_HIDD")
        Assert.Equal({"AL_HIDD", "CN_HIDD", "GL_HIDD", "GM_HIDD", "PL_HIDD", "ST_HIDD", "VI_HIDD", "WA_HIDD", "WO_HIDD"}, Names(ctl).OrderBy(Function(n) n).ToArray())
        combo.SelectedItem = combo.Items.Cast(Of Object)().First(Function(i) CStr(i.Tag) = "/0")
        Assert.DoesNotContain("0", Names(ctl))
        Assert.Contains("ST_EDGE", Names(ctl))
        combo.SelectedItem = combo.Items.Cast(Of Object)().First(Function(i) CStr(i.Tag) = "*")
        Assert.Equal(1 + 54, Names(ctl).Count)
        ' F5 in the list reads the drawing again.
        AddLine("GL_EDGE")
        Assert.Equal(Color.LightGray, Item(ctl, "GL_EDGE").ForeColor)
        Press(List(ctl), Keys.F5)
        Assert.NotEqual(Color.LightGray, Item(ctl, "GL_EDGE").ForeColor)
        ' The text filter (an input box) hides from the table the layers whose names hold one of its parts.
        CType(Member(ctl, "TabControl1"), TabControl).SelectedIndex = 1
        Dim grid As DataGridView = CType(Member(ctl, "DataGridViewLayertable"), DataGridView)
        Assert.Contains("AL", grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Tag)))
        Answering(Sub() Click(CType(Member(ctl, "ToolStripButtonFilter"), ToolStripItem)),
                  Sub(f)
                      Assert.Equal("DIM_;TELVOVAN_;_DOTS", f.Controls.OfType(Of TextBox)().First().Text)
                      f.Controls.OfType(Of TextBox)().First().Text = "AL_;_CENT"
                      f.Controls.OfType(Of Button)().First(Function(b) b.Text.Contains("OK")).PerformClick()
                  End Sub)
        Dim rows As List(Of String) = grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Tag)).ToList()
        Assert.DoesNotContain("AL", rows)
        Assert.Contains("ST", rows)
        Assert.DoesNotContain("CENT", grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.HeaderText))
        ' F5 in the table, and the filter list is kept for the next palette (saved when the palette set goes).
        Dim woText As Func(Of String) = Function() grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Tag) = "WO").Cells("TEXT").ToolTipText
        Assert.Equal("WO_TEXT (Holz Text)", woText())
        AddLine("WO_TEXT")
        Press(grid, Keys.F5)
        ' Now a drawing layer (without a description of its own).
        Assert.Equal("WO_TEXT ()", woText())
        CType(ModuleField("basInit", "psLayers"), PaletteSet).Dispose()
        Assert.Equal("AL_;_CENT", Registry.GetValue("HKEY_CURRENT_USER\Software\CALDATEC\TELVOVAN-Tools\clsLayers", "Filterlist", Nothing))
        Dim ctl2 As Object = OpenLayers()
        Assert.Equal("AL_;_CENT", CStr(ctl2.Filterlist))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub SwitchButtons_SetTheMaterialAndLineKindSwitches_WhichSetMatFollows()
        If RanInChild(GetType(LayersPaletteTests)) Then Return
        Dim ctl As Object = OpenLayers()
        Dim button As Func(Of String, ToolStripButton) = Function(n) CType(Member(ctl, "ToolStripButton" & n), ToolStripButton)
        Assert.True(CType(Member(ctl, "ToolStripSwitch"), ToolStrip).Visible)
        ' Loading writes the switches back: unset counts as off.
        Assert.Equal("OFF", Users(3))
        Assert.Equal("OFF", Users(4))
        Assert.True(button("MatOff").Checked AndAlso button("LtOff").Checked)
        For Each m As String() In {New String() {"Steel", "ST"}, New String() {"Cns", "CN"}, New String() {"Alu", "AL"}, New String() {"Gm", "GM"}, New String() {"Pl", "PL"},
                                   New String() {"Wo", "WO"}, New String() {"Gl", "GL"}, New String() {"Wa", "WA"}, New String() {"Vi", "VI"}, New String() {"MatOff", "OFF"}}
            Click(button(m(0)))
            Assert.Equal(m(1), Users(3))
            Assert.True(button(m(0)).Checked, m(0))
        Next
        For Each l As String() In {New String() {"Cont", "CONT"}, New String() {"Edge", "EDGE"}, New String() {"Hidd", "HIDD"}, New String() {"Cent", "CENT"},
                                   New String() {"Text", "TEXT"}, New String() {"Hatch", "HATCH"}, New String() {"LtOff", "OFF"}}
            Click(button(l(0)))
            Assert.Equal(l(1), Users(4))
            Assert.True(button(l(0)).Checked, l(0))
        Next
        ' One material and one line kind are marked at a time.
        Click(button("Alu"))
        Click(button("Hidd"))
        Assert.Equal({"ToolStripButtonAlu", "ToolStripButtonHidd"}, CType(Member(ctl, "ToolStripSwitch"), ToolStrip).Items.OfType(Of ToolStripButton)().Where(Function(b) b.Checked).Select(Function(b) b.Name).ToArray())
        ' The switches choose the layer the material commands draw on: AL_HIDD from the layer standard.
        Run("MBA_SetMatC", "edge")
        Assert.Equal("AL_HIDD", CurrentLayer())
        Assert.Equal(3S, Layer("AL_HIDD").Color.ColorIndex)
        Assert.Equal("Aluminium Verdeckt", Layer("AL_HIDD").Description)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Reload_KeepsTheLineKindSwitch_AndBuildsTheCurrentLayerStripOnce()
        If RanInChild(GetType(LayersPaletteTests)) Then Return
        Dim ctl As Object = OpenLayers()
        Click(CType(Member(ctl, "ToolStripButtonMatOff"), ToolStripItem))
        Click(CType(Member(ctl, "ToolStripButtonEdge"), ToolStripItem))
        ' The palette opened again (MBA_LAYERS) reads the switches back: the line kind stays with no material.
        ctl.Loading()
        Assert.Equal("EDGE", Users(4))
        Assert.True(CType(Member(ctl, "ToolStripButtonEdge"), ToolStripButton).Checked)
        Assert.Equal(6, CType(Member(ctl, "TextBoxCLayer"), Control).Controls.Count)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Table_FilterSwitchedOffWithASemicolon_ShowsAll_AndAFilterHidingAllShowsAnEmptyTable()
        If RanInChild(GetType(LayersPaletteTests)) Then Return
        AddLine("DIM_PS")
        Dim ctl As Object = OpenLayers()
        CType(Member(ctl, "TabControl1"), TabControl).SelectedIndex = 1
        Dim grid As DataGridView = CType(Member(ctl, "DataGridViewLayertable"), DataGridView)
        Dim rows As Func(Of List(Of String)) = Function() grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Tag)).ToList()
        Assert.DoesNotContain("DIM", rows())
        ' As the filter dialog says: ";" switches the filter off.
        ctl.Filterlist = ";"
        Press(grid, Keys.F5)
        Assert.Contains("DIM", rows())
        ctl.Filterlist = "_"
        Press(grid, Keys.F5)
        Assert.Empty(rows())
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub SwitchStrip_IsHiddenBelowLicenceLevel2()
        If RanInChild(GetType(LayersPaletteTests)) Then Return
        Dim ctl As Object = OpenLayers(licenceCheck:=True)
        Assert.False(CType(Member(ctl, "ToolStripSwitch"), ToolStrip).Visible)
        Assert.True(CType(Member(ctl, "ToolStripCmd1"), ToolStrip).Visible)
    End Sub

    <Fact>
    Public Sub MLeaderButtons_OpenLayerXml_AndPickFreezeButtons_WorkOnTheDrawing()
        If RanInChild(GetType(LayersPaletteTests)) Then Return
        Dim ctl As Object = OpenLayers()
        ' Multileader layers: named like the multileader styles.
        Dim style As String
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            style = CType(tr.GetObject(Db.MLeaderStyleDictionaryId, OpenMode.ForRead), DBDictionary).Cast(Of DBDictionaryEntry)().First().Key
        End Using
        AddLine(style)
        Click(CType(Member(ctl, "ToolStripButton31"), ToolStripItem))
        Assert.True(Layer(style).IsOff)
        Click(CType(Member(ctl, "ToolStripButton22"), ToolStripItem))
        Assert.False(Layer(style).IsOff)
        ' Another layer table: chosen in the file dialog, kept in the registry, listed at once.
        Dim xml As String = IO.Path.Combine(Home, "Office-Layers.xml")
        File.WriteAllText(xml, "<Layers><Layer><Layername>XX_OFFICE</Layername><Description>Büro</Description><Color>5</Color><Linetype>Continuous</Linetype>" &
                          "<Plottable>True</Plottable><FrozenViewport>False</FrozenViewport><Frozen>False</Frozen><LayerOn>True</LayerOn><Locked>False</Locked></Layer></Layers>")
        Answering(Sub() Click(CType(Member(ctl, "ToolStripButtonOpenXml"), ToolStripItem)),
                  Sub(f)
                      Dim all As New List(Of Control)
                      Dim walk As Action(Of Control) = Sub(c)
                                                           all.Add(c)
                                                           For Each ch As Control In c.Controls
                                                               walk(ch)
                                                           Next
                                                       End Sub
                      walk(f)
                      all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = xml
                      all.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                  End Sub)
        Assert.Equal(xml, Registry.GetValue("HKEY_CURRENT_USER\Software\CALDATEC\MBA-Tools\clsLayers", "XmlFile", Nothing))
        Assert.Equal(Color.LightGray, Item(ctl, "XX_OFFICE").ForeColor)
        Assert.Null(Item(ctl, "ST_CONT"))
        ' Pick freeze / thaw all: the buttons send the plug-in's commands, which ask for the object.
        Dim h As String = AddLine("ST_EDGE")
        Host.Input = New StringReader(h & vbLf)
        Click(CType(Member(ctl, "ToolStripButton8"), ToolStripItem))
        Assert.True(Layer("ST_EDGE").IsFrozen)
        Click(CType(Member(ctl, "ToolStripButton9"), ToolStripItem))
        Assert.False(Layer("ST_EDGE").IsFrozen)
        Assert.Contains("TELVOVAN_PFRIEZE", Host.CommandLog, StringComparer.OrdinalIgnoreCase)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub DoubleClick_MakesTheLayerCurrent_OrMovesThePickFirstObjectsOntoIt()
        If RanInChild(GetType(LayersPaletteTests)) Then Return
        Dim h As String = AddLine("ST_EDGE")
        AddLine("AL_HIDD")
        Dim ctl As Object = OpenLayers()
        DoubleClickOn(ctl, "AL_HIDD")
        Assert.Equal("AL_HIDD", CurrentLayer())
        Assert.Equal(Color.LightBlue, Item(ctl, "AL_HIDD").BackColor)
        ' A layer of the standard not yet in the drawing is made from it.
        DoubleClickOn(ctl, "GL_CENT")
        Assert.Equal("GL_CENT", CurrentLayer())
        Assert.Equal(140S, Layer("GL_CENT").Color.ColorIndex)
        ' With objects picked first, they go onto the layer and the current layer stays.
        Dim ed As ZwSoft.ZwCAD.EditorInput.Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim line As ObjectId = Db.GetObjectId(False, New Handle(Convert.ToInt64(h, 16)), 0)
        ed.SetImpliedSelection(New ObjectId() {line})
        DoubleClickOn(ctl, "AL_HIDD")
        Assert.Equal("AL_HIDD", EntityLayer(line))
        Assert.Equal("GL_CENT", CurrentLayer())
        ' The same in the table.
        CType(Member(ctl, "TabControl1"), TabControl).SelectedIndex = 1
        ed.SetImpliedSelection(New ObjectId() {line})
        Dim grid As DataGridView = CType(Member(ctl, "DataGridViewLayertable"), DataGridView)
        Dim cell As DataGridViewCell = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Tag) = "ST").Cells("EDGE")
        ' A layer only in the standard: the objects stay where they are.
        Dim woEdge As DataGridViewCell = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Tag) = "WO").Cells("EDGE")
        grid.ClearSelection()
        woEdge.Selected = True
        Raise(grid, "OnCellContentDoubleClick", New DataGridViewCellEventArgs(woEdge.ColumnIndex, woEdge.RowIndex))
        Assert.Equal("AL_HIDD", EntityLayer(line))
        Assert.Null(Layer("WO_EDGE"))
        grid.ClearSelection()
        cell.Selected = True
        Raise(grid, "OnCellContentDoubleClick", New DataGridViewCellEventArgs(cell.ColumnIndex, cell.RowIndex))
        Assert.Equal("ST_EDGE", EntityLayer(line))
        ed.SetImpliedSelection(New ObjectId() {})
        cell.Selected = True
        Raise(grid, "OnCellContentDoubleClick", New DataGridViewCellEventArgs(cell.ColumnIndex, cell.RowIndex))
        Assert.Equal("ST_EDGE", CurrentLayer())
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub PickFirstObjectsOnTwoLayers_AButtonSwitchesBothLayers()
        If RanInChild(GetType(LayersPaletteTests)) Then Return
        Dim lines As String() = {AddLine("ST_EDGE"), AddLine("AL_HIDD"), AddLine("ST_EDGE")}
        Dim ctl As Object = OpenLayers()
        Application.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(lines.Select(Function(h) Db.GetObjectId(False, New Handle(Convert.ToInt64(h, 16)), 0)).ToArray())
        Click(CType(Member(ctl, "ToolStripButtonLayOffL"), ToolStripItem))
        Assert.True(Layer("ST_EDGE").IsOff)
        Assert.True(Layer("AL_HIDD").IsOff)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub List_FollowsTheDrawing_TheSelection_AndTheCurrentLayer()
        If RanInChild(GetType(LayersPaletteTests)) Then Return
        Dim h As String = AddLine("AL_HIDD")
        AddLine("ST_EDGE")
        Dim first As Document = Application.DocumentManager.MdiActiveDocument
        Dim ctl As Object = OpenLayers()
        ' Objects picked in the drawing mark their layers; with none picked the current layer is marked.
        Dim ed As ZwSoft.ZwCAD.EditorInput.Editor = first.Editor
        ed.SetImpliedSelection(New ObjectId() {Db.GetObjectId(False, New Handle(Convert.ToInt64(h, 16)), 0)})
        Assert.Equal(Color.LemonChiffon, Item(ctl, "AL_HIDD").BackColor)
        Assert.NotEqual(Color.LemonChiffon, Item(ctl, "ST_EDGE").BackColor)
        ed.SetImpliedSelection(New ObjectId() {})
        Assert.Equal(Color.Transparent, Item(ctl, "AL_HIDD").BackColor)
        Assert.Equal(Color.LightBlue, Item(ctl, "0").BackColor)
        ' A new current layer set outside a command shows at once.
        Application.SetSystemVariable("CLAYER", "ST_EDGE")
        Assert.Equal(Color.LightBlue, Item(ctl, "ST_EDGE").BackColor)
        Assert.Equal(Color.Transparent, Item(ctl, "0").BackColor)
        Assert.StartsWith("ST_EDGE (", CurrentLayerStrip(ctl, "CLAYER").Text)
        ' Another drawing: the list is read from it; back again, the first one's.
        Host.NewDocument()
        Assert.Equal(Color.LightGray, Item(ctl, "AL_HIDD").ForeColor)
        Application.DocumentManager.MdiActiveDocument = first
        Assert.NotEqual(Color.LightGray, Item(ctl, "AL_HIDD").ForeColor)
        ' A command that makes and sets a layer (the palette opened more than 2 s before, no layer changed since):
        ' the list is read again (Timer3) and the current layer shown once the command has ended (Timer4).
        Run("w_lay")
        Assert.Null(Item(ctl, "WIPEOUT"))
        Assert.True(PumpUntil(Function() Item(ctl, "WIPEOUT") IsNot Nothing AndAlso Item(ctl, "WIPEOUT").BackColor = Color.LightBlue, 15))
        Assert.StartsWith("WIPEOUT (", CurrentLayerStrip(ctl, "CLAYER").Text)
        ' Only the current layer changed in a command: shown when it has ended and the layers were quiet (Timer4).
        Run("SETVAR", "CLAYER", "AL_HIDD")
        Assert.Equal("AL_HIDD", CurrentLayer())
        Assert.StartsWith("WIPEOUT (", CurrentLayerStrip(ctl, "CLAYER").Text)
        Assert.True(PumpUntil(Function() CurrentLayerStrip(ctl, "CLAYER").Text.StartsWith("AL_HIDD ("), 15))
        Assert.Equal(Color.LightBlue, Item(ctl, "AL_HIDD").BackColor)
        Assert.Empty(Host.Errors)
    End Sub

End Class
