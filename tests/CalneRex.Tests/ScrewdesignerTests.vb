Imports Microsoft.Win32
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Windows
Imports ZwcadStandin

''' <summary>The screw designer (MBA_Screwdesigner / SCREWDESIGNER, clsScrewdesigner) on the stand-in's drawing.</summary>
Public Class ScrewdesignerTests

    ''' <summary>The catalogue folder an installation names in SCR\dbpath (a copy: saving writes SCR_MyScrew.xml).</summary>
    Private Shared Sub Installed()
        ' The folder path ends in "/" so that each file name can be appended directly below and so
        ' that the registry value names a folder with its trailing separator.
        Dim dir As String = IO.Path.Combine(Home, "Database") & "/"
        Directory.CreateDirectory(dir)
        For Each f As String In {"SCR_Designer.xml", "SCR_MyScrew.xml"}
            ' Both catalogue files are copied rather than used in place, because saving and
            ' deleting combinations rewrite SCR_MyScrew.xml and the tests read that copy back with
            ' a DataSet.
            File.Copy(IO.Path.Combine(InstallDir, "Database", f), dir & f)
        Next
        ' Registry.SetValue creates the HKEY_CURRENT_USER key if it is absent. It stores the
        ' copied folder under the value name dbpath.
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\SCR", "dbpath", dir)
    End Sub

    ''' <summary>The palette as MBA_Screwdesigner builds it behind its licence check (level 1).</summary>
    Private Shared Function OpenScrew() As Object
        ' "psScrew" is also the module field that Closed reads back from basInit to dispose the
        ' palette set. OpenScrew and Closed therefore belong together around each test.
        Return OpenPalette("clsScrewdesigner", "Schraubendesigner", "MBA_Screwdesigner", "b1602eca-80f2-46a5-8a55-5204d3620c02", "psScrew", "myCtrlScrew", New Size(300, 400))
    End Function

    ''' <summary>
    ''' C is a short alias for Member, so the many control lookups by name in the tests stay
    ''' readable.
    ''' </summary>
    Private Shared Function C(ctl As Object, name As String) As Object
        Return Member(ctl, name)
    End Function

    Private Shared Function Items(combo As Object) As String()
        ' Each combo item is turned into its ToString text in list order, so the assertions
        ' compare both the contents and the order of the entries.
        Return CType(combo, ComboBox).Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
    End Function

    ''' <summary>Clicks the catalogue list's entry with this key (a group's picture or a part's norm).</summary>
    Private Shared Sub Pick(ctl As Object, key As String)
        Dim lv As ListView = CType(C(ctl, "ListView"), ListView)
        ' Entries are matched on ListViewItem.Name, the key, not on the visible text. A group is
        ' found by its picture file name and a part by its norm.
        Dim it As ListViewItem = lv.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.Name = key)
        ' On a miss, the failure message lists every key currently in the list, which shows at
        ' which level of the catalogue the list stands.
        Assert.True(it IsNot Nothing, key & " not in " & String.Join(", ", lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Name)))
        ' The selection is cleared first. With Selected and FocusedItem both set, the list then
        ' holds exactly this one item as its selection and its focus when the handler runs.
        lv.SelectedItems.Clear()
        it.Selected = True
        lv.FocusedItem = it
        ' Setting Selected does not raise a click, so the form's ListView_Click handler is invoked
        ' directly.
        CallMember(ctl, "ListView_Click")
    End Sub

    ''' <summary>The catalogue's part: from the top of the list through its group and subgroup.</summary>
    Private Shared Sub PickPart(ctl As Object, group As String, subgroup As String, norm As String)
        ' Start first brings the list back to its top level. The group key can then be found
        ' however deep an earlier pick left the list.
        Click(C(ctl, "ToolStripButtonStart"))
        Pick(ctl, group)
        Pick(ctl, subgroup)
        Pick(ctl, norm)
    End Sub

    Private Shared Sub Click(item As Object)
        ' Anything that is not a ToolStripItem is cast to Button, so passing any other control
        ' type fails with InvalidCastException instead of being ignored.
        If TypeOf item Is ToolStripItem Then CType(item, ToolStripItem).PerformClick() Else CType(item, Button).PerformClick()
    End Sub

    ''' <summary>The clamping range: New picks its two points.</summary>
    Private Shared Sub NewJoint(ctl As Object, p1 As String, p2 As String)
        ' The two points are queued as input lines before New is clicked, because the point
        ' prompts read from Host.Input. A test further down ends the input after the first point
        ' to cancel the second prompt.
        Host.Input = New StringReader(p1 & vbLf & p2 & vbLf)
        Click(C(ctl, "ToolStripButtonNew"))
    End Sub

    ''' <summary>The drawing as the COM interface shows it.</summary>
    Private Shared Function Doc() As ZWCAD.ZcadDocument
        ' The managed active document exposes its COM document object, which these helpers query
        ' through the COM interface types.
        Return CType(ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.ZcadDocument, ZWCAD.ZcadDocument)
    End Function

    ''' <summary>The block references in model space whose names start with prefix.</summary>
    Private Shared Function Refs(prefix As String) As List(Of ZWCAD.ZcadBlockReference)
        Dim list As New List(Of ZWCAD.ZcadBlockReference)
        ' Model space is walked late-bound. Only block references are kept, and the name match is
        ' a prefix match, so "SC_SC_DIN 933_" finds the screw whatever its size and length.
        For Each e As Object In Doc().ModelSpace
            If TypeOf e Is ZWCAD.ZcadBlockReference AndAlso CStr(e.Name).StartsWith(prefix) Then list.Add(CType(e, ZWCAD.ZcadBlockReference))
        Next
        Return list
    End Function

    ''' <summary>An attribute's text by tag.</summary>
    Private Shared Function Att(br As ZWCAD.ZcadBlockReference, tag As String) As String
        For Each a As Object In CType(br.GetAttributes(), Object())
            ' Tags are compared case-insensitively and the first match wins. A missing tag returns
            ' Nothing, which then fails the equality assertion against the expected text.
            If String.Equals(CStr(a.TagString), tag, StringComparison.OrdinalIgnoreCase) Then Return CStr(a.TextString)
        Next
        Return Nothing
    End Function

    ''' <summary>The entities of a block definition, by COM object name (e.g. AcDbLine).</summary>
    Private Shared Function Inside(blockName As String, objectName As String) As List(Of Object)
        Dim list As New List(Of Object)
        For Each e As Object In Doc().Blocks.Item(blockName)
            ' ObjectName is compared exactly, so the caller must pass the full COM name such as
            ' AcDbLine or AcDbBlockReference.
            If CStr(e.ObjectName) = objectName Then list.Add(e)
        Next
        Return list
    End Function

    Private Shared Function Pt(p As Object) As String
        ' Only X and Y are used; any Z is ignored.
        Dim d As Double() = CType(p, Double())
        ' Invariant culture gives a dot as the decimal mark, and "0.###" keeps at most three
        ' decimals without trailing zeros. For example {-1.6, 0, 0} becomes "-1.6,0" and
        ' 31.60000001 becomes "31.6".
        Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.###},{1:0.###}", d(0), d(1))
    End Function

    ''' <summary>Head DIN 933 8.8 verzinkt, a washer on either side and a nut, on the clamping range p1-p2.</summary>
    Private Shared Sub Assembly(ctl As Object, p1 As String, p2 As String)
        ' The clamping range is set first, because choosing a part before it makes the designer
        ' ask for it (see BadEntries).
        NewJoint(ctl, p1, p2)
        PickPart(ctl, "SKTschrauben.bmp", "SKTschraubenohneSchaft.bmp", "DIN 933")
        PickPart(ctl, "Scheiben.bmp", "ScheibenohneFase.bmp", "DIN 125 A")
        ' The upper washer goes in with Einf_Oben. The lower washer and then the nut both go in
        ' with Einf_Unten, in that order, filling the S_o1, S_u1 and M_1 slots.
        Click(C(ctl, "Einf_Oben"))
        PickPart(ctl, "Scheiben.bmp", "ScheibenohneFase.bmp", "DIN 125 A")
        Click(C(ctl, "Einf_Unten"))
        PickPart(ctl, "Muttern.bmp", "SKTMuttern08d.bmp", "DIN 934")
        Click(C(ctl, "Einf_Unten"))
    End Sub

    <Fact>
    Public Sub Draw_InsertsScrewWashersAndNutAsBlocksWithTheirAttributes_Grouped_InViewOrHidden()
        ' Every test starts with this guard. Where RanInChild returns True the method ends at
        ' once, and Installed is handed to it as the setup step.
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenScrew()
        Assembly(ctl, "0,0", "30,0")
        Silently(Sub() Click(C(ctl, "ButtonDraw")))
        ' The prefix carries the length 45, the value that 30 + 5 + 1.6 + 1.6 + 6.5 = 44.7 rounds
        ' up to in the M8 table.
        Dim screw As List(Of ZWCAD.ZcadBlockReference) = Refs("SC_SC_DIN 933_M8_45_Stahl 8.8_verzinkt_")
        Assert.Single(screw)
        ' The screw's block starts under the head, behind the upper washer (1,6).
        Assert.Equal("-1.6,0", Pt(screw(0).InsertionPoint))
        ' The NAME attribute repeats the block's own name. NR is 0 for the screw, while the
        ' washers and the nut below carry 1, 3 and 5.
        Assert.Equal({screw(0).Name, "0", "M8", "45", "Stahl 8.8", "verzinkt", "DIN 933"}, {Att(screw(0), "NAME"), Att(screw(0), "NR"), Att(screw(0), "D"), Att(screw(0), "L"), Att(screw(0), "MAT"), Att(screw(0), "OBERFL"), Att(screw(0), "DIN")})
        Assert.NotEmpty(Inside(screw(0).Name, "AcDbLine"))
        ' Exactly one nested block reference inside the screw's definition carries the norm's
        ' name.
        Assert.Single(Inside(screw(0).Name, "AcDbBlockReference").Where(Function(b) CStr(b.Name) = "DIN 933"))
        Dim washers As List(Of ZWCAD.ZcadBlockReference) = Refs("SC_SH_DIN 125 A_M8_Stahl_verzinkt_")
        Assert.Equal(2, washers.Count)
        ' Both lists are sorted before comparing, since model-space order is not asserted. The
        ' washers sit on the two picked points, 0,0 and 30,0.
        Assert.Equal({"0,0", "30,0"}, washers.Select(Function(w) Pt(w.InsertionPoint)).OrderBy(Function(x) x).ToArray())
        Assert.Equal({"1", "3"}, washers.Select(Function(w) Att(w, "NR")).OrderBy(Function(x) x).ToArray())
        Dim nut As List(Of ZWCAD.ZcadBlockReference) = Refs("SC_NT_DIN 934_")
        Assert.Single(nut)
        ' Only X is checked: 31.6 is the clamping end 30 plus the lower washer's thickness 1.6.
        Assert.Equal("31.6", Pt(nut(0).InsertionPoint).Split(","c)(0))
        Assert.Equal({"5", "M8", "Stahl 8", "DIN 934"}, {Att(nut(0), "NR"), Att(nut(0), "D"), Att(nut(0), "MAT"), Att(nut(0), "TXT")})
        ' Group SC_0 holds 4 entities: the screw, the two washers and the nut drawn together.
        Dim grp As ZWCAD.ZcadGroup = Doc().Groups.Item("SC_0")
        Assert.Equal(4, grp.Count)
        Assert.Contains("St_Sc_EDGE", Inside(screw(0).Name, "AcDbLine").Select(Function(l) CStr(l.Layer)))
        ' Hidden: drawn again, the old parts go, the screw's outline is on the hidden layer.
        CType(C(ctl, "Check1"), CheckBox).Checked = True
        Silently(Sub() Click(C(ctl, "ButtonDraw")))
        Assert.Single(Refs("SC_SC_DIN 933_"))
        Assert.Equal(2, Refs("SC_SH_").Count)
        ' With Check1 set, the redrawn screw carries PRUEF "1".
        Assert.Equal("1", Att(Refs("SC_SC_DIN 933_")(0), "PRUEF"))
        Assert.Contains("St_Sc_HIDD", Inside(Refs("SC_SC_DIN 933_")(0).Name, "AcDbLine").Select(Function(l) CStr(l.Layer)))
        Assert.Empty(Host.Errors)
        Closed()
    End Sub

    ''' <summary>Runs action answering its dialogs with OK; fails on any dialog.</summary>
    Private Shared Sub Silently(action As Action)
        ' Each dialog met is answered with OK so the action can run on. The collected texts become
        ' the failure message, so any dialog at all fails the test.
        Dim said As List(Of String) = Answered(action, Sub(f) Press(f, "OK"))
        Assert.True(said.Count = 0, String.Join(vbLf, said))
    End Sub

    Private Shared Sub Closed()
        ' Disposing the palette set found under basInit.psScrew closes the palette that OpenScrew
        ' created, before the next test opens it again.
        CType(ModuleField("basInit", "psScrew"), PaletteSet).Dispose()
    End Sub

    Private Shared Function Saved(ctl As Object) As String()
        ' The names of the saved combinations, in the order ToolStripComboBox1 lists them.
        Return CType(C(ctl, "ToolStripComboBox1"), ToolStripComboBox).Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
    End Function

    <Fact>
    Public Sub SavedCombinations_Reload_Save_Delete_AndEditPicksADrawnSetBackIntoThePanel()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenScrew()
        Const Shipped As String = "M10 Stahl verzinkt mit 2 Scheiben und Mutter"
        ' The copied catalogue starts with this single saved set, which the save and delete steps
        ' below return to.
        Assert.Equal({Shipped}, Saved(ctl))
        NewJoint(ctl, "0,0", "40,0")
        ' A saved set fills the panel: 40 + 5 + 2 + 2 + 8 = 57 takes 60.
        Silently(Sub() CType(C(ctl, "ToolStripComboBox1"), ToolStripComboBox).SelectedItem = Shipped)
        Assert.Equal({"DIN 933", "Stahl 8.8", "verzinkt", "M10"}, {C(ctl, "Text_Kopf").Text, C(ctl, "MaterialKopf").Text, C(ctl, "oberflkopf").Text, C(ctl, "nenncombo").Text})
        Assert.Equal({"DIN 125 A", "M10", "DIN 125 A", "M10", "DIN 934", "M10"}, {C(ctl, "Text_S_o1").Text, C(ctl, "nenncombo_S_o1").Text, C(ctl, "Text_S_u1").Text, C(ctl, "nenncombo_S_u1").Text, C(ctl, "Text_M_1").Text, C(ctl, "nenncombo_M_1").Text})
        ' The shipped set has one upper washer only, so the second upper slot stays hidden.
        Assert.False(CType(C(ctl, "Check_S_o2"), CheckBox).Visible)
        Silently(Sub() Click(C(ctl, "ButtonDraw")))
        ' The drawn screw's name carries size M10 and length 60.
        Assert.Single(Refs("SC_SC_DIN 933_M10_60_"))
        ' Save under a new name (the list shows the sets saved with "Verdeckt").
        CType(C(ctl, "Check1"), CheckBox).Checked = True
        Dim asked As List(Of String) = Answered(Sub() Click(C(ctl, "ToolStripButtonSave")),
                                                Sub(f)
                                                    ' The name dialog's first TextBox takes the new
                                                    ' name. A single collected dialog (checked next)
                                                    ' means saving raised no further message.
                                                    All(f).OfType(Of TextBox)().First().Text = "Test M10"
                                                    Press(f, "OK")
                                                End Sub)
        Assert.Single(asked)
        Assert.Equal({Shipped, "Test M10"}, Saved(ctl))
        Dim file As String = IO.Path.Combine(Home, "Database", "SCR_MyScrew.xml")
        Dim ds As New DataSet()
        ds.ReadXml(file)
        ' DataTable.Select filters by the Verbindungsname column. Single fails if the save wrote
        ' no row or more than one row.
        Dim row As DataRow = ds.Tables(0).Select("Verbindungsname = 'Test M10'").Single()
        ' The overhang is stored with the set as "5", along with the head, size and nut.
        Assert.Equal({"DIN 933", "M10", "DIN 934", "5"}, {row("Text_Kopf"), row("nenncombo"), row("Text_M_1"), row("Ueberstand")})
        ' Delete it again (after the question).
        Silently(Sub() CType(C(ctl, "ToolStripComboBox1"), ToolStripComboBox).SelectedItem = "Test M10")
        ' Delete first asks a question, which is answered with Yes. The question's text must
        ' contain the set's name.
        asked = Answered(Sub() Click(C(ctl, "ToolStripButtonDelete")), Sub(f) Press(f, "Yes", "Ja"))
        Assert.Contains("Test M10", asked.Single())
        Assert.Equal({Shipped}, Saved(ctl))
        ds = New DataSet()
        ds.ReadXml(file)
        Assert.Empty(ds.Tables(0).Select("Verbindungsname = 'Test M10'"))
        ' Edit: finished, then the drawn set is picked and fills the panel again, with its clamping range.
        Click(C(ctl, "ButtonFinish"))
        Assert.False(CType(C(ctl, "Check_kopf"), CheckBox).Visible)
        ' The handles of every SC_ block reference are joined by spaces on one input line,
        ' answering Edit's selection prompt in one go.
        Dim picked As String = String.Join(" ", Refs("SC_").Select(Function(r) r.Handle))
        Host.Input = New StringReader(picked & vbLf)
        Silently(Sub() Click(C(ctl, "ToolStripButtonEdit")))
        Assert.Equal({"DIN 933", "Stahl 8.8", "verzinkt", "M10"}, {C(ctl, "Text_Kopf").Text, C(ctl, "MaterialKopf").Text, C(ctl, "oberflkopf").Text, C(ctl, "nenncombo").Text})
        Assert.Equal({"DIN 125 A", "M10", "DIN 125 A", "M10", "DIN 934", "M10"}, {C(ctl, "Text_S_o1").Text, C(ctl, "nenncombo_S_o1").Text, C(ctl, "Text_S_u1").Text, C(ctl, "nenncombo_S_u1").Text, C(ctl, "Text_M_1").Text, C(ctl, "nenncombo_M_1").Text})
        ' The clamping range 40 is recovered from the drawn parts, not from the set. Check1 also
        ' comes back checked, as it was when the set was drawn.
        Assert.Equal("40", C(ctl, "Klemmlänge").Text)
        Assert.True(CType(C(ctl, "Check1"), CheckBox).Checked)
        Assert.Empty(Host.Errors)
        Closed()
    End Sub

    Private Shared Function Listed(ctl As Object) As String()
        ' The keys (Name) of the catalogue list's current entries.
        Return CType(C(ctl, "ListView"), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.Name).ToArray()
    End Function

    <Fact>
    Public Sub CataloguePage_PicksASize_Back_Reset_AndFinish()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenScrew()
        NewJoint(ctl, "0,0", "30,0")
        PickPart(ctl, "SKTschrauben.bmp", "SKTschraubenohneSchaft.bmp", "DIN 933")
        ' The catalogue page of the head: its sizes with their lengths; a double click takes the size.
        Dim page As New List(Of String)
        Answered(Sub() Click(C(ctl, "Katalog")),
                 Sub(f)
                     Dim g As DataGridView = CType(Member(f, "DataGridViewCatalog"), DataGridView)
                     page.Add(String.Join("|", {CStr(Member(f, "Schraubenname").Text), CStr(Member(f, "MAterial").Text), CStr(Member(f, "Oberfläche").Text)}))
                     For Each r As DataGridViewRow In g.Rows
                         page.Add(r.HeaderCell.Value & ":" & String.Join(" ", r.Cells.Cast(Of DataGridViewCell)().Select(Function(x) x.Value)))
                     Next
                     ' Row 2 is M12 and cell 1 holds 30. After the double click the size is M12
                     ' but the length stays at 35 (clamp 30 + overhang 5), so only the row's size
                     ' is taken over.
                     g.CurrentCell = g.Rows(2).Cells(1)
                     ' The event is raised with the same column 1 and row 2 as the current cell,
                     ' as a real double click on that cell would report.
                     Raise(g, "OnCellContentDoubleClick", New DataGridViewCellEventArgs(1, 2))
                 End Sub)
        Assert.Equal({"DIN 933|Stahl 8.8|verzinkt", "M8:16 20 25 30 35 40 45 50", "M10:20 25 30 35 40 45 50 60", "M12:25 30 35 40 45 50 60 70"}, page)
        Assert.Equal("M12", C(ctl, "nenncombo").Text)
        Assert.Equal("L=35", C(ctl, "Laenge").Text)
        ' Back: one level up in the list, at the top it stays there.
        Assert.Equal({"DIN 933"}, Listed(ctl))
        Click(C(ctl, "ToolStripButtonBack"))
        Assert.Equal({"SKTschraubenohneSchaft.bmp"}, Listed(ctl))
        Click(C(ctl, "ToolStripButtonBack"))
        Assert.Equal({"SKTschrauben.bmp", "Muttern.bmp", "Scheiben.bmp", "Fassadenschrauben.bmp"}, Listed(ctl))
        ' Reset: the parts go, the overhang is 5 again, the clamping range stays.
        C(ctl, "Ueberstand").Text = "8"
        Click(C(ctl, "ToolStripButtonReset"))
        Assert.False(CType(C(ctl, "Check_kopf"), CheckBox).Visible)
        Assert.Equal("5", C(ctl, "Ueberstand").Text)
        Assert.Equal("30", C(ctl, "Klemmlänge").Text)
        ' With no parts chosen after Reset, drawing is disabled.
        Assert.False(CType(C(ctl, "ButtonDraw"), Button).Enabled)
        ' Finish: the joint is closed, the clamping range is gone.
        PickPart(ctl, "SKTschrauben.bmp", "SKTschraubenohneSchaft.bmp", "DIN 933")
        Click(C(ctl, "ButtonFinish"))
        Assert.False(CType(C(ctl, "Check_kopf"), CheckBox).Visible)
        ' Finish clears the clamping range: Klemmlänge reads "0" and P2's X is 0.
        Assert.Equal("0", C(ctl, "Klemmlänge").Text)
        Assert.Equal(0.0, CType(Member(ctl, "P2"), Double())(0))
        Closed()
    End Sub

    <Fact>
    Public Sub FacadeScrew_WithMountedSealingWasher_IsDrawnBetweenThePoints()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        ' A drawing with the centre linetype loaded (the screws' centre lines take it).
        Doc().Linetypes.Load("CENTER", IO.Path.Combine(InstallDir, "zwcad", "Support", "acadiso.lin"))
        Dim ctl As Object = OpenScrew()
        ' The joint runs downwards, from y 50 to y 38, which gives a clamping range of 12.
        NewJoint(ctl, "100,50", "100,38")
        PickPart(ctl, "Fassadenschrauben.bmp", "Fass Spitz.bmp", "Fassadenschrauben mit Spitze mit mont. Dichtscheibe")
        Assert.Equal({"A2", "ohne Behandlung", "tb0401all"}, {C(ctl, "MaterialKopf").Text, C(ctl, "oberflkopf").Text, C(ctl, "Tab_SC").Text})
        ' Only sizes 6 and 8 are offered for this facade screw.
        Assert.Equal({"6", "8"}, Items(C(ctl, "nenncombo")))
        ' Clamp 12 + overhang 5 = 17: the first length of the table that covers it.
        Assert.Equal("L=19", C(ctl, "Laenge").Text)
        CType(C(ctl, "nenncombo"), ComboBox).SelectedItem = "8"
        Silently(Sub() Click(C(ctl, "ButtonDraw")))
        ' Size 8 gives length 25 in the block name. The surface appears as "blank" in the name
        ' while the panel shows "ohne Behandlung".
        Dim screw As List(Of ZWCAD.ZcadBlockReference) = Refs("SC_SC_DIN FaSpDi_8_25_A2_blank_")
        Assert.Single(screw)
        Assert.Equal("100,50", Pt(screw(0).InsertionPoint))
        Assert.Equal({"0", "8", "25", "A2", "DIN FaSpDi", "Fassadenschrauben mit Spitze mit mont. Dichtscheibe"}, {Att(screw(0), "NR"), Att(screw(0), "D"), Att(screw(0), "L"), Att(screw(0), "MAT"), Att(screw(0), "DIN"), Att(screw(0), "TXT")})
        ' The sealing washer's symbol and the screw's outline pointing down the picked direction.
        Assert.Single(Inside(screw(0).Name, "AcDbBlockReference").Where(Function(b) CStr(b.Name) = "Fassade Dicht"))
        ' The Y of every line end in the screw's block is collected to find how far down the
        ' outline reaches.
        Dim ys As List(Of Double) = Inside(screw(0).Name, "AcDbLine").SelectMany(Function(l) {CType(l.StartPoint, Double())(1), CType(l.EndPoint, Double())(1)}).ToList()
        ' The lowest end must be 22 to three decimal places. That is 25 + 3 below the insertion
        ' point, since the outline points down the picked direction.
        Assert.Equal(50 - 25 - 3, ys.Min(), 3)
        Assert.Contains("Cn_Sc_EDGE", Inside(screw(0).Name, "AcDbLine").Select(Function(l) CStr(l.Layer)))
        ' No washers or nut were chosen, so group SC_0 holds the screw alone.
        Assert.Equal(1, Doc().Groups.Item("SC_0").Count)
        Closed()
    End Sub

    <Fact>
    Public Sub BadEntries_GetTheDesignersOwnMessages()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenScrew()
        ' Choosing a part before the clamping range is set: the designer asks for it; cancelled, nothing goes on,
        ' confirmed, the range is picked.
        Dim said As List(Of String) = Answered(Sub() Pick(ctl, "SKTschrauben.bmp"), Sub(f) Press(f, "Cancel", "Abbrechen"))
        Assert.Contains("Bitte zuerst Klemmbereich festlegen", said.Single())
        Assert.Contains("Muttern.bmp", Listed(ctl))
        ' The two points are queued before the second pick. Confirming the same question then
        ' picks the range from this input and opens the group.
        Host.Input = New StringReader("0,0" & vbLf & "30,0" & vbLf)
        said = Answered(Sub() Pick(ctl, "SKTschrauben.bmp"), Sub(f) Press(f, "OK"))
        Assert.Contains("Bitte zuerst Klemmbereich festlegen", said.Single())
        Assert.Equal("30", C(ctl, "Klemmlänge").Text)
        Assert.Equal({"SKTschraubenohneSchaft.bmp"}, Listed(ctl))
        ' A non-numeric overhang, checked when the field is left.
        PickPart(ctl, "SKTschrauben.bmp", "SKTschraubenohneSchaft.bmp", "DIN 933")
        C(ctl, "Ueberstand").Text = "fünf"
        ' Setting Text does not leave the field, so OnLeave is raised directly to trigger the
        ' check of the non-numeric overhang.
        said = Answered(Sub() Raise(C(ctl, "Ueberstand"), "OnLeave", EventArgs.Empty), Sub(f) Press(f, "OK"))
        Assert.Contains("UeberstandN", said.Single())
        ' A clamping range too long for the sizes' lengths: the warning shows, no length, no screw.
        C(ctl, "Ueberstand").Text = "5"
        ' A range of 80 plus the overhang of 5 gives 85, beyond the longest DIN 933 length on the
        ' catalogue page (70 for M12). No length is found and no screw is drawn.
        NewJoint(ctl, "0,0", "80,0")
        PickPart(ctl, "SKTschrauben.bmp", "SKTschraubenohneSchaft.bmp", "DIN 933")
        Assert.True(CType(C(ctl, "Warnung"), Label).Visible)
        Assert.Equal("L=0", C(ctl, "Laenge").Text)
        Silently(Sub() Click(C(ctl, "ButtonDraw")))
        Assert.Empty(Refs("SC_SC_"))
        ' A saved set's name that is taken.
        said = Answered(Sub() Click(C(ctl, "ToolStripButtonSave")),
                        Sub(f)
                            ' FirstOrDefault is used because the same callback also answers the
                            ' following message, which has no TextBox.
                            Dim tb As TextBox = All(f).OfType(Of TextBox)().FirstOrDefault()
                            If tb IsNot Nothing Then tb.Text = "M10 Stahl verzinkt mit 2 Scheiben und Mutter"
                            Press(f, "OK")
                        End Sub)
        ' Two dialogs: the name prompt, then the message rejecting a name that already belongs to
        ' a saved set.
        Assert.Equal(2, said.Count)
        Assert.Contains("Dieser Name ist ungültig", said(1))
        Closed()
    End Sub

    <Fact>
    Public Sub ChooseScrewNormSizeMaterialSurfaceWashersAndNuts_FromTheCatalogue()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenScrew()
        NewJoint(ctl, "0,0", "30,0")
        Assert.Equal("30", C(ctl, "Klemmlänge").Text)
        PickPart(ctl, "SKTschrauben.bmp", "SKTschraubenohneSchaft.bmp", "DIN 933")
        Assert.Equal("DIN 933", C(ctl, "Text_Kopf").Text)
        ' The head's material and surface lists come from the chosen norm, each preselecting one
        ' entry.
        Assert.Equal({"Stahl 8.8", "A2"}, Items(C(ctl, "MaterialKopf")))
        Assert.Equal("Stahl 8.8", C(ctl, "MaterialKopf").Text)
        Assert.Equal({"feuerverzinkt", "verzinkt"}, Items(C(ctl, "oberflkopf")))
        Assert.Equal("verzinkt", C(ctl, "oberflkopf").Text)
        Assert.Equal({"M8", "M10", "M12"}, Items(C(ctl, "nenncombo")))
        Assert.Equal("M8", C(ctl, "nenncombo").Text)
        Assert.Equal("tb0101all", C(ctl, "Tab_SC").Text)
        ' The length is 35: clamp 30 + overhang 5, with no washers or nut yet.
        Assert.Equal("L=35", C(ctl, "Laenge").Text)
        ' A washer on top, one below and a nut: each takes the head's size, a material and surface of its own list.
        PickPart(ctl, "Scheiben.bmp", "ScheibenohneFase.bmp", "DIN 125 A")
        Click(C(ctl, "Einf_Oben"))
        PickPart(ctl, "Scheiben.bmp", "ScheibenohneFase.bmp", "DIN 125 A")
        Click(C(ctl, "Einf_Unten"))
        PickPart(ctl, "Muttern.bmp", "SKTMuttern08d.bmp", "DIN 934")
        Click(C(ctl, "Einf_Unten"))
        ' Each of the three slots must be ticked once its part is inserted.
        For Each p As String In {"S_o1", "S_u1", "M_1"}
            Assert.True(CType(C(ctl, "Check_" & p), CheckBox).Checked, p)
        Next
        ' D1 shows the upper washer's thickness as "1,6", with a comma, and the parts read their
        ' own tables.
        Assert.Equal({"DIN 125 A", "Stahl", "verzinkt", "M8", "tb0201all", "1,6"}, {C(ctl, "Text_S_o1").Text, C(ctl, "Material_S_o1").Text, C(ctl, "oberfl_S_o1").Text, C(ctl, "nenncombo_S_o1").Text, C(ctl, "tab_So1").Text, C(ctl, "D1").Text})
        Assert.Equal({"DIN 125 A", "Stahl", "verzinkt", "M8"}, {C(ctl, "Text_S_u1").Text, C(ctl, "Material_S_u1").Text, C(ctl, "oberfl_S_u1").Text, C(ctl, "nenncombo_S_u1").Text})
        Assert.Equal({"DIN 934", "Stahl 8", "verzinkt", "M8", "tb0301all"}, {C(ctl, "Text_M_1").Text, C(ctl, "Material_M_1").Text, C(ctl, "oberfl_M_1").Text, C(ctl, "nenncombo_M_1").Text, C(ctl, "tab_M1").Text})
        ' Clamp 30 + overhang 5 + washers 1,6 + 1,6 + nut 6,5 = 44,7: the next length of the table.
        Assert.Equal("L=45", C(ctl, "Laenge").Text)
        Assert.True(CType(C(ctl, "ButtonDraw"), Button).Enabled)
        ' Another size: washers and nut follow it (D 2 + 2 + 8).
        CType(C(ctl, "nenncombo"), ComboBox).SelectedItem = "M10"
        Assert.Equal({"M10", "M10", "M10"}, {C(ctl, "nenncombo_S_o1").Text, C(ctl, "nenncombo_S_u1").Text, C(ctl, "nenncombo_M_1").Text})
        Assert.Equal({"2", "2", "8"}, {C(ctl, "D1").Text, C(ctl, "D3").Text, C(ctl, "D5").Text})
        Assert.Equal("L=50", C(ctl, "Laenge").Text)
        ' Another head material: the parts take it where their lists have it, with its surfaces.
        CType(C(ctl, "MaterialKopf"), ComboBox).SelectedItem = "A2"
        Assert.Equal({"ohne Behandlung"}, Items(C(ctl, "oberflkopf")))
        Assert.Equal("tb0103all", C(ctl, "Tab_SC").Text)
        Assert.Equal({"A2", "A2", "A2"}, {C(ctl, "Material_S_o1").Text, C(ctl, "Material_S_u1").Text, C(ctl, "Material_M_1").Text})
        Assert.Equal({"tb0202all", "tb0202all", "tb0302all"}, {C(ctl, "tab_So1").Text, C(ctl, "tab_Su1").Text, C(ctl, "tab_M1").Text})
        ' A longer overhang: 30 + 10 + 12 = 52 takes the A2 table's 60.
        C(ctl, "Ueberstand").Text = "10"
        ' OnLeave is raised directly, since typing into Text alone does not run the recalculation.
        Raise(C(ctl, "Ueberstand"), "OnLeave", EventArgs.Empty)
        Assert.Equal("L=60", C(ctl, "Laenge").Text)
        ' The warning stays hidden because 60 lies within the A2 table.
        Assert.False(CType(C(ctl, "Warnung"), Label).Visible)
        Closed()
    End Sub

    <Fact>
    Public Sub NegativeOverhang_TakesTheLongestLengthThatFits()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenScrew()
        NewJoint(ctl, "0,0", "30,0")
        PickPart(ctl, "SKTschrauben.bmp", "SKTschraubenohneSchaft.bmp", "DIN 933")
        ' Clamp 30 less 5: of the M8 lengths 16 ... 50 the longest up to 25.
        C(ctl, "Ueberstand").Text = "-5"
        Raise(C(ctl, "Ueberstand"), "OnLeave", EventArgs.Empty)
        Assert.Equal("L=25", C(ctl, "Laenge").Text)
        Closed()
    End Sub

    <Fact>
    Public Sub Edit_OfAJointOnTheYAxis_TakesTheClampingRangeFromItsEnds()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenScrew()
        ' The joint runs along Y from 0,0 to 0,30, so Edit must measure the clamping range from
        ' the parts' ends on that axis.
        Assembly(ctl, "0,0", "0,30")
        Silently(Sub() Click(C(ctl, "ButtonDraw")))
        Click(C(ctl, "ButtonFinish"))
        ' All designer blocks are handed back through one line of handles for Edit's selection.
        Host.Input = New StringReader(String.Join(" ", Refs("SC_").Select(Function(r) r.Handle)) & vbLf)
        Silently(Sub() Click(C(ctl, "ToolStripButtonEdit")))
        Assert.Equal("30", C(ctl, "Klemmlänge").Text)
        Closed()
    End Sub

    <Fact>
    Public Sub FacadeScrew_DrawnToTheLeft_EndsItsShankAtTheClampingEnd()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Doc().Linetypes.Load("CENTER", IO.Path.Combine(InstallDir, "zwcad", "Support", "acadiso.lin"))
        Dim ctl As Object = OpenScrew()
        ' The joint runs to the left, from x 100 to x 88, again a clamping range of 12.
        NewJoint(ctl, "100,50", "88,50")
        PickPart(ctl, "Fassadenschrauben.bmp", "Fass Spitz.bmp", "Fassadenschrauben mit Spitze mit mont. Dichtscheibe")
        CType(C(ctl, "nenncombo"), ComboBox).SelectedItem = "8"
        Silently(Sub() Click(C(ctl, "ButtonDraw")))
        ' As drawn to the right: the shank's outline ends at the clamping range's end, x = 88.
        Dim xs As List(Of Double) = Inside(Refs("SC_SC_DIN FaSpDi_")(0).Name, "AcDbLine").SelectMany(Function(l) {CType(l.StartPoint, Double())(0), CType(l.EndPoint, Double())(0)}).ToList()
        Assert.Contains(88.0, xs.Select(Function(x) Math.Round(x, 3)))
        Closed()
    End Sub

    <Fact>
    Public Sub New_CancelledAtTheSecondPoint_SetsNoClampingRange()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenScrew()
        ' The first point is picked, the second prompt is cancelled (input ends).
        Host.Input = New StringReader("30,40" & vbLf)
        Answered(Sub() Click(C(ctl, "ToolStripButtonNew")), Sub(f) Press(f, "OK"))
        Assert.Equal("0", C(ctl, "Klemmlänge").Text)
        Closed()
    End Sub

    <Fact>
    Public Sub SavedCombinations_ANameWithAWildcard_DeletesOnlyThatSet()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenScrew()
        Const Shipped As String = "M10 Stahl verzinkt mit 2 Scheiben und Mutter"
        Assembly(ctl, "0,0", "30,0")
        ' Check1 is set before saving, as in the save round trip above.
        CType(C(ctl, "Check1"), CheckBox).Checked = True
        Answered(Sub() Click(C(ctl, "ToolStripButtonSave")),
                 Sub(f)
                     ' "M10*" as a pattern would also match the shipped name, which starts with
                     ' "M10". The combo list and the file afterwards both show that only the set
                     ' with this exact name went.
                     All(f).OfType(Of TextBox)().First().Text = "M10*"
                     Press(f, "OK")
                 End Sub)
        Assert.Equal({Shipped, "M10*"}, Saved(ctl))
        Silently(Sub() CType(C(ctl, "ToolStripComboBox1"), ToolStripComboBox).SelectedItem = "M10*")
        Answered(Sub() Click(C(ctl, "ToolStripButtonDelete")), Sub(f) Press(f, "Yes", "Ja"))
        Assert.Equal({Shipped}, Saved(ctl))
        Dim ds As New DataSet()
        ds.ReadXml(IO.Path.Combine(Home, "Database", "SCR_MyScrew.xml"))
        Assert.Equal({Shipped}, ds.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Verbindungsname"))).ToArray())
        Closed()
    End Sub

    <Fact>
    Public Sub Edit_WithAnotherBlockPicked_TakesEveryPartBack()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenScrew()
        Assembly(ctl, "0,0", "30,0")
        Silently(Sub() Click(C(ctl, "ButtonDraw")))
        Click(C(ctl, "ButtonFinish"))
        ' A block of the drawing's own, without the designer's attributes, is picked last with the parts.
        Dim other As ZWCAD.ZcadBlock = Doc().Blocks.Add(New Double() {0, 0, 0}, "Anderer")
        other.AddLine(New Double() {0, 0, 0}, New Double() {5, 5, 0})
        Dim otherRef As ZWCAD.ZcadBlockReference = Doc().ModelSpace.InsertBlock(New Double() {50, 50, 0}, "Anderer", 1, 1, 1, 0)
        ' The foreign reference's handle comes last on the selection line. Edit must still take
        ' back the screw, both washers and the nut.
        Host.Input = New StringReader(String.Join(" ", Refs("SC_").Select(Function(r) r.Handle)) & " " & otherRef.Handle & vbLf)
        Silently(Sub() Click(C(ctl, "ToolStripButtonEdit")))
        Assert.Equal({"DIN 933", "M8"}, {C(ctl, "Text_Kopf").Text, C(ctl, "nenncombo").Text})
        Assert.Equal({"DIN 125 A", "DIN 125 A", "DIN 934"}, {C(ctl, "Text_S_o1").Text, C(ctl, "Text_S_u1").Text, C(ctl, "Text_M_1").Text})
        Assert.Equal("30", C(ctl, "Klemmlänge").Text)
        Closed()
    End Sub

    <Fact>
    Public Sub SavedCombinations_DeleteWhoseFileCannotBeWritten_SaysSo()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenScrew()
        NewJoint(ctl, "0,0", "40,0")
        Silently(Sub() CType(C(ctl, "ToolStripComboBox1"), ToolStripComboBox).SelectedItem = "M10 Stahl verzinkt mit 2 Scheiben und Mutter")
        ' dbName_gesp is pointed into a "gone" folder that is never created here, so writing the
        ' file on delete cannot succeed.
        SetMember(ctl, "dbName_gesp", IO.Path.Combine(Home, "gone", "SCR_MyScrew.xml"))
        ' The same callback answers the delete question and the error that follows, so it is
        ' offered the captions for both.
        Dim said As List(Of String) = Answered(Sub() Click(C(ctl, "ToolStripButtonDelete")), Sub(f) Press(f, "Yes", "Ja", "OK"))
        Assert.Equal(2, said.Count)
        ' The second dialog, after the question, carries the text "verbindung_loeschen".
        Assert.Contains("verbindung_loeschen", said(1))
        Closed()
    End Sub

    <Fact>
    Public Sub SavedCombinations_Reload_WithACatalogueTextOfTwoAdjacentCommas_LoadsTheSet()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenScrew()
        ' A washer row whose material between the commas is left empty.
        Dim hira As DataTable = CType(C(ctl, "CurrentDB"), DataSet).Tables("Hira")
        Dim row As DataRow = hira.NewRow()
        ' The catalogue text of the added row has nothing between its two commas, yet the shipped
        ' set must still load its washer and nut.
        row("Hira") = "\0001\0007\0001\0003" : row("TextL") = "Scheibe - DIN 125 A,, verzinkt" : row("aktiv") = "true"
        hira.Rows.Add(row)
        NewJoint(ctl, "0,0", "40,0")
        Silently(Sub() CType(C(ctl, "ToolStripComboBox1"), ToolStripComboBox).SelectedItem = "M10 Stahl verzinkt mit 2 Scheiben und Mutter")
        Assert.Equal({"DIN 125 A", "M10", "DIN 934", "M10"}, {C(ctl, "Text_S_u1").Text, C(ctl, "nenncombo_S_u1").Text, C(ctl, "Text_M_1").Text, C(ctl, "nenncombo_M_1").Text})
        Closed()
    End Sub

    <Fact>
    Public Sub HVWasher_AtTheSecondUpperPosition_IsDrawnBehindTheFirst()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenScrew()
        Assembly(ctl, "0,0", "30,0")
        C(ctl, "Text_S_o2").Text = "DIN 6916 HV"
        ' An M8 HV washer's row: bore 8,4, outer 16, thickness 1,6.
        Dim m(320) As Object
        m(2) = "HV 8" : m(3) = "M8" : m(20) = "verzinkt" : m(21) = 8.4 : m(22) = 16.0 : m(23) = 1.6
        ' ScheibeHV is called directly with the joint's P1 and P2 and slot 2, the second upper
        ' position, without going through the panel's draw.
        Silently(Sub() CallMember(ctl, "ScheibeHV", Member(ctl, "P1"), Member(ctl, "P2"), 0.0, CShort(2), m))
        ' The HV washer's block name carries steel 10.9 for this row, while the row itself only
        ' gives the surface.
        Dim hv As List(Of ZWCAD.ZcadBlockReference) = Refs("SC_SH_DIN 6916 HV_M8_Stahl 10.9_verzinkt_")
        Assert.Single(hv)
        ' Behind the first washer, by its thickness D1 (1,6).
        Assert.Equal({"-1.6,0", "2"}, {Pt(hv(0).InsertionPoint), Att(hv(0), "NR")})
        Closed()
    End Sub

    <Fact>
    Public Sub FacadeScrew_ConcealedAndEndingInsideTheParts_IsDrawnHiddenToItsTip()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Doc().Linetypes.Load("CENTER", IO.Path.Combine(InstallDir, "zwcad", "Support", "acadiso.lin"))
        Dim ctl As Object = OpenScrew()
        NewJoint(ctl, "100,50", "100,20")
        PickPart(ctl, "Fassadenschrauben.bmp", "Fass Spitz.bmp", "Fassadenschrauben mit Spitze mit mont. Dichtscheibe")
        CType(C(ctl, "nenncombo"), ComboBox).SelectedItem = "8"
        ' Clamp 30 less 5: the screw (25) ends inside the parts, none of it shows.
        C(ctl, "Ueberstand").Text = "-5"
        Raise(C(ctl, "Ueberstand"), "OnLeave", EventArgs.Empty)
        CType(C(ctl, "Check1"), CheckBox).Checked = True
        Silently(Sub() Click(C(ctl, "ButtonDraw")))
        Dim layers As List(Of String) = Inside(Refs("SC_SC_DIN FaSpDi_8_25_")(0).Name, "AcDbLine").Select(Function(l) CStr(l.Layer)).ToList()
        Assert.Contains("Cn_Sc_HIDD", layers)
        Assert.DoesNotContain("Cn_Sc_EDGE", layers)
        Closed()
    End Sub

    <Fact>
    Public Sub HVWasher_BelowAPlainOne_IsDrawnAsHVWasherOnTheClampingEnd()
        If RanInChild(GetType(ScrewdesignerTests), AddressOf Installed) Then Return
        Dim ctl As Object = OpenScrew()
        Assembly(ctl, "0,0", "30,0")
        ' Replacing only the lower washer's norm text is enough for the draw to use the HV form
        ' for that slot.
        C(ctl, "Text_S_u1").Text = "DIN 6916 HV"
        Silently(Sub() Click(C(ctl, "ButtonDraw")))
        Dim hv As List(Of ZWCAD.ZcadBlockReference) = Refs("SC_SH_DIN 6916 HV_")
        Assert.Single(hv)
        Dim lo As Object = Nothing, hi As Object = Nothing
        ' GetBoundingBox fills lo and hi with the reference's extent corners, from which the
        ' thickness and diameter are read.
        hv(0).GetBoundingBox(lo, hi)
        ' The HV form (steel 10.9), lying on the clamping range's end: 1,6 thick, 16 across.
        Assert.Equal({"SC_SH_DIN 6916 HV_M8_Stahl 10.9_verzinkt_0", "30,0", "30,-8", "31.6,8"}, {hv(0).Name, Pt(hv(0).InsertionPoint), Pt(lo), Pt(hi)})
        Closed()
    End Sub

End Class
