' Builds and refreshes a layer panel for the active ZwCAD drawing, shown either as a list or as a
' grid whose rows are layer-name prefixes and whose columns are suffixes. Loading is the entry
' point: it fills the view for the selected tab, builds a strip of small status controls inside
' TextBoxCLayer once, and then fills that strip from the current layer's record. The highlight
' methods mark the current layer afterwards. They take its name from the CLAYER system variable
' unless xMode is 1, in which case the Clayer field is used. The methods that test InvokeRequired
' call themselves again through Invoke with a matching delegate, so their control work runs on the
' UI thread.
Imports System.ComponentModel
Imports CalneRex.Common
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Runtime

Partial Public Class clsLayers
    Inherits System.Windows.Forms.UserControl

    'for xmode

#Region "Highlight current layer"
    ''' <summary>
    ''' Marks the current layer in the list view. The item whose Tag equals the layer name, compared
    ''' case-sensitively, is selected, scrolled into view, painted light blue and has its index
    ''' stored in Greyone. Every other item gets a transparent background.
    ''' </summary>
    Private Sub HighlightCurrentLayerListview()
        ' Invoke blocks until the same method has run on the UI thread, so a caller on a worker
        ' thread sees the highlight finished when the call returns.
        If Me.InvokeRequired Then
            Dim d As New DelgCurrentLayerListview(AddressOf HighlightCurrentLayerListview)
            Me.Invoke(d)
        Else
            Try
                ' BeginUpdate suspends repainting during the loop. EndUpdate sits in Finally so
                ' repainting resumes even if an exception escapes; otherwise the list would stay
                ' frozen.
                Me.ListViewLayers.BeginUpdate()
                Dim sLName As String = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CLAYER")
                ' With xMode 1 the Clayer field overrides the drawing's CLAYER value, the same
                ' rule LoadLayersTable uses.
                If xMode = 1 Then sLName = Clayer

                For i As Int32 = 0 To Me.ListViewLayers.Items.Count - 1
                    If Me.ListViewLayers.Items(i).Tag = sLName Then
                        Greyone = i
                        Me.ListViewLayers.Items(i).Selected = True
                        Me.ListViewLayers.Items(i).EnsureVisible()
                        Me.ListViewLayers.Items(i).BackColor = Color.LightBlue

                    Else
                        Me.ListViewLayers.Items(i).BackColor = Color.Transparent
                    End If

                Next

            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Finally
                Me.ListViewLayers.EndUpdate()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Grid counterpart of the list highlight: it walks every cell and paints it light blue when
    ''' its Tag, built as prefix_suffix in LoadLayersTable, equals the current layer name ignoring
    ''' case, and white otherwise. Example: with current layer st_cont, the cell tagged ST_CONT is
    ''' highlighted because both sides are upper-cased.
    ''' </summary>
    Private Sub HighlightCurrentLayerTable()
        If Me.InvokeRequired Then
            Dim d As New DelgCurrentLayerTreeview(AddressOf HighlightCurrentLayerTable)
            Me.Invoke(d)
        Else
            Try
                Dim sLName As String = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CLAYER")
                If xMode = 1 Then sLName = Clayer
                For i As Int32 = 0 To Me.DataGridViewLayertable.Rows.Count - 1

                    For k As Int32 = 0 To Me.DataGridViewLayertable.Columns.Count - 1
                        Dim Layercell As DataGridViewCell = Me.DataGridViewLayertable.Item(k, i)

                        ' Relies on every cell having a Tag; LoadLayersTable sets one on each cell
                        ' it creates.
                        If Layercell.Tag.ToString.ToUpper = sLName.ToUpper Then
                            ' The style is read, changed and assigned back so that the new
                            ' BackColor takes effect on this cell.
                            Dim s As DataGridViewCellStyle = Layercell.Style()
                            s.BackColor = Color.LightBlue
                            Layercell.Style() = s
                        Else

                            Dim s As DataGridViewCellStyle = Layercell.Style()
                            s.BackColor = Color.White
                            Layercell.Style() = s
                        End If
                    Next
                Next

            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reports the active view: 0 for the first tab (the list) and 1 for any other tab (the table).
    ''' The Invoke result is returned, so callers on another thread get the same value.
    ''' </summary>
    Private Function CheckActiveTabcontrol() As Int32
        If Me.InvokeRequired Then
            Dim d As New DelgCheckActiveTabcontrol(AddressOf CheckActiveTabcontrol)
            Return Me.Invoke(d)
        Else

            If Me.TabControl1.SelectedIndex = 0 Then Return 0 Else Return 1
        End If
    End Function

#End Region

    ''' <summary>
    ''' Laden von Context
    ''' </summary>
    ''' <remarks></remarks>

#Region "loading"

    ''' <summary>
    ''' Order matters. LoadLayers runs first so the view matches the selected tab, and
    ''' AddStatusLayer must create the tagged child controls before ShowCurrentLayer looks them up
    ''' by Tag.
    ''' </summary>
    Public Sub Loading()
        If Me.InvokeRequired Then
            Dim d As New DelgLoading(AddressOf Loading)
            Me.Invoke(d)
        Else
            LoadLayers()
            AddStatusLayer()
            ShowCurrentLayer()
            ' Firstloading is cleared before GetSettings runs, so only the first Loading call
            ' reaches GetSettings.
            If Firstloading Then
                Firstloading = False
                GetSettings()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the status strip inside TextBoxCLayer. It adds four 16x16 picture boxes tagged Image0
    ''' to Image3 at x 0, 20, 40 and 60, a bordered colour swatch tagged ImageX at 80, and a
    ''' read-only, borderless text box tagged CLAYER that runs from x 100 to the right edge.
    ''' </summary>
    Private Sub AddStatusLayer()

        Me.TextBoxCLayer.Margin = New Padding(0, 0, 0, 0)

        ' A child already tagged CLAYER means the strip was built earlier, so repeated Loading
        ' calls add no duplicate controls.
        For Each MyCtrl As Control In TextBoxCLayer.Controls
            If MyCtrl.Tag = "CLAYER" Then Exit Sub
        Next

        ' i advances by one per control and each Left is i * 20, so every slot is 20 pixels wide.
        Dim i As Int32 = 0
        For k As Int32 = 0 To 3
            Dim PBox As New PictureBox()

            PBox.Size = New System.Drawing.Size(16, 16)
            PBox.Tag = "Image" & i.ToString
            PBox.Left = i * 20
            TextBoxCLayer.Controls.Add(PBox)
            i = i + 1
        Next

        Dim LayerOn As New PictureBox()
        LayerOn.Size = New System.Drawing.Size(16, 16)
        LayerOn.Tag = "ImageX"
        LayerOn.Left = i * 20

        LayerOn.Top = 1
        LayerOn.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        TextBoxCLayer.Controls.Add(LayerOn)
        i = i + 1

        Dim CurrentLayer As New System.Windows.Forms.TextBox
        CurrentLayer.Tag = "CLAYER"
        CurrentLayer.ReadOnly = True
        CurrentLayer.Left = i * 20
        CurrentLayer.BorderStyle = Windows.Forms.BorderStyle.None
        ' Example: if TextBoxCLayer is 300 pixels wide, the name box is 300 - 5 * 20 = 200 wide.
        ' The anchors then keep it stretched when the container is resized.
        CurrentLayer.Width = TextBoxCLayer.Width - i * 20
        CurrentLayer.Height = TextBoxCLayer.Height

        TextBoxCLayer.Controls.Add(CurrentLayer)
        CurrentLayer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
    End Sub

    ''' <summary>
    ''' Fills the strip from the drawing's current layer record, read via db.Clayer rather than the
    ''' xMode override. It sets the layer icon, the frozen, locked and plottable icons, the colour
    ''' swatch and the "name (description)" text, finding each control by the Tag that
    ''' AddStatusLayer gave it.
    ''' </summary>
    Private Sub ShowCurrentLayer()
        If Me.InvokeRequired Then
            Dim d As New DelgShowCLayer(AddressOf ShowCurrentLayer)
            Me.Invoke(d)
        Else

            Try

                Dim curDoc As ZwSoft.ZwCAD.ApplicationServices.Document = _
                    ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
                ' Without an active document, the strip keeps its previous contents.
                If curDoc Is Nothing Then
                    Exit Sub
                End If
                Dim ed As Editor = curDoc.Editor
                Dim db As Database = curDoc.Database

                Dim CurrentLayer As LayerTableRecord = Nothing
                Dim LayerName As String = ""

                ' Only reads happen inside this transaction, so it is disposed without a Commit.
                Using trans As Transaction = db.TransactionManager.StartTransaction()
                    CurrentLayer = DirectCast(trans.GetObject(db.Clayer, OpenMode.ForRead), LayerTableRecord)
                    LayerName = CurrentLayer.Name

                    Dim ltrColor As ZwSoft.ZwCAD.Colors.Color = CurrentLayer.Color
                    ' GetIcon returns an image key string. For a layer that is on, the key is used
                    ' directly as the ImageList key; for a layer that is off, the key is searched
                    ' for name fragments.
                    Dim ImageIndex As String = GetIcon(LayerName)

                    TextBoxCLayer.Tag = LayerName

                    For Each MyCtrl As Control In TextBoxCLayer.Controls
                        ' Controls with an empty Tag fall into this empty branch and are left
                        ' unchanged.
                        If MyCtrl.Tag = "" Then
                        ElseIf MyCtrl.Tag = "Image0" Then
                            Dim MyBox As PictureBox = DirectCast(MyCtrl, PictureBox)
                            If Not CurrentLayer.IsOff Then
                                MyBox.Image = ImageListLayerIcons.Images(ImageIndex)

                            Else
                                ' An off layer starts with image 65. The ElseIf chain then swaps
                                ' in a type-specific image for the first fragment found in the
                                ' icon key, checked in the order Cent, Edge, Hidd, schraf, Text,
                                ' Bem, Pfeil. Example: a key containing -Hidd gives image 69.
                                MyBox.Image = ImageListLayerIcons.Images(65)
                                If ImageIndex.Contains("-Cent") Then
                                    MyBox.Image = ImageListLayerIcons.Images(63)

                                ElseIf ImageIndex.Contains("-Edge") Then
                                    MyBox.Image = ImageListLayerIcons.Images(66)

                                ElseIf ImageIndex.Contains("-Hidd") Then
                                    MyBox.Image = ImageListLayerIcons.Images(69)

                                ElseIf ImageIndex.Contains("-schraf") Then
                                    MyBox.Image = ImageListLayerIcons.Images(77)

                                ElseIf ImageIndex.Contains("-Text") Then
                                    MyBox.Image = ImageListLayerIcons.Images(79)
                                ElseIf ImageIndex.Contains("-Bem") Then
                                    MyBox.Image = ImageListLayerIcons.Images(62)
                                ElseIf ImageIndex.Contains("-Pfeil") Then
                                    MyBox.Image = ImageListLayerIcons.Images(75)
                                End If
                            End If

                        ElseIf MyCtrl.Tag = "Image1" Then
                            Dim MyBox As PictureBox = DirectCast(MyCtrl, PictureBox)
                            ' ImageListLayerFunctions is used in pairs: 2/3 for thawed/frozen, 4/5
                            ' for unlocked/locked, and 6/7 for plottable/not plottable.
                            If Not CurrentLayer.IsFrozen Then
                                MyBox.Image = ImageListLayerFunctions.Images(2)
                            Else
                                MyBox.Image = ImageListLayerFunctions.Images(3)
                            End If

                        ElseIf MyCtrl.Tag = "Image2" Then
                            Dim MyBox As PictureBox = DirectCast(MyCtrl, PictureBox)
                            If Not CurrentLayer.IsLocked Then
                                MyBox.Image = ImageListLayerFunctions.Images(4)
                            Else
                                MyBox.Image = ImageListLayerFunctions.Images(5)
                            End If
                        ElseIf MyCtrl.Tag = "Image3" Then
                            Dim MyBox As PictureBox = DirectCast(MyCtrl, PictureBox)
                            If CurrentLayer.IsPlottable Then
                                MyBox.Image = ImageListLayerFunctions.Images(6)
                            Else
                                MyBox.Image = ImageListLayerFunctions.Images(7)
                            End If

                        ElseIf MyCtrl.Tag = "ImageX" Then
                            Dim MyBox As PictureBox = DirectCast(MyCtrl, PictureBox)

                            Dim farbFromCOLOR As System.Drawing.Color = New System.Drawing.Color()
                            ' ColorValue gives the layer colour as a System.Drawing.Color, which
                            ' becomes the swatch background.
                            farbFromCOLOR = ltrColor.ColorValue

                            MyBox.BackColor = farbFromCOLOR

                        ElseIf MyCtrl.Tag = "CLAYER" Then

                            Dim Text1 As String = CurrentLayer.Description()
                            ' Example: layer ST_CONT with description Contour shows "ST_CONT
                            ' (Contour)". An empty description still yields "ST_CONT ()".
                            MyCtrl.Text = LayerName & " (" & Text1 & ")"
                        End If
                    Next

                    trans.Dispose()
                End Using

            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            End Try
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Each call creates a new icon combo box, docks it into the first panel of SplitContainer1 and
    ''' fills it with filter entries. Each item takes display text, a filter string and an
    ''' ImageListLayerIcons index. Prefix strings such as ST_ and suffix strings such as _CONT fit
    ''' the prefix_suffix naming that the table view splits on.
    ''' </summary>
    Private Sub FillComboFilter()
        MyCombo = New CalneRex.ComboIcon
        MyCombo.ImageList = Me.ImageListLayerIcons

        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txNoPsLayer, "/0", 60))
        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txNoXref, "/|", 60))
        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txShowAll, "*", 83))

        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txSteel, "ST_", 101))

        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txCn, "CN_", 87))
        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txAlu, "AL_", 84))
        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txGm, "GM_", 91))
        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txPl, "PL_", 99))
        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txWo, "WO_", 105))
        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txGl, "GL_", 90))
        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txWall, "WA_", 104))
        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txVis, "VI_", 103))
        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txCont, "_CONT", 65))
        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txEdge, "_EDGE", 66))
        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txHidd, "_HIDD", 69))
        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txCent, "_CENT", 63))
        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txText, "_TEXT", 79))
        MyCombo.Items.Add(New CalneRex.ComboBoxIconItem(txHatch, "_HATCH", 77))

        ' Index 1 preselects the second entry, the one whose filter string is "/|".
        MyCombo.SelectedIndex = 1

        Me.SplitContainer1.Panel1.Controls.Add(MyCombo)
        MyCombo.DropDownWidth = 200
        ' DropDownList blocks free text entry, so only the listed entries can be chosen.
        MyCombo.DropDownStyle = ComboBoxStyle.DropDownList
        MyCombo.Dock = DockStyle.Fill

    End Sub

#Region "schichten anzeigen"
    ''' <summary>
    ''' Builds only the view for the selected tab, using the same rule as CheckActiveTabcontrol:
    ''' index 0 is the list and any other index is the table. It does no Invoke of its own; Loading
    ''' calls it after its own Invoke.
    ''' </summary>
    Private Sub LoadLayers()
        If Me.TabControl1.SelectedIndex = 0 Then
            LoadLayersList()
        Else
            LoadLayersTable()
        End If
    End Sub

    'Anfertigen der Layertable
    Private Sub LoadLayersTable()
        ' Rebuilds the grid. Rows are the distinct name parts before the first underscore and
        ' columns are the parts after it. Each cell shows the icon of layer row_column if that
        ' name passed the filter, otherwise a blank image. Example: layers ST_CONT and AL_HIDD
        ' give rows AL and ST and columns CONT and HIDD, with AL_CONT and ST_HIDD left blank.
        Try
            ' The grid is cleared before the document check, so with no active document the method
            ' returns leaving an empty grid.
            DataGridViewLayertable.Rows.Clear()
            DataGridViewLayertable.Columns.Clear()

            Dim curDoc As ZwSoft.ZwCAD.ApplicationServices.Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If curDoc Is Nothing Then Return
            Dim ed As Editor = curDoc.Editor
            Dim db As Database = curDoc.Database

            Dim Clayerx As String = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CLAYER")
            ' GetLayerXml is called before Common.LayerXml is read below.
            basLayertools.GetLayerXml()

            ' Layeroff collects every layer name that contains none of the filter entries; these
            ' are the names the grid is built from. LayerOff2 gets the row prefixes, Layer gets
            ' the column suffixes, and Layer2 gets every layer name present in the drawing.
            Dim Layeroff As New ArrayList
            Dim LayerOff2 As New ArrayList
            Dim Layer As New ArrayList
            Dim Layer2 As New ArrayList
            Dim Filter1 As New ArrayList
            Dim Filter0 As String = Me.Filterlist

            'entsprechende filterlist erstellen:
            Try
                ' Splits Filterlist on semicolons and skips empty pieces. Example: "ST_;;_HIDD"
                ' yields ST_ and _HIDD, and a trailing semicolon adds nothing. An empty Filterlist
                ' gives no entries, so no name matches and every layer is kept.
                Do Until Filter0.Length = 0
                    If Filter0.Contains(";") Then
                        If Filter0.IndexOf(";") = 0 Then
                            Filter0 = Filter0.Substring(Filter0.IndexOf(";") + 1)
                            Continue Do
                        End If
                        Dim item As String = Filter0.Substring(0, Filter0.IndexOf(";"))
                        Filter1.Add(item)
                        Filter0 = Filter0.Substring(Filter0.IndexOf(";") + 1)
                    Else
                        Dim item As String = Filter0
                        Filter1.Add(item)
                        Filter0 = ""
                    End If
                Loop
            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            End Try

            Dim Layertbl As LayerTable = Nothing
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Layertbl = DirectCast(trans.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)

                ' Lesen layer in open drawing:
                For Each layerID As ObjectId In Layertbl

                    Dim ltr As LayerTableRecord = _
                   DirectCast(trans.GetObject(layerID, OpenMode.ForRead), LayerTableRecord)

                    Dim sLayer As String = ltr.Name
                    Layer2.Add(sLayer)

                    Dim Match As Boolean = False
                    For i As Int32 = 0 To Filter1.Count - 1 'nach allen einträgen in der filterlist
                        ' String.Contains is an ordinal, case-sensitive substring test. Example:
                        ' filter ST_ drops ST_CONT but keeps st_cont.
                        If sLayer.Contains(CStr(Filter1.Item(i))) Then
                            Match = True    'lay enthält filterteil
                        End If
                    Next

                    If Match = False Then
                        Layeroff.Add(sLayer)
                    End If
                Next

                ' Names from the first table of Common.LayerXml that are not yet in Layeroff are
                ' added under the same filter rule. This lets the grid show layers that are listed
                ' there but do not exist in the drawing.
                For i As Int32 = 0 To Common.LayerXml.Tables(0).Rows.Count - 1 'durch alle vorhandenen layer des dokuments

                    Dim LayerFromFile As System.Data.DataRow = Common.LayerXml.Tables(0).Rows(i)
                    Dim LytText As String = LayerFromFile("Layername")

                    If Layeroff.Contains(LytText) = False Then

                        Dim Match As Boolean = False

                        For j As Int32 = 0 To Filter1.Count - 1 'nach allen einträgen in der filterlist
                            If LytText.Contains(CStr(Filter1.Item(j))) Then
                                Match = True    'lay enthält filterteil
                            End If
                        Next

                        If Match = False Then
                            Layeroff.Add(LytText)
                        End If
                    End If
                Next

                ' Names without an underscore yield no prefix or suffix, so they never get a cell.
                ' Example: for A_B_C the prefix is A.
                For i As Int32 = 0 To Layeroff.Count - 1
                    Dim y As String = Layeroff.Item(i).ToString
                    If y.IndexOf("_") > -1 Then
                        Dim x As String = y.Substring(0, y.IndexOf("_"))

                        If Not LayerOff2.Contains(x) Then
                            LayerOff2.Add(x)
                        End If
                    End If
                Next
                LayerOff2.Sort()

                ' The suffix is everything after the first underscore. Example: A_B_C becomes
                ' column B_C, and its cell tag rebuilds A_B_C exactly.
                For i As Int32 = 0 To Layeroff.Count - 1
                    Dim y As String = Layeroff.Item(i).ToString
                    If y.IndexOf("_") > -1 Then
                        Dim x As String = y.Substring(y.IndexOf("_") + 1)

                        If Not Layer.Contains(x) Then
                            Layer.Add(x)
                        End If
                    End If
                Next
                ' Both lists are sorted, so rows and columns appear in sorted order.
                Layer.Sort()

                'columns erstellen
                Dim Column As DataGridViewColumn
                For i As Int32 = 0 To Layer.Count - 1
                    Column = New DataGridViewColumn
                    Column.Name = Layer(i)
                    Column.HeaderText = Layer(i)
                    Column.Width = 45
                    Me.DataGridViewLayertable.Columns.Add(Column)
                    Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Next

                Dim curcolumn As Int32 = 0
                Dim currow As Int32 = 0
                'rows erstellen
                For i As Int32 = 0 To LayerOff2.Count - 1
                    Dim Row As New Windows.Forms.DataGridViewRow
                    ' The row Tag and header hold the prefix; each cell Tag rebuilds the full name
                    ' from the prefix and the column header.
                    Row.Tag = LayerOff2(i)
                    Row.HeaderCell.Value = LayerOff2(i)

                    'Cells erstellen nach der Anzahl der Spalten und Inhalte färben
                    For j As Int32 = 0 To Me.DataGridViewLayertable.Columns.Count - 1
                        Dim Cell As New DataGridViewImageCell
                        Dim x As String = LayerOff2(i) & "_" & Me.DataGridViewLayertable.Columns(j).HeaderText
                        Row.Cells.Add(Cell)
                        ' This full name on Tag is what HighlightCurrentLayerTable compares
                        ' against the current layer.
                        Cell.Tag = x

                        If Layeroff.Contains(x) Then
                            Dim ImageIndex As String = GetIcon(x)
                            Cell.Value = Me.ImageListLayerIcons.Images(ImageIndex)

                            Try
                                Dim Layer1 As LayerTableRecord = Nothing

                                ' Only layers present in the drawing can be opened from Layertbl;
                                ' the others take their description from LayerXml below.
                                If Layer2.Contains(x) Then
                                    Dim LayerId As ObjectId = Layertbl(x)
                                    Layer1 = CType(trans.GetObject(LayerId, OpenMode.ForRead), LayerTableRecord)

                                    ' Records the position of the current layer using a
                                    ' case-sensitive compare, unlike HighlightCurrentLayerTable.
                                    ' If no cell matches, curcolumn and currow stay 0.
                                    If xMode = 1 Then
                                        If x = Clayer Then
                                            curcolumn = j
                                            currow = i
                                        End If
                                    Else
                                        If x = Clayerx Then
                                            curcolumn = j
                                            currow = i
                                        End If
                                    End If
                                Else
                                End If
                                'jetzt Tooltips erstellen:
                                If Layer1 Is Nothing Then
                                    ' Single quotes are doubled so that a name such as O'X forms
                                    ' the valid filter expression Layername = 'O''X'.
                                    Dim Query() As System.Data.DataRow = Common.LayerXml.Tables(0).Select("Layername = '" & x.Replace("'", "''") & "'")
                                    If Query.Count > 0 Then
                                        Cell.ToolTipText = x & " (" & Query(0)("Description").ToString & ")"
                                    End If
                                Else
                                    Cell.ToolTipText = x & " (" & Layer1.Description & ")"
                                End If
                            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                            End Try
                        Else
                            ' A prefix and suffix pair with no listed layer gets the blank icon.
                            Cell.Value = Me.ImageListLayerIcons.Images("ico_Blanco16.bmp")
                        End If
                    Next
                    Me.DataGridViewLayertable.Rows.Add(Row)
                Next

                If Me.DataGridViewLayertable.Rows.Count > 0 Then
                    ' Clears the selection on the first cell, so the light blue back colour is the
                    ' visible mark.
                    Me.DataGridViewLayertable.Rows(0).Cells(0).Selected = False
                    ' When the current layer was not found, the first cell is coloured, because
                    ' currow and curcolumn start at 0.
                    Dim s As DataGridViewCell = DataGridViewLayertable.Rows(currow).Cells(curcolumn)

                    Dim c As DataGridViewCellStyle = s.Style()
                    c.BackColor = Color.LightBlue
                    s.Style() = c
                End If

                trans.Dispose()
            End Using

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        Finally

        End Try
    End Sub

#End Region

End Class
