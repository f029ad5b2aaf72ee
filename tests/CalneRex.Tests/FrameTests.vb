Imports System.Globalization
Imports Microsoft.Win32
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwcadStandin
Imports P = CalneRex.Tests.DesignerPalettes

''' <summary>
''' The frame designer (MBA_Frame / FRAME) on the library database the build makes. Its script calls the
''' LISP routines mba_prfext2 and MBA_PRFEXT_K, which are not in the tree: the stand-in reports them as not
''' available, so the drawing holds the profiles as drawn, with their corners and T-joints not trimmed.
''' </summary>
Public Class FrameTests

    ''' <summary>Answers the library dialog (frmLib): the drawing node of that name selected, then OK.</summary>
    Friend Shared Sub ChooseDrawing(f As Form, drawing As String)
        f.BeginInvoke(New Action(
            Sub()
                Dim tv As TreeView = Find(f, "TreeView1")
                For Each folder As TreeNode In tv.Nodes(0).Nodes
                    If folder.Text = drawing Then tv.SelectedNode = folder : Exit For
                    If folder.Nodes.Count = 0 Then tv.SelectedNode = folder
                    Dim n As TreeNode = folder.Nodes.Cast(Of TreeNode)().FirstOrDefault(Function(x) x.Text = drawing)
                    If n IsNot Nothing Then tv.SelectedNode = n : Exit For
                Next
                CType(Find(f, "OK_Button"), Button).PerformClick()
            End Sub))
    End Sub

    Private Shared Function Click(frame As Object, button As String, Optional drawing As String = "RP50x60") As List(Of String)
        Return P.Answering(Sub() CType(Member(frame, button), Button).PerformClick(), Sub(f) ChooseDrawing(f, drawing))
    End Function

    ''' <summary>The block references of model space with the PRF attribute of their TELVOVAN_DEF2 marker.</summary>
    Private Shared Function Profiles() As List(Of Tuple(Of BlockReference, String))
        Dim list As New List(Of Tuple(Of BlockReference, String))
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = CType(tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ms As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
            For Each id As ObjectId In ms
                Dim br As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                If br Is Nothing Then Continue For
                Dim def As BlockTableRecord = CType(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                Dim prf As String = ""
                For Each eid As ObjectId In def
                    Dim marker As BlockReference = TryCast(tr.GetObject(eid, OpenMode.ForRead), BlockReference)
                    If marker Is Nothing OrElse marker.Name <> "TELVOVAN_DEF2" Then Continue For
                    For Each aid As ObjectId In marker.AttributeCollection
                        Dim a As AttributeReference = CType(tr.GetObject(aid, OpenMode.ForRead), AttributeReference)
                        If a.Tag = "PRF" Then prf = a.TextString
                    Next
                Next
                list.Add(Tuple.Create(br, prf))
            Next
        End Using
        Return list
    End Function

    <Fact>
    Public Sub Draw_DrawsTheChosenProfilesAroundAndAcrossTheFrame_AndWritesTheScript()
        If RanInChild(GetType(FrameTests), AddressOf P.Library) Then Return
        ' A block of the library in the drawing (inserted from its file), to be picked as the left profile.
        Dim pf As String = IO.Path.Combine(Home, "P50x50.dwg")
        File.WriteAllText(pf, "ZWCAD-STANDIN-DRAWING 1" & vbLf & "Line" & vbTab & "start=0,0,0" & vbTab & "end=50,0,0" & vbLf)
        Dim picked As String = CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument).ModelSpace.InsertBlock(New Double() {-500, -500, 0}, pf, 1, 1, 1, 0).Handle
        Dim fr As Object = P.Frame()
        Try
            ' Category and system: at first the frame's own (the library's Rahmenprofile / Rahmen 50); another category
            ' lists its systems and is remembered.
            Dim cat As ComboBox = Member(fr, "ComboBox1")
            Assert.Equal({"Rahmenprofile", "Rahmen 50"}, {cat.Text, CType(Member(fr, "ComboBox2"), ComboBox).Text})
            cat.SelectedItem = "Stahlprofile"
            Assert.Equal({"Träger", "Winkel"}, CType(Member(fr, "ComboBox2"), ComboBox).Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray())
            Assert.Equal("2", Registry.GetValue("HKEY_CURRENT_USER\Software\CALDATEC\Frame", "Category", Nothing))
            cat.SelectedItem = "Aluminiumprofile"
            Assert.Equal("Fassade", CType(Member(fr, "ComboBox2"), ComboBox).Text)
            ' Size and divisions; the field sizes follow.
            Member(fr, "txtBreite").Text = "1200"
            Member(fr, "txtHoehe").Text = "1500"
            Member(fr, "txtTeilungH").Text = "3"
            Member(fr, "txtTeilungV").Text = "2"
            Assert.Equal({"400", "750"}, {Member(fr, "txtMassH").Text, Member(fr, "txtMassV").Text})
            ' Corner and joint types: upper left joined (2), the horizontal bars running through (2).
            Member(fr, "btPic1").PerformClick()
            Member(fr, "btPic5").PerformClick()
            Assert.Equal({2, 2}, {CInt(Member(fr, "OLk")), CInt(Member(fr, "MMk"))})
            ' The top profile from the library; the left, right and bottom take it too.
            Assert.Equal({"Bibliothek"}, Click(fr, "btOb", "P50x50").ToArray())
            Assert.Equal({"P50x50", "P50x50", "P50x50", "P50x50"}, {"txtOb1", "txtLi1", "txtRe1", "txtUn1"}.Select(Function(n) Member(fr, n).Text).ToArray())
            ' The left profile by picking a library block in the drawing: the library opens on the block's drawing.
            Member(fr, "txtLi1").Text = ""
            Host.Input = New StringReader(picked & vbLf)
            Dim shown As String = Nothing
            P.Answering(Sub() Member(fr, "btLiS").PerformClick(),
                        Sub(f)
                            shown = CType(Find(f, "TreeView1"), TreeView).SelectedNode.Text
                            ChooseDrawing(f, "P50x50")
                        End Sub)
            Assert.Equal("P50x50", shown)
            Assert.Equal("P50x50", Member(fr, "txtLi1").Text)
            ' The bars take the top profile; the lower left corner is picked.
            Member(fr, "ButtonCopyP").PerformClick()
            Host.Input = New StringReader("100,50" & vbLf)
            Member(fr, "btnGetPoint").PerformClick()
            CType(Member(fr, "chkDimensions"), CheckBox).Checked = False
            Assert.True(Member(fr, "btDraw").Enabled)
            Assert.Empty(P.Answering(Sub() Member(fr, "btDraw").PerformClick(), Sub(f) P.Press(f, "OK")))

            ' The drawing: every side and bar a profile (block with its definition marker) on the material's layer.
            Dim prfs As List(Of Tuple(Of BlockReference, String)) = Profiles().Where(Function(t) t.Item2 <> "").ToList()
            ' Top, left, right, bottom, one horizontal bar running through, two vertical bars split at it.
            Assert.Equal(9, prfs.Count)
            Assert.All(prfs, Sub(t) Assert.Equal("AL_EDGE", t.Item1.Layer))
            Assert.All(prfs, Sub(t) Assert.Equal("P50x50", t.Item2))
            ' The top runs from the upper right corner to the left, the left (joined at the top) downwards.
            Dim top As BlockReference = prfs.First(Function(t) t.Item1.Position.Y = 1550 AndAlso Math.Abs(t.Item1.Rotation - Math.PI) < 0.000001).Item1
            Assert.Equal(1300.0, top.Position.X, 6)
            Dim left As BlockReference = prfs.First(Function(t) t.Item1.Position.X = 100 AndAlso t.Item1.Position.Y = 1550).Item1
            Assert.Equal({100.0, 1550.0, 3 * Math.PI / 2}, {left.Position.X, left.Position.Y, left.Rotation})
            ' The script of the frame in the temp folder: a profile line per part, corner cuts for the corners of type 1.
            Dim script As String() = File.ReadAllLines(IO.Path.Combine(IO.Path.GetTempPath(), "AntFrame.scr"))
            Assert.Equal(9, script.Count(Function(l) l.StartsWith("(C:MBP_PROFIL2 ")))
            Dim cuts As String() = script.Where(Function(l) l.StartsWith("mba_prfext2 ")).ToArray()
            Assert.Equal(3, cuts.Length)
            ' The cuts were sent too; the LISP routine is not in the tree, the stand-in reports it.
            Assert.Equal(cuts, Host.NotAvailable.Where(Function(l) l.StartsWith("mba_prfext2")).ToArray())
            Dim xml As New DataSet()
            xml.ReadXml(IO.Path.Combine(IO.Path.GetTempPath(), "AntFrame.xml"))
            Dim r As DataRow = xml.Tables("Frame").Rows(0)
            Assert.Equal({"P50x50", "P50x50", "2", "2", "1200", "3"}, {"TopName", "LeftName", "Olk", "Mmk", "Width", "SecH"}.Select(Function(c) CStr(r(c))).ToArray())
            Assert.Equal("1200", Registry.GetValue("HKEY_CURRENT_USER\Software\CALDATEC\Frame", "RaBreite", Nothing))
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    ''' <summary>The frame of the first test: RP50x60 (the frame's own system) on every side and bar, lower left corner 100,50, without dimensions.</summary>
    Private Shared Function Frame() As Object
        Dim fr As Object = P.Frame()
        Assert.Equal({"Bibliothek"}, Click(fr, "btOb").ToArray())
        Member(fr, "ButtonCopyP").PerformClick()
        Host.Input = New StringReader("100,50" & vbLf)
        Member(fr, "btnGetPoint").PerformClick()
        CType(Member(fr, "chkDimensions"), CheckBox).Checked = False
        Return fr
    End Function

    <Fact>
    Public Sub ScriptSave_HandsTheFrameToTheMacroManager_ItsFrameFileSetsTheFrameAgain_ScriptGetAsksForIt()
        If RanInChild(GetType(FrameTests), AddressOf P.Library) Then Return
        Dim fr As Object = Frame()
        Try
            Member(fr, "btPic7").PerformClick()
            CType(Member(fr, "chkKlinkung"), CheckBox).Checked = True
            ' Save: the script and frame file are written and handed to the macro manager (USERS5, USERR1 1.1),
            ' whose command refuses here (no licence).
            Assert.True(P.Refused(Sub() Member(fr, "btnScriptSave").PerformClick()))
            Dim scr As String = IO.Path.Combine(IO.Path.GetTempPath(), "AntFrame.scr")
            Assert.Equal(scr, Application.GetSystemVariable("USERS5"))
            Assert.Equal(1.1, CDbl(Application.GetSystemVariable("USERR1")))
            Assert.Contains("TELVOVAN_MACROMANAGER", Host.CommandLog.Select(Function(c) c.ToUpperInvariant()))
            ' The joined corner (upper right, type 2) is notched as the T-joints are (mba_prfext_k).
            Dim lines As String() = File.ReadAllLines(scr)
            Assert.Contains(lines, Function(l) l.StartsWith("mba_prfext_k "))
            Assert.Equal(3, lines.Count(Function(l) l.StartsWith("mba_prfext2 ")))
            Dim xml As String = IO.Path.Combine(IO.Path.GetTempPath(), "AntFrame.xml")
            Assert.True(File.Exists(xml))

            ' Reset, then the frame file handed back (USERR1 1.2, USERS5: as the macro manager sends it).
            Member(fr, "btnReset").PerformClick()
            Assert.Equal("", Member(fr, "txtLi1").Text)
            Application.SetSystemVariable("USERR1", 1.2)
            Application.SetSystemVariable("USERS5", xml)
            P.Frame()
            Assert.Equal(xml, Member(fr, "txtXmlFile").Text)
            Assert.Equal({"RP50x60", "RP50x60", "RP50x60", "RP50x60", "RP50x60", "RP50x60"}, {"txtOb1", "txtLi1", "txtRe1", "txtUn1", "txtHo1", "txtVe1"}.Select(Function(n) Member(fr, n).Text).ToArray())
            Assert.Equal({"2", "OR2.bmp"}, {CStr(Member(fr, "ORk")), CStr(Member(fr, "btPic7").ImageKey)})
            Assert.True(CType(Member(fr, "chkKlinkung"), CheckBox).Checked)
            Assert.True(Member(fr, "btDraw").Enabled)
            Assert.Equal(0.0, CDbl(Application.GetSystemVariable("USERR1")))

            ' Get: the macro manager is asked for a frame (XML-send mode, USERR1 1.2).
            Assert.True(P.Refused(Sub() Member(fr, "btnScriptGet").PerformClick()))
            Assert.Equal(1.2, CDbl(Application.GetSystemVariable("USERR1")))
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub LayersTab_DrawsTheProfilesAlongThePolylinesOfTheLayer_PointInField_TakesTheBoundary()
        If RanInChild(GetType(FrameTests), AddressOf P.Library) Then Return
        Dim ms As ZWCAD.ZcadModelSpace = CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument).ModelSpace
        Dim bar As ZWCAD.ZcadLWPolyline = ms.AddLightWeightPolyline(New Double() {0, 0, 1000, 0})
        bar.Layer = "0"
        Run("-LAYER", "M", "RAHMEN", "")
        Dim b1 As ZWCAD.ZcadLWPolyline = ms.AddLightWeightPolyline(New Double() {2000, 0, 3000, 0})
        Dim b2 As ZWCAD.ZcadLWPolyline = ms.AddLightWeightPolyline(New Double() {2000, 0, 2000, 800})
        Run("-LAYER", "S", "0", "")
        Dim room As ZWCAD.ZcadLWPolyline = ms.AddLightWeightPolyline(New Double() {5000, 0, 6000, 0, 6000, 800, 5000, 800})
        room.Closed = True
        Dim fr As Object = P.Frame()
        Try
            ' Layers tab: the layer of a picked object, its profile from the library.
            CType(Member(fr, "TabControl1"), TabControl).SelectedIndex = 1
            Host.Input = New StringReader(b1.Handle & vbLf)
            Member(fr, "ButtonLay1").PerformClick()
            Assert.Equal("RAHMEN", Member(fr, "TextBoxLay1").Text)
            Assert.Equal({"Bibliothek"}, Click(fr, "bt1").ToArray())
            Assert.Equal("RP50x60", Member(fr, "txt1").Text)
            Assert.True(Member(fr, "txt2").Enabled)
            ' Delete in a profile field empties it (txt1..txt6 KeyDown).
            Dim txt2 As TextBox = Member(fr, "txt2")
            txt2.Text = "x"
            CallMember(txt2, "OnKeyDown", New KeyEventArgs(Keys.Delete))
            Assert.Equal("", txt2.Text)
            ' Draw on the layers tab: a profile along every selected polyline of that layer.
            Host.Input = New StringReader("ALL" & vbLf)
            Assert.Empty(P.Answering(Sub() Member(fr, "btDraw").PerformClick(), Sub(f) P.Press(f, "OK")))
            Dim prfs As List(Of Tuple(Of BlockReference, String)) = Profiles().Where(Function(t) t.Item2 = "RP50x60").ToList()
            Assert.Equal(2, prfs.Count)
            ' Along each polyline from its start: the horizontal one at 0°, the vertical one at 90°; the polyline on
            ' another layer gets none.
            Assert.Equal({"2000,0@0", "2000,0@90"}, prfs.Select(Function(t) String.Format(CultureInfo.InvariantCulture, "{0},{1}@{2}", t.Item1.Position.X, t.Item1.Position.Y, Math.Round(t.Item1.Rotation * 180 / Math.PI, 6))).OrderBy(Function(x) x).ToArray())

            ' A point in a field: the boundary around it (marked on the point layer p_lay makes), offset by the
            ' distance, gives corner, width and height.
            Run("p_lay")
            Run("-LAYER", "S", "0", "")
            CType(Member(fr, "TabControl1"), TabControl).SelectedIndex = 0
            Host.Input = New StringReader("5500,400" & vbLf)
            Assert.Empty(P.Answering(Sub() Member(fr, "btnGetPoint2").PerformClick(), Sub(f) P.Press(f, "OK")))
            Assert.Equal({"1", "1", "1", "0"}, {"txtTeilungH", "txtTeilungV", "txtPoint2", "txtPoint1"}.Select(Function(n) Member(fr, n).Text).ToArray())
            ' The offset copy is larger (a positive offset distance), its lower left corner the frame's corner.
            Assert.Equal({"30", "1060", "860"}, {"txtOffset", "txtBreite", "txtHoehe"}.Select(Function(n) Member(fr, n).Text).ToArray())
            Dim corner As Object() = Member(fr, "P1")
            Assert.Equal({4970.0, -30.0}, {CDbl(corner(0)), CDbl(corner(1))})
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub SizeAndDivisions_TextThatIsNoNumber_KeepsTheFieldSizes()
        If RanInChild(GetType(FrameTests), AddressOf P.Library) Then Return
        Dim fr As Object = P.Frame()
        Try
            Member(fr, "txtBreite").Text = "1200"
            Member(fr, "txtHoehe").Text = "1500"
            Member(fr, "txtTeilungH").Text = "3"
            Member(fr, "txtTeilungV").Text = "2"
            Assert.Equal({"400", "750"}, {Member(fr, "txtMassH").Text, Member(fr, "txtMassV").Text})
            ' Typing letters into the size and division boxes, and leaving them.
            For Each name As String In {"txtBreite", "txtHoehe", "txtTeilungH", "txtTeilungV"}
                Dim box As TextBox = Member(fr, name)
                Dim was As String = box.Text
                box.Text = was & "x"
                Assert.Empty(P.Answering(Sub() CallMember(box, "OnLostFocus", EventArgs.Empty), Sub(f) P.Press(f, "OK")))
                box.Text = was
            Next
            Assert.Equal({"400", "750"}, {Member(fr, "txtMassH").Text, Member(fr, "txtMassV").Text})
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub PointInField_AnEmptiedOffset_IsReported_TheFrameSizeStays()
        If RanInChild(GetType(FrameTests), AddressOf P.Library) Then Return
        Dim room As ZWCAD.ZcadLWPolyline = CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument).ModelSpace.AddLightWeightPolyline(New Double() {5000, 0, 6000, 0, 6000, 800, 5000, 800})
        room.Closed = True
        Run("p_lay")
        Run("-LAYER", "S", "0", "")
        Dim fr As Object = P.Frame()
        Try
            Host.Input = New StringReader("5500,400" & vbLf)
            Assert.Empty(P.Answering(Sub() Member(fr, "btnGetPoint2").PerformClick(), Sub(f) P.Press(f, "OK")))
            Dim offset As TextBox = Member(fr, "txtOffset")
            offset.Text = ""
            Assert.Single(P.Answering(Sub() CallMember(offset, "OnLostFocus", EventArgs.Empty), Sub(f) P.Press(f, "OK")))
            Assert.Equal({"1060", "860"}, {Member(fr, "txtBreite").Text, Member(fr, "txtHoehe").Text})
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

End Class
