' Fills a layer panel inside the CAD host from the active drawing's layer table. Loading moves
' onto the UI thread, builds either the list view or the grid view depending on the selected tab,
' adds the current-layer status strip once, and refreshes that strip. The strip is a set of child
' controls of TextBoxCLayer that later code finds again by their Tag strings, so AddStatusLayer
' must run before ShowCurrentLayer updates them. The grid view arranges layer names as prefix rows
' and suffix columns. It merges drawing layers with those listed in Common.LayerXml and hides
' names matched by Filterlist.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Data
Imports GrxCAD.Runtime
Imports GrxCAD.Geometry
Imports GrxCAD.ApplicationServices
Imports GrxCAD.DatabaseServices
Imports GrxCAD.EditorInput
Imports LimitsofCAD.Model
Imports LimitsofCAD.Common
Imports System.Drawing
Imports AcadApp = GrxCAD.ApplicationServices.Application

Partial Public Class clsLayers
    Inherits System.Windows.Forms.UserControl

    '0 = Normal
    '1 = CLayerbox

    Delegate Function DelgCheckActiveTabcontrol() As Integer
    ''' <summary>
    ''' Returns 0 when the first tab is selected and 1 for any other tab, matching the mode note
    ''' above. When called from a worker thread, it re-enters itself on the UI thread through Invoke
    ''' and returns that result.
    ''' </summary>
    Private Function CheckActiveTabcontrol() As Integer
        If (Me.InvokeRequired) Then
            Dim d As DelgCheckActiveTabcontrol = New DelgCheckActiveTabcontrol(AddressOf CheckActiveTabcontrol)
            Return Me.Invoke(d)
        Else
            If TabControl1.SelectedIndex = 0 Then
                Return 0
            Else
                Return 1
            End If
        End If
    End Function

    Delegate Sub DelgLoading()
    ''' <summary>
    ''' Entry point for refreshing the panel. A call from another thread is re-run synchronously on
    ''' the control's thread, so all control access happens there.
    ''' </summary>
    Public Sub Loading()

        If (Me.InvokeRequired) Then
            Dim d As DelgLoading = New DelgLoading(AddressOf Loading)
            Me.Invoke(d)
        Else
            ' Order matters: the status strip's child controls must exist before ShowCurrentLayer
            ' looks them up by Tag. AddStatusLayer returns early on later calls, so repeated loads
            ' do not duplicate them.
            LoadLayers()
            AddStatusLayer()
            ShowCurrentLayer()
            ' GetSettings runs only on the first load. The flag is cleared before the call, so it
            ' is not retried on a later load even if GetSettings throws.
            If Firstloading = True Then
                Firstloading = False
                GetSettings()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the current-layer strip inside TextBoxCLayer: four 16x16 icons tagged Image0 to
    ''' Image3, a bordered colour swatch tagged ImageX, and a read-only text box tagged CLAYER that
    ''' fills the rest.
    ''' </summary>
    Private Sub AddStatusLayer()

        ' A child tagged CLAYER means the strip was already built, so the method does nothing on
        ' the second and later calls.
        For Each c As Control In TextBoxCLayer.Controls
            If c.Tag = "CLAYER" Then Exit Sub
        Next

        TextBoxCLayer.Margin = New Padding(0, 0, 0, 0)

        Dim p As PictureBox
        Dim i As Integer = 0
        ' i tracks the slot index alongside j, and each slot is 20 pixels wide. The icons
        ' therefore sit at x = 0, 20, 40 and 60, with 4 pixels of gap after each 16-pixel image.
        For j As Integer = 0 To 3
            p = New PictureBox()
            p.Size = New Size(16, 16)
            p.Tag = "Image" & i.ToString
            p.Left = i * 20
            TextBoxCLayer.Controls.Add(p)
            i += 1
        Next

        p = New PictureBox()
        p.Size = New Size(16, 16)
        p.Tag = "ImageX"
        ' After the loop i is 4, so the swatch sits at x = 80.
        p.Left = i * 20
        p.Top = 1
        p.BorderStyle = BorderStyle.FixedSingle

        TextBoxCLayer.Controls.Add(p)
        i += 1

        Dim t As New TextBox()
        t.Tag = "CLAYER"
        t.ReadOnly = True
        t.Left = i * 20
        t.BorderStyle = BorderStyle.None

        ' With i = 5 the text starts at x = 100 and takes the remaining width; a 300-pixel
        ' container, for example, leaves it 200 pixels. The four-sided anchor keeps it stretched
        ' when the container resizes.
        t.Width = TextBoxCLayer.Width - (i * 20)
        t.Height = TextBoxCLayer.Height
        TextBoxCLayer.Controls.Add(t)
        t.Anchor = AnchorStyles.Left + AnchorStyles.Top + AnchorStyles.Bottom + AnchorStyles.Right

    End Sub


    Private Sub ShowCurrentLayerTest()

        Dim acCurDb As Database

        Try

            Dim acDoc As Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If (acDoc Is Nothing) Then
                Exit Sub
            End If
            acCurDb = acDoc.Database
            Using AcTrans As Transaction = acCurDb.TransactionManager.StartTransaction

            End Using ' AcTrans

        Catch ex As GrxCAD.Runtime.Exception
        End Try
    End Sub


    Delegate Sub DelgShowCLayer()
    ''' <summary>
    ''' Reads the current layer of the active drawing and paints it into the strip built by
    ''' AddStatusLayer, matching each child control by its Tag. If the strip has not been built yet,
    ''' only TextBoxCLayer.Tag changes.
    ''' </summary>
    Private Sub ShowCurrentLayer()
        If (Me.InvokeRequired) Then
            Dim d As DelgShowCLayer = New DelgShowCLayer(AddressOf ShowCurrentLayer)
            Me.Invoke(d)
        Else
            Dim acCurDb As Database
            ' Only GrxCAD runtime exceptions are swallowed here; any other exception reaches the
            ' caller.
            Try

                Dim acDoc As Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
                ' With no active drawing, the strip keeps whatever it showed before.
                If (acDoc Is Nothing) Then
                    Exit Sub
                End If
                acCurDb = acDoc.Database
                Dim CurLayer As LayerTableRecord = Nothing
                Dim Layername As String = ""

                Using AcTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                    ' Database.Clayer is the ObjectId of the drawing's current layer, opened
                    ' read-only inside the transaction.
                    CurLayer = AcTrans.GetObject(acCurDb.Clayer, OpenMode.ForRead)
                    Layername = CurLayer.Name
                    Dim LayerColor As GrxCAD.Colors.Color = CurLayer.Color
                    Dim IconIndex As String = GetIcon(Layername)
                    ' The container's Tag carries the current layer name.
                    TextBoxCLayer.Tag = Layername
                    For Each c As Control In TextBoxCLayer.Controls
                        If c.Tag = "" Then

                        ElseIf c.Tag = "Image0" Then
                            Dim p As PictureBox = CType(c, PictureBox)
                            ' A visible layer shows its own icon by key. A switched-off layer
                            ' shows image 65 unless the key contains one of the listed markers,
                            ' tested in order so the first match wins; a key containing -Hidd, for
                            ' example, gives image 69.
                            If CurLayer.IsOff = False Then
                                p.Image = ImageListLayerIcons.Images(IconIndex)
                            Else
                                p.Image = ImageListLayerIcons.Images(65)
                                If IconIndex.Contains("-Cent") = True Then
                                    p.Image = ImageListLayerIcons.Images(63)
                                ElseIf IconIndex.Contains("-Edge") = True Then
                                    p.Image = ImageListLayerIcons.Images(66)
                                ElseIf IconIndex.Contains("-Hidd") = True Then
                                    p.Image = ImageListLayerIcons.Images(69)
                                ElseIf IconIndex.Contains("-schraf") = True Then
                                    p.Image = ImageListLayerIcons.Images(77)
                                ElseIf IconIndex.Contains("-Text") = True Then
                                    p.Image = ImageListLayerIcons.Images(79)
                                ElseIf IconIndex.Contains("-Bem") = True Then
                                    p.Image = ImageListLayerIcons.Images(62)
                                ElseIf IconIndex.Contains("-Pfeil") = True Then
                                    p.Image = ImageListLayerIcons.Images(75)
                                End If

                            End If
                        ElseIf c.Tag = "Image1" Then
                            Dim p As PictureBox = CType(c, PictureBox)
                            ' Image1, Image2 and Image3 each switch between a pair of images in
                            ' ImageListLayerFunctions: 2/3 for frozen, 4/5 for locked, 6/7 for
                            ' plottable. The plot pair shows the lower index when the layer plots,
                            ' while the other two pairs show it when their flag is False.
                            If CurLayer.IsFrozen = False Then
                                p.Image = ImageListLayerFunctions.Images(2)
                            Else
                                p.Image = ImageListLayerFunctions.Images(3)
                            End If
                        ElseIf c.Tag = "Image2" Then
                            Dim p As PictureBox = CType(c, PictureBox)

                            If CurLayer.IsLocked = False Then
                                p.Image = ImageListLayerFunctions.Images(4)
                            Else
                                p.Image = ImageListLayerFunctions.Images(5)
                            End If
                        ElseIf c.Tag = "Image3" Then
                            Dim p As PictureBox = CType(c, PictureBox)

                            If CurLayer.IsPlottable = True Then
                                p.Image = ImageListLayerFunctions.Images(6)
                            Else
                                p.Image = ImageListLayerFunctions.Images(7)
                            End If
                        ElseIf c.Tag = "ImageX" Then
                            Dim p As PictureBox = CType(c, PictureBox)
                            Dim c1 As New Color
                            ' The swatch takes the layer colour's System.Drawing value as its
                            ' background.
                            c1 = LayerColor.ColorValue
                            p.BackColor = c1
                        ElseIf c.Tag = "CLAYER" Then
                            Dim desc As String = CurLayer.Description
                            ' Shows the name followed by the description in parentheses, so an
                            ' empty description appears as empty parentheses.
                            c.Text = Layername & " (" & desc & ")"

                        End If

                    Next c
                    AcTrans.Dispose()
                End Using ' AcTrans

            Catch ex As GrxCAD.Runtime.Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Creates the filter drop-down and docks it into the first panel of SplitContainer1. Each item
    ''' pairs a caption with a filter string and a number, and the combo draws from
    ''' ImageListLayerIcons, which is assigned before any item is added.
    ''' </summary>
    Private Sub FillComboFilter()
        MyCombo = New ComboIcon
        MyCombo.ImageList = ImageListLayerIcons
        MyCombo.Items.Add(New ComboBoxIconItem(txNoPsLayer, "/0", 60))

        MyCombo.Items.Add(New ComboBoxIconItem(txNoXref, "/|", 60))

        MyCombo.Items.Add(New ComboBoxIconItem(txShowAll, "*", 83))


        MyCombo.Items.Add(New ComboBoxIconItem(txSteel, "ST_", 101))
        MyCombo.Items.Add(New ComboBoxIconItem(txCn, "CN_", 87))
        MyCombo.Items.Add(New ComboBoxIconItem(txAlu, "AL_", 84))
        MyCombo.Items.Add(New ComboBoxIconItem(txGm, "GM_", 91))
        MyCombo.Items.Add(New ComboBoxIconItem(txPl, "PL_", 99))
        MyCombo.Items.Add(New ComboBoxIconItem(txWo, "WO_", 105))
        MyCombo.Items.Add(New ComboBoxIconItem(txGl, "GL_", 90))
        MyCombo.Items.Add(New ComboBoxIconItem(txWall, "WA_", 104))
        MyCombo.Items.Add(New ComboBoxIconItem(txVis, "VI_", 103))
        MyCombo.Items.Add(New ComboBoxIconItem(txCont, "_CONT", 65))
        MyCombo.Items.Add(New ComboBoxIconItem(txEdge, "_EDGE", 66))
        MyCombo.Items.Add(New ComboBoxIconItem(txHidd, "_HIDD", 69))
        MyCombo.Items.Add(New ComboBoxIconItem(txCent, "_CENT", 63))
        MyCombo.Items.Add(New ComboBoxIconItem(txText, "_TEXT", 79))
        MyCombo.Items.Add(New ComboBoxIconItem(txHatch, "_HATCH", 77))

        ' Index 1 is the second item added, the one with the "/|" string, so that entry starts
        ' selected.
        MyCombo.SelectedIndex = 1

        SplitContainer1.Panel1.Controls.Add(MyCombo)
        MyCombo.DropDownWidth = 200
        MyCombo.DropDownStyle = ComboBoxStyle.DropDownList
        MyCombo.Dock = DockStyle.Fill

    End Sub

    Private Sub LoadLayers()

        ' Tab 0 shows the list view and any other tab shows the grid built by LoadLayersTable;
        ' this is the same test CheckActiveTabcontrol makes.
        If TabControl1.SelectedIndex = 0 Then
            LoadLayersList()
        Else
            LoadLayersTable()
        End If

    End Sub

    ''' <summary>
    ''' Builds the grid view by splitting each kept layer name at its first underscore: the part
    ''' before it becomes a row header and the part after it a column header. A cell shows the layer
    ''' icon only if prefix_suffix is one of the kept names. For example, ST_CONT, ST_HIDD and
    ''' AL_CONT give rows AL and ST, columns CONT and HIDD, and a blank cell at AL/HIDD. Names
    ''' without an underscore never appear.
    ''' </summary>
    Private Sub LoadLayersTable()


        Dim dbLayerTable As LayerTable
        Try
            ' Rows and columns are both cleared first, so with no active drawing the grid is left
            ' empty.
            DataGridViewLayertable.Rows.Clear()
            DataGridViewLayertable.Columns.Clear()
            Dim doc As Document = AcadApp.DocumentManager.MdiActiveDocument
            If (doc Is Nothing) Then
                Exit Sub
            End If
            Dim ed As Editor = doc.Editor
            Dim db As Database
            db = doc.Database
            ' The CLAYER system variable gives the current layer's name, used below to highlight
            ' its cell when xMode is not 1.
            Dim CurrentLayerName As String = AcadApp.GetSystemVariable("CLAYER")


            'alle ebenen in die Tabelle LayerList übertragen
            GetLayerXml()
            Dim dataPageLayertable As New ArrayList
            Dim LayerListTable As New ArrayList
            Dim layerColums As New ArrayList

            ' Liste collects every layer name in the drawing before filtering. It later tells each
            ' cell whether its layer exists in the drawing or only in Common.LayerXml.
            Dim Liste As New ArrayList
            Dim listeFilter As New ArrayList
            ' Filterlist is split at semicolons into substrings, and a layer whose name contains
            ' any of them is hidden.
            Dim filterliste As String = Filterlist

            Try
                'Mehrere Filterbedingungen prüfen

                Do While filterliste.Length > 0
                    ' Empty parts are skipped. For example, ST_;;_TEXT yields ST_ then _TEXT: the
                    ' leading semicolon is dropped, and the remainder is taken whole when no
                    ' further semicolon follows. A trailing semicolon adds nothing.
                    If filterliste.Contains(";") = True Then
                        If filterliste.IndexOf(";") = 0 Then
                            filterliste = filterliste.Substring(filterliste.IndexOf(";") + 1)
                            If filterliste.Contains(";") = False Then Continue Do
                        End If
                        Dim teilfilter As String = filterliste.Substring(0, filterliste.IndexOf(";"))
                        listeFilter.Add(teilfilter)
                        filterliste = filterliste.Substring(filterliste.IndexOf(";") + 1)
                    Else
                        Dim teilfilter As String = filterliste
                        listeFilter.Add(teilfilter)
                        filterliste = ""

                    End If
                Loop

            Catch ex As GrxCAD.Runtime.Exception

            End Try

            dbLayerTable = Nothing
            Using AcTrans As Transaction = db.TransactionManager.StartTransaction

                dbLayerTable = CType(AcTrans.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)

                For Each acLyrId As ObjectId In dbLayerTable
                    Dim acLyrTblRec As LayerTableRecord
                    acLyrTblRec = CType(AcTrans.GetObject(acLyrId, OpenMode.ForRead), LayerTableRecord)
                    Dim layername As String = acLyrTblRec.Name
                    Liste.Add(layername)
                    Dim nup As Boolean = False

                    ' Contains is case-sensitive, so a filter ST_ does not hide st_cont.
                    For iL As Integer = 0 To listeFilter.Count - 1
                        If layername.Contains(listeFilter.Item(iL)) = True Then
                            nup = True

                        End If
                    Next

                    If nup = False Then
                        dataPageLayertable.Add(layername)

                    End If

                Next

                'CAD-Standardzeichnungsordner nach vorhandenen Ebenen prüfen

                For [iS] As Integer = 0 To Common.LayerXml.Tables(0).Rows.Count - 1
                    ' Standard layers from Common.LayerXml are added even when the drawing lacks
                    ' them, unless they are already present or filtered. The Contains test also
                    ' skips duplicates within that table.
                    Dim row As DataRow = Common.LayerXml.Tables(0).Rows([iS])
                    Dim layername As String = CStr(row("Layername"))
                    If dataPageLayertable.Contains(layername) = False Then
                        Dim nup As Boolean = False

                        For iL As Integer = 0 To listeFilter.Count - 1
                            If layername.Contains(listeFilter.Item(iL)) = True Then
                                nup = True

                            End If
                        Next


                        If nup = False Then
                            dataPageLayertable.Add(layername)

                        End If
                    End If

                Next

                ' Distinct prefixes up to the first underscore become the row keys; a name
                ' starting with an underscore gives a row with an empty prefix.
                For n = 0 To dataPageLayertable.Count - 1
                    Dim vorsilbeX As String = dataPageLayertable(n).ToString
                    If vorsilbeX.IndexOf("_") > -1 Then
                        Dim vorsilbe As String = vorsilbeX.Substring(0, vorsilbeX.IndexOf("_"))
                        If LayerListTable.Contains(vorsilbe) = False Then
                            LayerListTable.Add(vorsilbe)
                        End If
                    End If
                Next

                LayerListTable.Sort()


                ' Distinct remainders after the first underscore become column names. ST_A_B
                ' therefore contributes column A_B and still rebuilds to ST_A_B for its cell.
                For n = 0 To dataPageLayertable.Count - 1
                    Dim vorsilbeY As String = dataPageLayertable(n).ToString
                    If vorsilbeY.IndexOf("_") > -1 Then
                        Dim vorsilbeY1 As String = vorsilbeY.Substring(vorsilbeY.IndexOf("_") + 1)
                        If layerColums.Contains(vorsilbeY1) = False Then
                            layerColums.Add(vorsilbeY1)
                        End If
                    End If
                Next

                layerColums.Sort()


                ' Each column holds image cells 45 pixels wide, centred.
                For iL As Integer = 0 To layerColums.Count - 1
                    Dim column As New DataGridViewColumn(New DataGridViewImageCell())
                    column.Name = layerColums.Item(iL)
                    column.HeaderText = layerColums.Item(iL)
                    column.Width = 45
                    DataGridViewLayertable.Columns.Add(column)
                    column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Next


                ' If the current layer is never found, both stay 0 and the top-left cell gets the
                ' highlight.
                Dim cLayerColNummer As Integer = 0
                Dim cLayerRowNummer As Integer = 0

                For iR As Integer = 0 To LayerListTable.Count - 1
                    Dim row As New DataGridViewRow

                    row.Tag = LayerListTable.Item(iR)
                    row.HeaderCell.Value = LayerListTable.Item(iR)
                    For iC As Integer = 0 To DataGridViewLayertable.Columns.Count - 1
                        Dim imagecell As New DataGridViewImageCell
                        ' Every row/column pair gets a cell even when no such layer exists, and
                        ' the cell's Tag holds the composed layer name.
                        Dim Layername As String = LayerListTable.Item(iR) & "_" & DataGridViewLayertable.Columns(iC).HeaderText
                        row.Cells.Add(imagecell)
                        imagecell.Tag = Layername


                        If dataPageLayertable.Contains(Layername) = True Then
                            Dim Iconname As String = GetIcon(Layername)
                            imagecell.Value = ImageListLayerIcons.Images(Iconname)
                            ' A runtime exception here only leaves that cell without a tooltip;
                            ' its icon is already set.
                            Try
                                Dim CurLayer As LayerTableRecord = Nothing

                                ' Only layers actually in the drawing are opened, and only they
                                ' can be marked as current. xMode 1 compares against the Clayer
                                ' field instead of the system variable.
                                If Liste.Contains(Layername) = True Then

                                    Dim LayerDBId As ObjectId = dbLayerTable.Item(Layername)
                                    CurLayer = AcTrans.GetObject(LayerDBId, OpenMode.ForRead)
                                    If xMode = 1 Then
                                        If Layername = Clayer Then
                                            cLayerColNummer = iC
                                            cLayerRowNummer = iR
                                        End If
                                    Else
                                        If Layername = CurrentLayerName Then
                                            cLayerColNummer = iC
                                            cLayerRowNummer = iR
                                        End If
                                    End If



                                Else

                                End If

                                ' For a layer known only from Common.LayerXml, the tooltip
                                ' description comes from the first row whose Layername matches.
                                ' Apostrophes are doubled so the name stays a valid string literal
                                ' in the Select filter expression.
                                If CurLayer Is Nothing Then
                                    Dim RowCADStd() As DataRow = Common.LayerXml.Tables(0).Select("Layername like '" & Layername.Replace("'", "''") & "'")
                                    If RowCADStd.Count > 0 Then
                                        imagecell.ToolTipText = Layername & " (" & RowCADStd(0)("Description").ToString & ")"
                                    End If
                                Else
                                    imagecell.ToolTipText = Layername & " (" & CurLayer.Description & ")"
                                End If

                            Catch ex As GrxCAD.Runtime.Exception
                            End Try


                        Else
                            ' Cells with no matching layer get a blank image by key, so the grid
                            ' keeps its shape.
                            imagecell.Value = ImageListLayerIcons.Images("ico_Blanco16.bmp")
                        End If
                    Next

                    DataGridViewLayertable.Rows.Add(row)
                Next
                ' After the rows are added, the default selection on the first cell is cleared and
                ' the current layer's cell is tinted light blue; an empty grid skips this.
                If DataGridViewLayertable.Rows.Count > 0 Then
                    DataGridViewLayertable.Rows(0).Cells(0).Selected = False
                    Dim cell As DataGridViewCell =
                        DataGridViewLayertable.Rows(cLayerRowNummer).Cells(cLayerColNummer)
                    Dim style As DataGridViewCellStyle = cell.Style
                    style.BackColor = Color.LightBlue
                    cell.Style = style
                End If

                AcTrans.Dispose()

            End Using ' lock and close database
        Catch ex As GrxCAD.Runtime.Exception
        Finally
        End Try
    End Sub
End Class
