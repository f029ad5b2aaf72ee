' A ZWCAD panel that turns a picked profile block into a flat sheet development (girth). It loads
' unfolding methods from an XML file into a grid that the user can filter.
' ToolStripButtonSelect_Click reads the picked block through ReadObject, ReadAttributes and
' GetAngle into form-level fields. ButtonDraw_Click then uses those fields and the selected method
' to compute leg offsets, bend allowances and the outline. It builds and inserts a new block with
' bend lines and attributes, and optionally adds dimensions. Drawing relies on a successful select
' first, because ButtonDraw stays disabled until ReadObject returns True.
Imports CalneRex.Common

Public Class clsGirth

    Public RestoreMe As Boolean = False
    Public WithEvents cev As CADEvents

    ''' <summary>
    ''' Raised for listeners of this panel whenever the CAD event wrapper reports a drawing change;
    ''' this class only forwards it.
    ''' </summary>
    Public Event DwgChanged()
    Private Sub cev_DrawingChanged(sender As Object, e As ZwSoft.ZwCAD.ApplicationServices.DocumentCollectionEventArgs) Handles cev.DrawingChanged
        RaiseEvent DwgChanged()
    End Sub
    ''' <summary>
    ''' Resolves the method file: the registry value is used first, then the shared application-data
    ''' path. When no file exists there, Girth_Standard.xml next to the application is copied in.
    ''' Selection is enabled only if a file exists afterwards. Any exception is shown in a message
    ''' box and the panel stays partly set up.
    ''' </summary>
    Private Sub clsGirth_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RsXml = New DataSet("RsXml")
        DataBindingSourceMethods = New BindingSource

        Try
            XmlFile = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Girth\xmlpath")
            If XmlFile = "" Then
                XmlFile = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\Girth_Standard.xml"
            End If

            'Check if File already exists
            If Not System.IO.File.Exists(XmlFile) Then
                Dim StandardXml As String = AppPath & "\Girth_Standard.xml"
                If System.IO.File.Exists(StandardXml) Then
                    ' On a first start the target folder may not exist yet, so it is created
                    ' before the copy.
                    System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(XmlFile))
                    System.IO.File.Copy(StandardXml, XmlFile)
                End If
            End If

            ' Drawing stays disabled and the status shows yellow until ReadObject succeeds for a
            ' picked object.
            ButtonDraw.Enabled = False
            ToolStripStatusLabelObjects.Text = txNothingSelected
            ToolStripStatusLabelObjects.BackColor = Color.Yellow

            ' The combo gets an empty first entry so that choosing it clears the type filter in
            ' SetFilter.
            FillCombo()

            If System.IO.File.Exists(XmlFile) Then
                ToolStripButtonSelect.Enabled = True
                PanelInfo.Visible = False
                GetDataMethods()
            Else
                ToolStripButtonSelect.Enabled = False
                ShowErrorNote(txNoMethods)
            End If

        Catch ex As System.Exception
            MsgBox(Err.Description, vbSystemModal, txTitle)
        End Try

    End Sub

