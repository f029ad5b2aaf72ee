Imports Microsoft.Win32
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwcadStandin
Imports P = CalneRex.Tests.DesignerPalettes

''' <summary>
''' The glazing palette (MBA_Glaze / GLAZING) on a temporary copy of the shipped glass data
''' (Gls_Standard.xml, HKCU Glaze\xmlpath) and the library database the build makes.
''' </summary>
Public Class GlazingTests

    Private Shared ReadOnly Property GlassFile As String
        Get
            Return IO.Path.Combine(Home, "Gls_Standard.xml")
        End Get
    End Property

    Private Shared Sub Installed()
        File.Copy(IO.Path.Combine(InstallDir, "Database", "Gls_Standard.xml"), GlassFile)
        Registry.SetValue("HKEY_CURRENT_USER\Software\CALDATEC\Glaze", "xmlpath", GlassFile)
        P.Library()
    End Sub

    Private Shared Function Nmr(g As Object, name As String) As NumericUpDown
        Return CType(Member(g, name), NumericUpDown)
    End Function

    ''' <summary>The closed polylines on a layer, as "xmin,ymin-xmax,ymax" (their extents), sorted.</summary>
    Private Shared Function Outlines(layer As String) As String()
        Dim list As New List(Of String)
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = CType(tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
            For Each id As ObjectId In CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                Dim pl As Polyline = TryCast(tr.GetObject(id, OpenMode.ForRead), Polyline)
                If pl Is Nothing OrElse pl.Layer <> layer OrElse pl.NumberOfVertices < 4 Then Continue For
                Dim e As Extents3d = pl.GeometricExtents
                list.Add(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},{1}-{2},{3}", e.MinPoint.X, e.MinPoint.Y, e.MaxPoint.X, e.MaxPoint.Y))
            Next
        End Using
        list.Sort()
        Return list.ToArray()
    End Function

    ''' <summary>The names of the drawing's groups and how many objects each holds.</summary>
    Private Shared Function Groups() As Dictionary(Of String, Integer)
        Dim d As New Dictionary(Of String, Integer)
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim gd As DBDictionary = CType(tr.GetObject(Db.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
            For Each e As DBDictionaryEntry In gd
                d(e.Key) = CType(tr.GetObject(e.Value, OpenMode.ForRead), Group).NumEntities
            Next
        End Using
        Return d
    End Function

    <Fact>
    Public Sub GlassBuildUp_LiveTotal_OkDrawsTheSectionBetweenThePickedProfiles_WithRebatesAndSeals()
        If RanInChild(GetType(GlazingTests), AddressOf Installed) Then Return
        ' Two profiles of the library in the drawing (P50x50), 1000 apart.
        Dim pf As String = IO.Path.Combine(Home, "P50x50.dwg")
        File.WriteAllText(pf, "ZWCAD-STANDIN-DRAWING 1" & vbLf & "Polyline" & vbTab & "closed=1" & vbTab & "vertices=0,0;50,0;50,50;0,50" & vbLf)
        Run("-LAYER", "M", "AL_EDGE", "")
        Dim ms As ZWCAD.ZcadModelSpace = CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument).ModelSpace
        Dim left As String = ms.InsertBlock(New Double() {0, 0, 0}, pf, 1, 1, 1, 0).Handle
        Dim right As String = ms.InsertBlock(New Double() {1050, 0, 0}, pf, 1, 1, 1, 0).Handle
        Dim g As Object = P.Glazing()
        Try
            ' The glass of the first start: category, glass, its panes and gaps (the data holds tenths).
            Assert.Equal({"Isolierglas", "Iso-Klar  4/16/4 Float", "24"}, {Member(g, "cmbGlasCategory").Text, Member(g, "cmbGlasSelection").Text, Member(g, "txtTotal").Text})
            Assert.Equal({4D, 16D, 4D, 0D}, {Nmr(g, "nmrAussen").Value, Nmr(g, "nmrLZR1").Value, Nmr(g, "nmrInnen1").Value, Nmr(g, "nmrLZR2").Value})
            Assert.False(Nmr(g, "nmrInnen2").Enabled)
            CType(Member(g, "cmbGlasCategory"), ComboBox).SelectedItem = "Einfachglas"
            Assert.Equal({"Float 6", "VSG 8.4"}, CType(Member(g, "cmbGlasSelection"), ComboBox).Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray())
            CType(Member(g, "cmbGlasCategory"), ComboBox).SelectedItem = "Isolierglas"
            CType(Member(g, "cmbGlasSelection"), ComboBox).SelectedItem = "Iso-Klar  4/16/4 Float"
            ' The live total; a second gap opens the third pane, a gap of 0 closes the panes after it.
            Nmr(g, "nmrLZR2").Value = 12
            Assert.True(Nmr(g, "nmrInnen2").Enabled)
            Nmr(g, "nmrInnen2").Value = 6
            Assert.Equal("42", Member(g, "txtTotal").Text)
            Nmr(g, "nmrLZR2").Value = 0
            Assert.Equal({"24", "0", "False"}, {Member(g, "txtTotal").Text, CStr(Nmr(g, "nmrInnen2").Value), CStr(Nmr(g, "nmrInnen2").Enabled)})

            ' Between profiles: pick the left and the right one; the rebate comes from the left profile's library data.
            CType(Member(g, "rdbProfile"), RadioButton).Checked = True
            Assert.True(Member(g, "grpProfile").Visible)
            Host.Input = New StringReader(left & vbLf)
            Member(g, "btnProfLinks").PerformClick()
            Host.Input = New StringReader(right & vbLf)
            Member(g, "btnProfRecht").PerformClick()
            ' Height 50 (P50x50's Param5), top 2 (Param10), rebate 50 - 2 - seals 3 and 5 - glass 24 = 16.
            Assert.Equal({"50", "2", "16", "3", "5"}, {"TextBox3", "txtprofhoheC", "txtGlasfalzleiste", "txtAussendichtung", "txtInnendichtung"}.Select(Function(n) Member(g, n).Text).ToArray())
            Assert.Empty(P.Answering(Sub() Member(g, "btnOK").PerformClick(), Sub(f) P.Press(f, "OK")))

            ' The section: two panes of 4 with 16 between them, reaching 14 into each profile, starting 5 (top 2 +
            ' outer seal 3) above the profiles' base; the rebates of the left profile's material at both ends.
            Assert.Equal({"36,25-1064,29", "36,5-1064,9"}, Outlines("GL_CONT"))
            Assert.Equal({"1050,34-1070,50", "30,34-50,50"}, Outlines("AL_EDGE"))
            ' One group per insert holds everything drawn, with the glass marker (its name and thickness).
            Assert.Equal(2, Groups().Count)
            Dim marker As ZWCAD.ZcadBlockReference = Nothing
            For Each e As Object In ms
                If TypeOf e Is ZWCAD.ZcadBlockReference AndAlso CType(e, ZWCAD.ZcadBlockReference).Name = "telvovan_def2" Then marker = e
            Next
            Dim atts As Dictionary(Of String, String) = CType(marker.GetAttributes(), Object()).ToDictionary(Function(a) CStr(a.TagString), Function(a) CStr(a.TextString))
            Assert.Equal({"Iso-Klar  4/16/4 Float", "24"}, {atts("PRF"), atts("THICK")})
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub BetweenProfiles_AFractionalTopHeightWithADecimalComma_LiftsTheGlassByTheFraction()
        If RanInChild(GetType(GlazingTests), AddressOf Installed) Then Return
        Dim pf As String = IO.Path.Combine(Home, "P50x50.dwg")
        File.WriteAllText(pf, "ZWCAD-STANDIN-DRAWING 1" & vbLf & "Polyline" & vbTab & "closed=1" & vbTab & "vertices=0,0;50,0;50,50;0,50" & vbLf)
        Run("-LAYER", "M", "AL_EDGE", "")
        Dim ms As ZWCAD.ZcadModelSpace = CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument).ModelSpace
        Dim left As String = ms.InsertBlock(New Double() {0, 0, 0}, pf, 1, 1, 1, 0).Handle
        Dim right As String = ms.InsertBlock(New Double() {1050, 0, 0}, pf, 1, 1, 1, 0).Handle
        Dim g As Object = P.Glazing()
        Try
            CType(Member(g, "rdbProfile"), RadioButton).Checked = True
            Host.Input = New StringReader(left & vbLf)
            Member(g, "btnProfLinks").PerformClick()
            Host.Input = New StringReader(right & vbLf)
            Member(g, "btnProfRecht").PerformClick()
            ' Top 2,5 (German decimal comma) + outer seal 3: the glass starts 5.5 above the profiles' base.
            Member(g, "txtprofhoheC").Text = "2,5"
            Assert.Empty(P.Answering(Sub() Member(g, "btnOK").PerformClick(), Sub(f) P.Press(f, "OK")))
            Assert.Equal({"36,25.5-1064,29.5", "36,5.5-1064,9.5"}, Outlines("GL_CONT"))
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub ProfileNotInTheLibrary_IsReported_AndTheBuildUpTakesItsDefaults()
        If RanInChild(GetType(GlazingTests), AddressOf Installed) Then Return
        ' A profile drawing (P60x40, 40 high) that the library does not hold.
        Dim pf As String = IO.Path.Combine(Home, "P60x40.dwg")
        File.WriteAllText(pf, "ZWCAD-STANDIN-DRAWING 1" & vbLf & "Polyline" & vbTab & "closed=1" & vbTab & "vertices=0,0;60,0;60,40;0,40" & vbLf)
        Dim ms As ZWCAD.ZcadModelSpace = CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument).ModelSpace
        Dim left As String = ms.InsertBlock(New Double() {0, 0, 0}, pf, 1, 1, 1, 0).Handle
        Dim g As Object = P.Glazing()
        Try
            CType(Member(g, "rdbProfile"), RadioButton).Checked = True
            Host.Input = New StringReader(left & vbLf)
            Dim said As List(Of String) = P.Answering(Sub() Member(g, "btnProfLinks").PerformClick(), Sub(f) P.Press(f, "OK"))
            Assert.Equal({"Fehler bei Zugriff auf LIM-Datenbank"}, said.ToArray())
            ' Height 40 from the picked profile, top 3 and seals 3 and 5 by default: rebate 40 - 3 - 3 - 24 - 5 = 5.
            Assert.Equal({"40", "3", "5", "3", "5"}, {"TextBox3", "txtprofhoheC", "txtGlasfalzleiste", "txtAussendichtung", "txtInnendichtung"}.Select(Function(n) Member(g, n).Text).ToArray())
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub PointInsert_DrawsTheGlassBetweenTwoPoints_OwnGlassTypes_NewSaveDeleteAndUndo()
        If RanInChild(GetType(GlazingTests), AddressOf Installed) Then Return
        Dim g As Object = P.Glazing()
        Try
            ' Point mode (the first start's choice): two points, the glass 14 beyond each and 5 above them.
            Assert.True(CType(Member(g, "rdbPunk"), RadioButton).Checked)
            Host.Input = New StringReader("100,100" & vbLf & "900,100" & vbLf)
            Assert.Empty(P.Answering(Sub() Member(g, "btnPunkt").PerformClick(), Sub(f) P.Press(f, "OK")))
            Assert.Equal({"86,105-914,109", "86,125-914,129"}, Outlines("GL_CONT"))

            ' Own glass types (category "Eigen"): new, named, saved into the glass data.
            Dim cat As ComboBox = Member(g, "cmbGlasCategory")
            Dim sel As ComboBox = Member(g, "cmbGlasSelection")
            cat.SelectedItem = "Eigen"
            Member(g, "btnNew").PerformClick()
            Assert.Equal({"Abbruch", "Speichern"}, {Member(g, "btnNew").Text, Member(g, "btnSave").Text})
            sel.Text = "Eigenglas 6/14/6"
            Nmr(g, "nmrAussen").Value = 6
            Nmr(g, "nmrLZR1").Value = 14
            Nmr(g, "nmrInnen1").Value = 6
            Member(g, "btnSave").PerformClick()
            Dim ds As New DataSet()
            ds.ReadXml(GlassFile)
            Dim own As DataRow = Assert.Single(ds.Tables("GLS_Eigen").Rows.Cast(Of DataRow)())
            Assert.Equal({"Eigenglas 6/14/6", "60", "140", "60"}, {"Bez", "S1_Staerke", "Z1_Staerke", "S2_Staerke"}.Select(Function(c) CStr(own(c))).ToArray())
            Assert.Equal({"Neu", "Eigenglas 6/14/6"}, {Member(g, "btnNew").Text, sel.Text})
            ' A second new one with the same name is refused.
            Member(g, "btnNew").PerformClick()
            sel.Text = "Eigenglas 6/14/6"
            Dim said As List(Of String) = P.Answering(Sub() Member(g, "btnSave").PerformClick(), Sub(f) P.Press(f, "OK"))
            Assert.Equal({"Dieser Name wird bereits verwendet, bitte eine andere Bezeichnung eingeben. Der Eintrag wurde nicht gespeichert."}, said.ToArray())
            ' Undo: leaving the new entry without saving.
            sel.Text = ""
            Member(g, "btnNew").PerformClick()
            Assert.Equal("Neu", Member(g, "btnNew").Text)
            ' An own glass is deleted with the same button.
            cat.SelectedItem = "Isolierglas"
            cat.SelectedItem = "Eigen"
            Assert.Equal("Löschen", Member(g, "btnSave").Text)
            Member(g, "btnSave").PerformClick()
            ds = New DataSet()
            ds.ReadXml(GlassFile)
            Assert.Empty(ds.Tables("GLS_Eigen").Rows)
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub PointInsert_TheGlassReachesBeyondTheFirstPointByA_AndBeyondTheSecondByB()
        If RanInChild(GetType(GlazingTests), AddressOf Installed) Then Return
        Dim g As Object = P.Glazing()
        Try
            ' A stays 14, B becomes 30: the glass runs from 100 - 14 to 900 + 30.
            Member(g, "txtRechtsB").Text = "30"
            Host.Input = New StringReader("100,100" & vbLf & "900,100" & vbLf)
            Assert.Empty(P.Answering(Sub() Member(g, "btnPunkt").PerformClick(), Sub(f) P.Press(f, "OK")))
            Assert.Equal({"86,105-930,109", "86,125-930,129"}, Outlines("GL_CONT"))
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub PointInsert_AFirstPointPickedAtTheOrigin_IsTakenAsAPick()
        If RanInChild(GetType(GlazingTests), AddressOf Installed) Then Return
        Dim g As Object = P.Glazing()
        Try
            Host.Input = New StringReader("0,0" & vbLf & "800,0" & vbLf)
            Assert.Empty(P.Answering(Sub() Member(g, "btnPunkt").PerformClick(), Sub(f) P.Press(f, "OK")))
            Assert.Equal({"-14,25-814,29", "-14,5-814,9"}, Outlines("GL_CONT"))
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub Back_DrawsTheLastPaneAgainAtItsPoints_InAGroupOfItsOwn()
        If RanInChild(GetType(GlazingTests), AddressOf Installed) Then Return
        Dim g As Object = P.Glazing()
        Try
            Host.Input = New StringReader("100,100" & vbLf & "900,100" & vbLf)
            Assert.Empty(P.Answering(Sub() Member(g, "btnPunkt").PerformClick(), Sub(f) P.Press(f, "OK")))
            ' Back: the next insert takes the points of the last one without asking; its marker block is not made again.
            Member(g, "btnZuruck").PerformClick()
            Host.Input = New StringReader("")
            Assert.Empty(P.Answering(Sub() Member(g, "btnPunkt").PerformClick(), Sub(f) P.Press(f, "OK")))
            Assert.Equal({"86,105-914,109", "86,105-914,109", "86,125-914,129", "86,125-914,129"}, Outlines("GL_CONT"))
            Assert.Equal(2, Groups().Count)
            Assert.Empty(Host.Errors)
        Finally
            P.CloseAll()
        End Try
    End Sub

End Class
