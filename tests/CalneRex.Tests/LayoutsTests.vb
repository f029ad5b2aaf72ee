Imports Microsoft.Win32
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Windows
Imports ZwcadStandin

''' <summary>
''' MBA_LAYOUTS / MBA_LAYOUTMANAGER: the layout manager palette (clsLayouts) in its small mode, on the XML
''' project database that it keeps beside the drawings (LayoutmanagerSmall.xml), with the shipped title block.
''' </summary>
Public Class LayoutsTests

    ''' <summary>The project folder "1234_Tower" (number and name of the project) with empty drawings.</summary>
    Private Shared Function Project(ParamArray drawings As String()) As String
        ' The title block and the templates are copied to %ProgramData%\CALDATEC\Documents on first use (and the
        ' palette follows the layout template while a new layout takes its page setup from it).
        Dim docs As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CALDATEC", "Documents")
        ' Deleting the copies under the common application data folder makes the palette copy the
        ' title block, templates and its option file afresh, so title block settings, remarks or
        ' field assignments saved by another test cannot carry over into this one.
        For Each f As String In {"CALDATEC-MBA.dwg", "CALDATEC-MBA.dwt", "PK_CaldatecStandard.dwg", "LayoutmanagerSmall.xml"}
            File.Delete(IO.Path.Combine(docs, f))
        Next
        ' The folder name carries the project: split at the underscore, "1234_Tower" gives the
        ' number "1234" and the name "Tower" that the first test reads back from tbFolders.
        Dim dir As String = IO.Path.Combine(Home, "Projekte", "1234_Tower")
        Directory.CreateDirectory(dir)
        ' With no names given, as in the settings test, the folder is made empty and the caller
        ' copies its own drawing into it.
        For Each d As String In drawings
            ' Each drawing is written as just the one-line header that the later title block file
            ' also starts with, so the host opens it as a drawing holding only its default
            ' layouts.
            File.WriteAllText(IO.Path.Combine(dir, d), "ZWCAD-STANDIN-DRAWING 1" & vbLf)
        Next
        ' Callers build drawing paths from this folder, and the palette writes
        ' LayoutmanagerSmall.xml into the same folder.
        Return dir
    End Function

    ''' <summary>
    ''' The palette as MBA_LAYOUTS builds it after its licence check. Showing it runs Load, which first reads the
    ''' licence serial (there is none here, so that step throws); the rest of Load is Restart, which asks for the
    ''' small mode when no project database module is installed (answered Yes), then the reload the command does.
    ''' </summary>
    Private Shared Function OpenLayouts() As Object
        ' The control is made by type name and held as Object, so members such as Reload are
        ' called late-bound throughout these tests.
        Dim ctl As Object = NewOf("clsLayouts")
        ' The control is wired into the same module fields the command sets before it shows the
        ' palette, so code that reaches the control through basInit finds this instance.
        ctl.cev = ModuleField("Common", "ce")
        Translate(ctl)
        SetModuleField("basInit", "myCtrlLayout", ctl)
        Dim ps As New PaletteSet("CALDATEC - Layoutmanager", "MBA_LAYOUTS", New Guid("6b9869c4-5ded-494f-9b40-c8b38336cf34"))
        ' Adding the control to a palette set gives it the parent that Restart and Reload expect
        ' when they run.
        ps.Add("CALDATEC - Layoutmanager", CType(ctl, Control))
        SetModuleField("basInit", "psLayout", ps)
        ' The licence step is expected to throw, so the rest of Load is driven by hand afterwards;
        ' if that step ever stopped throwing, this assert would fail before the palette is set up.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() CallMember(ctl, "clsLayouts_Load", ctl, EventArgs.Empty))
        Dim asked As New List(Of String)
        ' Answering runs Restart and passes each form it shows to the handler; every question is
        ' recorded and answered Yes.
        Answering(Sub() CallMember(ctl, "Restart"), Sub(f)
                                                        asked.Add(MessageText(f))
                                                        f.DialogResult = DialogResult.Yes
                                                    End Sub)
        ' Assert.Single also fails if Restart asks anything besides the small mode question, whose
        ' text must contain txLightMode.
        Assert.Contains(CStr(Member(ctl, "txLightMode")), Assert.Single(asked))
        ' LiteMode must be on before Reload, or the palette would not use the XML database beside
        ' the drawing.
        Assert.True(CBool(Member(ctl, "LiteMode")))
        ' Reload builds the header list and the layout list, and creates the project database and
        ' the lock if they are missing.
        ctl.Reload()
        Return ctl
    End Function

    Private Shared Function List(ctl As Object, name As String) As ListView
        ' Members are reached by name, so a renamed control in clsLayouts shows up here as a
        ' failed lookup, not as a compile error.
        Return CType(Member(ctl, name), ListView)
    End Function

    ''' <summary>The row of the layout list for a layout of a drawing (its tag "layout@/drawing").</summary>
    Private Shared Function Row(ctl As Object, layout As String, dwg As String) As ListViewItem
        ' The tag joins the layout name and the full drawing path with "@/", e.g. "001@/" followed
        ' by the A-101.dwg path. SingleOrDefault returns Nothing for a row that is filtered out or
        ' deleted, and throws if two rows share a tag.
        Return List(ctl, "ListView2").Items.Cast(Of ListViewItem)().SingleOrDefault(Function(i) CStr(i.Tag) = layout & "@/" & dwg)
    End Function

    ''' <summary>Selects the rows of the layout list with these texts, as the user clicks them.</summary>
    Private Shared Sub Pick(ctl As Object, ParamArray texts As String())
        Dim lv As ListView = List(ctl, "ListView2")
        ' Reading Handle makes the native list control exist before the selection is set, so the
        ' selection lands on the created control as a click would; h itself is not used.
        Dim h As IntPtr = lv.Handle
        For Each i As ListViewItem In lv.Items
            ' Every row not named is deselected, so an earlier Pick cannot leave extra rows
            ' selected; rows are matched by their shown text, not by their tag.
            i.Selected = texts.Contains(i.Text)
        Next
    End Sub

    Private Shared Sub Tool(ctl As Object, name As String)
        ' Toolbar actions are run through their ToolStripItem, so whatever the item's click
        ' handler does runs as on a real click.
        Click(CType(Member(ctl, name), ToolStripItem))
    End Sub

    ''' <summary>The project database as the palette wrote it.</summary>
    Private Shared Function ProjectDb(dir As String) As DataSet
        ' A new DataSet is read from disk on each call, so the asserts see what the palette saved,
        ' not what it holds in memory.
        Dim ds As New DataSet
        ds.ReadXml(IO.Path.Combine(dir, "LayoutmanagerSmall.xml"))
        Return ds
    End Function

    ''' <summary>The attributes (tag, text) of the title block on a layout of the active drawing.</summary>
    Private Shared Function TitleBlock(layout As String, Optional block As String = "PK_CaldatecStandard") As Dictionary(Of String, String)
        ' The attributes are read through the host's COM-style document object of whichever
        ' drawing is active, so callers must make the drawing current first.
        Dim zd As ZWCAD.ZcadDocument = CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument)
        Dim res As New Dictionary(Of String, String)
        ' Every entity of the layout's block is visited; only references to the named block count.
        For Each e As ZWCAD.ZcadEntity In zd.Layouts.Item(layout).Block
            Dim br As ZWCAD.ZcadBlockReference = TryCast(e, ZWCAD.ZcadBlockReference)
            If br Is Nothing OrElse br.Name <> block Then Continue For
            For Each a As Object In CType(br.GetAttributes(), Object())
                ' If the block is inserted more than once, a later reference overwrites the
                ' earlier values for the same tag. With no such block, the dictionary stays empty
                ' and indexing it throws KeyNotFoundException.
                res(CStr(a.TagString)) = CStr(a.TextString)
            Next
        Next
        Return res
    End Function

    ''' <summary>
    ''' The new layout dialog: the name of a layout the drawing has is refused first (the dialog stays open), then
    ''' the layout is made with the name, format and attribute values given.
    ''' </summary>
    Private Shared Sub NewLayout(ctl As Object, name As String, format As String, values As Dictionary(Of String, String))
        ' Every message box shown while the dialog is open is collected; the asserts at the end
        ' require at least one and that each equals the dialog's own "layout exists" text.
        Dim messages As New List(Of String)
        Dim refusal As String = Nothing
        Dim dialog As Form = Nothing
        ' The handler is called for the dialog and for each message box in turn; the dialog is
        ' kept in dialog so later steps can reach it again after a message box has closed.
        Answering(Sub() Tool(ctl, "ToolStripButtonNewLayout"),
                  Sub(f)
                      If f.Name = "frmNewLayout" Then
                          dialog = f
                          ' The refusal text is read from the dialog itself, so the comparison
                          ' holds whatever language Translate set.
                          refusal = CStr(Member(f, "txLayoutExist"))
                          CType(Member(f, "ComboBoxForm"), ComboBox).Text = format
                          For Each i As ListViewItem In CType(Member(f, "ListViewAttributes"), ListView).Items
                              ' In the attribute list, sub item 2 holds the tag and sub item 1 the
                              ' value; only tags present in values are filled, so an empty
                              ' dictionary leaves the dialog's defaults.
                              If values.ContainsKey(i.SubItems(2).Text) Then i.SubItems(1).Text = values(i.SubItems(2).Text)
                          Next
                          ' "Layout1" is typed first because the drawing already has a layout of
                          ' that name, which forces the refusal path.
                          CType(Member(f, "TextBoxLayout"), TextBox).Text = "Layout1"
                          ' The click is queued with BeginInvoke so it runs after this handler
                          ' returns, inside the dialog's own modal loop; clicked directly, OK
                          ' would run before the dialog is up.
                          f.BeginInvoke(New Action(Sub() CType(Member(f, "OK_Button"), Button).PerformClick()))
                      Else
                          messages.Add(MessageText(f))
                          ' Closing the message box lets the dialog's OK handler return with the
                          ' dialog still open.
                          f.Close()
                          ' Only the first refusal triggers the retry with the real name; a second
                          ' message box would mean the real name was refused too, and the final
                          ' assert would then compare its text.
                          If messages.Count = 1 Then
                              ' Queued on the dialog, not run here, so the retry happens after the
                              ' message box has gone.
                              dialog.BeginInvoke(New Action(Sub()
                                                                CType(Member(dialog, "TextBoxLayout"), TextBox).Text = name
                                                                CType(Member(dialog, "OK_Button"), Button).PerformClick()
                                                            End Sub))
                          End If
                      End If
                  End Sub)
        ' Together these two asserts show that the duplicate name was refused and that no other
        ' message, such as an error, came up.
        Assert.NotEmpty(messages)
        Assert.All(messages, Sub(m) Assert.Equal(refusal, m))
    End Sub

    <Fact>
    Public Sub Layouts_ListsTheProjectHeader_AndTheLayoutsOfTheProjectsDrawings_HeaderEditableInline()
        ' When RanInChild returns True, the body is not run here; it goes on only in the run where
        ' RanInChild returns False, with the host and registry state of that run.
        If RanInChild(GetType(LayoutsTests)) Then Return
        Dim dir As String = Project("A-100.dwg", "A-101.dwg")
        Dim a100 As String = IO.Path.Combine(dir, "A-100.dwg"), a101 As String = IO.Path.Combine(dir, "A-101.dwg")
        ' A-101 is opened first, so the database records it as the first file and the first new
        ' layout "001" belongs to A-101.
        Host.OpenDocument(a101)
        Dim ctl As Object = OpenLayouts()
        ' The project database was made beside the drawing: the folder (number and name from "1234_Tower"), the
        ' drawing, the lock of this user.
        Dim ds As DataSet = ProjectDb(dir)
        ' The folder row takes its number and name from splitting the folder name; one row is
        ' expected for this project.
        Dim folder As DataRow = ds.Tables("tbFolders").Rows(0)
        Assert.Equal("1234", folder("Num"))
        Assert.Equal("Tower", folder("Item"))
        Assert.Equal(a101, ds.Tables("tbFiles").Rows(0)("Location"))
        ' The small-mode lock is a tbUsage row with Content "SMALLMODE" holding the current
        ' Windows user; Single fails if Reload wrote two.
        Assert.Equal(Environment.UserName, ds.Tables("tbUsage").Select("Content = 'SMALLMODE'").Single()("Usr"))
        ' "001" is made in A-101 so that A-100 later sees a layout of another drawing and the next
        ' number continues from it.
        NewLayout(ctl, "001", "A3 PDF", New Dictionary(Of String, String))
        ' Another drawing of the project becomes active: the palette follows it.
        Host.OpenDocument(a100)
        Dim lv1 As ListView = List(ctl, "ListView1")
        Dim header As String() = lv1.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToArray()
        ' The header rows in order: drawing name, full path, project number, project name, then
        ' two rows still empty; row 3 holds the name and row 4 the first empty one.
        Assert.Equal({"A-100.dwg", a100, "1234", "Tower", "", ""}, header)
        ' The layouts: those of the project's drawings in the database, and the current drawing's own, those not
        ' yet in the database checked (dark red); the current layout marked.
        Dim other As ListViewItem = Row(ctl, "001", a101)
        Assert.NotNull(other)
        ' A layout of another drawing in the project is listed with image 3, unlike the current
        ' drawing's own layouts.
        Assert.Equal(3, other.ImageIndex)
        Dim own As ListViewItem = Row(ctl, "Layout1", a100)
        ' Layout1 of A-100 was never saved to the database, so it is listed checked.
        Assert.True(own.Checked, "own checked")
        Dim model As ListViewItem = Row(ctl, "Model", a100)
        ' The model space row shows the translated txModelspace text, not "Model", although its
        ' tag still uses "Model".
        Assert.Equal(CStr(Member(ctl, "txModelspace")), model.Text)
        Assert.Equal(2, model.ImageIndex)
        ' A layout switched in the CAD is marked in the list.
        LayoutManager.Current.CurrentLayout = "Layout1"
        ' Switching the layout in the host moves image 2 from Model to Layout1, so the palette
        ' must update on the host's layout change without a reload.
        Assert.Equal(2, Row(ctl, "Layout1", a100).ImageIndex)
        Assert.NotEqual(2, Row(ctl, "Model", a100).ImageIndex)
        ' "Selected file" lists the current drawing only.
        CType(Member(ctl, "ComboBox1"), ComboBox).SelectedIndex = 1
        Assert.Null(Row(ctl, "001", a101))
        Assert.NotNull(Row(ctl, "Layout1", a100))
        ' The header rows from the project number on are edited in place (small mode) and saved to the project.
        Dim h As IntPtr = lv1.Handle
        Dim edit As TextBox = CType(Member(ctl, "TextBoxListview"), TextBox)
        ' Rows 3 and 4 are the project name and the first empty row; a click on the value column
        ' puts the editor over that cell.
        For Each r As Integer In {3, 4}
            Dim b As Rectangle = lv1.Items(r).SubItems(1).Bounds
            ' The click point lies 5 and 2 pixels inside the cell, so the hit test finds row r and
            ' sub item 1, not the border.
            CallMember(ctl, "ListView1_MouseUp", lv1, New MouseEventArgs(MouseButtons.Left, 1, b.X + 5, b.Y + 2, 0))
            Assert.Equal(lv1.Items(r).SubItems(1).Text, edit.Text)
            ' The editor is placed in the palette's coordinates: the list's Top plus the cell's Y
            ' inside the list.
            Assert.Equal(lv1.Top + b.Y, edit.Top)
            edit.Text = If(r = 3, "Tower Nord", "Meier Architekten")
            ' Leaving the editor is what commits the text; setting Text alone writes nothing to
            ' the database.
            CallMember(ctl, "TextBoxListview_Leave", edit, EventArgs.Empty)
        Next
        ds = ProjectDb(dir)
        Assert.Equal("Tower Nord", ds.Tables("tbFolders").Rows(0)("Item"))
        ' Row 4 is saved in tbFoldersAddrAllocation with AllocId 1, while the project name goes
        ' back into the folder row's Item.
        Assert.Equal("Meier Architekten", ds.Tables("tbFoldersAddrAllocation").Select("AllocId = 1").Single()("VisibleName"))
        ctl.Reload()
        ' After a reload the text is read from the database again, which shows that the edit was
        ' saved and not only shown.
        Assert.Equal("Meier Architekten", lv1.Items(4).SubItems(1).Text)
        ' Layout numbers belong to the project: a new layout here continues them, and a number another drawing of
        ' the project has is refused.
        Dim proposed As String = Nothing
        Dim refused As New List(Of String)
        Dim dialog As Form = Nothing
        Answering(Sub() Tool(ctl, "ToolStripButtonNewLayout"),
                  Sub(f)
                      If f.Name = "frmNewLayout" Then
                          dialog = f
                          Dim name As TextBox = CType(Member(f, "TextBoxLayout"), TextBox)
                          ' The proposed name is read before it is overwritten, to check that
                          ' numbering counts A-101's "001" although A-100 has no such layout.
                          proposed = name.Text
                          name.Text = "001"
                          f.BeginInvoke(New Action(Sub() CType(Member(f, "OK_Button"), Button).PerformClick()))
                      Else
                          refused.Add(MessageText(f))
                          f.Close()
                          ' After the first refusal the dialog is cancelled, not retried, so no
                          ' layout is made; "001" must not appear in A-100.
                          If refused.Count = 1 Then dialog.BeginInvoke(New Action(Sub() CType(Member(dialog, "Cancel_Button"), Button).PerformClick()))
                      End If
                  End Sub)
        ' "002" follows from the project's highest number "001" in A-101 plus one, kept at three
        ' digits.
        Assert.Equal("002", proposed)
        Assert.NotEmpty(refused)
        Assert.False(LayoutManager.Current.LayoutExists("001"))
        ' Host.Errors collects errors the host reported during the run; an empty list means the
        ' palette ran without one.
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub NewLayout_Properties_AndIndex_WriteTheTitleBlockThePageSetupAndTheProjectDatabase()
        ' The setup given to RanInChild stores the user initials "MB" in the registry, which the
        ' title block's VISUM and VISUM_REV fields are expected to take.
        If RanInChild(GetType(LayoutsTests), Sub() Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\Documents\Plugins", "Initials", "MB")) Then Return
        Dim dir As String = Project("A-100.dwg")
        Dim dwg As String = IO.Path.Combine(dir, "A-100.dwg")
        Host.OpenDocument(dwg)
        Dim ctl As Object = OpenLayouts()
        ' The date is formatted dd.MM.yyyy, the form the palette writes into DATUM and DATUM_REV
        ' and into the list's date column.
        Dim today As String = Date.Today.ToString("dd.MM.yyyy")
        ' New layout: A3 format, a title block attribute typed in the dialog.
        NewLayout(ctl, "001", "A3 PDF", New Dictionary(Of String, String) From {{"BEZ1", "Ansicht Nord"}})
        ' A new layout becomes the current layout of the drawing.
        Assert.Equal("001", LayoutManager.Current.CurrentLayout)
        Dim zd As ZWCAD.ZcadDocument = CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument)
        Dim lay As ZWCAD.ZcadLayout = zd.Layouts.Item("001")
        ' The page setup "A3 Eingepasst" of the template: A3 paper turned to landscape, to PDF.
        Dim w, h As Double
        lay.GetPaperSize(w, h)
        ' GetPaperSize reports 297 by 420 for the page setup's A3 paper, while the frame's extents
        ' below span 400 by 277, the 420 by 297 landscape sheet less 10 mm on each side.
        Assert.Equal({297.0, 420.0}, {w, h})
        Assert.Equal("DWG To PDF.pc3", lay.ConfigName)
        ' The sheet frame 10 mm inside the paper and the title block in the lower right corner at half scale (A3),
        ' both on PK_07.
        Dim frame As ZWCAD.ZcadEntity = lay.Block.Cast(Of ZWCAD.ZcadEntity)().Single(Function(e) e.ObjectName = "AcDb2dPolyline")
        Assert.Equal("PK_07", frame.Layer)
        Dim box As Object = Nothing, box2 As Object = Nothing
        frame.GetBoundingBox(box, box2)
        ' 10 mm inside a 420 by 297 sheet gives corners (10, 10) and (420 − 10, 297 − 10) = (410,
        ' 287).
        Assert.Equal({10.0, 10.0, 410.0, 287.0}, {box(0), box(1), box2(0), box2(1)})
        Dim pk As ZWCAD.ZcadBlockReference = lay.Block.Cast(Of ZWCAD.ZcadEntity)().OfType(Of ZWCAD.ZcadBlockReference)().Single()
        Assert.Equal("PK_CaldatecStandard", pk.Name)
        ' The title block's insertion point is the frame's lower right corner (410, 10); a block
        ' with its base point at its own lower right sits inside the frame that way.
        Assert.Equal({410.0, 10.0}, CType(pk.InsertionPoint, Double()).Take(2).ToArray())
        ' Scale 0.5 is what the palette uses for A3 with the shipped block; the A2 test below
        ' expects 1.0 for the customer block.
        Assert.Equal(0.5, pk.XScaleFactor)
        Assert.Equal("PK_07", pk.Layer)
        Dim att As Dictionary(Of String, String) = TitleBlock("001")
        Assert.Equal("1234", att("KOMNR"))
        Assert.Equal("Tower", att("PROJEKT"))
        ' LAYOUT takes the layout name, and KOMNR and PROJEKT take the number and name split from
        ' the folder name.
        Assert.Equal("001", att("LAYOUT"))
        Assert.Equal("Ansicht Nord", att("BEZ1"))
        Assert.Equal("MB", att("VISUM"))
        Assert.Equal(today, att("DATUM"))
        Assert.Equal("A3", att("FORMAT"))
        ' ZEICHNUNG holds the full path of the drawing, not just its file name.
        Assert.Equal(dwg, att("ZEICHNUNG"))
        ' The layout in the project database with its format and title block values; the format is remembered.
        Dim ds As DataSet = ProjectDb(dir)
        ' Each layout is a tbDocuments row whose Item is the layout name and whose ValChar holds
        ' the format name.
        Dim doc As DataRow = ds.Tables("tbDocuments").Select("Item = '001'").Single()
        Assert.Equal("A3 PDF", doc("ValChar"))
        ' Title block values are child rows in tbDocumentsData linked by IDF to the document's Id;
        ' ValNumber 5 is the field BEZ1 is assigned to.
        Assert.Equal("Ansicht Nord", ds.Tables("tbDocumentsData").Select("IDF = " & doc("Id").ToString() & " and ValNumber = 5").Single()("ValChar"))
        ' The chosen format is remembered in the user's registry as PageSetup, so the next new
        ' layout dialog can offer it again.
        Assert.Equal("A3 PDF", Registry.GetValue("HKEY_CURRENT_USER\Software\CALDATEC\Documents\Layoutmanager", "PageSetup", ""))
        Dim listed As ListViewItem = Row(ctl, "001", dwg)
        Assert.Equal(2, listed.ImageIndex)
        ' Sub item 6 of the layout list shows the BEZ1 value, and sub item 3 shows the date.
        Assert.Equal("Ansicht Nord", listed.SubItems(6).Text)
        ' Properties of the layout: the dialog shows the stored values; a changed one goes to the title block.
        Pick(ctl, "001")
        Dim shown As String = Nothing
        ' The properties dialog is filled from the database record, so shown must hold the value
        ' typed when the layout was made.
        Answering(Sub() Tool(ctl, "ToolStripButtonProperties"),
                  Sub(f)
                      For Each i As ListViewItem In CType(Member(f, "ListViewAttributes"), ListView).Items
                          If i.SubItems(2).Text = "BEZ1" Then
                              shown = i.SubItems(1).Text
                              i.SubItems(1).Text = "Ansicht Sued"
                          End If
                      Next
                      f.BeginInvoke(New Action(Sub() CType(Member(f, "OK_Button"), Button).PerformClick()))
                  End Sub)
        Assert.Equal("Ansicht Nord", shown)
        Assert.Equal("Ansicht Sued", TitleBlock("001")("BEZ1"))
        Assert.Equal("Ansicht Sued", Row(ctl, "001", dwg).SubItems(6).Text)
        ' Saving properties refreshes the row, including its date column, to today.
        Assert.Equal(today, Row(ctl, "001", dwg).SubItems(3).Text)
        ' New index: an index note, the next index in the title block with initials and date of the revision.
        Pick(ctl, "001")
        Dim proposed As String = Nothing
        ' A new index opens a form with a note control; its index box holds the proposed next
        ' index.
        Answering(Sub() Tool(ctl, "ToolStripButtonNewIndex"),
                  Sub(f)
                      Dim note As Object = Member(f, "CtrlAddNote1")
                      proposed = CType(Member(note, "TextBoxIndex"), TextBox).Text
                      CType(Member(note, "TextBoxTitle"), TextBox).Text = "Fenster geaendert"
                      f.BeginInvoke(New Action(Sub() CType(Member(f, "OK_Button"), Button).PerformClick()))
                  End Sub)
        ' "A" is proposed because the layout has no index yet.
        Assert.Equal("A", proposed)
        att = TitleBlock("001")
        Assert.Equal("A", att("INDEX"))
        ' VISUM_REV and DATUM_REV record who made the revision and when, apart from VISUM and
        ' DATUM of the sheet.
        Assert.Equal("MB", att("VISUM_REV"))
        Assert.Equal(today, att("DATUM_REV"))
        ds = ProjectDb(dir)
        doc = ds.Tables("tbDocuments").Select("Item = '001'").Single()
        ' The index is stored on the document row as Idx, and the note as a tbDocumentsNotes row
        ' linked by IDF.
        Assert.Equal("A", doc("Idx"))
        Dim noted As DataRow = ds.Tables("tbDocumentsNotes").Select("IDF = " & doc("Id").ToString()).Single()
        Assert.Equal("Fenster geaendert", noted("Title"))
        ' Sub item 1 of the layout list shows the index.
        Assert.Equal("A", Row(ctl, "001", dwg).SubItems(1).Text)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub ReadAll_Copy_MultiProperties_AndDelete_KeepDrawingAndProjectDatabaseInStep()
        ' The same initials "MB" are set as in the previous test, since the copy fills VISUM from
        ' them.
        If RanInChild(GetType(LayoutsTests), Sub() Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\Documents\Plugins", "Initials", "MB")) Then Return
        Dim dir As String = Project("A-100.dwg")
        Dim dwg As String = IO.Path.Combine(dir, "A-100.dwg")
        Host.OpenDocument(dwg)
        ' A drawing made before the layout manager: Layout1 with the title block filled in by hand, Layout2 without.
        Dim zd As ZWCAD.ZcadDocument = CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument)
        ' The title block is inserted straight into Layout1's block at the position and scale the
        ' palette uses for A3, so the drawing looks as if it had been filled in by hand without
        ' the palette.
        Dim pk As ZWCAD.ZcadBlockReference = zd.Layouts.Item("Layout1").Block.InsertBlock(New Double() {410, 10, 0}, IO.Path.Combine(InstallDir, "PK_CaldatecStandard.dwg"), 0.5, 0.5, 0.5, 0)
        For Each a As Object In CType(pk.GetAttributes(), Object())
            ' Attributes are reached late-bound on Object; only BEZ1 and INDEX are filled, the
            ' others keep their defaults.
            If a.TagString = "BEZ1" Then a.TextString = "Ansicht West"
            If a.TagString = "INDEX" Then a.TextString = "C"
        Next
        ' Layout2 gets no title block, which the read-all report is expected to count.
        zd.Layouts.Add("Layout2")
        Dim ctl As Object = OpenLayouts()
        ' Both layouts exist only in the drawing, so they are listed checked until they are read
        ' in.
        Assert.True(Row(ctl, "Layout1", dwg).Checked)
        ' Read all: both layouts come into the database, the title block's values with Layout1; the report counts
        ' one layout without title block.
        Pick(ctl, "Layout1", "Layout2")
        Dim report As New List(Of String)
        Dim help As String = Nothing
        Answering(Sub() Tool(ctl, "ToolStripButtonReadAll"),
                  Sub(f)
                      For Each i As ListViewItem In CType(Member(f, "ListViewLayoutImportResult"), ListView).Items
                          ' Each report row is recorded as its text and its image index, e.g.
                          ' "2/0".
                          report.Add(i.Text & "/" & i.ImageIndex)
                      Next
                      help = CType(Member(f, "LabelHelpText"), Label).Text
                      CType(Member(f, "OK_Button"), Button).PerformClick()
                  End Sub)
        ' The report rows read two with image 0, one with image 2 and none with image 1; the one
        ' matches Layout2, which has no title block.
        Assert.Equal({"2/0", "1/2", "0/1"}, report)
        Assert.Equal(CStr(Member(ctl, "txHelpImport")), help)
        Dim ds As DataSet = ProjectDb(dir)
        Dim doc1 As DataRow = ds.Tables("tbDocuments").Select("Item = 'Layout1'").Single()
        Assert.Equal("Ansicht West", ds.Tables("tbDocumentsData").Select("IDF = " & doc1("Id").ToString() & " and ValNumber = 5").Single()("ValChar"))
        ' ValNumber on a document row points to the title block record in tbPluginData (compare
        ' the A2 test); 0 for Layout2 means no title block was found.
        Assert.Equal(0, ds.Tables("tbDocuments").Select("Item = 'Layout2'").Single()("ValNumber"))
        ' Once the layout is in the database its row is no longer checked.
        Assert.False(Row(ctl, "Layout1", dwg).Checked)
        Assert.Equal("Ansicht West", Row(ctl, "Layout1", dwg).SubItems(6).Text)
        ' Copy: a new layout with the title block, its number, the initials and today as a new sheet, the revision
        ' and index cleared.
        Pick(ctl, "Layout1")
        Tool(ctl, "ToolStripButtonCopy")
        ' The copy is named after the source with "(2)" appended; the next copy of Layout1 below
        ' becomes "(3)" because "(2)" exists.
        Dim att As Dictionary(Of String, String) = TitleBlock("Layout1(2)")
        Assert.Equal("Layout1(2)", att("LAYOUT"))
        Assert.Equal("Ansicht West", att("BEZ1"))
        Assert.Equal("MB", att("VISUM"))
        Assert.Equal(Date.Today.ToString("dd.MM.yyyy"), att("DATUM"))
        ' The copy's INDEX is cleared while the source keeps "C", so the copy starts as a new
        ' sheet without revisions.
        Assert.Equal("", att("INDEX"))
        Assert.Equal("C", TitleBlock("Layout1")("INDEX"))
        Assert.NotNull(Row(ctl, "Layout1(2)", dwg))
        ' The copy keeps the source's title block reference, so both records carry the same
        ' ValNumber.
        Assert.Equal(doc1("ValNumber"), ProjectDb(dir).Tables("tbDocuments").Select("Item = 'Layout1(2)'").Single()("ValNumber"))
        ' Properties of several layouts: only the checked attribute is written to each of them; a report follows.
        Pick(ctl, "Layout1", "Layout1(2)")
        report.Clear()
        Answering(Sub() Tool(ctl, "ToolStripButtonProperties"),
                  Sub(f)
                      If f.Name = "frmNewLayout" Then
                          ' With more than one layout selected, the properties dialog opens in
                          ' multi mode, where only checked attributes are applied.
                          Assert.True(CBool(Member(f, "ModeMulti")))
                          For Each i As ListViewItem In CType(Member(f, "ListViewAttributes"), ListView).Items
                              If i.SubItems(2).Text = "BEZ2" Then
                                  i.SubItems(1).Text = "Fassade"
                                  ' Checking the row marks BEZ2 as the one attribute to write;
                                  ' unchecked rows such as BEZ1 keep each layout's own value.
                                  i.Checked = True
                              End If
                          Next
                          f.BeginInvoke(New Action(Sub() CType(Member(f, "OK_Button"), Button).PerformClick()))
                      Else
                          For Each i As ListViewItem In CType(Member(f, "ListViewLayoutImportResult"), ListView).Items
                              report.Add(i.Text & "/" & i.ImageIndex)
                          Next
                          CType(Member(f, "OK_Button"), Button).PerformClick()
                      End If
                  End Sub)
        ' The report after the multi edit has one row with image 0 and two with image 1, each with
        ' count 2 for the two layouts.
        Assert.Equal({"2/0", "2/1", "2/1"}, report)
        Assert.Equal("Fassade", TitleBlock("Layout1")("BEZ2"))
        Assert.Equal("Fassade", TitleBlock("Layout1(2)")("BEZ2"))
        ' BEZ1 of the copy stays "Ansicht West" because it was not checked in multi mode.
        Assert.Equal("Ansicht West", TitleBlock("Layout1(2)")("BEZ1"))
        ' Delete: Cancel keeps all; No removes the layout from the database only; Yes from the drawing too.
        For Each answer As DialogResult In {DialogResult.Cancel, DialogResult.No}
            Pick(ctl, "Layout1(2)")
            Answering(Sub() Tool(ctl, "ToolStripButtonDelLayout"), Sub(f) f.DialogResult = answer)
        Next
        Assert.Empty(ProjectDb(dir).Tables("tbDocuments").Select("Item = 'Layout1(2)'"))
        ' With its record gone, the row is listed checked again as a layout only in the drawing.
        Assert.True(Row(ctl, "Layout1(2)", dwg).Checked)
        Assert.True(LayoutManager.Current.LayoutExists("Layout1(2)"))
        Pick(ctl, "Layout2")
        Answering(Sub() Tool(ctl, "ToolStripButtonDelLayout"), Sub(f) f.DialogResult = DialogResult.Yes)
        ' Yes removes both the record and the layout, so its row vanishes from the list.
        Assert.Empty(ProjectDb(dir).Tables("tbDocuments").Select("Item = 'Layout2'"))
        Assert.False(LayoutManager.Current.LayoutExists("Layout2"))
        Assert.Null(Row(ctl, "Layout2", dwg))
        ' A layout whose title block was erased is copied as well: the new layout and its record, no title block to fill.
        pk.Delete()
        Pick(ctl, "Layout1")
        Tool(ctl, "ToolStripButtonCopy")
        ' "(3)" because "Layout1(2)" is still in the drawing after the No answer.
        Assert.True(LayoutManager.Current.LayoutExists("Layout1(3)"))
        Assert.NotNull(Row(ctl, "Layout1(3)", dwg))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub MultiProperties_WithALayoutNotInTheDatabase_LeaveTheRecordOfTheOtherLayoutAsItsTitleBlockSays()
        If RanInChild(GetType(LayoutsTests)) Then Return
        Dim dir As String = Project("A-100.dwg")
        Dim dwg As String = IO.Path.Combine(dir, "A-100.dwg")
        Host.OpenDocument(dwg)
        ' Layout1 read into the database; Layout2, with its own title block, not.
        Dim zd As ZWCAD.ZcadDocument = CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument)
        ' Both layouts get a title block, but only Layout1 is read into the database below;
        ' Layout2 stays only in the drawing.
        zd.Layouts.Add("Layout2")
        For Each l As String In {"Layout1", "Layout2"}
            Dim pk As ZWCAD.ZcadBlockReference = zd.Layouts.Item(l).Block.InsertBlock(New Double() {410, 10, 0}, IO.Path.Combine(InstallDir, "PK_CaldatecStandard.dwg"), 0.5, 0.5, 0.5, 0)
            For Each a As Object In CType(pk.GetAttributes(), Object())
                If a.TagString = "BEZ1" Then a.TextString = If(l = "Layout1", "Ansicht West", "Ansicht Ost")
            Next
        Next
        Dim ctl As Object = OpenLayouts()
        Pick(ctl, "Layout1")
        ' Read all is run with Layout1 alone selected, so the report is just confirmed.
        Answering(Sub() Tool(ctl, "ToolStripButtonReadAll"), Sub(f) CType(Member(f, "OK_Button"), Button).PerformClick())
        Assert.False(Row(ctl, "Layout1", dwg).Checked)
        Assert.True(Row(ctl, "Layout2", dwg).Checked)
        Pick(ctl, "Layout1", "Layout2")
        ' With one layout in the database and one not, the multi edit writes BEZ2 into both title
        ' blocks but must not create a record for Layout2.
        Answering(Sub() Tool(ctl, "ToolStripButtonProperties"),
                  Sub(f)
                      If f.Name = "frmNewLayout" Then
                          For Each i As ListViewItem In CType(Member(f, "ListViewAttributes"), ListView).Items
                              If i.SubItems(2).Text = "BEZ2" Then
                                  i.SubItems(1).Text = "Fassade"
                                  i.Checked = True
                              End If
                          Next
                          f.BeginInvoke(New Action(Sub() CType(Member(f, "OK_Button"), Button).PerformClick()))
                      Else
                          CType(Member(f, "OK_Button"), Button).PerformClick()
                      End If
                  End Sub)
        Assert.Equal("Fassade", TitleBlock("Layout2")("BEZ2"))
        Dim ds As DataSet = ProjectDb(dir)
        Dim doc1 As DataRow = ds.Tables("tbDocuments").Select("Item = 'Layout1'").Single()
        ' Layout1's record keeps its BEZ1 (field 5) and gains BEZ2 as field 6; nothing from
        ' Layout2's title block, such as "Ansicht Ost", is written into it.
        Assert.Equal("Ansicht West", ds.Tables("tbDocumentsData").Select("IDF = " & doc1("Id").ToString() & " and ValNumber = 5").Single()("ValChar"))
        Assert.Equal("Fassade", ds.Tables("tbDocumentsData").Select("IDF = " & doc1("Id").ToString() & " and ValNumber = 6").Single()("ValChar"))
        ' The multi edit does not add Layout2 to the database.
        Assert.Empty(ds.Tables("tbDocuments").Select("Item = 'Layout2'"))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub LayoutList_ALayoutGoneFromTheDrawingIsMarkedMissing_AndAColumnClickAfterReloadsReversesTheOrder()
        If RanInChild(GetType(LayoutsTests)) Then Return
        Dim dir As String = Project("A-100.dwg")
        Dim dwg As String = IO.Path.Combine(dir, "A-100.dwg")
        Host.OpenDocument(dwg)
        Dim ctl As Object = OpenLayouts()
        NewLayout(ctl, "001", "A3 PDF", New Dictionary(Of String, String))
        ' The layout is removed behind the palette's back, so its record remains while the drawing
        ' no longer has it.
        LayoutManager.Current.DeleteLayout("001")
        ctl.Reload()
        Dim gone As ListViewItem = Row(ctl, "001", dwg)
        ' The row of a record without its layout is shown with image 7 and the txDocMissed
        ' tooltip.
        Assert.Equal(7, gone.ImageIndex)
        Assert.Equal(CStr(Member(ctl, "txDocMissed")), gone.ToolTipText)
        Dim lv As ListView = List(ctl, "ListView2")
        Dim before As String() = lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
        ' Raise calls the list's protected OnColumnClick, as a click on the header of column 0
        ' would.
        Raise(lv, "OnColumnClick", New ColumnClickEventArgs(0))
        ' Right after a reload, the first click on column 0 sorts in reverse, so the order read
        ' before becomes exactly reversed.
        Assert.Equal(before.Reverse().ToArray(), lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub NewDrawing_DoubleClick_ModelTab_Settings_AndTheSingleUserLockOfTheDatabase()
        If RanInChild(GetType(LayoutsTests)) Then Return
        Dim dir As String = Project("A-100.dwg")
        ' A-101 does not exist yet; the new drawing command is expected to create it.
        Dim a100 As String = IO.Path.Combine(dir, "A-100.dwg"), a101 As String = IO.Path.Combine(dir, "A-101.dwg")
        Host.OpenDocument(a100)
        Dim ctl As Object = OpenLayouts()
        Pick(ctl, "Layout1")
        ' Layout1 is read into the database first, so A-100 has a record that the list still shows
        ' after A-101 becomes active.
        Answering(Sub() Tool(ctl, "ToolStripButtonReadAll"), Sub(f) CType(Member(f, "OK_Button"), Button).PerformClick())
        ' The user's choice of list is kept with the palette's settings.
        Dim combo As ComboBox = CType(Member(ctl, "ComboBox1"), ComboBox)
        ' The combo is set to the current-drawing list and back, so its change handler runs while
        ' the final choice is the full list.
        combo.SelectedIndex = 1
        combo.SelectedIndex = 0
        ' New drawing: made in the project folder from the project's drawing template, registered, opened.
        Dim template As String = Nothing
        Answering(Sub() Tool(ctl, "ToolStripButtonNewDwg"),
                  Sub(f)
                      ' The template shown by default is the project's drawing template, which
                      ' supplies the page setup "A3 Eingepasst" checked below.
                      template = CType(Member(f, "ComboBoxProfile"), ComboBox).Text
                      CType(Member(f, "TextBoxName"), TextBox).Text = "A-101"
                      f.BeginInvoke(New Action(Sub() CType(Member(f, "OK_Button"), Button).PerformClick()))
                  End Sub)
        Assert.Equal("CALDATEC-MBA Standard", template)
        Assert.True(File.Exists(a101))
        ' The new drawing is opened and made the active document.
        Assert.Equal(a101, Host.ActiveDocument.Name)
        Dim zd As ZWCAD.ZcadDocument = CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument)
        Assert.NotNull(zd.PlotConfigurations.Item("A3 Eingepasst"))
        Dim ds As DataSet = ProjectDb(dir)
        ' The new drawing is registered in tbFiles with MemberOf set to the project folder's Id.
        Assert.Equal(ds.Tables("tbFolders").Rows(0)("Id"), ds.Tables("tbFiles").Select("Item = 'A-101.dwg'").Single()("MemberOf"))
        Assert.Equal("A-101.dwg", CType(Member(ctl, "ListView1"), ListView).Items(0).SubItems(1).Text)
        ' Double-click on a layout of another drawing: that drawing and layout become current.
        Dim other As ListViewItem = Row(ctl, "Layout1", a100)
        Dim lv2 As ListView = List(ctl, "ListView2")
        Dim h As IntPtr = lv2.Handle
        For Each i As ListViewItem In lv2.Items
            i.Selected = i Is other
        Next
        ' The handler is called directly with the row selected, as after a double-click on it.
        CallMember(ctl, "ListView2_DoubleClick", lv2, EventArgs.Empty)
        Assert.Equal(a100, Host.ActiveDocument.Name)
        Assert.Equal("Layout1", LayoutManager.Current.CurrentLayout)
        ' Model tab.
        CallMember(ctl, "ButtonModel_Click", Member(ctl, "ButtonModel"), EventArgs.Empty)
        Assert.Equal("Model", LayoutManager.Current.CurrentLayout)
        Assert.Equal(2, Row(ctl, "Model", a100).ImageIndex)
        ' Settings: the small mode switched on is stored, the palette restarts in it; opened again, the dialog shows
        ' it with the small mode's settings page.
        Dim pages As New List(Of Integer)
        ' Turn 1 switches the small mode on and confirms; turn 2 opens the dialog again and leaves
        ' with escape, which must keep the stored value.
        For Each turn As Integer In {1, 2}
            Answering(Sub() Tool(ctl, "ToolStripButtonSettings"),
                      Sub(f)
                          Dim box As CheckBox = CType(Member(f, "CheckBoxLTMode"), CheckBox)
                          ' The number of settings pages is recorded each turn: one before the
                          ' small mode is stored, two after, so the small mode page appears only
                          ' once the mode is saved.
                          pages.Add(CType(Member(f, "TabControl1"), TabControl).TabPages.Count)
                          If turn = 1 Then
                              Assert.False(box.Checked)
                              box.Checked = True
                              f.BeginInvoke(New Action(Sub() CType(Member(f, "btnOK"), Button).PerformClick()))
                          Else
                              Assert.True(box.Checked)
                              f.BeginInvoke(New Action(Sub() CType(Member(f, "btnEscape"), Button).PerformClick()))
                          End If
                      End Sub)
            ' The small mode setting is stored as the string "True" in the palette's registry key
            ' under the user's hive.
            Assert.Equal("True", Registry.GetValue("HKEY_CURRENT_USER\Software\CALDATEC\MBA-Tools\clsLayouts", "SmallMode", ""))
            Assert.True(CBool(Member(ctl, "LiteMode")))
        Next
        Assert.Equal({1, 2}, pages)
        ' The restart after turn 1 has rebuilt the lists, and Layout1 of A-100 is still listed.
        Assert.NotNull(Row(ctl, "Layout1", a100))
        ' Unlock: this user's lock of the database is removed, the palette waits for a reload.
        Dim locks = Function() ProjectDb(dir).Tables("tbUsage").Select("Content = 'SMALLMODE'")
        Assert.Single(locks())
        Tool(ctl, "ToolStripButtonUnlockXml")
        Assert.Empty(locks())
        ' Unlocking leaves the layout list disabled until a reload takes the lock again.
        Assert.False(lv2.Enabled)
        ' Another user holds the lock: the reload refuses the database and names the user.
        ds = ProjectDb(dir)
        Dim lock As DataRow = ds.Tables("tbUsage").NewRow()
        lock("Content") = "SMALLMODE"
        lock("Usr") = "kollege"
        lock("CreateDate") = Now
        ds.Tables("tbUsage").Rows.Add(lock)
        ' The schema is written along with the data, so the palette reads the lock row with the
        ' same column types as its own.
        ds.WriteXml(IO.Path.Combine(dir, "LayoutmanagerSmall.xml"), XmlWriteMode.WriteSchema)
        ' This reload finds a small mode lock held by another user and must not take the database.
        Tool(ctl, "ToolStripButtonReload2")
        Dim lv1 As ListView = List(ctl, "ListView1")
        ' The refusal is the last row of the header list: the txDbFile label with the txXmlInUse
        ' text followed by the other user's name, in red.
        Dim notice As ListViewItem = lv1.Items(lv1.Items.Count - 1)
        Assert.Equal(CStr(Member(ctl, "txDbFile")), notice.Text)
        Assert.Equal(CStr(Member(ctl, "txXmlInUse")) & "kollege", notice.SubItems(1).Text)
        Assert.Equal(Color.Red, notice.ForeColor)
        Assert.False(lv1.Enabled)
        ' With the database refused, the header list and the whole toolbar are disabled.
        Assert.False(CType(Member(ctl, "ToolStrip1"), ToolStrip).Enabled)
        ' The refused reload must not add this user's lock beside the other one.
        Assert.Equal({"kollege"}, locks().Select(Function(r) CStr(r("Usr"))))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub NewDrawing_WithoutATemplate_IsRefusedOnEveryOk_AndLeavesNoRecord()
        If RanInChild(GetType(LayoutsTests)) Then Return
        Dim dir As String = Project("A-100.dwg")
        Host.OpenDocument(IO.Path.Combine(dir, "A-100.dwg"))
        Dim ctl As Object = OpenLayouts()
        Dim refused As New List(Of String)
        Answering(Sub() Tool(ctl, "ToolStripButtonNewDwg"),
                  Sub(f)
                      ' Any form other than the file dialog is a message: it is recorded, pressed
                      ' OK, and the handler returns without touching it further.
                      If f.Name <> "frmFileselect" Then refused.Add(MessageText(f)) : Press(f, "OK") : Return
                      ' Index 0 leaves the dialog without a usable template, as the two refusals
                      ' show.
                      CType(Member(f, "ComboBoxProfile"), ComboBox).SelectedIndex = 0
                      CType(Member(f, "TextBoxName"), TextBox).Text = "A-101"
                      ' All three clicks run in one queued call: each OK must be refused with a
                      ' message while the dialog stays open, then Cancel closes it.
                      f.BeginInvoke(New Action(Sub()
                                                   CType(Member(f, "OK_Button"), Button).PerformClick()
                                                   CType(Member(f, "OK_Button"), Button).PerformClick()
                                                   CType(Member(f, "Cancel_Button"), Button).PerformClick()
                                               End Sub))
                  End Sub)
        ' Exactly two refusals, one for each OK, and nothing was created on disk or in the
        ' database.
        Assert.Equal(2, refused.Count)
        Assert.False(File.Exists(IO.Path.Combine(dir, "A-101.dwg")))
        Assert.Empty(ProjectDb(dir).Tables("tbFiles").Select("Item = 'A-101.dwg'"))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub SettingsPage_ATitleBlockReadFromItsDrawing_AndAFormatFromAPageSetup_MakeTheNextNewLayout()
        ' The small mode is stored before the run, so the settings dialog opens with the small
        ' mode page already present.
        If RanInChild(GetType(LayoutsTests), Sub() Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\MBA-Tools\clsLayouts", "SmallMode", "True")) Then Return
        ' The folder is made without drawings, since the drawing is copied in from the template
        ' below.
        Dim dir As String = Project()
        ' A drawing made from the project template (its page setups), and a title block drawing of the customer.
        Dim dwg As String = IO.Path.Combine(dir, "A-100.dwg")
        ' The template drawing brings its page setups, among them "A2 Eingepasst", which the
        ' format dialog is expected to list.
        File.Copy(IO.Path.Combine(InstallDir, "CALDATEC-MBA.dwg"), dwg)
        Dim pkFile As String = IO.Path.Combine(Home, "PK_Kunde.dwg")
        ' The title block file holds a closed 120 by 30 rectangle whose right lower corner is at
        ' the origin, and two attribute definitions, PLANNR and TITEL.
        File.WriteAllLines(pkFile, {"ZWCAD-STANDIN-DRAWING 1",
                                    "Polyline" & vbTab & "closed=1" & vbTab & "vertices=-120,0;0,0;0,30;-120,30",
                                    "AttributeDefinition" & vbTab & "position=-115,20,0" & vbTab & "tag=PLANNR" & vbTab & "prompt=Plan" & vbTab & "height=3",
                                    "AttributeDefinition" & vbTab & "position=-115,8,0" & vbTab & "tag=TITEL" & vbTab & "prompt=Titel" & vbTab & "height=3"})
        Host.OpenDocument(dwg)
        Dim ctl As Object = OpenLayouts()
        Dim tags As New List(Of String)
        Dim pages As New List(Of String)
        Answering(Sub() Tool(ctl, "ToolStripButtonSettings"),
                  Sub(f)
                      ' Each dialog is worked in a queued call, so the next dialog it opens is
                      ' shown while this handler has already returned.
                      If f.Name = "frmLayoutOptions" Then
                          f.BeginInvoke(New Action(
                              Sub()
                                  ' The small mode's settings page: a new title block, made the default; a new format.
                                  Dim tabs As TabControl = CType(Member(f, "TabControl1"), TabControl)
                                  ' Tab 1 is selected before its content is used, since the
                                  ' options control on it is reached as the page's first control.
                                  tabs.SelectedIndex = 1
                                  Dim opt As Control = tabs.TabPages(1).Controls(0)
                                  Click(CType(Member(opt, "ToolStripButtonAddHeader"), ToolStripItem))
                                  Dim headers As ListView = CType(Member(opt, "ListViewHeaders"), ListView)
                                  ' Checking the new title block makes it the default; the shipped
                                  ' one must then lose its default flag.
                                  headers.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "PK_Kunde.dwg").Checked = True
                                  Click(CType(Member(opt, "ToolStripButtonAddFormat"), ToolStripItem))
                                  CType(Member(f, "btnOK"), Button).PerformClick()
                              End Sub))
                      ElseIf f.Name = "frmHeader" Then
                          f.BeginInvoke(New Action(
                              Sub()
                                  ' The title block file as the file selection gives it; its attributes read from it and
                                  ' assigned to the layout fields (the field list of the project).
                                  CType(Member(f, "TextBoxDwgFile"), TextBox).Text = pkFile
                                  CType(Member(f, "TextBoxDescription"), TextBox).Text = "PK_Kunde.dwg"
                                  ' Reading the attributes fills the attribute list from the
                                  ' file's definitions, in file order: PLANNR, then TITEL.
                                  CType(Member(f, "ButtonReadAtt"), Button).PerformClick()
                                  Dim fields As ComboBox = CType(Member(f, "cbListViewCombo"), ComboBox)
                                  For Each i As ListViewItem In CType(Member(f, "ListViewPKAttributes"), ListView).Items
                                      tags.Add(i.Text)
                                      ' Items 4 and 5 of the field list are assigned to PLANNR and
                                      ' TITEL; they are stored as field numbers 4 and 5.
                                      i.SubItems(1).Text = CStr(fields.Items(If(i.Text = "PLANNR", 4, 5)))
                                  Next
                                  CType(Member(f, "OK_Button"), Button).PerformClick()
                              End Sub))
                      ElseIf f.Name = "frmFormats" Then
                          f.BeginInvoke(New Action(
                              Sub()
                                  ' The format from a page setup of a drawing (here the current one).
                                  CType(Member(f, "TextBoxTemplateFile"), TextBox).Text = dwg
                                  ' Filling the page list is called by hand after the file path is
                                  ' set, since setting Text alone does not load the drawing's page
                                  ' setups.
                                  CallMember(f, "FillComboPages")
                                  Dim setups As ComboBox = CType(Member(f, "ComboBoxPages"), ComboBox)
                                  pages.AddRange(setups.Items.Cast(Of Object)().Select(Function(o) CStr(o)))
                                  setups.SelectedItem = "A2 Eingepasst"
                                  CType(Member(f, "TextBoxName"), TextBox).Text = "A2 Kunde"
                                  CType(Member(f, "TextBoxShortname"), TextBox).Text = "A2K"
                                  CType(Member(f, "OK_Button"), Button).PerformClick()
                              End Sub))
                      Else
                          ' Any other form, such as a message box, is closed so the run can
                          ' continue.
                          f.Close()
                      End If
                  End Sub)
        Assert.Equal({"PLANNR", "TITEL"}, tags)
        Assert.Contains("A2 Eingepasst", pages)
        Dim options As DataTable = ProjectDb(dir).Tables("tbPluginData")
        ' A title block option is a tbPluginData row with Allocation "PK", the description as
        ' Item, and the file path in ValChar; ValBoolean marks the default.
        Dim pk As DataRow = options.Select("Allocation = 'PK' and Item = 'PK_Kunde.dwg'").Single()
        Assert.Equal(pkFile, pk("ValChar"))
        Assert.True(CBool(pk("ValBoolean")))
        Assert.False(CBool(options.Select("Allocation = 'PK' and Item = 'PK_CaldatecStandard.dwg'").Single()("ValBoolean")))
        ' The field assignments are child rows linked by IDF and sorted by ValNumber, read as
        ' "number:tag", e.g. "4:PLANNR".
        Assert.Equal({"4:PLANNR", "5:TITEL"}, options.Select("IDF = " & pk("ID").ToString(), "ValNumber").Select(Function(r) r("ValNumber").ToString() & ":" & CStr(r("ValChar"))))
        Dim form As DataRow = options.Select("Allocation = 'FORM' and Item = 'A2 Kunde'").Single()
        ' A format is a row with Allocation "FORM" and child rows named Page, Short and Template
        ' that hold the page setup, short name and source drawing.
        Assert.Equal({"A2 Eingepasst", "A2K", dwg}, {"Page", "Short", "Template"}.Select(Function(i) CStr(options.Select("IDF = " & form("ID").ToString() & " and Item = '" & i & "'").Single()("ValChar"))))
        ' A new layout now takes the customer's title block (the default) and the new format.
        NewLayout(ctl, "001", "A2 Kunde", New Dictionary(Of String, String) From {{"TITEL", "Schnitt A-A"}})
        ' PLANNR is assigned to the field that receives the layout name, so it reads "001"; TITEL
        ' takes the value typed in the dialog.
        Assert.Equal({"001", "Schnitt A-A"}, {TitleBlock("001", "PK_Kunde")("PLANNR"), TitleBlock("001", "PK_Kunde")("TITEL")})
        Dim zd As ZWCAD.ZcadDocument = CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument)
        Dim w, h As Double
        zd.Layouts.Item("001").GetPaperSize(w, h)
        ' The A2 page setup reports 420 by 594.
        Assert.Equal({420.0, 594.0}, {w, h})
        Dim insert As ZWCAD.ZcadBlockReference = zd.Layouts.Item("001").Block.Cast(Of ZWCAD.ZcadEntity)().OfType(Of ZWCAD.ZcadBlockReference)().Single()
        ' At scale 1 the block's right lower corner sits 10 mm inside the frame: 594 − 10 = 584
        ' across and 10 up.
        Assert.Equal({584.0, 10.0, 1.0}, {CType(insert.InsertionPoint, Double())(0), CType(insert.InsertionPoint, Double())(1), insert.XScaleFactor})
        Dim doc As DataRow = ProjectDb(dir).Tables("tbDocuments").Select("Item = '001'").Single()
        ' The layout record stores the format name and, in ValNumber, the Id of the title block
        ' option row it used.
        Assert.Equal({"A2 Kunde", pk("ID").ToString()}, {CStr(doc("ValChar")), doc("ValNumber").ToString()})
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub SettingsPage_TheShippedTitleBlocksProperties_SaveTheirRemark()
        If RanInChild(GetType(LayoutsTests), Sub() Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\MBA-Tools\clsLayouts", "SmallMode", "True")) Then Return
        Dim dir As String = Project("A-100.dwg")
        Host.OpenDocument(IO.Path.Combine(dir, "A-100.dwg"))
        Dim ctl As Object = OpenLayouts()
        ' The shipped title block, stored under %programdata%: its properties opened, a remark given, OK.
        Dim result As DialogResult = DialogResult.None
        Answering(Sub() Tool(ctl, "ToolStripButtonSettings"),
                  Sub(f)
                      If f.Name = "frmLayoutOptions" Then
                          f.BeginInvoke(New Action(
                              Sub()
                                  Dim tabs As TabControl = CType(Member(f, "TabControl1"), TabControl)
                                  tabs.SelectedIndex = 1
                                  Dim opt As Control = tabs.TabPages(1).Controls(0)
                                  Dim headers As ListView = CType(Member(opt, "ListViewHeaders"), ListView)
                                  Dim h As IntPtr = headers.Handle
                                  ' The handle is created first, so the selection is held by the
                                  ' native list that the properties button reads.
                                  headers.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "PK_CaldatecStandard.dwg").Selected = True
                                  Click(CType(Member(opt, "ToolStripButtonHeaderProperties"), ToolStripItem))
                                  CType(Member(f, "btnOK"), Button).PerformClick()
                              End Sub))
                      ElseIf f.Name = "frmHeader" Then
                          f.BeginInvoke(New Action(
                              Sub()
                                  CType(Member(f, "TextBoxRemark"), TextBox).Text = "Kunde A"
                                  ' After OK, DialogResult is read at once; if the dialog stayed
                                  ' open, Cancel closes it so the test cannot hang, and the assert
                                  ' then fails.
                                  CType(Member(f, "OK_Button"), Button).PerformClick()
                                  result = f.DialogResult
                                  If result <> DialogResult.OK Then CType(Member(f, "Cancel_Button"), Button).PerformClick()
                              End Sub))
                      Else
                          f.Close()
                      End If
                  End Sub)
        Assert.Equal(DialogResult.OK, result)
        ' The remark is saved in the title block option row's ValMemo.
        Assert.Equal("Kunde A", ProjectDb(dir).Tables("tbPluginData").Select("Allocation = 'PK' and Item = 'PK_CaldatecStandard.dwg'").Single()("ValMemo"))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub Copy_OfALayoutGoneFromTheDrawing_SaysWhyNothingWasCopied()
        If RanInChild(GetType(LayoutsTests)) Then Return
        Dim dir As String = Project("A-100.dwg")
        Dim dwg As String = IO.Path.Combine(dir, "A-100.dwg")
        Host.OpenDocument(dwg)
        Dim ctl As Object = OpenLayouts()
        NewLayout(ctl, "001", "A3 PDF", New Dictionary(Of String, String))
        LayoutManager.Current.DeleteLayout("001")
        ctl.Reload()
        ' The layout, marked missing in the list, copied: its error is shown, and nothing is made.
        Pick(ctl, "001")
        ' Answered runs the copy, presses OK on each message, and returns their texts.
        Dim said As List(Of String) = Answered(Sub() Tool(ctl, "ToolStripButtonCopy"), Sub(f) Press(f, "OK"))
        ' Exactly one message, naming the missing layout "001".
        Assert.Contains("001", said.Single())
        Assert.False(LayoutManager.Current.LayoutExists("001(2)"))
        Assert.Empty(ProjectDb(dir).Tables("tbDocuments").Select("Item = '001(2)'"))
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub SettingsPage_AFieldMovedOrClearedInTheTitleBlocksProperties_LeavesNoOldAssignment()
        If RanInChild(GetType(LayoutsTests), Sub() Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\MBA-Tools\clsLayouts", "SmallMode", "True")) Then Return
        Dim dir As String = Project("A-100.dwg")
        Host.OpenDocument(IO.Path.Combine(dir, "A-100.dwg"))
        Dim ctl As Object = OpenLayouts()
        ' The shipped title block's properties: BEZ3 cleared, BEZ2 moved to the field BEZ3 had (7), LOS cleared, OK.
        Answering(Sub() Tool(ctl, "ToolStripButtonSettings"),
                  Sub(f)
                      If f.Name = "frmLayoutOptions" Then
                          f.BeginInvoke(New Action(
                              Sub()
                                  Dim tabs As TabControl = CType(Member(f, "TabControl1"), TabControl)
                                  tabs.SelectedIndex = 1
                                  Dim opt As Control = tabs.TabPages(1).Controls(0)
                                  Dim headers As ListView = CType(Member(opt, "ListViewHeaders"), ListView)
                                  Dim h As IntPtr = headers.Handle
                                  headers.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "PK_CaldatecStandard.dwg").Selected = True
                                  Click(CType(Member(opt, "ToolStripButtonHeaderProperties"), ToolStripItem))
                                  CType(Member(f, "btnOK"), Button).PerformClick()
                              End Sub))
                      ElseIf f.Name = "frmHeader" Then
                          f.BeginInvoke(New Action(
                              Sub()
                                  Dim fields As ComboBox = CType(Member(f, "cbListViewCombo"), ComboBox)
                                  For Each i As ListViewItem In CType(Member(f, "ListViewPKAttributes"), ListView).Items
                                      ' BEZ3 and LOS are cleared; BEZ2 is moved to field 7, which
                                      ' BEZ3 held before.
                                      If i.Text = "BEZ3" OrElse i.Text = "LOS" Then i.SubItems(1).Text = ""
                                      If i.Text = "BEZ2" Then i.SubItems(1).Text = CStr(fields.Items(7))
                                  Next
                                  CType(Member(f, "OK_Button"), Button).PerformClick()
                              End Sub))
                      Else
                          f.Close()
                      End If
                  End Sub)
        Dim options As DataTable = ProjectDb(dir).Tables("tbPluginData")
        Dim pk As DataRow = options.Select("Allocation = 'PK' and Item = 'PK_CaldatecStandard.dwg'").Single()
        Dim rows As DataRow() = options.Select("IDF = " & pk("ID").ToString())
        ' After the save, BEZ2 appears in exactly one assignment row, with field 7.
        Assert.Equal({"7"}, rows.Where(Function(r) CStr(r("ValChar")) = "BEZ2").Select(Function(r) r("ValNumber").ToString()))
        Assert.DoesNotContain(rows, Function(r) {"BEZ3", "LOS"}.Contains(CStr(r("ValChar"))))
        ' No row is left for field 6 (BEZ2's old one) or field 9, so a field that was moved or
        ' cleared loses its old assignment.
        Assert.DoesNotContain(rows, Function(r) {6, 9}.Contains(CInt(r("ValNumber"))))
        ' 26 assignment rows remain for the shipped title block after the changes.
        Assert.Equal(26, rows.Length)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub NewLayout_NamedInLowercase_IsMadeAndStoredWithItsKey()
        If RanInChild(GetType(LayoutsTests)) Then Return
        Dim dir As String = Project("A-100.dwg")
        Host.OpenDocument(IO.Path.Combine(dir, "A-100.dwg"))
        Dim ctl As Object = OpenLayouts()
        ' "plan": the codes of "pla" (112, 108, 97) give the row key eight digits, past 64 bits behind the time stamp.
        NewLayout(ctl, "plan", "A3 PDF", New Dictionary(Of String, String))
        Assert.True(LayoutManager.Current.LayoutExists("plan"))
        Dim doc As DataRow = ProjectDb(dir).Tables("tbDocuments").Select("Item = 'plan'").Single()
        ' The stored key must be upper-case hexadecimal digits only.
        Assert.Matches("^[0-9A-F]+$", CStr(doc("ukey")))
        Assert.Empty(Host.Errors)
    End Sub

End Class