#Region "Pinfo"
    Private Sub ShowErrorNote(ByVal Message As String)
        Me.LabelInfotext.Text = Message
        Me.PanelInfo.Visible = True
    End Sub
    ''' <summary>
    ''' Reloads the whole data set from XmlFile. Tables(0) feeds the method grid. Tables(1) is read
    ''' later in ButtonDraw_Click for the per-angle values. A missing column named below throws and
    ''' only shows the error note.
    ''' </summary>
    Private Sub GetDataMethods()

        Try
            Me.Cursor = Cursors.WaitCursor

            ' Clearing first makes a reload replace the rows instead of merging with the old ones.
            RsXml.Clear()
            RsXml.ReadXml(XmlFile)

            DataBindingSourceMethods.DataSource = RsXml.Tables(0)
            DataGridViewMethods.DataSource = DataBindingSourceMethods
            ' Column 0 holds the method ID that SelectionChanged stores and that ButtonDraw_Click
            ' queries with "ID=".
            DataGridViewMethods.Columns(0).ReadOnly = True
            DataGridViewMethods.Columns("ChangeDate").ReadOnly = True

            DataGridViewMethods.Columns("Name").HeaderText = txName
            DataGridViewMethods.Columns("Material").HeaderText = txMaterial
            DataGridViewMethods.Columns("Layer").HeaderText = txLayer
            DataGridViewMethods.Columns("Type").HeaderText = txType
            DataGridViewMethods.Columns("ChangeDate").HeaderText = txChangeDate
            DataGridViewMethods.Columns(0).Width = 40
            DataGridViewMethods.Columns(3).Width = 70
            DataGridViewMethods.Columns(4).Width = 70

        Catch ex As Exception
            ShowErrorNote(txErrorData)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' The leading digit of each type text is what SetFilter matches against the Type column, so
    ''' these texts must keep that digit first.
    ''' </summary>
    Private Sub FillCombo()
        With Me.ComboBoxFilterType
            .Items.Add("")
            .Items.Add(txGirthType1)
            .Items.Add(txGirthType2)
            .Items.Add(txGirthType3)

        End With
    End Sub

#End Region
#Region "User Interface"

    ''' <summary>
    ''' RsXml and the binding source are created in Load. Every grid, filter and lookup call below
    ''' assumes Load has already run.
    ''' </summary>
    Dim RsXml As DataSet
    Dim XmlFile As String = ""

    Dim DataBindingSourceMethods As BindingSource
    ''' <summary>
    ''' ID of the method used in ButtonDraw_Click. It starts at 1 and is replaced on every grid
    ''' selection change.
    ''' </summary>
    Dim SelectedMethod As Integer = 1

    ''' <summary>
    ''' Opens the method editor modally and rereads the XML afterwards, so edits saved by that form
    ''' show up in the grid.
    ''' </summary>
    Private Sub ToolStripButtonMethods_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMethods.Click
        Try

            ButtonCloseNote_Click(Nothing, Nothing)
            Me.Cursor = Cursors.WaitCursor

            Dim frm As New frmGirthTable()
            frm.ShowDialog()
            GetDataMethods()
        Catch ex As Exception
            MsgBox(Err.Description, vbSystemModal, txTitle)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub
    Private Sub ButtonCloseNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCloseNote.Click
        Me.PanelInfo.Visible = False
        Me.LabelInfotext.Text = ""
    End Sub
    ''' <summary>
    ''' SelectedRows(0).Cells(0) is the ID column. When nothing is selected, the previous ID is
    ''' kept.
    ''' </summary>
    Private Sub DataGridViewMethods_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewMethods.SelectionChanged

        If DataGridViewMethods.SelectedRows.Count > 0 Then

            SelectedMethod = DataGridViewMethods.SelectedRows(0).Cells(0).Value
            Me.LabelSelectedMeth.Text = txSelectedMethod & " " & SelectedMethod.ToString
        End If
    End Sub

#End Region

    ''' <summary>
    ''' State of the current pick. ReadObject, ReadAttributes and GetAngle fill it, ResetValues
    ''' clears most of it, and ButtonDraw_Click consumes it. MyApp and MyDoc are refreshed in
    ''' ReadObject and GetPoint.
    ''' </summary>
    Dim MyApp As ZWCAD.ZcadApplication
    Dim MyDoc As ZWCAD.ZcadDocument

    ''' <summary>
    ''' Att1 and Att2 hold the left and right point strings parsed by CreatePointList. Axis and Rad
    ''' are raw attribute texts scaled by 1/100 in ReadObject.
    ''' </summary>
    Dim Att1 As String = ""
    Dim Att2 As String = ""
    Dim Axis As String = ""
    Dim Rad As String = ""
    Dim Radius As Double = 0
    Dim PlInitial As ZWCAD.ZcadLWPolyline = Nothing
    Dim PlInitial2 As ZWCAD.ZcadLWPolyline = Nothing

    Dim PlKontur As ZWCAD.ZcadLWPolyline = Nothing
    Dim BlTh As Double = 0
    Dim Pos As String = ""
    Dim Prf As String = ""
    Dim Mat As String = ""
    Dim AngL As Double = 0
    Dim AngR As Double = 0
    Dim AngDL As Double = 0
    Dim AngDR As Double = 0
    ''' <summary>
    ''' 1 when a block reference was picked, 0 otherwise. A value of 0 makes ButtonDraw_Click ask
    ''' for the length and GetAngle be skipped.
    ''' </summary>
    Dim vType As Integer = 0
    Dim BName As String = ""
    Dim Thick As String = ""
    Dim Mirrored As Boolean = False
    Dim ObjectID As String = ""

    ''' <summary>
    ''' Fixed German user interface texts used in messages, grid headers and list labels.
    ''' </summary>
    Dim txTitle As String = "CALDATEC - Abwicklung"
    Dim txNoMethods As String = "Keine Methoden definiert!"
    Dim txErrorData As String = "Fehler beim Laden der Daten"
    Dim txSelectedMethod As String = "Gewählte Methode:"
    Dim txName As String = "Name"
    Dim txMaterial As String = "Material"
    Dim txLayer As String = "Layer"
    Dim txType As String = "Typ"
    Dim txChangeDate As String = "Geändert am"
    Dim txMethodId As String = "Methode"
    Dim txThickness As String = "Dicke"
    Dim txSheetThick As String = "Blechdicke"
    Dim txAngle As String = "Winkel"
    Dim txValue As String = "Wert"
    Dim txAcadNotLoaded As String = "AutoCAD ist nicht geladen"
    Dim txSelectObj As String = "Objekt wählen.."
    Dim txNoObject As String = "Kein gültiges Objekt gewählt"
    Dim txNothingSelected As String = "Kein Objekt ausgewählt"
    Dim txValidObject As String = "Gewähltes Objekt ist anwendbar"
    Dim txProfileWidth As String = "Ansichtsbreite"
    Dim txProfileLength As String = "Profillänge"
    Dim txRadius As String = "Radius innen"
    Dim txPos As String = "Position Nr."
    Dim txScale As String = "Ungleichmässig skalierter Block ist nicht zulässig!"
    Dim txStartPoint As String = "Startpunkt wählen (oben links):"
    Dim txGirthType1 As String = "1 K-Faktor"
    Dim txGirthType2 As String = "2 Innenmass+Zuschlag"
    Dim txGirthType3 As String = "3 Aussenmass-Abzug"
    Dim txLength As String = "Länge eingeben"
    Dim txMirrored As String = "Gespiegelt"
    Dim txYes As String = "Ja"
    Dim txNo As String = "Nein"
    Dim txIncomplete As String = "Achtung: Objekt ist unvollständig, bitte Länge kontrollieren"

    ''' <summary>
    ''' Clears earlier pick data before reading, so a failed read never leaves values from the
    ''' previous object behind.
    ''' </summary>
    Private Sub ToolStripButtonSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSelect.Click

        ButtonCloseNote_Click(Nothing, Nothing)

        ResetValues()
        If ReadObject() Then
            Me.ButtonDraw.Enabled = True
            Me.ToolStripStatusLabelObjects.Text = txValidObject
            Me.ToolStripStatusLabelObjects.BackColor = Color.Transparent
        Else
            Me.ButtonDraw.Enabled = False
            Me.ToolStripStatusLabelObjects.Text = txNothingSelected
            ToolStripStatusLabelObjects.BackColor = Color.Yellow
            ShowErrorNote(txNoObject)
        End If


    End Sub

    ''' <summary>
    ''' Connects to the running ZWCAD instance, lets the user pick an entity, and collects block
    ''' data into the form fields. It fills ListView1 with the values found. Any exception after
    ''' connecting returns False, and the temporary selection set is always deleted in Finally.
    ''' </summary>
    Private Function ReadObject() As Boolean

        Dim BL As ZWCAD.ZcadBlockReference = Nothing
        Dim PL As ZWCAD.ZcadEntity
        Dim SS As ZWCAD.ZcadSelectionSet

        Dim obPt As Object = Nothing
        Dim PicLayer As String = ""

        PL = Nothing
        SS = Nothing
        ListView1.Items.Clear()

        'CAD muss geladen sein
        Try
            ' GetObject attaches to an already running instance; when none runs, the catch reports
            ' it and nothing is read.
            MyApp = GetObject(, "ZWCAD+.Application")
            MyDoc = MyApp.ActiveDocument
            MyDoc.Activate()

        Catch ex As System.Exception
            MsgBox(txAcadNotLoaded, vbCritical + vbSystemModal, txTitle)
            Return False
        End Try

        Try

            Dim thk As Double
            Dim dThk As Double
            Dim item As ListViewItem

            BName = ""

            'Prüfen, ob Objekt gewählt
            MyDoc.SetVariable("PICKSTYLE", 1)
            ' PICKSTYLE is set to 1 before the pick prompt.
            AcFocus()
            MyDoc.Utility.GetEntity(PL, obPt, txSelectObj)

            ' GetEntity leaves obPt as Nothing when no point was returned, which ends the read
            ' without a selection set.
            If obPt Is Nothing Then
                Return False
            End If

            ' A selection set at the picked point gathers every object there, so a block and a
            ' polyline under the cursor are both visited below. The set name is reused on each
            ' call, which is why Finally deletes it.
            SS = MyDoc.SelectionSets.Add("grpsel2")
            SS.SelectAtPoint(obPt)

            'Block
            For Each Obj As ZWCAD.ZcadEntity In SS

                'Init
                Dim PL2 As ZWCAD.ZcadLWPolyline = Nothing
                If Obj.ObjectName = "AcDbBlockReference" Or Obj.ObjectName = "AcDbBlockInsert" Then

                    BL = Obj
                    ObjectID = Obj.Handle
                    PicLayer = Obj.Layer
                    ' Marks a block pick; this decides between GetAngle and the fixed right angles
                    ' further down.
                    vType = 1

                    'Check if BlockRef is mirrored
                    If Not CheckMirrored(BL) Then
                        Return False
                    End If

                    Dim myName As String = BL.Name
                    Dim myBlock As Object = MyDoc.Blocks.Item(myName.ToString)
                    Dim myObjectInBlock As Object
                    ' Nested definition blocks supply the attributes. A polyline on TELVOVAN_DEF2
                    ' gives the full length, one on TELVOVAN_DEF a fallback that is later flagged
                    ' incomplete, and any other closed one the contour. A later match replaces an
                    ' earlier one.
                    For Each myObjectInBlock In myBlock
                        If myObjectInBlock.ObjectName = "AcDbBlockReference" Or myObjectInBlock.Objectname = "AcDbBlockInsert" Then
                            ReadAttributes(myObjectInBlock)
                        ElseIf myObjectInBlock.ObjectName = "AcDbPolyline" Or myObjectInBlock.ObjectName = "AcDbLightWeightPolyline" Then

                            PL2 = myObjectInBlock
                            If PL2.Layer = "TELVOVAN_DEF2" Then
                                PlInitial = myObjectInBlock
                            ElseIf PL2.Layer = "TELVOVAN_DEF" Then
                                PlInitial2 = myObjectInBlock
                            ElseIf PL2.Closed Then
                                PlKontur = myObjectInBlock
                            End If
                        End If
                    Next

                ElseIf Obj.ObjectName = "AcDbPolyline" Or Obj.ObjectName = "AcDbLightWeightPolyline" Then
                    ' A closed bare polyline only records its handle and layer; no attributes or
                    ' contour are read for it.
                    PL2 = Obj
                    If PL2.Closed Then

                        ObjectID = Obj.Handle
                        PicLayer = Obj.Layer

                    End If
                End If
            Next

            ' All of these come from attributes of nested TELVOVAN_DEF blocks, so a bare polyline
            ' pick always ends here.
            If Not (Mid(BName, 1, 2) = "BL") Or Rad = "" Or Axis = "" Then
                Return False
            End If

            ' Entry 0 of the returned array is used as position number and entry 6 as profile
            ' length, and both are shown only when entry 0 is not empty.
            Dim arr() As String = ReadPosXml(MyDoc.FullName.ToString, ObjectID)

            ' Sheet thickness is the text before the first comma of Axis, divided by 100. For
            ' example, Axis "150,20;..." gives dst "150,20", then "150", then BlTh 1.5. Rad "400"
            ' gives Radius 4.
            Dim dst As String = Mid(Axis, 1, Axis.IndexOf(";"))
            BlTh = Convert.ToDouble(Mid(dst, 1, Axis.IndexOf(","))) / 100

            Radius = Convert.ToDouble(Rad) / 100
            dThk = Convert.ToDouble(Thick)
            thk = Math.Round(dThk, 2)

            item = New ListViewItem
            item.Tag = "PRF"
            item.Text = txName
            item.SubItems.Add(Prf)
            ListView1.Items.Add(item)

            item = New ListViewItem
            item.Tag = "MAT"
            item.Text = txLayer
            item.SubItems.Add(Mat)
            ListView1.Items.Add(item)

            item = New ListViewItem
            item.Tag = "THICK"
            item.Text = txProfileWidth
            item.SubItems.Add(thk.ToString)
            ListView1.Items.Add(item)

            item = New ListViewItem
            item.Tag = "BLTH"
            item.Text = txSheetThick
            item.SubItems.Add(BlTh.ToString)
            ListView1.Items.Add(item)

            item = New ListViewItem
            item.Tag = "RAD"
            item.Text = txRadius
            item.SubItems.Add(Radius.ToString)
            ListView1.Items.Add(item)

            item = New ListViewItem
            item.Tag = "MIRR"
            item.Text = txMirrored
            Dim txt As String
            If Mirrored Then
                txt = txYes
            Else
                txt = txNo
            End If
            item.SubItems.Add(txt)
            ListView1.Items.Add(item)

            ' Pre-filters the method grid to layers starting with the first two characters of the
            ' material. Mat "ST37" sets "ST*", which SetFilter turns into Layer like 'ST%'.
            TextBoxFilter.Text = Mid(Mat, 1, 2) & "*"
            SetFilter()

            If arr(0) <> "" Then

                item = New ListViewItem
                item.Tag = "POS"
                item.Text = txPos
                item.SubItems.Add(arr(0))
                Pos = arr(0)
                ListView1.Items.Add(item)

                item = New ListViewItem
                item.Tag = "LENGTH"
                item.Text = txProfileLength
                item.SubItems.Add(arr(6))
                ListView1.Items.Add(item)

            End If

            ' For non-block picks both sides get pi/2. GetB then yields tan(0) times any height,
            ' which is 0, so the sides of the development stay straight.
            If vType = 1 Then 'Block
                GetAngle(Mirrored)
            Else
                AngL = Math.PI / 2
                AngR = AngL
                AngDL = RadToDeg(AngR)
                AngDR = AngDL
            End If

            Return True
        Catch
            Return False
        Finally
            ' Deleting the named set here frees "grpsel2" for the next pick, whether the read
            ' succeeded or threw.
            If Not SS Is Nothing Then
                SS.Delete()
            End If
        End Try


    End Function
    ''' <summary>
    ''' Only scale factors of exactly 1 or -1 are accepted; anything else shows txScale and aborts
    ''' the read. Mirrored becomes True when exactly one axis is -1. With both at -1 it is reset to
    ''' False, since that equals a 180 degree turn.
    ''' </summary>
    Private Function CheckMirrored(ByVal BLK As ZWCAD.ZcadBlockReference) As Boolean

        'Check Mirrored
        If Not BLK.XScaleFactor = 1 And Not BLK.XScaleFactor = -1 Then
            MsgBox(txScale, vbSystemModal, txTitle)
            Return False
        End If

        If Not BLK.YScaleFactor = 1 And Not BLK.YScaleFactor = -1 Then
            MsgBox(txScale, vbSystemModal, txTitle)
            Return False
        End If

        If BLK.XScaleFactor = -1 Or BLK.YScaleFactor = -1 Then
            Mirrored = True
        End If
        If BLK.XScaleFactor = -1 And BLK.YScaleFactor = -1 Then
            Mirrored = False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Copies known attribute tags from nested definition blocks into the form fields. A tag seen
    ''' again, in the same or a later block, overwrites the earlier value. Fields whose tags are
    ''' missing keep what they had. Errors are swallowed, so a bad block simply contributes nothing.
    ''' </summary>
    Private Sub ReadAttributes(ByVal BLK2 As ZWCAD.ZcadBlockReference)
        'hier auch mögliche Parameter aus Block auslesen
        Dim AttributesAll As Object
        Dim Attribute As Object
        Dim blkName As String = ""
        Dim s As String = ""


        Dim iCount As Integer = 0

        Try
            blkName = BLK2.Name.ToUpper

            ' The name is upper-cased first, so the three definition names match in any letter
            ' case.
            If blkName = "TELVOVAN_DEF" Or blkName = "TELVOVAN_DEF2" Or blkName = "TELVOVAN_DEF3" Then
                s = BLK2.Name

                If BLK2.HasAttributes = True Then
                    AttributesAll = BLK2.GetAttributes

                    'Count number of Attributes
                    iCount = 0
                    ' The attributes are counted first and then read by index. Err.Number 13 is
                    ' checked on each pass and ends the method after clearing it.
                    For Each Attribute In AttributesAll
                        If Err.Number = 13 Then 'attributes don't exist
                            Err.Clear()
                            Exit Sub
                        End If
                        iCount += 1
                    Next

                    For intz As Integer = 0 To iCount - 1
                        Debug.Print(AttributesAll(intz).TagString & " = " & AttributesAll(intz).TextString)

                        If AttributesAll(intz).TagString = "PRF" Then
                            Prf = AttributesAll(intz).TextString
                        End If

                        If AttributesAll(intz).TagString = "MAT" Then
                            Mat = AttributesAll(intz).TextString
                        End If


                        If AttributesAll(intz).TagString = "NAME" Then
                            BName = AttributesAll(intz).TextString
                        End If


                        If AttributesAll(intz).TagString = "THICK" Then
                            Thick = AttributesAll(intz).TextString
                        End If

                        If AttributesAll(intz).TagString = "RAD" Then
                            Rad = AttributesAll(intz).TextString
                        End If

                        If AttributesAll(intz).TagString = "AXIS" Then
                            Axis = AttributesAll(intz).TextString
                        End If

                        If AttributesAll(intz).TagString = "ATT1" Then
                            Att1 = AttributesAll(intz).TextString
                        End If

                        If AttributesAll(intz).TagString = "ATT2" Then
                            Att2 = AttributesAll(intz).TextString
                        End If


                    Next

                End If
            End If

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Derives the side angles from the vertices of the closed contour polyline PlKontur, which
    ''' ReadObject must have found. With no contour the coordinate read throws, and ReadObject
    ''' returns False. The contour needs at least four vertices, because index 6 is the fourth
    ''' vertex's x.
    ''' </summary>
    Private Sub GetAngle(ByVal Mirr As Boolean)
        'Winkel ermitteln, zuerst alle Knoten auslesen

        Dim PtList() As Double 'listed as xy
        Dim alpha As Double

        PtList = GetPointlistPline(PlKontur)
        'Winkel linke Seite
        alpha = 0
        ' Both raw results are moved into the range 0 to pi by adding pi when negative. The left
        ' value uses vertex 2's x over its y. The right value uses the x difference between
        ' vertices 4 and 1 over vertex 1's y.
        alpha = Act(PtList(2) / PtList(3))
        If alpha < 0 Then
            alpha = Math.PI + alpha
        End If
        'Winkel rechte Seite (xy)
        AngR = Act((PtList(6) - PtList(0)) / PtList(1))
        If AngR < 0 Then
            AngR = Math.PI + AngR
        End If
        ' For a mirrored block the left and right angles are swapped, so both the radian and the
        ' degree fields stay paired with the correct side.
        If Mirr Then
            AngL = AngR
            AngDL = RadToDeg(AngR)
            AngR = alpha
            AngDR = RadToDeg(alpha)
        Else
            AngL = alpha
            AngDL = RadToDeg(alpha)
            AngDR = RadToDeg(AngR)
        End If

    End Sub
    ''' <summary>
    ''' ObjectID is not cleared here; ReadObject overwrites it whenever a block or closed polyline
    ''' is picked.
    ''' </summary>
    Private Sub ResetValues()
        Att1 = ""
        Att2 = ""
        Axis = ""
        Rad = ""
        Radius = 0
        PlInitial = Nothing
        PlInitial2 = Nothing
        PlKontur = Nothing
        BlTh = 0
        Pos = ""
        Prf = ""
        Mat = ""
        AngL = 0
        AngR = 0
        AngDL = 0
        AngDR = 0
        vType = 0
        BName = ""
        Thick = ""
        Mirrored = False

    End Sub

