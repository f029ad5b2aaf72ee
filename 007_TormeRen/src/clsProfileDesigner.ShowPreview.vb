' Drives the profile designer's tree of categories and drawings. Selecting a drawing node loads
' its record and preview from the drawing library, copies the record's fields into class-level
' Param values, and shows a resized preview with black and white swapped next to a parameter list.
' Three checkboxes mirror or rotate the preview and together encode an orientation index from 1 to
' 8. ProfileStart passes that index and the shared Param values to MbaProfil2, while FastDraw
' takes the same index from a block reference in the CAD document and sends an equivalent Lisp
' command. ProfileStart and the Lisp command only read the Param fields, so something must fill
' them first.
Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

    ' Drawing Fields

    Private Sub tvTreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewProfile.AfterSelect
        ' width and height carry the two ids parsed from a category tag and end up in CategoryId
        ' and SubCategoryId; they are not pixel sizes.
        Dim width, height As Long

        ' Removing every page and re-adding TabPage1 and TabPage2 leaves exactly those two pages,
        ' in that order, whatever pages were shown before.
        For i As Integer = TabControl1.TabPages.Count - 1 To 0 Step -1
            TabControl1.TabPages.Remove(TabControl1.TabPages(i))
        Next

        TabControl1.TabPages.Add(TabPage1)
        TabControl1.TabPages.Add(TabPage2)

        TreeViewProfile.Focus()
        picDWG.Image = Nothing
        Me.Text = txProfiledesigner
        lblTitel.Text = Text

        ' A tag with a pipe is a category node: for the tag "12|3", the text before the pipe gives
        ' width 12 and the text after it gives height 3.
        If InStr(TreeViewProfile.SelectedNode.Tag, "|") > 0 Then
            CNode = TreeViewProfile.SelectedNode.Tag
            ' The selected category tag is stored under the current user's registry key so it
            ' outlasts the session.
            Set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\CNode", CNode)
            width = Mid(TreeViewProfile.SelectedNode.Tag, 1, InStr(TreeViewProfile.SelectedNode.Tag, "|") - 1)
            height = Mid(TreeViewProfile.SelectedNode.Tag, InStr(TreeViewProfile.SelectedNode.Tag, "|") + 1)

            CategoryId = width
            SubCategoryId = height

            Fill_Drawings(width, height, TreeViewProfile.SelectedNode)

        Else
            ' Drawing tags start with "DWG", and Mid from position 4 takes the rest, so the tag
            ' "DWG57" gives the id 57.
            If InStr(TreeViewProfile.SelectedNode.Tag, "DWG") > 0 Then
                Dim Bmp_prev As Bitmap
                Dim arrPreviewImage() As Byte
                Dim lid As Long

                Dim ico As System.Drawing.Image
                lid = Mid(TreeViewProfile.SelectedNode.Tag, 4)
                CDrawing = lid.ToString

                ' In the returned dataset, table 0 row 0 holds the drawing's fields and table 1
                ' row 0, column 3, holds the preview bytes.
                m_dts_DrawingListDWGBMP = g_obj_MD.DrawingLIBManager.getDrawingList_PD(lid)

                If Not IsNothing(m_dts_DrawingListDWGBMP) Then
                    ' With no rows nothing is loaded, so picDWG stays cleared and the Param fields
                    ' keep the values of the previously selected drawing.
                    If m_dts_DrawingListDWGBMP.Tables(0).Rows.Count > 0 Then

                        arrPreviewImage = m_dts_DrawingListDWGBMP.Tables(1).Rows(0)(3)
                        Dim stream As New System.IO.MemoryStream
                        ' DWGBMP decodes the stored preview bytes, and GetPicture then returns the
                        ' result as a bitmap.
                        DWGBMP.GetDrawingPreview(Nothing, arrPreviewImage)
                        Bmp_prev = DWGBMP.GetPicture()

                        Bmp_prev = converttoblack(Bmp_prev)

                        ' Saving to a BMP stream and reading it back gives an Image independent of
                        ' the converted bitmap, which is then scaled to fit 240 pixels.
                        Bmp_prev.Save(stream, System.Drawing.Imaging.ImageFormat.Bmp)

                        Dim ICO2 As System.Drawing.Image

                        ICO2 = System.Drawing.Image.FromStream(stream)

                        ico = resizeImage(ICO2, 240)
                        ' The array is reset to one row of 23 entries (indices 0 to 22) before
                        ' fill_parameters(0) fills it; FillListviewParams reads entries 1 to 21
                        ' and Param2 reads entry 2.
                        ReDim m_str_Parameters(0, 22)

                        fill_parameters(0)

                        m_bmp_Preview = Nothing

                        m_bmp_Preview = ico
                        Profile = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Name")
                        CateName = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("CategoryName")

                        Param2 = m_str_Parameters(0, 2)
                        ' Concatenating "" turns a DBNull field into empty text before
                        ' FixNullDouble sees it; ShowPreview compares Param2T against "1" and "8".
                        Param2T = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param2") & "")

                        DwgName = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("NameOfDrawing")

                        ' Only the exact casings ".dwg" and ".DWG" are removed, so a name such as
                        ' "Part.Dwg" keeps its extension.
                        Param22 = Replace(Replace(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("NameOfDrawing"), ".dwg", ""), ".DWG", "")
                        ' A Param21 that is null, empty or only whitespace falls back to "VKT".
                        If IsDBNull(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param21")) Then
                            Param21 = "VKT"
                        ElseIf Trim(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param21")) = "" Then
                            Param21 = "VKT"
                        Else
                            Param21 = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param21") & ""
                        End If

                        ' These fields default to 0.0, and ShowPreview disables drawing when
                        ' Param4 or Param5 is zero.
                        Param5 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("param5"), 0.0)
                        Param4 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param4"), 0.0)

                        Param11 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param11"), 0.0)
                        Param10 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param10"), 0.0)
                        Param12 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param12"), 0.0)

                        Param1 = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param1") & ""

                        Param14 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param14"), 0.0)
                        Param15 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param15"), 0.0)
                        Param16 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param16"), 0.0)
                        Param17 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param17"), 0.0)
                        Param18 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param18"), 0.0)

                        FillListviewParams()
                        ' ShowPreview is called without a bitmap, so the orientation checkboxes
                        ' stay enabled and their current state is applied to the new preview.
                        ShowPreview()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub TreeViewProfile_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeViewProfile.MouseUp
        Cursor = Cursors.Default
    End Sub

    Private m_hDragIcon As IntPtr = IntPtr.Zero
    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean

    Private Sub TreeViewProfile_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeViewProfile.MouseDown

        Dim myBitmap As Bitmap
        Dim myCursor As Cursor

        Dim gPath As System.Drawing.Graphics
        Dim imgIndex As Integer
        Dim myImage As Image
        Dim mHicon As IntPtr

        If TreeViewProfile.Nodes.Count > 0 Then
            ' Any mouse button re-selects the node under the pointer, and GetNodeAt returns
            ' Nothing over empty space, which the next check handles.
            TreeViewProfile.SelectedNode = TreeViewProfile.GetNodeAt(e.X, e.Y)

            If Not (TreeViewProfile.SelectedNode Is Nothing) Then
                ' Category nodes leave the cursor unchanged; only drawing nodes get a drag cursor.
                If InStr(TreeViewProfile.SelectedNode.Tag, "|") > 0 Then
                Else
                    If InStr(TreeViewProfile.SelectedNode.Tag, "DWG") > 0 Then
                        Try
                            If Preview = True Then
                                Dim nodeSelected As System.Windows.Forms.TreeNode = TreeViewProfile.SelectedNode
                                imgIndex = nodeSelected.ImageIndex
                                myImage = ImageListTreeview.Images(imgIndex)
                                ' The node's tree image is drawn unscaled at the origin of a 34 by
                                ' 34 canvas, and its white pixels then become transparent so the
                                ' cursor has no white box.
                                myBitmap = New Bitmap(34, 34)
                                gPath = Drawing.Graphics.FromImage(myBitmap)
                                gPath.DrawImage(myImage, New System.Drawing.Point(0, 0))

                                myBitmap.MakeTransparent(Drawing.Color.White)
                                mHicon = myBitmap.GetHicon
                                myCursor = New Cursor(mHicon)
                                Cursor = myCursor
                                ' Disposing the bitmap does not release the icon handle that
                                ' GetHicon created, so the previous handle is destroyed here and
                                ' only the handle behind the current cursor stays alive.
                                If m_hDragIcon <> IntPtr.Zero Then DestroyIcon(m_hDragIcon)
                                m_hDragIcon = mHicon
                                gPath.Dispose()
                                myBitmap.Dispose()
                            Else
                                Cursor = Cursors.Hand
                            End If
                        Catch ex As Exception
                            Cursor = Cursors.Hand
                        End Try
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub TreeViewProfile_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeViewProfile.MouseLeave
        Cursor = Cursors.Default
    End Sub

    Private Sub TreeViewProfile_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeViewProfile.ItemDrag
        ' Dragging a node runs the same action as Button2, called with no sender and no event
        ' arguments.
        Button2_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Returns a new bitmap of the same size with opaque white and opaque black swapped pixel by
    ''' pixel; the GetPixel and SetPixel calls make the cost grow with the image area.
    ''' </summary>
    Private Function converttoblack(ByVal fr_bm As Bitmap) As Bitmap

        Dim l_colBlack As Color = Drawing.Color.Black
        Dim l_colWhite As Color = Drawing.Color.White

        Dim l_rcResult As Bitmap
        l_rcResult = New Bitmap(fr_bm.Width, fr_bm.Height)

        Dim probe As Color
        For j As Long = 0 To fr_bm.Height - 1
            For i As Long = 0 To fr_bm.Width - 1
                probe = fr_bm.GetPixel(i, j)
                ' -1 is the ARGB value of opaque white and -16777216 that of opaque black; every
                ' other pixel, including partly transparent ones, is copied unchanged.
                If probe.ToArgb = -1 Then
                    probe = l_colBlack
                ElseIf probe.ToArgb = -16777216 Then
                    probe = l_colWhite
                End If
                l_rcResult.SetPixel(i, j, probe)

            Next
        Next

        Return l_rcResult

    End Function
    ''' <summary>
    ''' Copies the bitmap pixel by pixel, turning opaque white into magenta and leaving every other
    ''' pixel as it was.
    ''' </summary>
    Private Function convertmagenta(ByVal fr_bm As Bitmap) As Bitmap

        Dim l_colBlack As Color = Drawing.Color.Magenta
        Dim l_colWhite As Color = Drawing.Color.White

        Dim l_rcResult As Bitmap
        l_rcResult = New Bitmap(fr_bm.Width, fr_bm.Height)

        Dim probe As Color
        For j As Long = 0 To fr_bm.Height - 1
            For i As Long = 0 To fr_bm.Width - 1
                probe = fr_bm.GetPixel(i, j)
                If probe.ToArgb = -1 Then
                    probe = l_colBlack
                ElseIf probe.ToArgb = -16777216 Then
                End If
                l_rcResult.SetPixel(i, j, probe)

            Next
        Next

        Return l_rcResult

    End Function
    ''' <summary>
    ''' Scales the image so that its side that exceeds the limit by more becomes the limit. For
    ''' example, 480x300 with a limit of 240 gives excesses of 240 and 60, so the ratio is 240/480
    ''' and the result is 240x150; 300x600 gives 120x240. Images within the limit keep their size.
    ''' </summary>
    Public Function resizeImage(ByVal a_image As System.Drawing.Image, ByVal sIze As Integer) As System.Drawing.Image
        Dim l_rcResult As Image
        Try
            Dim p_new_img As Bitmap
            Dim p_old_img As Bitmap = New Bitmap(a_image)
            Dim p_height As Double = p_old_img.Height
            Dim p_width As Double = p_old_img.Width

            Dim p_ratio As Double
            Dim p_y_ratio As Double

            If p_width > sIze Or p_height > sIze Then
                p_y_ratio = (p_width - sIze)
                p_ratio = p_height - sIze
                If p_ratio > p_y_ratio Then
                    p_ratio = sIze / p_height

                Else
                    p_ratio = sIze / p_width

                End If

                p_width = p_width * p_ratio
                p_height = p_height * p_ratio

            End If

            Dim p_to_w As Integer = System.Convert.ToInt32(p_width)
            Dim p_to_h As Integer = System.Convert.ToInt32(p_height)

            ' GetThumbnailImage produces the output at the rounded width and height; any exception
            ' makes the function return Nothing.
            Dim p_th As Image = p_old_img.GetThumbnailImage(p_to_w, p_to_h, Nothing, IntPtr.Zero)

            l_rcResult = p_th
        Catch ex As System.Exception
            l_rcResult = Nothing

        End Try
        Return l_rcResult
    End Function

    Private Sub ShowPreview(Optional ByVal PreBmp As Bitmap = Nothing)
        picDWG.Image = Nothing
        ' A passed bitmap replaces the preview. Unchecking the boxes raises CheckedChanged, which
        ' calls ShowPreview without an argument and re-enables them, so the boxes are disabled
        ' only after they have been unchecked.
        If Not PreBmp Is Nothing Then
            m_bmp_Preview = PreBmp
            CheckBox1.Checked = False
            CheckBox2.Checked = False
            CheckBox3.Checked = False

            CheckBox1.Enabled = False
            CheckBox2.Enabled = False
            CheckBox3.Enabled = False
        Else
            CheckBox1.Enabled = True
            CheckBox2.Enabled = True
            CheckBox3.Enabled = True
        End If

        If m_bmp_Preview Is Nothing Then Exit Sub

        ' The transforms act on a clone, so m_bmp_Preview stays unrotated and each checkbox change
        ' starts again from the original.
        m_bmp_Preview1 = m_bmp_Preview.Clone()

        ' The flips are applied in a fixed order, horizontal mirror first, then Rotate180FlipX,
        ' then the 270-degree rotation; reordering them changes the combined result.
        If CheckBox2.Checked Then m_bmp_Preview1.RotateFlip(RotateFlipType.RotateNoneFlipX)
        If CheckBox3.Checked Then m_bmp_Preview1.RotateFlip(RotateFlipType.Rotate180FlipX)
        If CheckBox1.Checked Then m_bmp_Preview1.RotateFlip(RotateFlipType.Rotate270FlipNone)

        picDWG.Image = m_bmp_Preview1

        If Param2T <> "1" Or Param2T <> "8" Then
            Button3.Enabled = False
            ButtonDraw.Enabled = False
            DrawView = False
        Else
            Button3.Enabled = True
            DrawView = True
            If Not IsNothing(Bound1) Then
                ButtonDraw.Enabled = True
            End If
        End If


        ' This block sets the same three controls as the block above, so its outcome is the one
        ' that remains: drawing is enabled only when both Param4 and Param5 are nonzero, and
        ' ButtonDraw also needs Bound1.
        If Param4 = 0.0 Or Param5 = 0.0 Then
            Button3.Enabled = False
            ButtonDraw.Enabled = False
            DrawView = False
        Else
            Button3.Enabled = True
            If Not IsNothing(Bound1) Then
                ButtonDraw.Enabled = True
            End If
            DrawView = True
        End If
        ' The title changes from the plain designer text to the category and drawing name, for
        ' example "Beams : HEA200.dwg".
        Me.Text = CateName & " : " & DwgName
        lblTitel.Text = Text

    End Sub
    ''' <summary>
    ''' Rebuilds the parameter list from ParamsNames and row 0 of m_str_Parameters for indices 1 to
    ''' 21, skipping 8 and 9, which leaves 19 rows.
    ''' </summary>
    Private Sub FillListviewParams()

        Dim l_item As ListViewItem

        Dim i As Integer = 0

        ListViewParameters.Items.Clear()

        For i = 1 To 21

            If Not i = 8 And Not i = 9 Then 'WB SKIP Ziel f. Abtsmg. 
                l_item = New ListViewItem()
                l_item.Text = ParamsNames(i)
                l_item.SubItems.Add(m_str_Parameters(0, i))
                ListViewParameters.Items.Add(l_item)
            End If
        Next i

    End Sub
    ''' <summary>
    ''' DBNull, or any value that Val reads the same as an empty string, yields DefaultValue; any
    ''' other value is converted implicitly to Double, and text that cannot be converted raises an
    ''' exception.
    ''' </summary>
    Public Function FixNullDouble(ByVal vField As Object, Optional ByVal DefaultValue As Double = 0.0) As Double
        If IsDBNull(vField) Then
            FixNullDouble = DefaultValue
        ElseIf Val(vField) = Val("") Then
            FixNullDouble = DefaultValue
        Else
            FixNullDouble = vField
        End If
    End Function

    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        ShowPreview()
    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        ShowPreview()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged

        ' While rotation is on, CheckBox2 shows image 1 and CheckBox3 shows image 0; without
        ' rotation the two images are swapped back, and the preview is then redrawn.
        If CheckBox1.Checked = True Then
            CheckBox2.ImageIndex = 1
            CheckBox3.ImageIndex = 0
        Else
            CheckBox2.ImageIndex = 0
            CheckBox3.ImageIndex = 1

        End If
        ShowPreview()

    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' Settings are saved before anything else, even when no drawing node is selected.
        SaveSettings()
        If IsNothing(TreeViewProfile.SelectedNode) Then
        Else
            If InStr(TreeViewProfile.SelectedNode.Tag, "DWG") > 0 Then
                Button4.Enabled = True
                Button3.Enabled = True
                Button2.Enabled = True

                ProfileStart()


                If Environment.GetCommandLineArgs.Length = 3 Then
                    Select Case Environment.GetCommandLineArgs(1)
                        Case 1, 2, 3
                    End Select
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' An index of -1 means the orientation is taken from the checkboxes; Profile2 passes an
    ''' explicit index instead. The shared Param fields go to MbaProfil2 in the same order that
    ''' FastDraw uses for its Lisp command.
    ''' </summary>
    Private Sub ProfileStart(Optional OrientationIndex As Integer = -1)
        If OrientationIndex = -1 Then
            OrientationIndex = BildIndex()
        End If
        MbaProfil2(Profile, Param22, Param21, Param5, Param4, _
                  Param11, Param10, Param12, OrientationIndex, 1, _
                  Param1, "0", "0", "0", _
                  Param14, Param15, Param16, _
                  Param17, Param18, Nothing, Nothing, Nothing, Nothing, True)
    End Sub

    ''' <summary>
    ''' Encodes the checkbox state as 1 + CheckBox2 + 2*CheckBox3 + 4*CheckBox1, counting each
    ''' checked box as 1. For example, CheckBox3 together with CheckBox1 gives 1+2+4 = 7, and no box
    ''' checked gives 1.
    ''' </summary>
    Private Function BildIndex() As Byte
        Dim result As Byte = 1


        If CheckBox2.Checked = True And CheckBox3.Checked = False And CheckBox1.Checked = False Then
            result = 2
        End If
        If CheckBox2.Checked = False And CheckBox3.Checked = True And CheckBox1.Checked = False Then
            result = 3
        End If
        If CheckBox2.Checked = True And CheckBox3.Checked = True And CheckBox1.Checked = False Then
            result = 4
        End If
        If CheckBox2.Checked = False And CheckBox3.Checked = False And CheckBox1.Checked = True Then
            result = 5
        End If
        If CheckBox2.Checked = True And CheckBox3.Checked = False And CheckBox1.Checked = True Then
            result = 6
        End If
        If CheckBox2.Checked = False And CheckBox3.Checked = True And CheckBox1.Checked = True Then
            result = 7
        End If
        If CheckBox2.Checked = True And CheckBox3.Checked = True And CheckBox1.Checked = True Then
            result = 8
        End If
        BildIndex = result
    End Function

    ''' <summary>
    ''' Uses the same encoding from a block reference: mirror in X adds 1, mirror in Y adds 2, and a
    ''' 90-degree rotation adds 4. A scale only counts as a mirror when it is exactly -1, and a
    ''' rotation only counts when it converts to exactly 90, 180 or 270 degrees; any other value
    ''' leaves the defaults in place.
    ''' </summary>
    Private Function GetOrientationIndex(BlRef As BricscadDb.AcadBlockReference) As Integer
        Dim l_xScale As Integer = 1
        Dim l_yScale As Integer = 1
        Dim l_rotate As Double = 0

        If BlRef.XScaleFactor = -1 Then l_xScale = -1
        If BlRef.YScaleFactor = -1 Then l_yScale = -1

        If Trigo.RadToDeg(BlRef.Rotation) = 90 Then l_rotate = 90
        ' A 270-degree rotation is stored as 90 degrees with the Y mirror toggled. For example, X
        ' and Y scales of 1 at 270 degrees become rotation 90 with a Y scale of -1, which returns
        ' 7.
        If Trigo.RadToDeg(BlRef.Rotation) = 270 And l_yScale = 1 Then
            l_rotate = 90
            l_yScale = -1
        ElseIf Trigo.RadToDeg(BlRef.Rotation) = 270 And l_yScale = -1 Then
            l_rotate = 90
            l_yScale = 1
        End If

        ' A 180-degree rotation becomes rotation 0 with the X mirror toggled, so an unmirrored
        ' block at 180 degrees returns 2.
        If Trigo.RadToDeg(BlRef.Rotation) = 180 And l_xScale = 1 Then
            l_rotate = 0
            l_xScale = -1
        ElseIf Trigo.RadToDeg(BlRef.Rotation) = 180 And l_xScale = -1 Then
            l_rotate = 0
            l_xScale = 1
        End If

        If l_xScale = -1 And l_yScale = 1 And l_rotate = 0 Then Return 2
        If l_xScale = 1 And l_yScale = -1 And l_rotate = 0 Then Return 3
        If l_xScale = -1 And l_yScale = -1 And l_rotate = 0 Then Return 4
        If l_xScale = 1 And l_yScale = 1 And l_rotate = 90 Then Return 5
        If l_xScale = -1 And l_yScale = 1 And l_rotate = 90 Then Return 6
        If l_xScale = 1 And l_yScale = -1 And l_rotate = 90 Then Return 7
        If l_xScale = -1 And l_yScale = -1 And l_rotate = 90 Then Return 8

        Return 1
    End Function

    ''' <summary>
    ''' Loads the parameter language and substitute tables and initializes the CAD connection before
    ''' drawing. Drawing happens only when JumpToDWG succeeds for the name plus ".dwg"; any
    ''' exception ends the call without drawing.
    ''' </summary>
    Public Sub Profile2(ByVal Drawing As String, ByVal OrientationIndex As Integer)
        m_dts_ParamLanguage = g_obj_MD.ParameterLanguageManager.getParameterLanguageList()
        m_dts_ParamStringTable = g_obj_MD.getAllParameterSubstitute()

        AutoCADini()

        Try
            If JumpToDWG(Drawing & ".dwg") Then
                ProfileStart(OrientationIndex)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Sub FastDraw()
        Dim BlRef As BricscadDb.AcadBlockReference = Nothing
        Dim cmmd As String
        Dim OrientationIndex As Integer = 1

        m_dts_ParamLanguage = g_obj_MD.ParameterLanguageManager.getParameterLanguageList()
        m_dts_ParamStringTable = g_obj_MD.getAllParameterSubstitute()

        AutoCADini()

        Try

            ' The selection set's name is built from the current time of day.
            Dim collection As BricscadApp.AcadSelectionSet = AcDoc.SelectionSets.Add(TimeOfDay & "Pf")

            Try
                ' The previous selection supplies the block to redraw, and only its first item is
                ' used.
                collection.Select(BricscadDb.AcSelect.acSelectionSetPrevious)

                If collection.Count > 0 Then
                    BlRef = collection.Item(0)
                Else
                    Exit Sub
                End If
            Finally
                ' The Finally block deletes the selection set on every path, including the early
                ' Exit Sub when nothing was selected.
                collection.Delete()
            End Try
            ' Only block references continue, because their name, scale and rotation supply the
            ' drawing and the orientation.
            If Not BlRef.ObjectName = "AcDbBlockReference" Then
                Exit Sub
            End If

            OrientationIndex = GetOrientationIndex(BlRef)

            If Not JumpToDWG(BlRef.Name & ".dwg") Then
                Exit Sub
            End If
            ' The arguments follow the order of the MbaProfil2 call in ProfileStart, strings are
            ' quoted through LispText, and the trailing vbCr makes the CAD document run the
            ' command.
            cmmd = "(C:MBP_PROFIL2 """ & LispText(Profile) & """ """ & LispText(Param22) & """ """ & LispText(Param21) & """ " & LispNum(Param5) & " " & LispNum(Param4) & " " & LispNum(Param11) & " " & LispNum(Param10) & " " & LispNum(Param12) & " " & OrientationIndex.ToString & " 1 """ & LispText(Param1) & """ 0 0 0 " & LispNum(Param14) & " " & LispNum(Param15) & " " & LispNum(Param16) & " " & LispNum(Param17) & " " & LispNum(Param18) & ")" & vbCr
            ' Doubles are converted with the current culture, so 12.5 can come out as 12,5.
            ' LispNum turns those commas into points; the string arguments keep their commas.
            AcDoc.SendCommand(cmmd)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Converts with the current culture and then replaces every comma with a point.
    ''' </summary>
    Private Function LispNum(ByVal value As Object) As String
        Return Convert.ToString(value).Replace(",", ".")
    End Function

    ''' <summary>
    ''' Escapes backslashes first and quotes second, so the backslashes added for quotes are not
    ''' doubled again; Nothing becomes an empty string.
    ''' </summary>
    Private Function LispText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("\", "\\").Replace("""", "\""")
    End Function
End Class
