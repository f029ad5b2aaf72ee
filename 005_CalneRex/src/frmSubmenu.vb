''' <summary>
''' Builds a popup toolbar form for one toolbar group that is read from an XML menu file in AppPath,
''' and places it at the mouse cursor. On Load, AddGrp finds the group by MnuId and counts its
''' numbered rows. It then calls AddButtons once per row, which fills the hosted ctrlMenuGrp with
''' plain or split buttons through AddToolstripButton, AddToolstripSplitButton and GetImage. All
''' builders read the DataSet rsxml that AddGrp fills first. The widest row sets the form width, and
''' the control's LeaveMe and ChangeHeight events close or resize the form.
''' </summary>
Public Class frmSubmenu
    Private MnuFile As String
    ''' <summary>
    ''' Filled once per AddGrp call and read by every button builder, so the builders must not run
    ''' before AddGrp has loaded it.
    ''' </summary>
    Private rsxml As DataSet
    ''' <summary>
    ''' Must be set by the caller before the form loads; it picks the Toolbars row with Type=2 and
    ''' this Id.
    ''' </summary>
    Public MnuId As Integer
    Private MnuGrp As ctrlMenuGrp

    Private Sub frmSubmenu_Load(sender As Object, e As EventArgs) Handles Me.Load
        AddGrp()
    End Sub

    Public Sub AddGrp()
        ' Stage letter shown in the error message, so a failure can be traced to the step that
        ' raised it.
        Dim ErrNb As String = "A"
        rsxml = New DataSet
        Try
            ' GetObject attaches to a running instance and throws if none is running; the Catch
            ' then reports stage A and closes the form.
            Acad = GetObject(, "ZwCAD+.Application")
            MnuFile = AppPath & "\TelvovanMnu2.xml"
            If IO.File.Exists(MnuFile) Then
                rsxml.ReadXml(MnuFile)
                ' Only the first matching row is used, because i stays 0; with no match the form
                ' is left empty.
                Dim DataRw As DataRow() = rsxml.Tables("Toolbars").Select("Type=2 and Id=" & MnuId)
                Dim i As Integer = 0
                If DataRw.Count > 0 Then
                    ErrNb = "B"
                    Dim srName As String = DataRw(i)("Item")
                    ' Shadows the MnuId field for the rest of the block, with the same value,
                    ' since the rows were filtered on that Id.
                    Dim MnuId As Integer = DataRw(i)("Id")
                    MnuGrp = New ctrlMenuGrp
                    MnuGrp.Tag = srName
                    Dim x As Integer = 0
                    ' Minimum width from the caption length: a 10-character name gives Round(57) +
                    ' 32 = 89 pixels.
                    Dim minw As Integer = Math.Round(srName.Length * 5.7) + 32
                    ErrNb = "C"
                    Dim j As Integer = 0
                    Dim xRw As Integer = 1
                    ' Counts rows numbered 1, 2, 3 and so on until the first number with no
                    ' top-level entries (IDF < 1). Rows after a gap in the numbering are never
                    ' built.
                    Do While xRw <> 0
                        DataRw = rsxml.Tables("Allocation").Select("ToolbarId=" & MnuId & " AND RowNo=" & j + 1 & " AND IDF < 1", "Order")
                        If DataRw.Count > 0 Then
                            j += 1
                        Else
                            xRw = 0
                        End If
                    Loop
                    ' Rows are built from the highest number down to 1, so j = 3 builds row 3,
                    ' then 2, then 1.
                    Dim xtb As Integer = j
                    For k As Integer = 0 To j - 1
                        xRw = AddButtons(MnuGrp, MnuId, xtb)
                        ' Keeps the width of the widest row.
                        If xRw > x Then
                            x = xRw
                        End If
                        xtb -= 1
                    Next
                    ErrNb = "D"
                    With MnuGrp
                        .Dock = DockStyle.Fill
                    End With
                    Me.Controls.Add(MnuGrp)
                    ErrNb = "E"
                    ' The form is as wide as the larger of the widest row and minw, plus 5. For
                    ' rows of 115 and 69 with minw 89, the width is 120.
                    If x > minw Then
                        Me.Width = x + 5
                    Else
                        x = minw
                        Me.Width = x + 5
                    End If
                    ' Starts at a fixed height; the ChangeHeight handler changes it later.
                    Me.Height = 71
                    ErrNb = "F"
                    Me.Top = Cursor.Position.Y
                    Me.Left = Cursor.Position.X
                    Dim xpos As Integer = Me.Left + Me.Width
                    ' If the form would extend past the right edge of the CAD window, it is moved
                    ' so that its right edge sits at the cursor.
                    If xpos > Acad.WindowLeft + Acad.Width Then
                        Me.Left = Me.Left - Me.Width
                    End If
                    MnuGrp.myLeft = Me.Left
                    MnuGrp.myTop = Me.Top
                    ' With no rows beyond the first two, Button1 loses its image and its text is
                    ' centred.
                    If MnuGrp.xRows = 0 Then
                        MnuGrp.Button1.Image = Nothing
                        MnuGrp.Button1.TextAlign = ContentAlignment.MiddleCenter
                    End If
                    MnuGrp.Visible = True
                    MnuGrp.Update()
                    MnuGrp.BringToFront()
                    AddHandler MnuGrp.LeaveMe, AddressOf CloseMe
                    AddHandler MnuGrp.ChangeHeight, AddressOf ChangeHeight
                End If
            End If
        Catch ex As System.Exception
            ' Err.Description holds the message of the caught exception; after reporting it, the
            ' form closes.
            MsgBox("LoadGrp " & ErrNb & ": " & Err.Description, MsgBoxStyle.SystemModal)
            CloseMe()
        End Try
    End Sub

    Private Sub ChangeHeight(ByVal H1 As Integer)
        Me.Height = H1
    End Sub
    Private Sub CloseMe()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Returns the pixel width of one row: 23 per plain button and 32 per split button, counting
    ''' only buttons actually added. For example, 3 plain buttons and 1 split button give 101. Rows
    ''' 1 and 2 go into the control's existing strips. Higher rows get a new strip in PanelExtent
    ''' and raise xRows to RowNo - 2 when that is larger. A RowNo below 1 returns 0.
    ''' </summary>
    Private Function AddButtons(ByVal MnuGrp As ctrlMenuGrp, ByVal tbId As Integer, ByVal RowNo As Integer) As Integer
        Try
            Dim DataRw As DataRow() = rsxml.Tables("Allocation").Select("ToolbarId=" & tbId & " AND RowNo=" & RowNo & " AND IDF < 1", "Order")
            If DataRw.Count > 0 Then
                Dim HTS As ToolStrip
                If RowNo = 1 Then
                    HTS = MnuGrp.ToolStrip1
                ElseIf RowNo = 2 Then
                    HTS = MnuGrp.ToolStrip2
                ElseIf RowNo > 2 Then
                    HTS = New ToolStrip
                    HTS.Width = 140
                    HTS.Height = 25
                    HTS.Dock = DockStyle.Top
                    HTS.GripStyle = ToolStripGripStyle.Hidden
                    MnuGrp.PanelExtent.Controls.Add(HTS)
                    Dim xRw As Integer = RowNo - 2
                    If xRw > MnuGrp.xRows Then
                        MnuGrp.xRows = xRw
                    End If
                Else
                    Return 0
                End If
                Dim x As Integer = 0
                For i As Integer = 0 To DataRw.Count - 1
                    ' Type 1 makes a plain button; any other type makes a split button, passing
                    ' the allocation Id as the key for its drop-down children.
                    If DataRw(i)("Type") = 1 Then
                        If AddToolstripButton(MnuGrp, HTS, DataRw(i)("CmdId")) Then
                            x += 23
                        End If
                    Else
                        If AddToolstripSplitButton(MnuGrp, HTS, DataRw(i)("CmdId"), DataRw(i)("Id")) Then
                            x += 32
                        End If
                    End If
                Next
                Return x
            Else
                Return 0
            End If
        Catch ex As System.Exception
            ' Any exception, including one raised inside AddToolstripSplitButton, stops the rest
            ' of this row and adds no width.
            MsgBox("AddButtons: " & Err.Description & " - " & MnuGrp.Tag & " - " & tbId.ToString & " - " & RowNo.ToString, MsgBoxStyle.SystemModal)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Returns False when the Buttons row is missing, when Visible is null or false, or when
    ''' building fails. The command goes in Tag, Click is routed to the control's
    ''' ToolStripButtonClick, and hovering calls ActivateMe.
    ''' </summary>
    Public Function AddToolstripButton(ByVal MnuGrp As ctrlMenuGrp, ByVal B As ToolStrip, ByVal Id As Integer) As Boolean
        Dim DataRw As DataRow() = rsxml.Tables("Buttons").Select("Id=" & Id)
        If DataRw.Count > 0 Then
            Try
                Dim Visi As Boolean = False
                If Not IsDBNull(DataRw(0)("Visible")) Then
                    Visi = DataRw(0)("Visible")
                End If
                If Visi Then
                    Dim NewB As New ToolStripButton
                    NewB.Image = GetImage(DataRw(0)("Image"))
                    NewB.Name = "Bt_" & DataRw(0)("Item")
                    NewB.Text = DataRw(0)("Item")
                    ' Chr(13) puts the item name and the tooltip text on separate lines.
                    NewB.ToolTipText = DataRw(0)("Item") & Chr(13) & DataRw(0)("ToolTipText")
                    NewB.Tag = DataRw(0)("Command")
                    NewB.Size = New System.Drawing.Size(22, 22)
                    NewB.DisplayStyle = ToolStripItemDisplayStyle.Image
                    NewB.Visible = True
                    NewB.ImageAlign = ContentAlignment.MiddleCenter
                    NewB.Enabled = True
                    NewB.ImageTransparentColor = Color.Magenta
                    AddHandler NewB.MouseEnter, AddressOf ActivateMe
                    AddHandler NewB.Click, AddressOf MnuGrp.ToolStripButtonClick
                    B.Items.Add(NewB)
                    Return True
                Else
                    Return False
                End If
            Catch ex As System.Exception
                MsgBox("AddButton: " & Err.Description & " - " & Id.ToString, MsgBoxStyle.SystemModal)
                Return False
            End Try
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Children are the Allocation rows whose IDF equals this entry's allocation Id. Hidden or
    ''' missing children are skipped, and True is returned even when there are no children. There is
    ''' no Try here, so errors go to AddButtons.
    ''' </summary>
    Public Function AddToolstripSplitButton(ByVal MnuGrp As ctrlMenuGrp, ByVal B As ToolStrip, ByVal Id As Integer, ByVal AId As Integer) As Boolean
        Dim DataRw As DataRow() = rsxml.Tables("Buttons").Select("Id=" & Id)
        If DataRw.Count > 0 Then
            ' A null Visible value counts as hidden, the same as in AddToolstripButton.
            If Not IsDBNull(DataRw(0)("Visible")) AndAlso DataRw(0)("Visible") = True Then
                Dim NewB As New ToolStripSplitButton
                NewB.Image = GetImage(DataRw(0)("Image"))
                NewB.Name = "Bt_" & DataRw(0)("Item")
                NewB.Text = DataRw(0)("Item")
                NewB.ToolTipText = DataRw(0)("Item") & Chr(13) & DataRw(0)("ToolTipText")
                NewB.Tag = DataRw(0)("Command")
                NewB.Size = New System.Drawing.Size(32, 22)
                NewB.DisplayStyle = ToolStripItemDisplayStyle.Image
                NewB.Visible = True
                NewB.ImageAlign = ContentAlignment.MiddleCenter
                NewB.Enabled = True
                NewB.ImageTransparentColor = Color.Magenta
                AddHandler NewB.MouseEnter, AddressOf ActivateMe
                ' ButtonClick fires only for the main part of the button, so opening the drop-down
                ' arrow does not run the command.
                AddHandler NewB.ButtonClick, AddressOf MnuGrp.ToolStripButtonClick
                B.Items.Add(NewB)
                Dim AllocRw As DataRow() = rsxml.Tables("Allocation").Select("IDF=" & AId)
                If AllocRw.Count > 0 Then
                    For i As Integer = 0 To AllocRw.Count - 1
                        DataRw = rsxml.Tables("Buttons").Select("Id=" & AllocRw(i)("CmdId"))
                        If DataRw.Count > 0 Then
                            If Not IsDBNull(DataRw(0)("Visible")) AndAlso DataRw(0)("Visible") = True Then
                                Dim itm As New ToolStripMenuItem
                                itm.Image = GetImage(DataRw(0)("Image"))
                                itm.Name = "Bt_" & DataRw(0)("Item")
                                itm.Text = DataRw(0)("Item")
                                itm.ToolTipText = DataRw(0)("ToolTipText").ToString
                                itm.Tag = DataRw(0)("Command")
                                itm.ImageTransparentColor = Color.Magenta
                                AddHandler itm.MouseEnter, AddressOf ActivateMe
                                AddHandler itm.Click, AddressOf MnuGrp.ToolStripButtonClick
                                NewB.DropDownItems.Add(itm)
                            End If
                        End If
                    Next
                End If
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Null data, bytes that do not decode, and conversion errors all fall back to the blank
    ''' magenta resource, so every item gets an image.
    ''' </summary>
    Private Function GetImage(ByVal xBytes As Object) As System.Drawing.Image
        Try
            If Not IsDBNull(xBytes) Then
                Dim B As Byte() = xBytes
                Dim img As System.Drawing.Image = ByteArray2Image(B)
                If Not img Is Nothing Then
                    Return img
                End If
            End If
            Return My.Resources.ico_Blanco16Magenta
        Catch ex As System.Exception
            MsgBox("GetImage: " & Err.Description, MsgBoxStyle.SystemModal)
            Return My.Resources.ico_Blanco16Magenta
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing when the bytes are not a readable image. Otherwise it makes four grey
    ''' background shades transparent and returns the result as a Bitmap.
    ''' </summary>
    Public Function ByteArray2Image(ByVal ByAr As Byte()) As System.Drawing.Image
        Dim mstream As New System.IO.MemoryStream(ByAr)
        Dim img As System.Drawing.Image
        Try
            img = System.Drawing.Image.FromStream(mstream)
        Catch ex As System.Exception
            Return Nothing
        End Try
        ' RGB builds an OLE colour value, which FromOle turns into a Color for MakeTransparent.
        Dim cColor As Color = ColorTranslator.FromOle(RGB(192, 192, 192))
        Dim cColor1 As Color = ColorTranslator.FromOle(RGB(235, 236, 237))
        Dim cColor2 As Color = ColorTranslator.FromOle(RGB(212, 208, 200))
        Dim cColor3 As Color = ColorTranslator.FromOle(RGB(208, 208, 200))
        With DirectCast(img, Bitmap)
            .MakeTransparent(cColor)
            .MakeTransparent(cColor1)
            .MakeTransparent(cColor2)
            .MakeTransparent(cColor3)
        End With
        Return DirectCast(img, Bitmap)
    End Function
    ''' <summary>
    ''' Any hover over a button or drop-down item brings the popup to the front, gives it focus and
    ''' resets the control's timer through Timer2Reset.
    ''' </summary>
    Public Sub ActivateMe()
        Me.Activate()
        Me.Focus()
        MnuGrp.Timer2Reset()
    End Sub


End Class