#Region "Draw"

    ''' <summary>
    ''' Builds the development from the point lists in Att1 and Att2 and the selected method.
    ''' Heights come from leg lengths plus one bend allowance per bend, widths from offsets of each
    ''' side. It then asks for an insertion point and creates a named block. If the start point
    ''' prompt fails, nothing is created.
    ''' </summary>
    Private Sub ButtonDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDraw.Click
        '1. bei mehreren SEGMENTEN, knotenauswertung
        '2. Ermittlung des größten Versprunges xl und xr
        Dim P1, dst, lenMax, P2 As Double
        Dim Pt0a() As Double
        Dim rows() As DataRow

        ' The segment count is the text before the first ";" of Att1. For example, "2;..." gives 2
        ' segments, that is 4 points and 8 doubles per side.
        Dim Segments As Integer = Convert.ToInt16(Mid(Att1, 1, Att1.IndexOf(";")))

        Dim PtListL() As Double = CreatePointList(Att1, Segments)
        Dim PtListR() As Double = CreatePointList(Att2, Segments)

        Dim lenMin As Double
        Dim dP2, Length, AngleMinor As Double

        ' dlenL, dlenR and hgt hold one entry per point (2 per segment). hgP holds two entries per
        ' bend, a height and a flag. With one segment hgP is empty and no bend is processed.
        Dim dlenL(Segments * 2 - 1) As Object
        Dim dlenR(Segments * 2 - 1) As Object
        Dim hgt(Segments * 2 - 1) As Object
        Dim hgP((Segments - 1) * 2 - 1) As Object

        'Höhe ist erster leg aussen
        For z = 0 To dlenR.Count - 1
            ' Right-side offset per point: the vertical distance from the first left point is
            ' converted with GetB at AngR. Example: AngR pi/4 and a drop of 10 give about 10; AngR
            ' pi/2 gives 0.
            If PtListR(z * 2 + 1) > PtListL(z * 2 + 1) Then
                dlenR(z) = GetB(PtListL(1) - PtListR(z * 2 + 1), AngR)
            Else
                If PtListL(1) - PtListL(z * 2 + 1) = 0 Then
                    dlenR(z) = 0
                Else
                    dlenR(z) = GetB(PtListL(1) - PtListL(z * 2 + 1), AngR)
                End If
            End If
        Next

        ' Same as above for the left side with AngL. The height difference has the opposite sign,
        ' so drops give negative offsets that widen the outline to the left.
        For z = 0 To dlenL.Count - 1

            'Check right y coordinate with left one
            If PtListR(z * 2 + 1) > PtListL(z * 2 + 1) Then
                dlenL(z) = GetB(PtListR(z * 2 + 1) - PtListL(1), AngL)
            Else
                If PtListL(1) - PtListL(z * 2 + 1) = 0 Then
                    dlenL(z) = 0
                Else
                    dlenL(z) = GetB(PtListL(z * 2 + 1) - PtListL(1), AngL)
                End If
            End If
        Next

        ' Only the first row matching the selected ID is used. Its Type text must start with a
        ' digit 1 to 3, otherwise the Select Case below exits without drawing.
        rows = RsXml.Tables(0).Select("ID=" & SelectedMethod)

        'MethodId
        Dim setType As String = CStr(rows(0).Item("Type"))

        'Abhängig vom Type
        Dim Typ As Integer = CInt(Mid(setType, 1, 1))

        AngleMinor = 0

        'First segment
        hgt(0) = 0
        ' hgt(0) is the top edge and hgt(1) is the length of the first left leg, from point 0 to
        ' point 1.
        hgt(1) = GetDist(PtListL(0), PtListL(1), PtListL(2), PtListL(3))

        'Schleife SEGMENTWEISE ÜBER ALLE KNOTEN, dazu die Winkel Gamma bestimmen
        For k = 0 To Segments - 1 - 1

            'Winkel unten
            Dim z As Integer = k * 4
            ' Each pass handles the bend between leg k and leg k+1. The left point index z=k*4
            ' points at the first coordinate of leg k.
            Dim AngBot1, AngBot2 As Double
            Dim erg, erg2 As Double

            'Winkel gamma, unten erste Kante zur Waagrechten
            AngBot1 = GetAngleNode(PtListL(z + 2), PtListL(z + 3), PtListL(z), PtListL(z + 1))
            AngBot2 = GetAngleNode(PtListL(z + 4), PtListL(z + 5), PtListL(z + 6), PtListL(z + 7))
            ' erg is the turn between the reversed leg k and leg k+1, normalised to 0 to 2pi.
            ' Values above pi are folded back, so AngleMinor is the inner angle, and flag 1 in hgP
            ' records that fold.
            erg = AngBot2 - AngBot1
            'Winkel ist gleich oder hat negatives Zeichen
            If erg < 0 Then erg = erg + 2 * Math.PI

            If erg > Math.PI Then
                AngleMinor = 2 * Math.PI - erg
                hgP(k * 2 + 1) = 1
            Else
                AngleMinor = erg
                hgP(k * 2 + 1) = 0
            End If

            ' From here erg and erg2 are treated as degrees. The table lookup and the 2*pi/360
            ' factor in case 1 rely on that.
            erg = RadToDeg(erg)
            erg2 = RadToDeg(AngleMinor)

            Dim rowsXml() As DataRow
            ' Picks the row with the smallest tabulated angle at or above the bend for this method
            ' and thickness. Example: angles 45, 90 and 135 with erg2 60 select the 90 row. Str
            ' writes a "." decimal separator.
            rowsXml = RsXml.Tables(1).Select("MethodId=" & SelectedMethod & " and Thickness=" & Str(BlTh) & " and Angle>=" & Str(erg2), "Angle")

            ' No matching row stops the whole draw, so one uncovered bend prevents any output.
            If rowsXml.Count = 0 Then
                MsgBox(txErrorData, vbSystemModal, txTitle)
                Exit Sub
            End If

            Dim rsVal As Double = rowsXml(0).Item("Value")

            'Berechnung Abschnitt oberhalb:
            Dim rw As Double = 0

            Select Case Typ

                Case 1

                    'Relevante Blechdicke (BlTh)
                    Dim LZ As Double = BlTh * rsVal + Radius
                    ' Case 1 is an arc length: (BlTh*value + Radius) times (180 - erg) in radians.
                    ' Example: BlTh 1.5, value 0.4 and Radius 2 give 2.6. At erg 90 that is
                    ' 2.6*pi/2, about 4.08.
                    rw = LZ * 2 * Math.PI / 360 * (180 - erg)

                Case 2
                    ' Case 2: above 90 degrees the allowance uses tan((pi-AngleMinor)/2)*Radius
                    ' twice plus the value. Example: AngleMinor 120 degrees and Radius 2 give a
                    ' about 1.155, so rw = 2.31 + value. Otherwise rw = 2*Radius + value.
                    If AngleMinor > Math.PI / 2 Then

                        Dim arcbeta As Double = (Math.PI - AngleMinor) / 2
                        Dim a As Double = GetA(Radius, arcbeta)
                        rw = 2 * a + rsVal

                    Else
                        rw = Radius * 2 + rsVal

                    End If

                Case 3

                    ' Case 3 repeats case 2 with Radius+BlTh and subtracts the value instead of
                    ' adding it.
                    If AngleMinor > Math.PI / 2 Then

                        Dim arcbeta As Double = (Math.PI - AngleMinor) / 2
                        Dim a As Double = GetA(Radius + BlTh, arcbeta)
                        rw = 2 * a - rsVal
                    Else
                        Dim a As Double = Radius + BlTh
                        rw = 2 * a - rsVal
                    End If

                Case Else
                    Exit Sub

            End Select

            ' The sign is dropped, so a negative allowance (for example case 1 with erg above 180,
            ' or a large subtracted value) still lengthens the development.
            If rw < 0 Then
                rw = rw * -1
            End If

            ' The bend zone and then leg k+1 are stacked onto the running height. The last hgt
            ' entry ends up as the total height.
            hgt(k * 2 + 2) = hgt(k * 2 + 1) + rw

            hgt(k * 2 + 3) = hgt(k * 2 + 2) + GetDist(PtListL(z + 4), PtListL(z + 5), PtListL(z + 6), PtListL(z + 7))
            ' hgP(k*2) is the middle of the bend zone, where the bend line is drawn later.
            hgP(k * 2) = hgt(k * 2 + 1) + rw / 2
        Next

        '-------------------------------------------------------------------------------Pt0
        'Einfügepunkt bestimmen
        Pt0a = GetPoint()

        'Höhe der Abwicklung
        P2 = Math.Round(hgt(hgt.Length - 1), 2)

        'Breite links bestimmen
        lenMin = 0
        ' lenMin starts at 0, so it is the most negative left offset or 0. lenMax is likewise the
        ' largest right offset or 0.
        For v = 0 To dlenL.Count - 1
            If dlenL(v) < lenMin Then lenMin = dlenL(v)
        Next

        'Breite rechts bestimmen
        lenMax = 0
        For v = 0 To dlenR.Count - 1
            If dlenR(v) > lenMax Then lenMax = dlenR(v)
        Next

        ' The outer width dP2 is the profile length plus the left and right overhang. For example,
        ' length 100 with offsets -10 and 5 gives 115.
        P1 = lenMin * -1
        dst = lenMax
        Length = 0

        'Profillängen bestimmen über Blockwert
        If vType = 1 Then
            ' The full length comes from the TELVOVAN_DEF2 polyline. The TELVOVAN_DEF one is only
            ' a fallback with a warning. With neither, Length stays 0.
            If Not PlInitial Is Nothing Then
                Length = PlInitial.Length
            ElseIf Not PlInitial2 Is Nothing Then
                Length = PlInitial2.Length
                MsgBox(txIncomplete, vbSystemModal, txTitle)
            End If
        Else
            ' An empty input, including a cancelled box, ends the draw without creating anything.
            ' Text that is not a number throws here.
            Dim strLength As String = InputBox(txLength)
            If strLength = "" Then
                Exit Sub
            Else
                Length = Convert.ToDouble(strLength)
            End If
        End If

        'Einfügepunkt ist immer der Startpunkt (oben-links)
        dP2 = Math.Round(Length + P1 + dst, 2)

        ' A failed start point prompt returns Nothing, which skips all drawing.
        If Not Pt0a Is Nothing Then
            Try
                'Ursprungpunkt, top left
                Dim x0 As Double
                Dim y0 As Double

                x0 = Pt0a(0)
                y0 = Pt0a(1)

                'Abrollkante unten links
                Dim PT5(2) As Double
                ' PT5 is the bottom-left corner of the development, used as the end of the
                ' vertical dimensions.
                PT5(0) = Pt0a(0) + dlenL(dlenL.Length - 1)
                PT5(1) = Pt0a(1) - hgt(hgt.Length - 1)
                PT5(2) = 0

                'Schnittpunkte der Biegelinien
                Dim PtSect((Segments - 1) * 2 - 1) As Double

                'Umriss der Abwicklung, links runter und rechts hoch
                Dim PaL(Segments * 8 - 1) As Double
                ' PaL runs down the left side (points 0..iMax) and then up the right side starting
                ' at index iOff in reverse order, shifted by Length. Example: 2 segments give 4
                ' points per side and 16 doubles in all.
                Dim i As Integer = 0
                Dim iMax As Integer = hgt.Length - 1
                Dim iOff As Integer = hgt.Length * 2

                ' End points of the top width dimension. They default to the two top corners and
                ' are moved to the rows where the sides reach lenMin and lenMax.
                Dim P2Segment1a(2) As Double
                Dim P2Segment2a(2) As Double
                P2Segment1a(0) = x0
                P2Segment1a(1) = y0
                P2Segment1a(2) = 0
                P2Segment2a(0) = x0 + Length
                P2Segment2a(1) = y0
                P2Segment2a(2) = 0

                For i = 0 To iMax
                    PaL(i * 2) = x0 + dlenL(i)
                    PaL(i * 2 + 1) = y0 - hgt(i)
                    PaL(i * 2 + iOff) = (x0 + Length) + dlenR(iMax - i)
                    PaL(i * 2 + iOff + 1) = y0 - hgt(iMax - i)

                    If dlenL(i) = lenMin Then
                        P2Segment1a(0) = x0 + dlenL(i)
                        P2Segment1a(1) = y0 - hgt(i)
                        P2Segment1a(2) = 0
                    End If

                    If dlenR(iMax - i) = lenMax Then
                        P2Segment2a(0) = (x0 + Length) + dlenR(iMax - i)
                        P2Segment2a(1) = y0 - hgt(iMax - i)
                        P2Segment2a(2) = 0
                    End If
                Next

                'Align left and right values
                If P2Segment1a(0) = Pt0a(0) Then P2Segment1a(1) = Pt0a(1)
                ' When an extreme coincides with the unshifted edge, its y is set back to the top
                ' edge, so a side without overhang is measured at the top.
                If P2Segment2a(0) = Pt0a(0) + Length Then P2Segment2a(1) = Pt0a(1)

                'Block erstellen
                Dim Index As Integer = 0
                ' USERi1 in the drawing is used as a running counter. Together with the timestamp
                ' it gives each generated block a distinct name.
                Index = MyDoc.GetVariable("USERi1")
                MyDoc.SetVariable("USERi1", Index + 1)
                Dim blName As String = "SGIR" & CStr(Index) & "_" & Format(Now(), "yyyyMMddHHmmss").ToString
                Dim NewBlock As ZWCAD.ZcadBlock = MyDoc.Blocks.Add(Pt0a, blName)

                ' The closed outline on layer 0 is also the reference that the bend lines are
                ' intersected with.
                Dim vRefPl As ZWCAD.ZcadLWPolyline = NewBlock.AddLightWeightPolyline(PaL)
                vRefPl.Closed = True
                vRefPl.Layer = "0"

                'Layer aus Material Kürzel [2] erstellen
                Dim profile As String = Mid(Mat, 1, 2)
                ' Three layers are derived from the first two characters of Mat and passed to
                ' basLayertools.CheckLayer before any entity is placed on them.
                Dim hatchName As String = profile & "_HIDD"
                Dim hiddlayer As String = profile & "_HATCH"
                Dim textLayer As String = profile & "_TEXT"
                basLayertools.CheckLayer(hatchName, MyDoc, False)
                basLayertools.CheckLayer(hiddlayer, MyDoc, False)
                basLayertools.CheckLayer(textLayer, MyDoc, False)

                Dim LWPSeg As ZWCAD.ZcadLWPolyline

                '-----------------------------------------------------------------------------------------------------------------
                'Schnittlinien für Hatch und Hidden
                For m As Integer = 0 To CInt(hgP.Count / 2 - 1)

                    ' For each bend a temporary horizontal line at the bend middle height is
                    ' intersected with the outline, extending only the line, and then deleted. The
                    ' first two returned points (x,y,z triples) give the visible bend line.
                    Dim PTList As Double() = New Double(0 To 3) {}
                    PTList(0) = x0
                    PTList(1) = y0 - hgP(m * 2)
                    PTList(2) = x0 + Length
                    PTList(3) = PTList(1)

                    Dim LWP As ZWCAD.ZcadLWPolyline
                    LWP = NewBlock.AddLightWeightPolyline(PTList)

                    'get intersection point
                    Dim varIntersection As Double() = LWP.IntersectWith(vRefPl, ZWCAD.ZcExtendOption.zcExtendThisEntity)
                    LWP.Delete()

                    Dim PTList2 As Double() = New Double(0 To 3) {}
                    PTList2(0) = varIntersection(0)
                    PTList2(1) = varIntersection(1)
                    PTList2(2) = varIntersection(3)
                    PTList2(3) = varIntersection(4)

                    ' The left one of the two intersections is stored in PtSect for the chained
                    ' vertical dimension.
                    If varIntersection(0) < varIntersection(3) Then
                        PtSect(m * 2) = varIntersection(0)
                        PtSect(m * 2 + 1) = varIntersection(1)
                    Else
                        PtSect(m * 2) = varIntersection(3)
                        PtSect(m * 2 + 1) = varIntersection(4)
                    End If

                    LWPSeg = NewBlock.AddLightWeightPolyline(PTList2)

                    Dim issingle As Boolean = False
                    ' The bend line layer follows the hgP fold flag. For picks that are not blocks
                    ' but are mirrored, the two layers are swapped.
                    If vType = 0 And Mirrored = True Then issingle = True

                    If hgP(m * 2 + 1) = 0 Then
                        If issingle = False Then
                            LWPSeg.Layer = hiddlayer
                        Else
                            LWPSeg.Layer = hatchName
                        End If
                    Else
                        If issingle = True Then
                            LWPSeg.Layer = hiddlayer
                        Else
                            LWPSeg.Layer = hatchName
                        End If
                    End If

                Next

                '-----------------------------------------------------------------------------------------------------------------

                Dim Attr1 As ZWCAD.ZcadAttribute
                Dim Attr2 As ZWCAD.ZcadAttribute
                Dim Attr3 As ZWCAD.ZcadAttribute
                Dim Attr4 As ZWCAD.ZcadAttribute
                Dim Attr5 As ZWCAD.ZcadAttribute
                Dim Attr6 As ZWCAD.ZcadAttribute
                Dim Attr7 As ZWCAD.ZcadAttribute
                Dim Attr8 As ZWCAD.ZcadAttribute

                ' Invisible attributes at the insertion point carry the name, width, height, sheet
                ' thickness, axis text and source handle on layer 0.
                Attr1 = NewBlock.AddAttribute(5.0, ZWCAD.ZcAttributeMode.zcAttributeModeInvisible, _
                  "Profilename", Pt0a, "PRF", Prf)

                Attr2 = NewBlock.AddAttribute(5.0, ZWCAD.ZcAttributeMode.zcAttributeModeInvisible, _
                  "Breite", Pt0a, "BREITE", dP2.ToString)

                Attr3 = NewBlock.AddAttribute(5.0, ZWCAD.ZcAttributeMode.zcAttributeModeInvisible, _
                  "Hoehe", Pt0a, "HOEHE", P2.ToString)

                Attr4 = NewBlock.AddAttribute(5.0, ZWCAD.ZcAttributeMode.zcAttributeModeInvisible, _
                  "Tiefe", Pt0a, "TIEFE", BlTh.ToString)

                Attr5 = NewBlock.AddAttribute(5.0, ZWCAD.ZcAttributeMode.zcAttributeModeInvisible, _
                  "Axis", Pt0a, "AXIS", Axis)

                Attr6 = NewBlock.AddAttribute(5.0, ZWCAD.ZcAttributeMode.zcAttributeModeInvisible, _
                  "SourceID", Pt0a, "SID", ObjectID)

                Attr1.Layer = "0"
                Attr2.Layer = "0"
                Attr3.Layer = "0"
                Attr4.Layer = "0"
                Attr5.Layer = "0"
                Attr6.Layer = "0"

                'Beschriften der Ansicht, falls Ja
                Dim lab As String = ""
                Dim posL As String = ""
                ' With labelling off, the visible NAME and POS attributes are still added but with
                ' empty values.
                If Me.CheckBoxLabel.Checked = True Then
                    lab = Prf
                    If Not Pos = "" Then
                        posL = "POS. " & Pos
                    End If

                End If

                'Drawscale global
                Dim ds As Double = MyDoc.GetVariable("DIMSCALE")

                'Attribute für Beschriftung
                Dim Lbp1(2) As Double
                ' Label positions are offset from the start point. The vertical spacing is scaled
                ' by DIMSCALE; the x offset of 20 is not.
                Dim Lbp1a(2) As Double
                Lbp1(0) = Pt0a(0) + 20
                Lbp1a(0) = Pt0a(0) + 20
                Lbp1(1) = Pt0a(1) - 10 - 3.5 * ds
                Lbp1a(1) = Lbp1(1) - 8 * ds
                Lbp1(2) = 0
                Lbp1a(2) = 0

                'Location Bemaßung
                Dim Mp1(2) As Double
                Dim Mp2(2) As Double

                ' The vertical dimension lines are placed left of whichever is further left, the
                ' start point or PT5. The overall dimension (Mp1, 23*ds) sits outside the chained
                ' one (Mp2, 16*ds).
                If Pt0a(0) < PT5(0) Then
                    Mp1(0) = Pt0a(0) - 23 * ds
                    Mp1(1) = Pt0a(1)
                    Mp1(2) = 0

                    Mp2(0) = Pt0a(0) - 16 * ds
                    Mp2(1) = Pt0a(1)
                    Mp2(2) = 0
                Else
                    Mp1(0) = PT5(0) - 23 * ds
                    Mp1(1) = Pt0a(1)
                    Mp1(2) = 0

                    Mp2(0) = PT5(0) - 16 * ds
                    Mp2(1) = Pt0a(1)
                    Mp2(2) = 0
                End If

                'Adjust for older versions
                Dim ptN(2) As Double
                Dim ptN1(2) As Double

                ' The ZRXVERNUM value is compared as text. Below "2014.20" the label points are
                ' shifted by the insertion point before being added to the block.
                Dim ver As String = MyDoc.GetVariable("ZRXVERNUM")
                If ver < "2014.20" Then
                    ptN(0) = Lbp1(0) + Pt0a(0)
                    ptN(1) = Lbp1(1) + Pt0a(1)
                    ptN(2) = Lbp1(2)

                    ptN1(0) = Lbp1a(0) + Pt0a(0)
                    ptN1(1) = Lbp1a(1) + Pt0a(1)
                    ptN1(2) = Lbp1a(2)
                Else
                    ptN(0) = Lbp1(0)
                    ptN(1) = Lbp1(1)
                    ptN(2) = Lbp1(2)

                    ptN1(0) = Lbp1a(0)
                    ptN1(1) = Lbp1a(1)
                    ptN1(2) = Lbp1a(2)
                End If

                Attr7 = NewBlock.AddAttribute(CDbl(3.5 * ds), ZWCAD.ZcAttributeMode.zcAttributeModeNormal, _
                  "Profile", ptN, "NAME", lab)

                Attr8 = NewBlock.AddAttribute(CDbl(5 * ds), ZWCAD.ZcAttributeMode.zcAttributeModeNormal, _
                  "Pos", ptN1, "POS", posL)

                Attr7.Layer = textLayer
                Attr8.Layer = textLayer

                '-----------------------------------------------------------------------------------------------------------------

                Dim ModSpace As Object
                ' TILEMODE 0 means paper space is active, so the block is inserted there instead
                ' of in model space.
                If MyDoc.GetVariable("TILEMODE") = 0 Then
                    ModSpace = MyDoc.PaperSpace
                Else
                    ModSpace = MyDoc.ModelSpace
                End If

                ' Inserted unscaled and unrotated at the start point, on the layer named by the
                ' material attribute.
                Dim BlRef As ZWCAD.ZcadBlockReference = ModSpace.InsertBlock(Pt0a, blName, 1, 1, 1, 0)

                BlRef.Layer = Mat

                'Aktuelle Ebene speichern
                Dim ActLayer As ZWCAD.ZcadLayer = MyDoc.ActiveLayer

                If CheckBoxDimensions.Checked = True Then

                    ' The overall height is dimensioned from the start point to PT5. The chain
                    ' below then runs from the start point through each stored bend intersection
                    ' down to PT5.
                    Dimension(Pt0a, PT5, Mp1, "V")

                    If PtSect.Count > 1 Then

                        Dim Pt2 As Double() = Pt0a

                        For m As Integer = 0 To CInt(PtSect.Count / 2 - 1)
                            Dim ptL8(2) As Double
                            ptL8(0) = PtSect(m * 2)
                            ptL8(1) = PtSect(m * 2 + 1)
                            ptL8(2) = 0
                            Dimension(Pt2, ptL8, Mp2, "V")
                            Pt2 = ptL8
                        Next

                        Dimension(Pt2, PT5, Mp2, "V")
                    End If

                    'Breite oben bemaßen
                    Dim PtL7(2) As Double
                    PtL7(0) = Pt0a(0)
                    PtL7(1) = Pt0a(1) + 16 * ds
                    PtL7(2) = 0
                    ' The top width is dimensioned between the two extreme side points, 16*ds
                    ' above the top edge.
                    Dimension(P2Segment1a, P2Segment2a, PtL7, "H")

                    ' The active layer is saved before the dimensions and restored only when
                    ' dimensions were drawn.
                    MyDoc.ActiveLayer = ActLayer

                End If

            Catch ex As Exception
                MsgBox(Err.Description, vbSystemModal, txTitle)
            End Try

        End If

    End Sub
    ''' <summary>
    ''' Draws one linear dimension from P1 to P2 with the line through P3, on the layer from
    ''' b_lay(False, 0). HV "H" gives rotation 0; any other value gives pi/2. Points with fewer than
    ''' three coordinates are ignored.
    ''' </summary>
    Private Sub Dimension(ByVal P1() As Double, ByVal P2() As Double, ByVal P3() As Double, ByVal HV As String)

        Try
            'Draw Line
            If P1.Length < 3 Then Exit Sub

            Dim sDim As String = b_lay(False, 0) 'Bemaßungsebene

            'Tilemode
            Dim ModSpace As Object
            If MyDoc.GetVariable("TILEMODE") = 0 Then
                ModSpace = MyDoc.PaperSpace
            Else
                ModSpace = MyDoc.ModelSpace
            End If

            Dim Rotation As Double = 0
            '----- Horizontal
            If HV = "H" Then
                Rotation = 0

            Else
                Rotation = Math.PI / 2
            End If

            DrawLinearDimension(P1, P2, P3, Rotation, sDim)


        Catch ex As Exception
            MsgBox(Err.Description, vbSystemModal, txTitle)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Asks for the top-left start point and returns it as a three-element array translated from
    ''' world to current UCS coordinates. Any failure during the prompt or translation returns
    ''' Nothing.
    ''' </summary>
    Private Function GetPoint() As Double()
        Dim point(2) As Double
        Try

            MyApp = GetObject(, "ZWCAD+.Application")
            MyDoc = MyApp.ActiveDocument
            AcadActivate()

            Dim objPt = Nothing
            Dim coords

            objPt = MyDoc.Utility.GetPoint(, txStartPoint & " ")

            coords = MyDoc.Utility.TranslateCoordinates(objPt, ZWCAD.ZcCoordinateSystem.zcWorld, ZWCAD.ZcCoordinateSystem.zcUCS, 0)
            point(0) = coords(0)
            point(1) = coords(1)
            point(2) = coords(2)

            Return point

        Catch ex As System.Exception

            MsgBox(txAcadNotLoaded, vbCritical + vbSystemModal, txTitle)
            Return Nothing

        End Try
    End Function

