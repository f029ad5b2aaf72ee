Imports System.Reflection
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Windows
Imports ZwcadStandin

''' <summary>The object explorer (MBA_OBJEXPLORER), labels and positions.</summary>
Public Class ObjectExplorerTests
    Implements IDisposable

    ''' <summary>
    ''' In the child: the palette window is destroyed when the test ends, so its controls are disposed on the UI thread
    ''' (Mono's finalizer would otherwise dispose the search combo at exit and fail in GDI+).
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Home Is Nothing OrElse Plugin Is Nothing Then Return
        Dim ps As PaletteSet = CType(ModuleField("basInit", "psObjExp"), PaletteSet)
        If ps IsNot Nothing Then ps.Dispose()
    End Sub

    ''' <summary>The active drawing as the plug-in's COM calls see it.</summary>
    Private Shared Function Pt(x As Double, y As Double) As Double()
        Return New Double() {x, y, 0}
    End Function

    ''' <summary>
    ''' A drawing saved under Home\name.dwg with: profile blocks PRF1 (attribute PRF) inserted twice, a screw SC_M12
    ''' (attributes), a group "GE-Frame" holding a block whose nested TELVOVAN_DEF names it, and a line.
    ''' Returns the handles: profile 1, profile 2, screw, group member, line.
    ''' </summary>
    Friend Shared Function MakeDrawing(name As String) As String()
        Dim d As ZWCAD.ZcadDocument = PdDoc()
        Dim prf As ZWCAD.ZcadBlock = d.Blocks.Add(Pt(0, 0), "PRF1")
        prf.AddLine(Pt(0, 0), Pt(100, 0))
        prf.AddLine(Pt(100, 0), Pt(100, 50))
        prf.AddAttribute(2.5, ZWCAD.ZcAttributeMode.zcAttributeModeNormal, "Profil", Pt(0, 0), "PRF", "HEA 100")
        Dim scr As ZWCAD.ZcadBlock = d.Blocks.Add(Pt(0, 0), "SC_M12")
        scr.AddCircle(Pt(0, 0), 6)
        scr.AddAttribute(2.5, ZWCAD.ZcAttributeMode.zcAttributeModeNormal, "Typ", Pt(0, 0), "TXT", "M12x40")
        Dim def As ZWCAD.ZcadBlock = d.Blocks.Add(Pt(0, 0), "TELVOVAN_DEF")
        def.AddAttribute(2.5, ZWCAD.ZcAttributeMode.zcAttributeModeInvisible, "Name", Pt(0, 0), "NAME", "GE-Frame 1")
        Dim frame As ZWCAD.ZcadBlock = d.Blocks.Add(Pt(0, 0), "FRAME1")
        frame.AddLine(Pt(0, 0), Pt(0, 200))
        frame.InsertBlock(Pt(0, 0), "TELVOVAN_DEF", 1, 1, 1, 0)
        Dim ms As ZWCAD.ZcadModelSpace = d.ModelSpace
        Dim p1 As ZWCAD.ZcadBlockReference = ms.InsertBlock(Pt(0, 0), "PRF1", 1, 1, 1, 0)
        Dim p2 As ZWCAD.ZcadBlockReference = ms.InsertBlock(Pt(300, 0), "PRF1", 1, 1, 1, 0)
        Dim s As ZWCAD.ZcadBlockReference = ms.InsertBlock(Pt(50, 100), "SC_M12", 1, 1, 1, 0)
        Dim f As ZWCAD.ZcadBlockReference = ms.InsertBlock(Pt(500, 0), "FRAME1", 1, 1, 1, 0)
        Dim ln As ZWCAD.ZcadLine = ms.AddLine(Pt(0, -50), Pt(100, -50))
        d.Groups.Add("GE-Frame").AppendItems(New Object() {f})
        d.SaveAs(IO.Path.Combine(Home, name & ".dwg"))
        Return {p1.Handle, p2.Handle, s.Handle, f.Handle, ln.Handle}
    End Function

    ''' <summary>The palette as MBA_OBJEXPLORER builds it behind its licence check (level 3).</summary>
    Private Shared Function OpenExplorer() As Object
        Return OpenPalette("clsObjectExplorer", "Objektexplorer", "MBA_OBJEXPLORER", "0F90FBE3-AE00-471F-855C-68F8F69906DE", "psObjExp", "myCtrlObjExp", New Size(290, 550))
    End Function

    Private Shared Function Tree(ctl As Object) As TreeView
        Return CType(Member(ctl, "TreeViewObjects"), TreeView)
    End Function

    Private Shared Function Dump(n As TreeNodeCollection, ind As String) As String
        Dim s As String = ""
        For Each x As TreeNode In n
            s &= ind & x.Text & " [" & CStr(x.Tag) & "] img=" & x.ImageIndex & vbLf & Dump(x.Nodes, ind & "  ")
        Next
        Return s
    End Function

    ''' <summary>Clicks Reload and waits until the tree is filled (the fill runs on a thread that hands it to the UI).</summary>
    Private Shared Sub Reload(ctl As Object)
        Click(CType(Member(ctl, "ToolStripButtonReload"), ToolStripItem))
        Assert.True(PumpUntil(Function() Tree(ctl).Nodes.Count > 0 AndAlso Not CBool(Member(ctl, "ThreadWorking"))))
    End Sub

    ''' <summary>The model space nodes (below the drawing and Modell).</summary>
    Private Shared Function ModelNodes(ctl As Object) As List(Of TreeNode)
        Return Tree(ctl).Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode)().ToList()
    End Function

    Private Shared Function NodeOf(ctl As Object, handle As String) As TreeNode
        Dim all As New List(Of TreeNode)
        Dim walk As Action(Of TreeNodeCollection) = Sub(ns)
                                                        For Each n As TreeNode In ns
                                                            all.Add(n)
                                                            walk(n.Nodes)
                                                        Next
                                                    End Sub
        walk(Tree(ctl).Nodes)
        Return all.FirstOrDefault(Function(n) String.Equals(CStr(n.Tag), handle, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Shared Function Properties(ctl As Object) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For Each i As ListViewItem In CType(Member(ctl, "ListViewProperties"), ListView).Items
            d(i.Text) = If(i.SubItems.Count > 1, i.SubItems(1).Text, "")
        Next
        Return d
    End Function

    Private Shared Function Ent(handle As String) As ZWCAD.ZcadEntity
        Return CType(PdDoc().HandleToObject(handle), ZWCAD.ZcadEntity)
    End Function

    Private Shared Function Managed(handle As String) As Entity
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Return CType(tr.GetObject(Db.GetObjectId(False, New Handle(Convert.ToInt64(handle, 16)), 0), OpenMode.ForRead), Entity)
        End Using
    End Function

    <Fact>
    Public Sub Tree_Properties_Show_PickAndFastSearch()
        If RanInChild(GetType(ObjectExplorerTests)) Then Return
        Dim h As String() = MakeDrawing("Plan")
        Dim ctl As Object = OpenExplorer()
        Reload(ctl)
        ' Groups first, then the blocks of model space that are in no group; kinds from names and attributes.
        Assert.EndsWith("Plan.dwg", Tree(ctl).Nodes(0).Text)
        Assert.Equal({"GE-Frame (Gruppe)", "PRF1 (Block)", "PRF1 (Block)", "SC_M12 - M12x40 (Block)"}, ModelNodes(ctl).Select(Function(n) n.Text).ToArray())
        Assert.Equal("FRAME1 (Block)", NodeOf(ctl, h(3)).Text)
        Assert.Equal(10, NodeOf(ctl, h(3)).ImageIndex)
        Assert.Equal(13, NodeOf(ctl, h(2)).ImageIndex)
        Assert.Equal("Total Blöcke: 4 (davon in Gruppen: 1 )", CType(Member(ctl, "Label1"), Label).Text)
        Assert.Equal("Total Gruppen: 1", CType(Member(ctl, "Label2"), Label).Text)
        ' A block's node opens to the objects of its definition.
        NodeOf(ctl, h(0)).Expand()
        Assert.Equal({"AcDbAttributeDefinition", "AcDbLine", "AcDbLine"}, NodeOf(ctl, h(0)).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
        ' The property list of the selected object, with its attributes.
        Tree(ctl).SelectedNode = NodeOf(ctl, h(0))
        Dim p As Dictionary(Of String, String) = Properties(ctl)
        Assert.Equal(h(0), p("Objekt-ID"))
        Assert.Equal("PRF1", p("Blockname"))
        Assert.Equal("Ja", p("Sichtbar"))
        Assert.Equal("0", p("Layer"))
        Assert.Equal("HEA 100", p("PRF"))
        ' Show: highlight and zoom onto it; Remove takes the highlight back.
        Click(CType(Member(ctl, "ToolStripButton1"), ToolStripItem))
        Assert.True(Managed(h(0)).IsHighlighted)
        Dim ctr As ZwSoft.ZwCAD.Geometry.Point3d = CType(Application.GetSystemVariable("VIEWCTR"), ZwSoft.ZwCAD.Geometry.Point3d)
        Assert.Equal(50.0, ctr.X, 3)
        Click(CType(Member(ctl, "ToolStripButtonUnselect"), ToolStripItem))
        Assert.False(Managed(h(0)).IsHighlighted)
        ' Pick an object in the drawing: its node is selected.
        Host.Input = New StringReader(h(1) & vbLf)
        Click(CType(Member(ctl, "ToolStripButtonSelect"), ToolStripItem))
        Assert.Equal(h(1), CStr(Tree(ctl).SelectedNode.Tag))
        ' Fast search: the hits in the combo, back and forward go round them.
        Dim search As ToolStripComboBox = CType(Member(ctl, "ToolStripComboBoxSearch"), ToolStripComboBox)
        search.Text = "PRF1"
        Raise(search.ComboBox, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Equal(2, search.Items.Count)
        Assert.Equal(h(0), CStr(Tree(ctl).SelectedNode.Tag))
        Click(CType(Member(ctl, "ToolStripButtonFor"), ToolStripItem))
        Assert.Equal(h(1), CStr(Tree(ctl).SelectedNode.Tag))
        Click(CType(Member(ctl, "ToolStripButtonFor"), ToolStripItem))
        Assert.Equal(h(0), CStr(Tree(ctl).SelectedNode.Tag))
        Click(CType(Member(ctl, "ToolStripButtonBack"), ToolStripItem))
        Assert.Equal(h(1), CStr(Tree(ctl).SelectedNode.Tag))
        ' The tree belongs to its drawing: switched off while another drawing is active.
        Dim plan As Document = Application.DocumentManager.MdiActiveDocument
        Host.NewDocument()
        Assert.False(Tree(ctl).Enabled)
        Application.DocumentManager.MdiActiveDocument = plan
        Assert.True(Tree(ctl).Enabled)
        Assert.Empty(Host.Errors)
    End Sub

    ''' <summary>Double-clicks the property row caption (as the user edits it).</summary>
    Private Shared Sub EditProperty(ctl As Object, caption As String)
        Dim lv As ListView = CType(Member(ctl, "ListViewProperties"), ListView)
        lv.SelectedItems.Clear()
        lv.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = caption).Selected = True
        Raise(lv, "OnDoubleClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub PropertyDialogs_EditLayerColourLinetypeVisibilityAndAttributes()
        If RanInChild(GetType(ObjectExplorerTests)) Then Return
        Dim h As String() = MakeDrawing("Plan")
        PdDoc().Layers.Add("ST_EDGE")
        PdDoc().Linetypes.Load("HIDDEN", IO.Path.Combine(InstallDir, "zwcad", "Support", "acadiso.lin"))
        Dim ctl As Object = OpenExplorer()
        Reload(ctl)
        Tree(ctl).SelectedNode = NodeOf(ctl, h(0))
        ' Layer: the layer dialog lists the drawing's layers.
        Dim seen As List(Of String) = Answering(Sub() EditProperty(ctl, "Layer"),
            Sub(f)
                Dim lb As ListBox = All(f).OfType(Of ListBox)().First()
                Assert.Equal("0", CStr(lb.SelectedItem))
                lb.SelectedItem = "ST_EDGE"
                All(f).OfType(Of Button)().First(Function(b) b.Name = "OK_Button").PerformClick()
            End Sub)
        Assert.Single(seen)
        Assert.Equal("ST_EDGE", Ent(h(0)).Layer)
        Assert.Equal("ST_EDGE", Properties(ctl)("Layer"))
        ' Colour and linetype: the host's dialogs.
        Answering(Sub() EditProperty(ctl, "Farbe"),
            Sub(f)
                CType(All(f).First(Function(c) c.Name = "ColorIndex"), NumericUpDown).Value = 3
                All(f).OfType(Of Button)().First(Function(b) b.Name = "OK").PerformClick()
            End Sub)
        Assert.Equal(3S, Managed(h(0)).ColorIndex)
        Answering(Sub() EditProperty(ctl, "Linientyp"),
            Sub(f)
                CType(All(f).First(Function(c) c.Name = "Linetypes"), ListBox).SelectedItem = "HIDDEN"
                All(f).OfType(Of Button)().First(Function(b) b.Name = "OK").PerformClick()
            End Sub)
        Assert.Equal("HIDDEN", Managed(h(0)).Linetype)
        ' An attribute: typed in an input box.
        Answering(Sub() EditProperty(ctl, "PRF"),
            Sub(f)
                Dim box As TextBox = All(f).OfType(Of TextBox)().First()
                Assert.Equal("HEA 100", box.Text)
                box.Text = "HEB 120"
                All(f).OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
            End Sub)
        Assert.Equal("HEB 120", CStr(CType(CType(Ent(h(0)), ZWCAD.ZcadBlockReference).GetAttributes(), Object())(0).TextString))
        Assert.Equal("HEB 120", Properties(ctl)("PRF"))
        ' Attributes in the CAD's own editor: the context menu sends EATTEDIT for the object.
        Click(CType(Member(ctl, "ToolStripMenuItemAttrib"), ToolStripItem))
        Assert.Contains("_.EATTEDIT (handent """ & h(0) & """)", Host.NotAvailable)
        ' Visibility: switched off; the invisible objects are found; switched on again.
        EditProperty(ctl, "Sichtbar")
        Assert.False(Ent(h(0)).Visible)
        Assert.Equal("Nein", Properties(ctl)("Sichtbar"))
        Tree(ctl).SelectedNode = NodeOf(ctl, h(1))
        Click(CType(Member(ctl, "ToolStripButtonUnvisible"), ToolStripItem))
        Dim search As ToolStripComboBox = CType(Member(ctl, "ToolStripComboBoxSearch"), ToolStripComboBox)
        Assert.Equal(1, search.Items.Count)
        Assert.Equal(h(0), CStr(Tree(ctl).SelectedNode.Tag))
        EditProperty(ctl, "Sichtbar")
        Assert.True(Ent(h(0)).Visible)
        ' New note: it needs a row of the list chosen.
        CType(Member(ctl, "ListViewProperties"), ListView).SelectedItems.Clear()
        Dim said As String = ""
        Answering(Sub() Click(CType(Member(ctl, "ToolStripButtonNewNote"), ToolStripItem)),
                  Sub(f)
                      said = MessageText(f)
                      f.Close()
                  End Sub)
        Assert.Equal("Es ist kein Objekt ausgewählt", said)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Filter_BlockList_IdenticalBlocks_AndPositionLabels()
        If RanInChild(GetType(ObjectExplorerTests)) Then Return
        Dim h As String() = MakeDrawing("Plan")
        LabelsTests.WritePosDb(PdDoc().FullName, LabelsTests.Row(h(0), "12", "Stütze", "", "S235", "2", "2500"))
        Dim ctl As Object = OpenExplorer()
        Reload(ctl)
        ' The filter dialog: only one kind of object, then only the objects picked in the drawing.
        Click(CType(Member(ctl, "ToolStripButtonFilter"), ToolStripItem))
        Dim filter As Form = CType(Member(ctl, "frmFilterDialog"), Form)
        Dim kinds As ComboBox = CType(Member(filter, "ComboBoxFilter"), ComboBox)
        Assert.Equal({"Alle anzeigen", "Andere Gruppe", "Block", "Schraube"}, kinds.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray())
        kinds.SelectedIndex = 3
        CType(Member(filter, "OK_Button"), Button).PerformClick()
        Assert.Equal({"SC_M12 - M12x40 (Block)"}, ModelNodes(ctl).Select(Function(n) n.Text).ToArray())
        Click(CType(Member(ctl, "ToolStripButtonFilter"), ToolStripItem))
        filter = CType(Member(ctl, "frmFilterDialog"), Form)
        CType(Member(filter, "ComboBoxFilter"), ComboBox).SelectedIndex = 0
        Host.Input = New StringReader(h(1) & " " & h(3) & vbLf)
        CType(Member(filter, "ButtonSelect"), Button).PerformClick()
        Assert.Equal("2 Objekte gewählt", CType(Member(filter, "TextBoxStatus"), TextBox).Text)
        CType(Member(filter, "OK_Button"), Button).PerformClick()
        Assert.Equal({"GE-Frame (Gruppe)", "PRF1 (Block)"}, ModelNodes(ctl).Select(Function(n) n.Text).ToArray())
        Assert.Equal(h(1), CStr(ModelNodes(ctl)(1).Tag))
        ' Show all again.
        Click(CType(Member(ctl, "ToolStripButton2"), ToolStripItem))
        Assert.Equal(4, ModelNodes(ctl).Count)
        ' The fast search also finds objects by their part-list data (position file).
        Dim search As ToolStripComboBox = CType(Member(ctl, "ToolStripComboBoxSearch"), ToolStripComboBox)
        search.Text = "Stütze"
        Raise(search.ComboBox, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Equal(1, search.Items.Count)
        Assert.Equal(h(0), CStr(Tree(ctl).SelectedNode.Tag))
        ' The list of blocks and groups: one row per block name with its count and position data.
        Click(CType(Member(ctl, "ToolStripButtonShowList"), ToolStripItem))
        Dim list As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "frmObjExBlockList")
        Dim rows As List(Of DataRowView) = CType(CType(Member(list, "DataGridView1"), DataGridView).DataSource, DataView).Cast(Of DataRowView)().ToList()
        Dim prf As DataRowView = rows.Single(Function(r) CStr(r("Blockname")) = "PRF1")
        Assert.Equal(2, CInt(prf("Stk")))
        Assert.Equal({"", "12"}, CStr(prf("PosNr")).Split(";"c).OrderBy(Function(x) x).ToArray())
        Assert.Equal({h(0), h(1)}, CStr(prf("Referenz")).Split(";"c).OrderBy(Function(x) x).ToArray())
        Assert.Equal({"FRAME1", "PRF1", "SC_M12"}, rows.Select(Function(r) CStr(r("Blockname"))).OrderBy(Function(n) n).ToArray())
        Assert.Equal("Anzahl Blöcke: 4", CType(Member(list, "Label2"), Label).Text)
        ' Ticked rows go into a table in the drawing, at a picked point.
        Click(CType(Member(list, "ToolStripButtonSelectAll"), ToolStripItem))
        Host.Input = New StringReader("0,-200" & vbLf)
        Click(CType(Member(list, "ToolStripButton1"), ToolStripItem))
        Dim table As Object = PdEntities(PdDoc().ModelSpace, "AcDbTable").Single()
        Assert.Equal(5, CInt(table.Rows))
        Assert.Contains("PRF1", Enumerable.Range(2, 3).Select(Function(r) CStr(table.GetText(r, 0))))
        list.Close()
        ' Identical blocks: every insert of the selected node's block is marked; labels then go on all of them,
        ' a position label where the position file knows the object, a description label elsewhere.
        Tree(ctl).SelectedNode = NodeOf(ctl, h(0))
        Click(CType(Member(ctl, "ToolStripMenuItemIdent"), ToolStripItem))
        Assert.Equal(Color.LightBlue, NodeOf(ctl, h(1)).BackColor)
        Assert.Equal(Color.LightBlue, NodeOf(ctl, h(0)).BackColor)
        Assert.NotEqual(Color.LightBlue, NodeOf(ctl, h(2)).BackColor)
        Click(CType(Member(ctl, "ToolStripButtonLabelPos"), ToolStripItem))
        Assert.Single(LabelsTests.BlocksNamed("$'Pos" & h(0) & "-"))
        Assert.Empty(LabelsTests.BlocksNamed("$'Pos" & h(1) & "-"))
        Assert.Single(PdEntities(PdDoc().ModelSpace, "AcDbMText").Where(Function(t) CStr(t.TextString) = "HEA 100"))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub EmptyDrawing_ShowsItsTreeWithAnEmptyModelSpace()
        If RanInChild(GetType(ObjectExplorerTests)) Then Return
        Dim ctl As Object = OpenExplorer()
        Click(CType(Member(ctl, "ToolStripButtonReload"), ToolStripItem))
        Assert.True(PumpUntil(Function() Tree(ctl).Nodes.Count > 0 AndAlso Not CBool(Member(ctl, "ThreadWorking")), 15))
        Assert.Equal("Modell", Tree(ctl).Nodes(0).Nodes(0).Text)
        Assert.Empty(ModelNodes(ctl))
        Assert.Empty(Host.Errors)
    End Sub

    ''' <summary>Each filter combo of a list tab sits above its shown column, as wide as it.</summary>
    Private Shared Sub CombosOverColumns(grid As DataGridView, panel As Control)
        Dim combos As List(Of ComboBox) = panel.Controls.OfType(Of ComboBox)().ToList()
        Dim shown As List(Of DataGridViewColumn) = grid.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).ToList()
        Assert.Equal(shown.Select(Function(c) c.HeaderText).ToArray(), combos.Select(Function(c) CStr(c.Tag)).ToArray())
        Dim left As Integer = grid.RowHeadersWidth
        For Each c As DataGridViewColumn In shown
            Dim cb As ComboBox = combos.Single(Function(x) CStr(x.Tag) = c.HeaderText)
            Assert.Equal({left, c.Width}, {cb.Left, cb.Width})
            left += c.Width
        Next
    End Sub

    <Fact>
    Public Sub BlockList_FilterCombosStayOverTheirColumns_OnBothTabs()
        If RanInChild(GetType(ObjectExplorerTests)) Then Return
        MakeDrawing("Plan")
        Dim ctl As Object = OpenExplorer()
        Reload(ctl)
        Click(CType(Member(ctl, "ToolStripButtonShowList"), ToolStripItem))
        Dim list As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "frmObjExBlockList")
        ' Blocks: the hidden block name column has no combo; a column made wider takes its combo along.
        Dim g1 As DataGridView = CType(Member(list, "DataGridView1"), DataGridView)
        g1.Columns("Stk").Width = g1.Columns("Stk").Width + 40
        CombosOverColumns(g1, CType(Member(list, "PanelTop1"), Control))
        ' Attributes: every column has its combo, also after the tab was entered again.
        Dim tab2 As Control = CType(Member(list, "TabPage2"), Control)
        Raise(tab2, "OnEnter", EventArgs.Empty)
        Raise(tab2, "OnEnter", EventArgs.Empty)
        Dim g2 As DataGridView = CType(Member(list, "DataGridView2"), DataGridView)
        g2.Columns("Wert").Width = g2.Columns("Wert").Width + 40
        CombosOverColumns(g2, CType(Member(list, "PanelTop2"), Control))
        list.Close()
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Filter_RefusedBeforeTheTreeIsLoaded_OpensOnceItIs()
        If RanInChild(GetType(ObjectExplorerTests)) Then Return
        Dim ctl As Object = OpenExplorer()
        Dim said As String = ""
        Answering(Sub() Click(CType(Member(ctl, "ToolStripButtonFilter"), ToolStripItem)),
                  Sub(f)
                      said = MessageText(f)
                      f.Close()
                  End Sub)
        Assert.Equal("Keine Objekte geladen oder vorhanden!", said)
        MakeDrawing("Plan")
        Reload(ctl)
        Click(CType(Member(ctl, "ToolStripButtonFilter"), ToolStripItem))
        Dim filter As Form = CType(Member(ctl, "frmFilterDialog"), Form)
        Assert.True(filter.Visible)
        filter.Close()
        Assert.Empty(Host.Errors)
    End Sub

End Class
