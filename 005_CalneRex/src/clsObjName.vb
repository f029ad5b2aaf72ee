Imports ZWCAD

''' <summary>
''' The "Beschriften" palette (MBA_OBJNAME) and the quick labels MBA_FastText, MBA_FastLeader and
''' MBA_FastPos. Its callers: MBACommands (palette with cev, DwgChanged, RestoreMe;
''' FastText/FastLeader/FastPos on a new instance), basInit (DwgChanged, RestoreMe, Enabled),
''' clsObjectExplorer (Load, FillListviewProperties, UseFilter, LabelPos) and frmObjExBlockList (myApp, myDoc, ReadPosXml(handle, flag),
''' the xml* fields, RsXml.Tables(0), txPosition/txDescription/txDescrLong, objname, Pos_Create,
''' DrawLeader) and from what frmPosUpdate updates later: a position label is a block named
''' "$'Pos" &amp; handle &amp; "-" &amp; n holding a reference of "TELVOVANPosPart3b" with the part-list
''' attributes and an MText whose parts follow the colour codes "\C4;" (number, extra text,
''' quantity) and "\C3;" (description, "-material", "-length", ...); a position bubble is a block
''' "$'Pos" &amp; handle &amp; "-K" &amp; n whose nested reference carries the number in an attribute
''' tagged "POS". The part list data come from "&lt;drawing&gt;_PosDB.xml" beside the drawing (table
''' TableOfTELVOVAN_PosAttribute, one row per object, Referenz = the object's handle), as
''' frmPosUpdate and 003 BribeRel.Common.ReadPosXml read it.
''' </summary>
Public Class clsObjName

    Public RestoreMe As Boolean = False
    Public WithEvents cev As CADEvents
    Public Event DwgChanged()

    Public myApp As ZcadApplication
    Public myDoc As ZcadDocument

    ''' <summary>
    ''' The position database of the drawing; empty (no tables) when the drawing has none.
    ''' </summary>
    Public RsXml As DataSet

    ''' <summary>
    ''' Objects given to objname; the first one is the one labelled.
    ''' </summary>
    Private ObjList() As ZcadEntity
    Private ObjectID As String = ""

    ' Part-list data of the current object, read by ReadPosXml.
    Public xmlZusatzText As String = ""
    Public xmlPositionsNummer As String = ""
    Public xmlBezeichnung As String = ""
    Public xmlBezLang As String = ""
    Public xmlMaterial As String = ""
    Public xmlStück As String = ""
    Public xmlLänge As String = ""
    Public xmlWinkelLinks As String = ""
    Public xmlWinkelRechts As String = ""
    Public xmlGewicht As String = ""
    Public xmlOberfläche As String = ""
    Public xmlBemerkung As String = ""
    Public xmlHauptposition As String = ""
    Public xmlBreite As String = ""
    Public xmlHöhe As String = ""
    Public xmlTiefe As String = ""
    Public XmlImportInStückliste As String = ""

    Public Const PosTable As String = "TableOfTELVOVAN_PosAttribute"
    Public Const PosPartBlock As String = "TELVOVANPosPart3b"
    Public Const PosNrBlock As String = "TELVOVANPosNr"

    'Language
    Public txPosition As String = "Position"
    Public txDescription As String = "Bezeichnung"
    Public txDescrLong As String = "Langbezeichnung"
    Dim txTitle As String = "CALDATEC - Beschriften"
    Dim txProperty As String = "Eigenschaft"
    Dim txValue As String = "Wert"
    Dim txObject As String = "Objekt"
    Dim txHandle As String = "Referenz"
    Dim txMaterial As String = "Material"
    Dim txNumber As String = "Stück"
    Dim txLength As String = "Länge"
    Dim txAngL As String = "Winkel links"
    Dim txAngR As String = "Winkel rechts"
    Dim txWeight As String = "Gewicht"
    Dim txSurface As String = "Oberfläche"
    Dim txRemark As String = "Bemerkung"
    Dim txMain As String = "Hauptposition"
    Dim txWidth As String = "Breite"
    Dim txHeight As String = "Höhe"
    Dim txDepth As String = "Tiefe"
    Dim txImport As String = "Import in Stückliste"
    Dim txAddText As String = "Zusatztext"
    Dim txSelectObject As String = "Objekt wählen: "
    Dim txSelectObjects As String = "Objekte wählen"
    Dim txLeaderPoint As String = "Startpunkt der Führungslinie: "
    Dim txTextPoint As String = "Position der Beschriftung: "
    Dim txPosNumber As String = "Positionsnummer: "
    Dim txNoPosition As String = "Für dieses Objekt ist in der Positionsdatei keine Position eingetragen"
    Dim txNoPosDb As String = "Keine Positionsdatei gefunden"
    Dim txPosDb As String = "Positionsdatei"
    Dim txNothingSelected As String = "Kein Objekt gewählt"
    Dim txAcadNotLoaded As String = "ZWCAD ist nicht geladen"

#Region "Events"
    Private Sub cev_DrawingChanged(ByVal sender As Object, ByVal e As ZwSoft.ZwCAD.ApplicationServices.DocumentCollectionEventArgs) Handles cev.DrawingChanged
        RaiseEvent DwgChanged()
        ' Another drawing has its own position file and objects.
        myDoc = Nothing
        RsXml = Nothing
        ObjList = Nothing
        ObjectID = ""
        ClearXmlFields()
        If Me.Visible Then ShowData()
    End Sub

    Private Sub clsObjName_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ColumnHeaderProperty.Text = txProperty
        ColumnHeaderValue.Text = txValue
        If AcInit() Then ReadPosXml("", False)
        ShowData()
    End Sub
#End Region

#Region "Position database"
    ''' <summary>
    ''' With SearchObject False the position file of myDoc is (re)read into RsXml; the result tells
    ''' whether it holds a table. With SearchObject True the row whose Referenz names ObjectID
    ''' fills the xml* fields (reading the file first if RsXml is not loaded); False and empty
    ''' fields when there is no such row.
    ''' </summary>
    Public Function ReadPosXml(ByVal ObjectID As String, ByVal SearchObject As Boolean) As Boolean
        If Not SearchObject Or RsXml Is Nothing Then LoadPosDb()
        If Not SearchObject Then Return RsXml.Tables.Count > 0

        ClearXmlFields()
        If ObjectID Is Nothing OrElse ObjectID = "" Then Return False
        Try
            ' A file written under the other product name (TableOfMBA_PosAttribute) has its rows
            ' in its first table, as the explorer's search reads it.
            Dim Tbl As DataTable = RsXml.Tables(PosTable)
            If Tbl Is Nothing AndAlso RsXml.Tables.Count > 0 Then Tbl = RsXml.Tables(0)
            If Tbl Is Nothing OrElse Not Tbl.Columns.Contains("Referenz") Then Return False
            For Each Row As DataRow In Tbl.Rows
                If RefersTo(Field(Row, "Referenz"), ObjectID) Then
                    xmlPositionsNummer = Field(Row, "PositionsNummer")
                    xmlZusatzText = Field(Row, "ZusatzText")
                    xmlBezeichnung = Field(Row, "Bezeichnung")
                    xmlBezLang = Field(Row, "BezLang")
                    xmlMaterial = Field(Row, "Material")
                    xmlStück = Field(Row, "Stück")
                    xmlLänge = Field(Row, "Länge")
                    xmlWinkelLinks = Field(Row, "WinkelLinks")
                    xmlWinkelRechts = Field(Row, "WinkelRechts")
                    xmlGewicht = Field(Row, "Gewicht")
                    xmlOberfläche = Field(Row, "Oberfläche")
                    xmlBemerkung = Field(Row, "Bemerkung")
                    xmlHauptposition = Field(Row, "Hauptposition")
                    xmlBreite = Field(Row, "Breite")
                    xmlHöhe = Field(Row, "Höhe")
                    xmlTiefe = Field(Row, "Tiefe")
                    XmlImportInStückliste = Field(Row, "ImportInStückliste")
                    Return True
                End If
            Next
        Catch ex As Exception
            ClearXmlFields()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Referenz holds the handle of the object, several handles separated by ";" or ",". The
    ''' handles are compared whole and without regard to case, so "1A" does not match "21A".
    ''' </summary>
    Private Shared Function RefersTo(ByVal Referenz As String, ByVal ObjectID As String) As Boolean
        For Each Part As String In Referenz.Split(New Char() {";"c, ","c})
            If String.Equals(Part.Trim, ObjectID.Trim, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    Private Shared Function Field(ByVal Row As DataRow, ByVal Column As String) As String
        If Not Row.Table.Columns.Contains(Column) Then Return ""
        If IsDBNull(Row(Column)) Then Return ""
        Return CStr(Row(Column))
    End Function

    ''' <summary>
    ''' "&lt;folder&gt;\&lt;name&gt;_PosDB.xml" of the drawing myDoc. "" for a drawing never saved.
    ''' </summary>
    Public Function PosDbFile() As String
        If myDoc Is Nothing Then Return ""
        Dim Dwg As String = myDoc.FullName
        If Dwg = "" Then Return ""
        Return IO.Path.Combine(IO.Path.GetDirectoryName(Dwg), IO.Path.GetFileNameWithoutExtension(Dwg) & "_PosDB.xml")
    End Function

    Private Sub LoadPosDb()
        RsXml = New DataSet("RsXml")
        Try
            Dim XmlFile As String = PosDbFile()
            If XmlFile <> "" AndAlso IO.File.Exists(XmlFile) Then RsXml.ReadXml(XmlFile)
        Catch ex As Exception
            ' A file that cannot be read counts as none.
            RsXml = New DataSet("RsXml")
        End Try
    End Sub

    Private Sub ClearXmlFields()
        xmlZusatzText = "" : xmlPositionsNummer = "" : xmlBezeichnung = "" : xmlBezLang = ""
        xmlMaterial = "" : xmlStück = "" : xmlLänge = "" : xmlWinkelLinks = "" : xmlWinkelRechts = ""
        xmlGewicht = "" : xmlOberfläche = "" : xmlBemerkung = "" : xmlHauptposition = ""
        xmlBreite = "" : xmlHöhe = "" : xmlTiefe = "" : XmlImportInStückliste = ""
    End Sub
#End Region

#Region "Objects"
    ''' <summary>
    ''' Takes the objects to label. The first object becomes the current one: its handle is looked
    ''' up in the position file, so the xml* fields describe it afterwards.
    ''' </summary>
    Public Sub objname(ByVal Objs As Object)
        ObjList = Nothing
        ObjectID = ""
        ClearXmlFields()
        If Not Objs Is Nothing Then
            Dim n As Integer = 0
            For Each o As Object In Objs
                If Not o Is Nothing Then n += 1
            Next
            If n > 0 Then
                ReDim ObjList(n - 1)
                n = 0
                For Each o As Object In Objs
                    If Not o Is Nothing Then
                        ObjList(n) = CType(o, ZcadEntity)
                        n += 1
                    End If
                Next
                ObjectID = ObjList(0).Handle
                ReadPosXml(ObjectID, True)
            End If
        End If
        If Me.Visible Then ShowData()
    End Sub

    ''' <summary>
    ''' Default label of an object without position data: the PRF attribute of a block (its own
    ''' or that of a nested TELVOVAN_DEF block, as the object explorer shows it), else the block
    ''' name, else the object type without "AcDb".
    ''' </summary>
    Public Function ObjectLabel(ByVal Ent As ZcadEntity) As String
        If Ent Is Nothing Then Return ""
        Try
            If Ent.ObjectName = "AcDbBlockReference" Then
                Dim BlkRef As ZcadBlockReference = CType(Ent, ZcadBlockReference)
                Dim Prf As String = AttributeValue(BlkRef, "PRF")
                If Prf <> "" Then Return Prf
                Dim Blk As ZcadBlock = myDoc.Blocks.Item(BlkRef.Name)
                For Each Inner As ZcadEntity In Blk
                    If Inner.ObjectName = "AcDbBlockReference" Then
                        Dim InnerRef As ZcadBlockReference = CType(Inner, ZcadBlockReference)
                        Select Case InnerRef.Name.ToUpper
                            Case "TELVOVAN_DEF", "TELVOVAN_DEF2", "TELVOVAN_DEF3"
                                Prf = AttributeValue(InnerRef, "PRF")
                                If Prf <> "" Then Return Prf
                        End Select
                    End If
                Next
                Return BlkRef.Name
            End If
            Return Replace(Ent.ObjectName, "AcDb", "")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Shared Function AttributeValue(ByVal BlkRef As ZcadBlockReference, ByVal Tag As String) As String
        If Not BlkRef.HasAttributes Then Return ""
        Dim Atts As Object = BlkRef.GetAttributes
        For i As Integer = 0 To Atts.Length - 1
            If String.Equals(CStr(Atts(i).TagString), Tag, StringComparison.OrdinalIgnoreCase) Then Return CStr(Atts(i).TextString)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Text of a description label: Mode 0 the description, Mode 1 the long description (the
    ''' description when it is empty); without position data the object's own label.
    ''' </summary>
    Private Function LabelText(ByVal Mode As Integer) As String
        If Mode = 1 And xmlBezLang <> "" Then Return xmlBezLang
        If xmlBezeichnung <> "" Then Return xmlBezeichnung
        If ObjList Is Nothing Then Return ""
        Return ObjectLabel(ObjList(0))
    End Function
#End Region

#Region "Drawing"
    ''' <summary>
    ''' Attaches to the running CAD and its active drawing unless the caller has set myDoc.
    ''' </summary>
    Private Function AcInit() As Boolean
        Try
            If myApp Is Nothing Then myApp = CType(GetObject(, "ZWCAD+.Application"), ZcadApplication)
            If myDoc Is Nothing Then myDoc = myApp.ActiveDocument
            Return Not myDoc Is Nothing
        Catch ex As Exception
            MsgBox(txAcadNotLoaded, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txTitle)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Text height: 2.5 at the current annotation scale (CANNOSCALEVALUE from version 19 on,
    ''' DIMSCALE before), as the bore and weld tools scale their offsets.
    ''' </summary>
    Private Function TextHeight() As Double
        Dim Factor As Double = 1.0
        Try
            If CStr(myDoc.GetVariable("ACADVER")) > "19.0" Then
                Dim Annoscale As Double = CDbl(myDoc.GetVariable("CANNOSCALEVALUE"))
                If Annoscale > 0 Then Factor = 1.0 / Annoscale
            Else
                Dim Dimscale As Double = CDbl(myDoc.GetVariable("DIMSCALE"))
                If Dimscale > 0 Then Factor = Dimscale
            End If
        Catch ex As Exception
        End Try
        Return 2.5 * Factor
    End Function

    ''' <summary>
    ''' Model or paper space, whichever is active.
    ''' </summary>
    Private Function ActiveSpace() As Object
        If myDoc.ActiveSpace = ZcActiveSpace.zcPaperSpace Then Return myDoc.PaperSpace
        Return myDoc.ModelSpace
    End Function

    Private Sub SetLabelLayer(ByVal Ent As Object)
        If CheckLayer("035_TEXT", myDoc, False) Then Ent.Layer = "035_TEXT"
    End Sub

    Private Shared Function Pt(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()
        Return New Double() {X, Y, Z}
    End Function

    ''' <summary>
    ''' Leader line from Start to Target, a dot at Start and a landing line at Target that points
    ''' away from Start; returns where the text starts.
    ''' </summary>
    Private Function AddLeader(ByVal Sp As Object, ByVal Start() As Double, ByVal Target() As Double, ByVal h As Double, ByVal Txt As String, ByVal Items As List(Of Object)) As Double()
        Items.Add(Sp.AddLine(Start, Target))
        Items.Add(Sp.AddCircle(Start, h * 0.2))
        Dim Landing As Double = h * 2
        Dim ToRight As Boolean = Target(0) >= Start(0)
        Dim LandEnd() As Double = Pt(Target(0) + If(ToRight, Landing, -Landing), Target(1), Target(2))
        Items.Add(Sp.AddLine(Target, LandEnd))
        ' The text sits above the landing line; to the left it ends at the landing line's end.
        Dim TextWidth As Double = Math.Max(1, Txt.Length) * h * 0.8
        If ToRight Then
            Return Pt(LandEnd(0) + h * 0.5, LandEnd(1) + h * 1.5, LandEnd(2))
        Else
            Return Pt(LandEnd(0) - h * 0.5 - TextWidth, LandEnd(1) + h * 1.5, LandEnd(2))
        End If
    End Function

    Private Function AddText(ByVal Sp As Object, ByVal Ins() As Double, ByVal Txt As String, ByVal h As Double) As ZcadMText
        Dim MText As ZcadMText = Sp.AddMText(Ins, 0.0, Txt)
        MText.Height = h
        Return MText
    End Function

    ''' <summary>
    ''' Position label of the current object: leader from PointVector to MoveVector and the
    ''' part-list text, as block "$'Pos&lt;handle&gt;-&lt;n&gt;" with the data in a TELVOVANPosPart3b
    ''' reference (see the class note). Needs a position number from the position file; without
    ''' one nothing is drawn and, unless Silent, a message says so.
    ''' </summary>
    Public Sub Pos_Create(ByVal PointVector As Object, ByVal MoveVector As Object, ByVal Silent As Boolean)
        If Not AcInit() Then Exit Sub
        If ObjectID = "" Or xmlPositionsNummer = "" Then
            If Not Silent Then MsgBox(txNoPosition, MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, txTitle)
            Exit Sub
        End If
        Dim P0() As Double = Pt(CDbl(PointVector(0)), CDbl(PointVector(1)), CDbl(PointVector(2)))
        Dim P1() As Double = Pt(CDbl(MoveVector(0)), CDbl(MoveVector(1)), CDbl(MoveVector(2)))
        Dim h As Double = TextHeight()

        Dim BlkName As String = FreeBlockName("$'Pos" & ObjectID & "-")
        Dim Blk As ZcadBlock = myDoc.Blocks.Add(Pt(0, 0, 0), BlkName)
        Dim Items As New List(Of Object)
        Dim Txt As String = "\C4;" & xmlPositionsNummer & " \C4;" & xmlZusatzText & " \C3;" & xmlBezeichnung & _
                            "\P\C3;-" & xmlMaterial & "\C4; " & xmlStück & "\C3;-" & xmlLänge & _
                            "\C3;-" & xmlWinkelLinks & "°/" & xmlWinkelRechts & "°" & _
                            "\C3;-" & xmlGewicht & "kg/m" & "\C3;-" & xmlOberfläche & "mm2/m'" & "\C3;-" & xmlBemerkung
        Dim Ins() As Double = AddLeader(Blk, P0, P1, h, xmlPositionsNummer & " " & xmlBezeichnung, Items)
        AddText(Blk, Ins, Txt, h)

        ' The part-list data travel in the attributes of the nested block.
        EnsurePosPartBlock()
        Dim Part As ZcadBlockReference = Blk.InsertBlock(P0, PosPartBlock, 1.0, 1.0, 1.0, 0.0)
        Dim Atts As Object = Part.GetAttributes
        For i As Integer = 0 To Atts.Length - 1
            Atts(i).TextString = PosPartValue(CStr(Atts(i).TagString))
        Next

        Dim Label As ZcadBlockReference = ActiveSpace().InsertBlock(Pt(0, 0, 0), BlkName, 1.0, 1.0, 1.0, 0.0)
        SetLabelLayer(Label)
        Label.Update()
    End Sub

    ''' <summary>
    ''' Value of one attribute of TELVOVANPosPart3b, by the tags frmPosUpdate rewrites. The CAD
    ''' keeps attribute tags in upper case, so they are compared that way.
    ''' </summary>
    Private Function PosPartValue(ByVal Tag As String) As String
        Select Case Tag.ToUpperInvariant
            Case "POS. NR." : Return xmlPositionsNummer
            Case "BEZEICHNUNG" : Return xmlBezeichnung
            Case "BEZLANG" : Return xmlBezLang
            Case "MATERIAL" : Return xmlMaterial
            Case "STÜCK" : Return xmlStück
            Case "LÄNGE" : Return xmlLänge
            Case "LINKER WINKEL" : Return xmlWinkelLinks
            Case "RECHTER WINKEL" : Return xmlWinkelRechts
            Case "ZUSATZ TEXT" : Return xmlZusatzText
            Case "GEWICHT" : Return xmlGewicht
            Case "OBERFLÄCHE" : Return xmlOberfläche
            Case "BEMERKUNG" : Return xmlBemerkung
            Case "HAUPTPOSITION" : Return xmlHauptposition
            Case "REFERENZ" : Return ObjectID
            Case "BREITE" : Return xmlBreite
            Case "HÖHE" : Return xmlHöhe
            Case "STÜCKLISTE" : Return XmlImportInStückliste
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Defines TELVOVANPosPart3b (invisible attributes with the tags of PosPartValue) in a
    ''' drawing that lacks it.
    ''' </summary>
    Private Sub EnsurePosPartBlock()
        If BlockExists(PosPartBlock) Then Exit Sub
        Dim Tags() As String = {"Pos. Nr.", "Bezeichnung", "BezLang", "Material", "Stück", "Länge", "Linker Winkel", _
                                "Rechter Winkel", "Zusatz Text", "Gewicht", "Oberfläche", "Bemerkung", "Hauptposition", _
                                "Referenz", "Breite", "Höhe", "Stückliste"}
        Dim Blk As ZcadBlock = myDoc.Blocks.Add(Pt(0, 0, 0), PosPartBlock)
        For Each Tag As String In Tags
            Blk.AddAttribute(1.0, ZcAttributeMode.zcAttributeModeInvisible, Tag, Pt(0, 0, 0), Tag, "")
        Next
    End Sub

    ''' <summary>
    ''' Defines TELVOVANPosNr (a visible attribute "POS" for the bubble number) in a drawing that
    ''' lacks it. The attribute is 1 unit high; the bubble inserts it scaled to the text height.
    ''' </summary>
    Private Sub EnsurePosNrBlock()
        If BlockExists(PosNrBlock) Then Exit Sub
        Dim Blk As ZcadBlock = myDoc.Blocks.Add(Pt(0, 0, 0), PosNrBlock)
        Blk.AddAttribute(1.0, ZcAttributeMode.zcAttributeModeNormal, txPosNumber, Pt(-0.5, -0.5, 0), "POS", "")
    End Sub

    Private Function BlockExists(ByVal Name As String) As Boolean
        Dim Blocks As ZcadBlocks = myDoc.Blocks
        For i As Integer = 0 To Blocks.Count - 1
            If String.Equals(CStr(Blocks.Item(i).Name), Name, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Prefix plus the first number from 1 up that no block has yet.
    ''' </summary>
    Private Function FreeBlockName(ByVal Prefix As String) As String
        Dim n As Integer = 1
        Do While BlockExists(Prefix & n.ToString)
            n += 1
        Loop
        Return Prefix & n.ToString
    End Function

    ''' <summary>
    ''' Description label: leader from PointVector to MoveVector with a text. Txt Nothing (or "")
    ''' labels the current object: Mode 0 its description, Mode 1 its long description.
    ''' </summary>
    Public Sub DrawLeader(ByVal PointVector As Object, ByVal MoveVector As Object, ByVal Txt As Object, ByVal Mode As Integer)
        If Not AcInit() Then Exit Sub
        Dim LabelStr As String = ""
        If Not Txt Is Nothing Then LabelStr = CStr(Txt)
        If LabelStr = "" Then LabelStr = LabelText(Mode)
        Dim P0() As Double = Pt(CDbl(PointVector(0)), CDbl(PointVector(1)), CDbl(PointVector(2)))
        Dim P1() As Double = Pt(CDbl(MoveVector(0)), CDbl(MoveVector(1)), CDbl(MoveVector(2)))
        Dim h As Double = TextHeight()
        Dim Sp As Object = ActiveSpace()
        Dim Items As New List(Of Object)
        Dim Ins() As Double = AddLeader(Sp, P0, P1, h, LabelStr, Items)
        Items.Add(AddText(Sp, Ins, LabelStr, h))
        For Each Ent As Object In Items
            SetLabelLayer(Ent)
        Next
    End Sub

    ''' <summary>
    ''' Position bubble: leader from PointVector to a circle around MoveVector holding the
    ''' number, as block "$'Pos&lt;handle&gt;-K&lt;n&gt;" (frmPosUpdate writes a new number into its
    ''' "POS" attribute).
    ''' </summary>
    Private Sub PosBubble(ByVal PointVector() As Double, ByVal MoveVector() As Double, ByVal Number As String)
        Dim h As Double = TextHeight()
        Dim r As Double = h * 1.2
        Dim BlkName As String = FreeBlockName("$'Pos" & ObjectID & "-K")
        Dim Blk As ZcadBlock = myDoc.Blocks.Add(Pt(0, 0, 0), BlkName)
        Dim Dist As Double = Math.Sqrt((MoveVector(0) - PointVector(0)) ^ 2 + (MoveVector(1) - PointVector(1)) ^ 2)
        ' The leader ends on the circle.
        If Dist > r Then
            Dim f As Double = (Dist - r) / Dist
            Dim Edge() As Double = Pt(PointVector(0) + (MoveVector(0) - PointVector(0)) * f, PointVector(1) + (MoveVector(1) - PointVector(1)) * f, MoveVector(2))
            Blk.AddLine(PointVector, Edge)
        End If
        Blk.AddCircle(PointVector, h * 0.2)
        Blk.AddCircle(MoveVector, r)
        EnsurePosNrBlock()
        Dim NrRef As ZcadBlockReference = Blk.InsertBlock(MoveVector, PosNrBlock, h, h, 1.0, 0.0)
        Dim Atts As Object = NrRef.GetAttributes
        For i As Integer = 0 To Atts.Length - 1
            If CStr(Atts(i).TagString).ToUpperInvariant = "POS" Then Atts(i).TextString = Number
        Next
        Dim Label As ZcadBlockReference = ActiveSpace().InsertBlock(Pt(0, 0, 0), BlkName, 1.0, 1.0, 1.0, 0.0)
        SetLabelLayer(Label)
        Label.Update()
    End Sub

    ''' <summary>
    ''' Lets the user pick one object; it becomes the current object. Returns the picked point,
    ''' or Nothing when nothing was picked.
    ''' </summary>
    Private Function PickObject() As Double()
        Dim Ent As Object = Nothing
        Dim PickPt As Object = Nothing
        Try
            AcadActivate()
            myDoc.Utility.GetEntity(Ent, PickPt, txSelectObject)
        Catch ex As Exception
            Return Nothing
        End Try
        If Ent Is Nothing Or PickPt Is Nothing Then Return Nothing
        objname(New Object() {Ent})
        Return Pt(CDbl(PickPt(0)), CDbl(PickPt(1)), CDbl(PickPt(2)))
    End Function

    Private Function PickPoint(ByVal Base() As Double, ByVal Prompt As String) As Double()
        Try
            Dim P As Object
            If Base Is Nothing Then
                P = myDoc.Utility.GetPoint(, Prompt)
            Else
                P = myDoc.Utility.GetPoint(Base, Prompt)
            End If
            If P Is Nothing Then Return Nothing
            Return Pt(CDbl(P(0)), CDbl(P(1)), CDbl(P(2)))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' MBA_FastText: pick an object and a point; the object's description is written there.
    ''' </summary>
    Public Sub FastText()
        If Not AcInit() Then Exit Sub
        If RsXml Is Nothing Then ReadPosXml("", False)
        Dim P0() As Double = PickObject()
        If P0 Is Nothing Then Exit Sub
        Dim P1() As Double = PickPoint(P0, txTextPoint)
        If P1 Is Nothing Then Exit Sub
        SetLabelLayer(AddText(ActiveSpace(), P1, LabelText(0), TextHeight()))
    End Sub

    ''' <summary>
    ''' MBA_FastLeader: pick an object (the pick point starts the leader) and the text position.
    ''' </summary>
    Public Sub FastLeader()
        If Not AcInit() Then Exit Sub
        If RsXml Is Nothing Then ReadPosXml("", False)
        Dim P0() As Double = PickObject()
        If P0 Is Nothing Then Exit Sub
        Dim P1() As Double = PickPoint(P0, txTextPoint)
        If P1 Is Nothing Then Exit Sub
        DrawLeader(P0, P1, Nothing, 0)
    End Sub

    ''' <summary>
    ''' MBA_FastPos: pick an object and the bubble position; the bubble shows the object's position
    ''' number, or a number the user types when the position file has none.
    ''' </summary>
    Public Sub FastPos()
        If Not AcInit() Then Exit Sub
        If RsXml Is Nothing Then ReadPosXml("", False)
        Dim P0() As Double = PickObject()
        If P0 Is Nothing Then Exit Sub
        Dim P1() As Double = PickPoint(P0, txTextPoint)
        If P1 Is Nothing Then Exit Sub
        Dim Number As String = xmlPositionsNummer
        If Number = "" Then
            Try
                Number = myDoc.Utility.GetString(0, txPosNumber)
            Catch ex As Exception
                Number = ""
            End Try
        End If
        If Number = "" Then Exit Sub
        PosBubble(P0, P1, Number)
    End Sub
#End Region

#Region "Palette"
    ''' <summary>
    ''' Shows the current object and its part-list data, and the state of the position file.
    ''' </summary>
    Private Sub ShowData()
        ListViewData.BeginUpdate()
        ListViewData.Items.Clear()
        If Not ObjList Is Nothing Then
            AddRow(txObject, ObjectLabel(ObjList(0)))
            AddRow(txHandle, ObjectID)
            AddRow(txPosition, xmlPositionsNummer)
            AddRow(txAddText, xmlZusatzText)
            AddRow(txDescription, xmlBezeichnung)
            AddRow(txDescrLong, xmlBezLang)
            AddRow(txMaterial, xmlMaterial)
            AddRow(txNumber, xmlStück)
            AddRow(txLength, xmlLänge)
            AddRow(txAngL, xmlWinkelLinks)
            AddRow(txAngR, xmlWinkelRechts)
            AddRow(txWeight, xmlGewicht)
            AddRow(txSurface, xmlOberfläche)
            AddRow(txRemark, xmlBemerkung)
            AddRow(txMain, xmlHauptposition)
            AddRow(txWidth, xmlBreite)
            AddRow(txHeight, xmlHöhe)
            AddRow(txDepth, xmlTiefe)
            AddRow(txImport, XmlImportInStückliste)
        End If
        ListViewData.EndUpdate()

        If Not RsXml Is Nothing AndAlso RsXml.Tables.Count > 0 Then
            ToolStripStatusLabelFile.Text = txPosDb & ": " & IO.Path.GetFileName(PosDbFile())
        Else
            ToolStripStatusLabelFile.Text = txNoPosDb
        End If
        ToolStripButtonPos.Enabled = xmlPositionsNummer <> ""
    End Sub

    Private Sub AddRow(ByVal Caption As String, ByVal Value As String)
        Dim Itm As New ListViewItem(Caption)
        Itm.SubItems.Add(Value)
        ListViewData.Items.Add(Itm)
    End Sub

    Private Function LeaderMode() As Integer
        If RadioButtonDescrLong.Checked Then Return 1
        Return 0
    End Function

    ''' <summary>
    ''' Objects picked on the screen become the objects to label.
    ''' </summary>
    Private Sub ToolStripButtonSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSelect.Click
        If Not AcInit() Then Exit Sub
        If RsXml Is Nothing Then ReadPosXml("", False)
        Dim SSet As ZcadSelectionSet = Nothing
        Try
            AcadActivate()
            For i As Integer = myDoc.SelectionSets.Count - 1 To 0 Step -1
                If myDoc.SelectionSets.Item(i).Name = "ObjName" Then myDoc.SelectionSets.Item(i).Delete()
            Next
            SSet = myDoc.SelectionSets.Add("ObjName")
            SSet.SelectOnScreen()
            If SSet.Count = 0 Then
                objname(Nothing)
                ToolStripStatusLabelFile.Text = txNothingSelected
                Exit Sub
            End If
            Dim Objs(SSet.Count - 1) As Object
            For i As Integer = 0 To SSet.Count - 1
                Objs(i) = SSet.Item(i)
            Next
            objname(Objs)
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txTitle)
        Finally
            If Not SSet Is Nothing Then
                Try
                    SSet.Delete()
                Catch ex As Exception
                End Try
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Asks for the leader's start (the object when none is chosen yet) and the text position.
    ''' Returns False when the user cancels.
    ''' </summary>
    Private Function AskPoints(ByRef P0() As Double, ByRef P1() As Double) As Boolean
        If Not AcInit() Then Return False
        If RsXml Is Nothing Then ReadPosXml("", False)
        If ObjList Is Nothing Then
            P0 = PickObject()
        Else
            AcadActivate()
            P0 = PickPoint(Nothing, txLeaderPoint)
        End If
        If P0 Is Nothing Then Return False
        P1 = PickPoint(P0, txTextPoint)
        Return Not P1 Is Nothing
    End Function

    Private Sub ToolStripButtonPos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPos.Click
        Dim P0() As Double = Nothing, P1() As Double = Nothing
        If AskPoints(P0, P1) Then Pos_Create(P0, P1, False)
    End Sub

    Private Sub ToolStripButtonLeader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonLeader.Click
        Dim P0() As Double = Nothing, P1() As Double = Nothing
        If AskPoints(P0, P1) Then DrawLeader(P0, P1, Nothing, LeaderMode())
    End Sub

    Private Sub ToolStripButtonText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonText.Click
        FastText()
        ShowData()
    End Sub

    Private Sub ToolStripButtonPosNr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPosNr.Click
        FastPos()
        ShowData()
    End Sub

    ''' <summary>
    ''' Reads the position file again, e.g. after the part list was exported anew.
    ''' </summary>
    Private Sub ToolStripButtonReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonReload.Click
        myDoc = Nothing
        If Not AcInit() Then Exit Sub
        ReadPosXml("", False)
        If Not ObjList Is Nothing Then ReadPosXml(ObjectID, True)
        ShowData()
    End Sub
#End Region

End Class