#End Region

#Region "Maths"
    ''' <summary>
    ''' Returns the direction from (x1,y1) to (x2,y2) in radians within 0 to 2pi. Vertical and
    ''' horizontal cases are handled without division. Example: (0,0) to (-1,1) gives Atan(-1) =
    ''' -pi/4, plus pi for the leftward direction, so 3pi/4.
    ''' </summary>
    Private Function GetAngleNode(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        'Winkel eines Knotens zur Waagrechten
        Dim Ang As Double = 0
        Dim hF, yH As Double
        If x1 = x2 Then
            If y1 < y2 Then
                Return 90 / 180 * Math.PI
            Else
                Return 270 / 180 * Math.PI
            End If
        ElseIf y1 = y2 Then
            If x1 < x2 Then
                Return 0
            Else
                Return 180 / 180 * Math.PI
            End If
        Else
            'Berechung
            yH = (y2 - y1)
            hF = (x2 - x1)
            Ang = Math.Atan(yH / hF)
            If x1 >= x2 Then
                Ang = Ang + (180 / 180 * Math.PI)
            End If
            If Ang > (360 / 180 * Math.PI) Then
                Ang = Ang - (360 / 180 * Math.PI)
            End If
            If Ang < 0 / 180 * Math.PI Then
                Ang = (360 / 180 * Math.PI) + Ang
            End If
            Return Ang
        End If

    End Function
    Private Function GetBeta(ByVal A As Double, ByVal B As Double) As Double
        Return Act(A / B)
    End Function
    ''' <summary>
    ''' Opposite side from adjacent side B and angle Alpha: tan(Alpha)*B.
    ''' </summary>
    Private Function GetA(ByVal B As Double, ByVal Alpha As Double) As Double
        Dim A As Double = 0
        A = Math.Tan(Alpha) * B
        Return A
    End Function
    ''' <summary>
    ''' Returns tan(pi/2 - Alpha)*A. At Alpha pi/2 this is 0, at pi/4 it equals A, and the sign of A
    ''' is kept.
    ''' </summary>
    Private Function GetB(ByVal A As Double, ByVal Alpha As Double) As Double
        Dim B As Double = 0
        Dim beta As Double
        beta = ((90 / 180 * Math.PI) - Alpha)
        B = Math.Tan(beta) * A
        Return B
    End Function
    ''' <summary>
    ''' Hypotenuse of a right triangle with legs A and B.
    ''' </summary>
    Private Function GetC(ByVal A As Double, ByVal B As Double) As Double
        Dim C As Double = Math.Sqrt(A * A + B * B)
        Return C
    End Function

    ''' <summary>
    ''' Returns the absolute distance between two points. Axis-aligned pairs take a direct
    ''' difference and all others use GetC. Example: (0,0) to (3,4) gives 5.
    ''' </summary>
    Private Function GetDist(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        'Abstand zweier Punkte
        Dim Dist As Double = 0
        Dim a, b As Double

        If x1 = x2 Then
            Dist = y2 - y1
        ElseIf y2 = y1 Then
            Dist = x2 - x1
        Else
            'Berechung
            a = (y2 - y1)
            b = (x2 - x1)
            If a < 0 Then
                a = a * -1
            End If
            If b < 0 Then
                b = b * -1
            End If
            Dist = GetC(a, b)
        End If

        If Dist < 0 Then
            Dist = Dist * -1
        End If

        Return Dist

    End Function
#End Region

#Region "Lists"
    ''' <summary>
    ''' Parses "count;x,y;x,y;..." into a flat x,y array sized for Seg*2 points. Example:
    ''' "2;0,0;10.5,-5;..." yields 0, 0, 10.5, -5 and so on. Each coordinate is split at its comma.
    ''' </summary>
    Private Function CreatePointList(ByVal Att As String, ByVal Seg As Integer) As Double()

        Dim PointList(Seg * 4 - 1) As Double
        Dim sub1 As String

        Try

            ' IndexOf is zero-based and Mid is one-based, so +2 starts right after the ";".
            sub1 = Mid(Att, Att.IndexOf(";") + 2)

            For d = 0 To Seg * 2 - 1
                Dim o As Integer = d * 2
                Dim coord As String
                If sub1.IndexOf(";") > -1 Then
                    coord = Mid(sub1, 1, sub1.IndexOf(";"))
                Else
                    coord = sub1
                End If
                ' After the last coordinate no ";" is left and sub1 stays unchanged. Any parse
                ' error leaves the remaining values at 0, because the Catch is empty. Val reads the
                ' decimal point that the sheet tool writes in any culture.
                sub1 = Mid(sub1, sub1.IndexOf(";") + 2)
                PointList(o) = Val(Mid(coord, 1, coord.IndexOf(",")))
                PointList(o + 1) = Val(Mid(coord, coord.IndexOf(",") + 2))
            Next

        Catch
        End Try
        Return PointList
    End Function

    ''' <summary>
    ''' Returns the polyline's vertex coordinates as a flat x,y list.
    ''' </summary>
    Private Function GetPointlistPline(ByVal Pline As ZWCAD.ZcadLWPolyline) As Double()
        Dim PtA() As Double = Pline.Coordinates
        Return PtA
    End Function

