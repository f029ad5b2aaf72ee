''' <summary>
''' Lists block references, given by handle, from a CAD drawing in two grids with per-column
''' filters, and can write ticked rows into a drawing table. On load, each handle in BlkObjects is
''' resolved through myDoc. Block references are grouped by name into Dv1, with a count, joined
''' layers, position numbers and handles, and fields read through clsObjName. Entering the second
''' tab rebuilds Dv2 from the same handles, grouped by block name, attribute tag and value. AddCombo
''' places one combo above each visible column, and ComboBox_ChangeFilter keeps one clause per
''' column in Filter1 or Filter2 and joins them into the view's RowFilter. The tx strings serve as
''' column names and header texts, which is what links combo tags, Select expressions and filter
''' clauses to their columns.
''' </summary>
Public Class frmObjExBlockList
    ''' <summary>
    ''' Holds the handle strings of the objects to list. Load and TabPage2_Enter read it together
    ''' with myDoc and clsObjName, so all three must be set before the form loads.
    ''' </summary>
    Public BlkObjects As ArrayList
    Public myDoc As ZWCAD.ZcadDocument
    Public clsObjName As clsObjName

    Private Dv1 As DataView 'Blöcke
    Private Dv2 As DataView 'Blockattribute
    ''' <summary>
    ''' Holds the filter clauses for Dv1 (Filter1) and Dv2 (Filter2), at most one per column. Each
    ''' clause starts with the bracketed column name, and ComboBox_ChangeFilter joins them with '
    ''' and '.
    ''' </summary>
    Private Filter1 As ArrayList
    Private Filter2 As ArrayList
    Private tt1 As ToolTip
    Private tt2 As ToolTip
    ''' <summary>
    ''' Each of these strings is a DataTable column name, and therefore also the grid header text,
    ''' the combo Tag and the bracketed name in Select and RowFilter expressions, so renaming one
    ''' changes all of these together.
    ''' </summary>
    Dim txBlkName As String = "Blockname"
    Dim txEffectiveName As String = "Eindeutiger Blockname"
    Dim txType As String = "Typ"
    Dim txBlock As String = "Block"
    Dim txDynBlock As String = "Dynamischer Block"
    Dim txCount As String = "Stk"
    Dim txRef As String = "Referenz"
    Dim txPosNo As String = "PosNr"
    Dim txDescription As String = "Bezeichnung"
    Dim txDescriptionLong As String = "Langbezeichnung"
    Dim txLayer As String = "Layer"
    Dim txLength As String = "Länge"
    Dim txHeight As String = "Höhe"
    Dim txWidth As String = "Breite"
    Dim txAttrib As String = "Bezeichnung"
    Dim txValue As String = "Wert"
    Dim txResetFilter As String = "Alle Filter zurücksetzen"
    Dim txRows As String = "Treffer"
    Dim txBlocks As String = "Anzahl Blöcke"
    Dim txAttribs As String = "Anzahl Attribute"
    Dim txLabel As String = "Beschriften"
    Dim txInsertpoint As String = "Startpunkt"

    Private Sub frmObjExBlockList_Load(ByVal sender As Object, _
                                           ByVal e As System.EventArgs) Handles Me.Load
        Dim effNames As New ArrayList
        Dim dt As DataTable
        Filter1 = New ArrayList
        Filter2 = New ArrayList
        tt1 = New ToolTip
        tt2 = New ToolTip
        tt1.SetToolTip(ButtonReset1, txResetFilter)
        tt2.SetToolTip(ButtonReset2, txResetFilter)
        hp.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
        hp.SetHelpKeyword(Me, "List")

        ' The first column is the Boolean tick column that CheckUncheck and ToolStripButton1_Click
        ' read as cell 0. The count column is Int32, so filters on it compare numbers; all other
        ' columns are strings and are filtered with like.
        dt = New DataTable
        Dim col1, col2, col3, col4 As DataColumn
        Dim col5, col6, col7, col8 As DataColumn
        Dim col9, col10, col11, col12, col13 As DataColumn
        col1 = dt.Columns.Add(txLabel)
        col2 = dt.Columns.Add(txBlkName)
        col3 = dt.Columns.Add(txEffectiveName)
        col4 = dt.Columns.Add(txCount)
        col5 = dt.Columns.Add(txType)
        col6 = dt.Columns.Add(txLayer)
        col7 = dt.Columns.Add(txPosNo)
        col8 = dt.Columns.Add(txDescription)
        col9 = dt.Columns.Add(txDescriptionLong)
        col10 = dt.Columns.Add(txLength)
        col11 = dt.Columns.Add(txWidth)
        col12 = dt.Columns.Add(txHeight)
        col13 = dt.Columns.Add(txRef)
        col2.DataType = GetType(System.String)
        col3.DataType = GetType(System.String)
        col4.DataType = GetType(System.Int32)
        col5.DataType = GetType(System.String)
        col6.DataType = GetType(System.String)
        col7.DataType = GetType(System.String)
        col8.DataType = GetType(System.String)
        col9.DataType = GetType(System.String)
        col10.DataType = GetType(System.String)
        col11.DataType = GetType(System.String)
        col12.DataType = GetType(System.String)
        col13.DataType = GetType(System.String)
        col1.DataType = GetType(System.Boolean)
        Dv1 = New DataView(dt)

        ' Handles that resolve to Nothing, or to anything other than a block reference, are
        ' skipped.
        If BlkObjects.Count > 0 Then
            For i = 0 To BlkObjects.Count - 1
                Dim h As String = BlkObjects(i)
                Dim insObj As ZWCAD.ZcadEntity = myDoc.HandleToObject(h)

                If Not insObj Is Nothing Then
                    If insObj.ObjectName = "AcDbBlockReference" Then
                        Dim ins As ZWCAD.ZcadBlockReference = insObj
                        ' Both effectiveName and blkName come from ins.Name, so the grouping key
                        ' and the hidden Blockname column always hold the same text.
                        Dim effectiveName As String = ins.Name
                        Dim layer As String = ins.Layer
                        Dim xmlBez As String = ""
                        Dim xmlBezL As String = ""
                        Dim xmlLen As String = ""
                        Dim xmlWid As String = ""
                        Dim xmlHght As String = ""
                        Dim type As String = ""
                        type = txBlock
                        Dim blkName As String = ins.Name
                        Dim pNo As String = ""
                        ' The xml fields are copied only when ReadPosXml returns True; otherwise
                        ' the row keeps empty strings for position number, descriptions and sizes.
                        If clsObjName.ReadPosXml(h, True) Then
                            pNo = clsObjName.xmlPositionsNummer
                            xmlBez = clsObjName.xmlBezeichnung
                            xmlBezL = clsObjName.xmlBezLang
                            xmlLen = clsObjName.xmlLänge
                            xmlWid = clsObjName.xmlBreite
                            xmlHght = clsObjName.xmlHöhe
                        End If
                        ' The first reference with a given name creates its row with count 1, and
                        ' later references update that row, so Dv1 has one row per block name.
                        ' Example: three references of one block, on layers A, B and A, give one
                        ' row with Stk 3 and layer 'A;B'.
                        If Not effNames.Contains(effectiveName) Then
                            effNames.Add(effectiveName)
                            Dim row As DataRow = dt.NewRow
                            With row
                                .Item(txBlkName) = blkName
                                .Item(txEffectiveName) = effectiveName
                                .Item(txCount) = 1
                                .Item(txType) = type
                                .Item(txLayer) = layer
                                .Item(txPosNo) = pNo
                                .Item(txDescription) = xmlBez
                                .Item(txDescriptionLong) = xmlBezL
                                .Item(txLength) = xmlLen
                                .Item(txWidth) = xmlWid
                                .Item(txHeight) = xmlHght
                                .Item(txRef) = h
                            End With
                            dt.Rows.Add(row)
                        Else
                            Dim rows() As DataRow
                            Dim aVal As String
                            ' Single quotes in the name are doubled so the Select expression stays
                            ' a valid string literal, and the brackets allow column names that
                            ' contain spaces.
                            rows = dt.Select("[" & txEffectiveName & "]='" & Replace(effectiveName, "'", "''") & "'")
                            If rows.Count > 0 Then
                                Dim row As DataRow = rows(0)
                                aVal = row(txCount)
                                ' The count is read back as text and rebuilt from it; a value that
                                ' is not numeric restarts the count at 1.
                                If IsNumeric(aVal) Then
                                    Dim iVal As Int32
                                    iVal = Convert.ToInt32(aVal)
                                    row(txCount) = iVal + 1
                                Else
                                    row(txCount) = 1
                                End If
                                Dim tVal As String = row(txLayer)
                                ' Layers and position numbers are appended with ';' only when the
                                ' joined text does not already contain them as a substring. An
                                ' empty pNo is always contained, so blocks without position data
                                ' add nothing here.
                                If tVal.Contains(layer) = False Then
                                    row(txLayer) = tVal & ";" & layer
                                End If

                                Dim pVal As String = row(txPosNo)
                                If pVal.Contains(pNo) = False Then
                                    row(txPosNo) = pVal & ";" & pNo
                                End If

                                Dim rVal As String = row(txRef)
                                ' Wrapping both sides in ';' matches whole handles only, so handle
                                ' 1A is still appended when 21A is already listed. A handle that
                                ' appears twice in BlkObjects is still counted twice by the step
                                ' above.
                                If (";" & rVal & ";").Contains(";" & h & ";") = False Then
                                    row(txRef) = rVal & ";" & h
                                End If

                            End If
                        End If

                    End If
                End If

            Next
        End If

        ' Columns are made read-only only after filling, because the loop above writes and updates
        ' them. col1, the tick column, stays editable.
        col2.ReadOnly = True
        col3.ReadOnly = True
        col4.ReadOnly = True
        col5.ReadOnly = True
        col6.ReadOnly = True
        col7.ReadOnly = True
        col8.ReadOnly = True
        col9.ReadOnly = True
        col10.ReadOnly = True
        col11.ReadOnly = True
        col12.ReadOnly = True
        col13.ReadOnly = True
        DataGridView1.DataSource = Dv1
        ' Column 1 is the Blockname column; it is hidden because it repeats the grouping name, and
        ' AddCombo skips hidden columns.
        DataGridView1.Columns(1).Visible = False
        ' Combos are built after binding, because AddCombo reads the bound grid's columns and
        ' rows.
        AddCombo(DataGridView1, PanelTop1)
        LabelTab1()
    End Sub
    ''' <summary>
    ''' Label1 shows the number of grid rows after filtering, and Label2 shows the sum of their
    ''' counts, which is the number of block references shown.
    ''' </summary>
    Private Sub LabelTab1()
        Dim r As Integer
        Dim c As Integer

        r = DataGridView1.Rows.Count
        c = BlocksCount(DataGridView1)

        Label1.Text = txRows & ": " & r.ToString
        Label2.Text = txBlocks & ": " & c.ToString

    End Sub
    Private Sub LabelTab2()
        Dim r As Integer
        Dim c As Integer

        r = DataGridView2.Rows.Count
        c = BlocksCount(DataGridView2)

        Label1.Text = txRows & ": " & r.ToString
        Label2.Text = txAttribs & ": " & c.ToString

    End Sub
    ''' <summary>
    ''' Sums the Stk cell of every grid row, skipping values that are not numeric; for two rows with
    ''' Stk 3 and 2 it returns 5. Because the grid shows the filtered view, the sum follows the
    ''' current filter.
    ''' </summary>
    Private Function BlocksCount(ByVal Dg As DataGridView) As Int32
        Dim iCount As Int32 = 0
        Dim pVal As String
        If Dg.Rows.Count > 0 Then
            For i = 0 To Dg.Rows.Count - 1
                pVal = Dg.Rows(i).Cells(txCount).Value
                If IsNumeric(pVal) Then
                    Dim pV As Int32
                    pV = Convert.ToInt32(pVal)
                    iCount = iCount + pV
                End If
            Next
        End If
        Return iCount
    End Function
    ''' <summary>
    ''' Rebuilds the attribute table from BlkObjects each time the tab is entered, so its rows,
    ''' combos and filter start fresh. This table has no hidden column, so every column gets a
    ''' combo.
    ''' </summary>
    Private Sub TabPage2_Enter(ByVal sender As Object, _
                               ByVal e As System.EventArgs) Handles TabPage2.Enter
        Dim dt As DataTable
        dt = New DataTable
        Dim col1, col2, col3, col4, col5 As DataColumn
        Dim col0 As DataColumn
        col0 = dt.Columns.Add(txLabel)
        col1 = dt.Columns.Add(txBlkName)
        col2 = dt.Columns.Add(txAttrib)
        col3 = dt.Columns.Add(txValue)
        col4 = dt.Columns.Add(txCount)
        col1.DataType = GetType(System.String)
        col2.DataType = GetType(System.String)
        col3.DataType = GetType(System.String)
        col4.DataType = GetType(System.Int32)
        col0.DataType = GetType(System.Boolean)
        Dv2 = New DataView(dt)

        If BlkObjects.Count > 0 Then
            For i = 0 To BlkObjects.Count - 1
                Dim h As String = BlkObjects(i)
                Dim insObj As ZWCAD.ZcadEntity = myDoc.HandleToObject(h)

                If Not insObj Is Nothing Then
                    If insObj.ObjectName = "AcDbBlockReference" Then
                        Dim ins As ZWCAD.ZcadBlockReference = insObj
                        Dim effectiveName As String = ins.Name
                        Dim blkName As String = ins.Name

                        If ins.HasAttributes Then
                            Dim att As Object, tag, value As String
                            ' GetAttributes is used late-bound as Object, and each element is read
                            ' through its Tagstring and Textstring properties.
                            att = ins.GetAttributes
                            For j As Integer = 0 To att.Length - 1
                                tag = att(j).Tagstring
                                value = att(j).Textstring
                                Dim rows() As DataRow
                                ' Rows are keyed by block name, tag and value together, with
                                ' quotes doubled in each. A matching row has its count raised;
                                ' otherwise a new row starts at 1. Example: two references of one
                                ' block that both carry tag POS with value 5 give one row with
                                ' count 2.
                                rows = dt.Select("[" & txBlkName & "]='" & Replace(blkName, "'", "''") & "' and [" & txAttrib & "]='" & Replace(tag, "'", "''") & "' and [" & txValue & "]='" & Replace(value, "'", "''") & "'")
                                If rows.Count > 0 Then
                                    Dim iVal As Int32
                                    iVal = rows(0)(txCount)
                                    rows(0)(txCount) = iVal + 1
                                Else
                                    Dim row As DataRow = dt.NewRow
                                    row(txBlkName) = blkName
                                    row(txAttrib) = tag
                                    row(txValue) = value
                                    row(txCount) = 1
                                    dt.Rows.Add(row)
                                End If
                            Next
                        End If
                    End If
                End If

            Next
        End If

        col1.ReadOnly = True
        col2.ReadOnly = True
        col3.ReadOnly = True
        col4.ReadOnly = True

        ' Old combos are disposed from the last index down, because disposing removes a control
        ' from the collection and shifts the indices after it.
        For k As Integer = PanelTop2.Controls.Count - 1 To 0 Step -1
            If TypeOf PanelTop2.Controls(k) Is ComboBox Then PanelTop2.Controls(k).Dispose()
        Next
        ' The previous clauses belong to the discarded view, so they are dropped before the new
        ' view is bound.
        Filter2.Clear()
        DataGridView2.DataSource = Dv2
        AddCombo(DataGridView2, PanelTop2)
        LabelTab2()
    End Sub
    ''' <summary>
    ''' Label1 and Label2 are shared by both tabs, so leaving the attribute tab restores the block
    ''' figures.
    ''' </summary>
    Private Sub TabPage2_Leave(ByVal sender As Object, _
                               ByVal e As System.EventArgs) Handles TabPage2.Leave
        LabelTab1()
    End Sub

    ''' <summary>
    ''' Puts one combo above each shown column, starting at the row header width. Example: header 30
    ''' and widths 100 and 80 give combos at 30 and 130. Hidden columns get none.
    ''' </summary>
    Private Sub AddCombo(ByVal Dg As DataGridView, _
                         ByVal C As Control)
        Dim ColOffset As Int32 = Dg.RowHeadersWidth

        For i = 0 To Dg.Columns.Count - 1
            Dim Col As DataGridViewColumn
            Col = Dg.Columns(i)
            ' A combo is created for every column, but only visible columns get theirs added to
            ' the panel and filled.
            Dim cb As New ComboBox
            If Col.Visible Then
                C.Controls.Add(cb)
                ' The header text is the DataTable column name, so ComboBox_ChangeFilter uses this
                ' Tag to find the column type and to name the column in the filter.
                cb.Tag = Col.HeaderText
                cb.Left = ColOffset
                cb.Top = 1
                cb.Width = Col.Width
                cb.DropDownWidth = Col.Width * 1.5
                cb.Height = 22
                ColOffset += Col.Width
                ' Passes the grid column index i, not the number of combos placed so far, so the
                ' values come from the matching column.
                FillComboFilter(cb, Dg, i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Realigns the panel's combos after a width change by pairing them, in collection order, with
    ''' the visible columns and skipping hidden ones. Example: row header 30, column 0 width 20,
    ''' column 1 hidden and column 2 width 100 give combos at 30 and 50 with widths 20 and 100. It
    ''' depends on the panel holding exactly the combos AddCombo placed, in column order.
    ''' </summary>
    Private Sub ResizeCombo(ByVal Dg As DataGridView, _
                            ByVal C As Control)
        Dim i As Int32 = 0
        Dim ColOffset As Int32 = Dg.RowHeadersWidth

        For Each ct As Control In C.Controls
            If TypeOf ct Is ComboBox Then
                Dim cb As ComboBox = ct
                Do While Not Dg.Columns(i).Visible
                    i = i + 1
                Loop
                cb.Left = ColOffset
                cb.Width = Dg.Columns(i).Width
                ColOffset += cb.Width
                i = i + 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Fills the combo with the distinct texts of one grid column, plus a leading empty entry that
    ''' ResetFilter selects to clear the filter.
    ''' </summary>
    Private Sub FillComboFilter(ByVal Cb As ComboBox, _
                                ByVal Dg As DataGridView, _
                                ByVal ColNo As Int32)
        Dim SelList As New ArrayList
        For i = 0 To Dg.Rows.Count - 1
            Dim s As String = Dg.Rows(i).Cells(ColNo).Value.ToString
            ' For the tick column the list holds only 'Null' and 'Not Null', and the combo accepts
            ' no free text, because ComboBox_ChangeFilter turns its text into an 'is Null' or 'is
            ' Not Null' clause.
            If Dg.Columns(ColNo).CellType = GetType(DataGridViewCheckBoxCell) Then
                s = "Null"
                If Not SelList.Contains(s) Then
                    SelList.Add(s)
                End If
                s = "Not Null"
                Cb.DropDownStyle = ComboBoxStyle.DropDownList
            End If
            If Not SelList.Contains(s) Then
                SelList.Add(s)
            End If
        Next
        ' The empty entry sorts before any other text once Sorted is set, so it ends up at index
        ' 0.
        Cb.Items.Add("")
        For i = 0 To SelList.Count - 1
            Cb.Items.Add(SelList(i))
        Next
        Cb.Sorted = True
        ' Picking an item applies the filter at once through SelectedIndexChanged, while typed
        ' text takes effect only on Enter through KeyPress. Both Enter and DropDown clear the red
        ' error colour.
        AddHandler Cb.SelectedIndexChanged, AddressOf Me.ComboBox_SelectedIndexChanged
        AddHandler Cb.KeyPress, AddressOf Me.ComboBox_KeyPressed
        AddHandler Cb.Enter, AddressOf Me.ComboEnter
        AddHandler Cb.DropDown, AddressOf Me.ComboEnter
    End Sub

    Private Sub DataGridView1_ColumnResize(ByVal sender As Object, _
                                            ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DataGridView1.ColumnWidthChanged
        ResizeCombo(DataGridView1, PanelTop1)
    End Sub

    Private Sub DataGridView2_ColumnResize(ByVal sender As Object, _
                                            ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DataGridView2.ColumnWidthChanged
        ResizeCombo(DataGridView2, PanelTop2)
    End Sub

    ''' <summary>
    ''' Enter (13) applies the typed text as a filter; Escape (27) and every other key leave the
    ''' filter unchanged.
    ''' </summary>
    Private Sub ComboBox_KeyPressed(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim cb As ComboBox = sender
        Select Case e.KeyChar
            Case ChrW(27)
                Exit Sub
            Case ChrW(13)
                ComboBox_ChangeFilter(cb)
        End Select
    End Sub

    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As Object, _
                                              ByVal e As System.EventArgs)
        Dim cb As ComboBox = sender
        ComboBox_ChangeFilter(cb)
    End Sub
    ''' <summary>
    ''' Restores the normal background, which ComboBox_ChangeFilter sets to red when it rejects a
    ''' number.
    ''' </summary>
    Private Sub ComboEnter(ByVal sender As Object, _
                           ByVal e As System.EventArgs)
        Dim cb As ComboBox = sender
        cb.BackColor = System.Drawing.Color.FromKnownColor(KnownColor.Window)
    End Sub
    ''' <summary>
    ''' Accepts a numeric filter once the comparison signs are stripped: '&gt;=5' becomes '5' and
    ''' passes, while '&lt;abc' fails. An empty text also passes, so the clause can be cleared.
    ''' </summary>
    Private Function ValidateNumber(ByVal Val As String)
        Dim val0 As String = Replace(Val, "<", "")
        val0 = Replace(val0, ">", "")
        val0 = Replace(val0, "=", "")
        If IsNumeric(val0) Or val0 = "" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds this combo's clause, replaces any earlier clause for the same column, and sets the
    ''' joined clauses as the RowFilter of the view on the current tab.
    ''' </summary>
    Private Sub ComboBox_ChangeFilter(ByVal Cb As ComboBox)
        Dim Tag As String = Cb.Tag
        Dim Dv As DataView = Nothing
        Dim NewFil As String = ""
        Dim Filter As ArrayList

        If TabControl1.SelectedIndex = 0 Then
            Dv = Dv1
            Filter = Filter1
        Else
            Dv = Dv2
            Filter = Filter2
        End If
        Dim curFilter As String = ""
        ' Boolean columns give '[Col] is Null' or '[Col] is Not Null'. String columns use like,
        ' with '%' turned into the '*' wildcard and quotes doubled, so 'AB%' on PosNr gives
        ' "[PosNr] like 'AB*'". Other columns, here the Int32 count, take the text as a
        ' comparison, so '>2' gives '[Stk]>2'; without a sign '=' is added, so '3' gives
        ' '[Stk]=3'.
        If Dv.Table.Columns(Tag).DataType Is GetType(System.Boolean) Then
            curFilter = "[" & Tag & "] is " & Cb.Text
        ElseIf Dv.Table.Columns(Tag).DataType Is GetType(System.String) Then
            curFilter = "[" & Tag & "] like '" & Replace(Replace(Cb.Text, "%", "*"), "'", "''") & "'"
        ElseIf Cb.Text.Contains(">") Or Cb.Text.Contains("<") Or Cb.Text.Contains("=") Then
            Dim curCb As String = Cb.Text
            curFilter = "[" & Tag & "]" & curCb
            'Check if numeric value
            If ValidateNumber(curCb) = False Then
                ' A rejected number marks the combo red and returns before the filter list
                ' changes, so the previous filter stays in force.
                Cb.BackColor = Color.Red
                Exit Sub
            End If
        Else
            Dim curCb As String = Cb.Text
            curFilter = "[" & Tag & "]=" & curCb
            If ValidateNumber(curCb) = False Then
                Cb.BackColor = Color.Red
                Exit Sub
            End If
        End If
' Removes each clause that contains this column's bracketed name. After each removal the loop
' restarts from the top, because RemoveAt shifts the remaining indices.
j1:
        For i = 0 To Filter.Count - 1
            Dim Aval As String
            Aval = Filter(i)
            Dim nf As String = "[" & Tag & "]"
            If InStr(Aval, nf) > 0 Then
                Filter.RemoveAt(i)
                GoTo j1
            End If
        Next
        ' An empty text only removes the column's clause. For a numeric column it builds '[Stk]=',
        ' which passes ValidateNumber but is never added.
        If Cb.Text <> "" Then
            Filter.Add(curFilter)
        End If
        If Filter.Count > 0 Then
            For i = 0 To Filter.Count - 1
                If i > 0 Then
                    NewFil = NewFil & " and "
                End If
                NewFil = NewFil & Filter(i)
            Next
            ' Clauses are joined with ' and ', so a row must meet every column filter; with no
            ' clauses left the filter is removed and all rows show.
            Dv.RowFilter = NewFil
        Else
            Dv.RowFilter = Nothing
        End If
        ' The labels are refreshed so the row count and sum follow the new filter.
        If TabControl1.SelectedIndex = 0 Then
            LabelTab1()
        Else
            LabelTab2()
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub ButtonReset1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReset1.Click
        ResetFilter(PanelTop1)
    End Sub

    Private Sub ButtonReset2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReset2.Click
        ResetFilter(PanelTop2)
    End Sub
    ''' <summary>
    ''' Selecting the empty first entry raises SelectedIndexChanged, which runs
    ''' ComboBox_ChangeFilter with empty text and so drops that column's clause.
    ''' </summary>
    Private Sub ResetFilter(ByVal C As Control)
        Dim cb As ComboBox
        For Each ct As Control In C.Controls
            If TypeOf ct Is ComboBox Then
                cb = ct
                cb.SelectedIndex = 0
            End If
        Next
    End Sub

    Private Sub ToolStripButtonSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSelectAll.Click
        CheckUncheck(True)
    End Sub

    Private Sub ToolStripButtonSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSelectNone.Click
        CheckUncheck(False)
    End Sub
    ''' <summary>
    ''' Ticks or unticks cell 0 of each row the grid shows, so rows hidden by the current filter
    ''' keep their state.
    ''' </summary>
    Private Sub CheckUncheck(ByVal Check As Boolean)
        Dim DV As DataView = Nothing
        Dim dg As DataGridView = Nothing
        If TabControl1.SelectedIndex = 0 Then
            DV = Dv1
            dg = DataGridView1
        Else
            DV = Dv2
            dg = DataGridView2
        End If
        For Each Row As DataGridViewRow In dg.Rows
            Row.Cells(0).Value = Check
        Next
    End Sub

    ''' <summary>
    ''' Draws a three-column table of the ticked rows at a point the user picks. Tab 0 takes each
    ''' row's unique block name, count and position number; tab 1 takes block name, attribute value
    ''' and count.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Dim strHeader As String
        Dim strBlkName, strName, strCount, _
            strOldName, strOldCount, strOldPos As String
        Dim blkRec As ZWCAD.ZcadBlock
        Dim objTable As ZWCAD.ZcadTable
        Dim iCount As Int64 = 0, iRow As Int64 = 0
        Dim itemList(0) As Int32, arrayItem(0) As Object
        Dim aVal As Object
        Dim cDv As DataView = Nothing
        Dim cDg As DataGridView = Nothing
        Dim myList As New ArrayList
        strHeader = ""
        strBlkName = ""
        strName = ""
        strCount = ""
        strOldName = ""
        strOldCount = ""
        strOldPos = ""

        ' The str variables hold, per tab, the title, the three header texts and the three source
        ' column names. The names matched below are DataTable column names, which the bound grid
        ' columns carry as their Name.
        If TabControl1.SelectedIndex = 0 Then
            cDv = Dv1
            cDg = DataGridView1
            strHeader = txBlock
            strBlkName = txBlkName
            strName = txCount
            strCount = txPosNo
            strOldName = txEffectiveName
            strOldCount = txCount
            strOldPos = txPosNo
        Else
            cDv = Dv2
            cDg = DataGridView2
            strHeader = txAttrib
            strBlkName = txBlkName
            strName = txValue
            strCount = txCount
            strOldName = txBlkName
            strOldCount = txValue
            strOldPos = txCount
        End If

        If cDg.SelectedRows.Count > 0 Then
            cDg.ClearSelection()
            cDg.CurrentCell = Nothing
        End If

        For Each Row As DataGridViewRow In cDg.Rows
            Dim aVal0 As Object
            ' A tick cell that was never set holds DBNull and is skipped; only rows ticked True
            ' are taken.
            If IsDBNull(Row.Cells(0).Value) = False Then
                If Row.Cells(0).Value = True Then
                    ' ReDim gives each ticked row a new three-element array. Reusing a single
                    ' array would leave every list entry pointing at the last row's values.
                    ReDim arrayItem(2)
                    For i = 0 To cDg.Columns.Count - 1 'Index 1-3
                        If cDg.Columns(i).Name = strOldName Then
                            aVal0 = Row.Cells(i).Value
                            arrayItem(0) = aVal0
                        ElseIf cDg.Columns(i).Name = strOldCount Then
                            aVal0 = Row.Cells(i).Value
                            arrayItem(1) = aVal0
                        ElseIf cDg.Columns(i).Name = strOldPos Then
                            aVal0 = Row.Cells(i).Value
                            arrayItem(2) = aVal0
                        End If
                    Next
                    myList.Add(arrayItem)
                End If
            End If
        Next

        ' The table is added to whichever space is currently active.
        If myDoc.ActiveSpace = ZWCAD.ZcActiveSpace.zcModelSpace Then
            blkRec = myDoc.ModelSpace
        Else
            blkRec = myDoc.PaperSpace
        End If

        ' The form is hidden while the drawing asks for the insertion point. Any exception from
        ' GetPoint shows the form again and ends without drawing a table.
        Me.Hide()
        AcadActivate()
        Try
            aVal = myDoc.Utility.GetPoint(, vbCrLf & txInsertpoint & ": ")
        Catch ex As Exception
            Me.Show()
            Exit Sub
        End Try
        Me.Show()
        ' The table has the ticked count plus a title row and a header row, in 3 columns; the last
        ' two arguments are row height 10 and column width 30. Example: four ticked rows give a
        ' 6-row table with data in rows 2 to 5.
        objTable = blkRec.AddTable(aVal, myList.Count + 2, 3, 10, 30)
        ' The table is moved to layer 035_TEXT only when CheckLayer returns True for it; otherwise
        ' its layer is left as AddTable set it.
        If CheckLayer("035_TEXT", myDoc, False) Then objTable.Layer = "035_TEXT"
        With objTable
            'Setup Titel
            .SetCellTextHeight(iCount, iRow, 4)
            .SetCellAlignment(iCount, iRow, ZWCAD.ZcCellAlignment.zcMiddleCenter)
            .SetCellType(iCount, iRow, ZWCAD.ZcCellType.zcTextCell)
            .SetText(0, 0, strHeader)
            .SetCellType(iCount, iRow, ZWCAD.ZcCellType.zcTextCell)


            'Setup Kopfzeile
            .SetText(1, iRow, strBlkName)
            ' Row 1 holds the three header texts in columns 0 to 2, each with text height 3.5.
            .SetCellTextHeight(1, iRow, 3.5)
            .SetText(1, iRow + 1, strName)
            .SetCellTextHeight(1, iRow + 1, 3.5)
            .SetText(1, iRow + 2, strCount)
            .SetCellTextHeight(1, iRow + 2, 3.5)

            'End Table Setup
            For iCount = 0 To myList.Count - 1
                ' iCount now indexes the ticked rows: entry n goes to table row n+2, with its
                ' three values in columns 0 to 2.
                aVal = myList(iCount)
                strName = aVal(0)
                .SetCellAlignment(iCount + 2, iRow, ZWCAD.ZcCellAlignment.zcMiddleLeft)
                .SetCellAlignment(iCount + 2, iRow + 1, ZWCAD.ZcCellAlignment.zcMiddleCenter)
                .SetCellAlignment(iCount + 2, iRow + 2, ZWCAD.ZcCellAlignment.zcMiddleCenter)
                .SetText(iCount + 2, iRow, strName)
                .SetCellTextHeight(iCount + 2, iRow, 4)
                .SetText(iCount + 2, iRow + 1, aVal(1))
                .SetCellTextHeight(iCount + 2, iRow + 1, 4)
                .SetText(iCount + 2, iRow + 2, aVal(2))
                .SetCellTextHeight(iCount + 2, iRow + 2, 4)
            Next
            ' Update is called once, after all cells are set, so the drawn table reflects every
            ' change made above.
            .Update()
        End With
    End Sub
End Class