#End Region

    Private Sub AcFocus()
        AcadActivate()
    End Sub
    ''' <summary>
    ''' Enter reapplies the filter. KeyUp below does the same, so one Enter press applies it twice
    ''' with the same result.
    ''' </summary>
    Private Sub TextBoxFilter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxFilter.KeyDown
        If e.KeyCode = Keys.Enter Then
            SetFilter()
        End If
    End Sub

    ''' <summary>
    ''' Builds the binding source filter from the layer text and the type combo. Flag value 1 means
    ''' layer only, 2 type only, 3 both. Example: "ST*" with "2 Innenmass+Zuschlag" gives "Layer
    ''' like 'ST%' and Type like '2%'". Empty inputs clear the filter.
    ''' </summary>
    Private Sub SetFilter()
        Dim strFilter As String = ""
        Dim strF1, strF2 As String
        Dim sLayer As String = ""
        Dim sType As String = ""
        Dim c As Integer = 0

        If Not TextBoxFilter.Text = "" Then
            ' Single quotes are doubled to stay inside the filter literal, and "*" is turned into
            ' the "%" wildcard.
            strF1 = TextBoxFilter.Text.Replace("'", "''").Replace("*", "%")
            sLayer = "Layer like '" & strF1 & "'"
            c = c + 1
        End If

        If Not ComboBoxFilterType.Text = "" Then
            strF2 = Mid(ComboBoxFilterType.Text, 1, 1)
            sType = "Type like '" & strF2 & "%'"
            c = c + 2
        End If

        If c = 1 Then
            strFilter = sLayer
        ElseIf c = 2 Then
            strFilter = sType
        ElseIf c = 3 Then
            strFilter = sLayer & " and " & sType
        End If
        DataBindingSourceMethods.Filter = strFilter

    End Sub

    ''' <summary>
    ''' While the palette is docked, KeepFocus is set for as long as the drop-down list is open and
    ''' released again when it closes.
    ''' </summary>
    Private Sub ComboBoxFilterType_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxFilterType.DropDown
        If Not psGirth.Dock.Equals(ZwSoft.ZwCAD.Windows.DockSides.None) Then psGirth.KeepFocus = True
    End Sub

    Private Sub ComboBoxFilterType_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxFilterType.DropDownClosed
        If Not psGirth.Dock.Equals(ZwSoft.ZwCAD.Windows.DockSides.None) Then psGirth.KeepFocus = False
    End Sub

    ''' <summary>
    ''' Any change of the type selection, including the empty entry, reapplies the filter at once.
    ''' </summary>
    Private Sub ComboBoxFilterType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxFilterType.SelectedIndexChanged
        SetFilter()
    End Sub

    Private Sub TextBoxFilter_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxFilter.KeyUp
        If e.KeyCode = Keys.Enter Then
            SetFilter()
        End If
    End Sub


End Class
