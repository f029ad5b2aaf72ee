' Handles the profile tree view, the drawing preview and the start of profile drawing for this
' user control. Selecting a tree node decodes its tag: a category node is stored as the current
' category, and a drawing node loads that drawing's row of parameters and preview image. The
' preview is recoloured, scaled to 240 pixels and kept in m_bmp_Preview. ShowPreview then shows a
' mirrored or rotated copy of it according to three check boxes. The same check-box state, or a
' block reference's scale and rotation, is turned into an orientation index from 1 to 8. That
' index goes either to TelvovanProfil2 directly or into a LISP call sent to the open drawing.
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.EditorInput

Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Holds the last custom drag cursor built in MouseDown, so that it can be disposed when a new
    ''' one replaces it.
    ''' </summary>
    Private m_DragCursor As Cursor


    ''' <summary>
    ''' Node tags come in two forms: "ID1|ID2" for a category node and "DWG" followed by an id for a
    ''' drawing node. Any other tag only resets the tabs, the image and the title.
    ''' </summary>
    Private Sub tvTreeView_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeViewProfile.AfterSelect


        ' Removing from the last index down keeps the remaining indices valid. After that, exactly
        ' TabPage1 and TabPage2 are re-added in that order.
        For i As Integer = TabControl1.TabPages.Count - 1 To 0 Step -1
            TabControl1.TabPages.Remove(TabControl1.TabPages(i))

        Next

        TabControl1.TabPages.Add(TabPage1)
        TabControl1.TabPages.Add(TabPage2)

        TreeViewProfile.Focus()
        Me.picDWG.Image = Nothing
        Text = txProfiledesigner
        lblTitel.Text = Text

        If InStr(TreeViewProfile.SelectedNode.Tag, "|") > 0 Then

            CNode = TreeViewProfile.SelectedNode.Tag
            ' The raw category tag is persisted under the current user's registry hive.
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & Common.ProgName & "\CNode", CNode)

            ' For a tag "12|7", the text before the bar gives ID1 = 12 and the text after it gives
            ' ID2 = 7.
            Dim ID1 As Long = CLng(Mid(TreeViewProfile.SelectedNode.Tag, 1, InStr(TreeViewProfile.SelectedNode.Tag, "|") - 1))
            Dim ID2 As Long = CLng(Mid(TreeViewProfile.SelectedNode.Tag, InStr(TreeViewProfile.SelectedNode.Tag, "|") + 1))

            CategoryId = CInt(ID1)
            SubCategoryId = CInt(ID2)
            Fill_Drawings(ID1, ID2, TreeViewProfile.SelectedNode)


        ElseIf InStr(TreeViewProfile.SelectedNode.Tag, "DWG") > 0 Then
            ' Mid from position 4 skips the three letters "DWG", so "DWG345" yields 345.
            Dim ID3 As Long = CLng(Mid(TreeViewProfile.SelectedNode.Tag, 4))
            CDrawing = ID3.ToString
            m_dts_DrawingListDWGBMP = g_obj_MD.DrawingLIBManager.getDrawingList_PD(ID3)
            If Not IsNothing(m_dts_DrawingListDWGBMP) Then
                If m_dts_DrawingListDWGBMP.Tables(0).Rows.Count > 0 Then
                    Dim imageBuffer() As Byte = m_dts_DrawingListDWGBMP.Tables(1).Rows(0)(3)
                    Dim streamd As New IO.MemoryStream
                    ' The bytes are handed to DWGBMP, and the resulting picture is read back
                    ' through GetPicture on the next lines.
                    DWGBMP.GetDrawingPreview(, imageBuffer)

                    Dim bltempd As Bitmap
                    bltempd = CType(DWGBMP.GetPicture, Bitmap)
                    bltempd = converttoblack(bltempd)
                    bltempd.Save(streamd, Imaging.ImageFormat.Bmp)
                    streamd.Position = 0
                    ' The bitmap is saved to a memory stream and reloaded, so the image passed to
                    ' resizeImage is a fresh Image built from BMP data.
                    Dim imageFicd As System.Drawing.Image = System.Drawing.Image.FromStream(streamd)
                    Dim im As Drawing.Image = resizeImage(imageFicd, 240)
                    ' Allocates one row with columns 0 to 22. fill_parameters(0) fills that row,
                    ' and FillListviewParams reads columns 1 to 21 from it.
                    ReDim m_str_Parameters(0, 22)

                    fill_parameters(0)

                    m_bmp_Preview = Nothing
                    m_bmp_Preview = CType(im, Bitmap)

                    Profile = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Name")
                    CateName = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("CategoryName")

                    Param2 = m_str_Parameters(0, 2)
                    ' Appending "" turns a DBNull into an empty string. FixNullDouble then maps
                    ' that to the default 0.
                    Param2T = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param2") & "", 0)
                    DwgName = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("NameOfDrawing")

                    ' Both extensions are stripped, so "Abc.dwg" and "Abc.DWG" both become "Abc".
                    ' Only these two spellings are removed.
                    Param22 = Replace(Replace(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("NameOfDrawing"), ".dwg", ""), ".DWG", "")
                    ' A null or all-blank Param21 falls back to "VKT". Any other value is taken as
                    ' text.
                    If IsDBNull(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param21")) Then
                        Param21 = "VKT"
                    ElseIf Trim(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param21")) = "" Then
                        Param21 = "VKT"
                    Else
                        Param21 = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param21") & ""

                    End If

                    Param5 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("param5"), 0)
                    Param4 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param4"), 0)
                    Param11 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param11"), 0)
                    Param10 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param10"), 0)
                    Param12 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param12"), 0)
                    Param1 = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param1") & ""
                    Param14 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param14"), 0)
                    Param15 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param15"), 0)
                    Param16 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param16"), 0)
                    Param17 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param17"), 0)
                    Param18 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param18"), 0)

                    ' The parameter list is filled before ShowPreview runs. ShowPreview finally
                    ' sets the title to category and drawing name.
                    Me.FillListviewParams()
                    ShowPreview()

                End If
            End If
        End If

    End Sub

    Private Sub TreeViewProfile_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TreeViewProfile.MouseUp
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub TreeViewProfile_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TreeViewProfile.MouseDown
        ' The node under the pointer is selected on mouse down, so the drag and cursor logic below
        ' acts on the node actually clicked.
        If TreeViewProfile.Nodes.Count > 0 Then

            TreeViewProfile.SelectedNode = TreeViewProfile.GetNodeAt(e.X, e.Y)


            If Not TreeViewProfile.SelectedNode Is Nothing Then
                If InStr(TreeViewProfile.SelectedNode.Tag, "|") > 0 Then


                ElseIf InStr(TreeViewProfile.SelectedNode.Tag, "DWG") > 0 Then
                    Try

                        ' When Preview is set, the cursor becomes the node's own tree icon.
                        ' Otherwise it becomes a plain hand cursor.
                        If Preview Then


                            Dim n As TreeNode = Me.TreeViewProfile.SelectedNode

                            '->index von image aufholen
                            Dim ind As Integer = n.ImageIndex

                            'image in einem image ziehen
                            Dim erg As Image

                            erg = Me.ImageListTreeview.Images.Item(ind)

                            ' The icon is drawn at its own size onto a 34 by 34 canvas. White is
                            ' then made transparent so only the drawn shape shows as the cursor.
                            Dim bm = New Bitmap(34, 34)
                            Dim grap As Graphics = Graphics.FromImage(bm)

                            grap.DrawImage(erg, New Point(0, 0))

                            bm.MakeTransparent(Drawing.Color.White)
                            Dim Handle1 As System.IntPtr = bm.GetHicon
                            Dim dragCursor As New Cursor(Handle1)
                            Me.Cursor = dragCursor
                            ' Only one custom cursor is kept alive at a time. The previous one is
                            ' disposed before the reference is replaced.
                            If Not m_DragCursor Is Nothing Then m_DragCursor.Dispose()
                            m_DragCursor = dragCursor
                            grap.Dispose()
                            bm.Dispose()
                        Else
                            Me.Cursor = Cursors.Hand
                        End If

                    Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                        ' If a ZwCAD runtime exception is raised while building the icon cursor,
                        ' the hand cursor is used instead.
                        Me.Cursor = Cursors.Hand
                    End Try


                End If
            End If
        End If
    End Sub

    Private Sub TreeViewProfile_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeViewProfile.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub TreeViewProfile_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeViewProfile.ItemDrag
        ' Starting a drag on a node runs the same handler as a click on Button2.
        Button2_Click(Nothing, Nothing)
    End Sub

    'Funktion convert to black
    Private Function converttoblack(ByVal fr_bm As Bitmap) As Bitmap
        Dim to_bm As New System.Drawing.Bitmap(fr_bm.Width, fr_bm.Height)
        For y As Long = 0 To fr_bm.Height - 1
            For x As Long = 0 To fr_bm.Width - 1
                Dim pi As System.Drawing.Color
                pi = fr_bm.GetPixel(x, y)
                If pi.ToArgb = -1 Then
                    pi = Color.Black
                ElseIf pi.ToArgb = -16777216 Then
                    pi = Color.White
                End If
                to_bm.SetPixel(x, y, pi)
            Next
        Next
        Return to_bm
    End Function
    ''' <summary>
    ''' Copies the bitmap pixel by pixel, turning exact opaque white into magenta. All other pixels,
    ''' black included, are copied as they are.
    ''' </summary>
    Private Function convertmagenta(ByVal fr_bm As Bitmap) As Bitmap
        Dim to_bm As New System.Drawing.Bitmap(fr_bm.Width, fr_bm.Height)
        For y As Long = 0 To fr_bm.Height - 1
            For x As Long = 0 To fr_bm.Width - 1
                Dim pi As System.Drawing.Color
                pi = fr_bm.GetPixel(x, y)
                If pi.ToArgb = -1 Then
                    pi = Color.Magenta
                ElseIf pi.ToArgb = -16777216 Then
                End If
                to_bm.SetPixel(x, y, pi)
            Next
        Next
        Return to_bm
    End Function
    ''' <summary>
    ''' Scales the image so that its longer side is at most sIze, keeping the aspect ratio. Images
    ''' that already fit keep their size.
    ''' </summary>
    Public Function resizeImage(ByVal a_image As Image, ByVal sIze As Integer) As Image
        Try
            Dim bmp As Bitmap = New Bitmap(a_image)
            Dim srcH As Double = bmp.Height
            Dim srcW As Double = bmp.Width

            If srcW > sIze Or srcH > sIze Then
                ' Subtracting sIze from both sides leaves their order unchanged, so this picks the
                ' longer side. For 480 by 300 with sIze 240, the ratio is 0.5, giving 240 by 150.
                If srcW - sIze > srcH - sIze Then
                    Dim ratio As Double = sIze / srcW
                    srcW *= ratio
                    srcH *= ratio
                Else
                    Dim ratio As Double = sIze / srcH
                    srcW *= ratio
                    srcH *= ratio
                End If
            End If
            ' Convert.ToInt32 rounds to the nearest integer, so 150.4 becomes 150.
            Dim intW As Integer = Convert.ToInt32(srcW)
            Dim intH As Integer = Convert.ToInt32(srcH)
            ' resize the image with the thumbnail callback
            bmp = bmp.GetThumbnailImage(intW, intH, Nothing, Nothing)
            Return bmp
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Called with a bitmap, it shows that image with the orientation boxes cleared and locked.
    ''' Called without one, it re-renders the stored preview with the current box state.
    ''' </summary>
    Private Sub ShowPreview(Optional ByVal PreBmp As Bitmap = Nothing)

        Me.picDWG.Image = Nothing
        If Not PreBmp Is Nothing Then
            m_bmp_Preview = PreBmp
            CheckBox1.Checked = False
            CheckBox2.Checked = False
            CheckBox3.Checked = False
            ' Unchecking the boxes above can fire their CheckedChanged handlers, which call
            ' ShowPreview without an argument and re-enable the boxes. Disabling them afterwards
            ' makes the disabled state the final one.
            CheckBox1.Enabled = False
            CheckBox2.Enabled = False
            CheckBox3.Enabled = False

        Else

            CheckBox1.Enabled = True
            CheckBox2.Enabled = True
            CheckBox3.Enabled = True


        End If

        If m_bmp_Preview Is Nothing Then Return
        ' The transforms are applied to a clone, so m_bmp_Preview stays untouched and toggling a
        ' box never stacks flips.
        m_bmp_Preview1 = CType(m_bmp_Preview.Clone, Bitmap)


        If CheckBox2.Checked Then m_bmp_Preview1.RotateFlip(RotateFlipType.RotateNoneFlipX)
        If CheckBox3.Checked Then m_bmp_Preview1.RotateFlip(RotateFlipType.Rotate180FlipX)

        ' The 270-degree rotation is applied after any flips, so the flips act on the image before
        ' it is turned.
        If CheckBox1.Checked Then m_bmp_Preview1.RotateFlip(RotateFlipType.Rotate270FlipNone)

        Me.picDWG.Image = m_bmp_Preview1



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

        ' This check runs after the previous block, so its outcome decides the final button state
        ' and DrawView.
        If Param4 = 0 Or Param5 = 0 Then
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

        Text = CateName & " : " & DwgName
        lblTitel.Text = Text

    End Sub
    Private Sub FillListviewParams()
        Dim y As Integer = 0

        Me.ListViewParameters.Items.Clear()

        ' Adds one row per parameter 1 to 21 except 8 and 9, which makes 19 rows, each holding a
        ' name and its value from row 0.
        For i = 1 To 21

            If i <> 8 And i <> 9 Then
                Dim list1 As New ListViewItem
                list1.Text = ParamsNames(i)
                list1.SubItems.Add(m_str_Parameters(0, i))

                ListViewParameters.Items.Add(list1)
            End If


        Next


    End Sub

    ''' <summary>
    ''' Val("") is 0, so any value whose leading number is 0 returns DefaultValue. Examples are "",
    ''' "0" and "abc"; "12.5" returns 12.5.
    ''' </summary>
    Public Function FixNullDouble(ByVal vField As Object, Optional ByVal DefaultValue As Double = 0) As Double
        If IsDBNull(vField) Then Return DefaultValue

        If Val(vField) = Val("") Then Return DefaultValue

        Return CDbl(vField)

    End Function

    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        ShowPreview()
    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        ShowPreview()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged

        ' While the rotation box is checked, the image indices of the two mirror boxes are
        ' swapped.
        If CheckBox1.Checked Then
            CheckBox2.ImageIndex = 1
            CheckBox3.ImageIndex = 0

        Else
            CheckBox2.ImageIndex = 0
            CheckBox3.ImageIndex = 1
        End If
        ShowPreview()
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim argumente As String
        ' Settings are saved before anything else, even when no node is selected and the handler
        ' returns early.
        Call SaveSettings()

        If IsNothing(TreeViewProfile.SelectedNode) Then
            Return
        End If

        ' Drawing starts only for drawing nodes. Category nodes return without drawing.
        If InStr(TreeViewProfile.SelectedNode.Tag, "DWG") > 0 Then
            Button4.Enabled = True
            Button3.Enabled = True
            Button2.Enabled = True

            ProfileStart()
            If System.Environment.GetCommandLineArgs().Length = 3 Then
                argumente = System.Environment.GetCommandLineArgs()(1)
                Select Case (argumente)
                    Case 1, 2 'frompd
                    Case 3 'frompdprofile
                    Case Else

                End Select
            End If

        Else
            Return
        End If
    End Sub

    Private Sub ProfileStart(Optional OrientationIndex As Integer = -1)
        ' -1 means no orientation was given, so it is taken from the check boxes through
        ' BildIndex.
        If OrientationIndex = -1 Then OrientationIndex = BildIndex()
        ' Passes the values loaded in the AfterSelect handler. Param5, Param4 and the rest must
        ' already have been set by selecting a drawing node.
        TelvovanProfil.TelvovanProfil2(Profile, Param22, Param21, CDbl(Param5), CDbl(Param4), CDbl(Param11), CDbl(Param10), CDbl(Param12), OrientationIndex, 1, Param1, 0, 0, 0, CInt(Param14), CInt(Param15), CInt(Param16), Param17, Param18, , , , , True)
    End Sub
    ''' <summary>
    ''' Encodes the three boxes as 1 + CheckBox2 + 2 × CheckBox3 + 4 × CheckBox1, each counting 1
    ''' when checked. For example, CheckBox2 and CheckBox1 checked gives 1 + 1 + 4 = 6.
    ''' </summary>
    Private Function BildIndex() As Byte

        Dim index As Byte = 1


        If CheckBox2.Checked And Not CheckBox3.Checked And Not CheckBox1.Checked Then
            index = 2
        End If

        If Not CheckBox2.Checked And CheckBox3.Checked And Not CheckBox1.Checked Then
            index = 3
        End If
        If CheckBox2.Checked And CheckBox3.Checked And Not CheckBox1.Checked Then
            index = 4
        End If
        If Not CheckBox2.Checked And Not CheckBox3.Checked And CheckBox1.Checked Then
            index = 5
        End If
        If CheckBox2.Checked And Not CheckBox3.Checked And CheckBox1.Checked Then
            index = 6
        End If
        If Not CheckBox2.Checked And CheckBox3.Checked And CheckBox1.Checked Then
            index = 7
        End If
        If CheckBox2.Checked And CheckBox3.Checked And CheckBox1.Checked Then
            index = 8
        End If

        Return index
    End Function
    ''' <summary>
    ''' Uses the same 1 to 8 scheme as BildIndex: X mirrored adds 1, Y mirrored adds 2 and a
    ''' 90-degree turn adds 4. Only exact scales of -1 and exact angles count, so a rotation of 45
    ''' degrees is treated as 0.
    ''' </summary>
    Private Function GetOrientationIndex(BlRef As ZWCAD.ZcadBlockReference) As Integer
        Dim startX As Integer = 1
        Dim startY As Integer = 1
        Dim Rot As Double = 0

        If BlRef.XScaleFactor = -1 Then startX = -1
        If BlRef.YScaleFactor = -1 Then startY = -1

        If RadToDeg(BlRef.Rotation) = 90 Then Rot = 90
        ' A half turn is a mirror in both X and Y, so 270 degrees is 90 degrees and 180 degrees
        ' no turn, both with X and Y mirrored once more.
        If RadToDeg(BlRef.Rotation) = 270 Then
            Rot = 90
            startX = -startX
            startY = -startY

        End If

        ' Example: X scale -1 with 180 degrees becomes X 1, Y -1 and no turn, so the index is 3.
        If RadToDeg(BlRef.Rotation) = 180 Then

            Rot = 0
            startX = -startX
            startY = -startY
        End If


        If startX = -1 And startY = 1 And Rot = 0 Then

            Return 2
        End If
        If startX = 1 And startY = -1 And Rot = 0 Then

            Return 3
        End If
        If startX = -1 And startY = -1 And Rot = 0 Then

            Return 4

        End If
        If startX = 1 And startY = 1 And Rot = 90 Then

            Return 5

        End If
        If startX = -1 And startY = 1 And Rot = 90 Then
            Return 6


        End If
        If startX = 1 And startY = -1 And Rot = 90 Then
            Return 7


        End If
        If startX = -1 And startY = -1 And Rot = 90 Then
            Return 8


        End If

        Return 1

    End Function
    Public Sub Profile2(ByVal Drawing As String, ByVal OrientationIndex As Integer)
        ' The language and substitute tables are loaded before AutoCADini and JumpToDWG, and the
        ' drawing is started only if JumpToDWG returns True. ZwCAD runtime exceptions end the call
        ' silently.
        m_dts_ParamLanguage = g_obj_MD.ParameterLanguageManager.getParameterLanguageList
        m_dts_ParamStringTable = g_obj_MD.getAllParameterSubstitute()
        Call AutoCADini()
        Try
            If JumpToDWG(Drawing & ".dwg") Then ProfileStart(OrientationIndex)
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try

    End Sub
    Public Sub FastDraw()
        m_dts_ParamLanguage = g_obj_MD.ParameterLanguageManager.getParameterLanguageList
        m_dts_ParamStringTable = g_obj_MD.getAllParameterSubstitute()
        Dim BlRef1 As ZWCAD.ZcadBlockReference = Nothing
        Dim argu As String
        Dim OrientationIndex As Integer = 1
        Call AutoCADini()

        Try
            ' The selection set is named from the time of day plus a suffix. It is deleted on both
            ' paths below.
            Dim selectionSet As ZWCAD.ZcadSelectionSet = AcDoc.SelectionSets.Add(TimeOfDay & "Pf")
            selectionSet.Select(ZWCAD.ZcSelect.zcSelectionSetPrevious)
            Dim args() As String
            If selectionSet.Count > 0 Then

                ' Only the first entity of the previous selection is used. TryCast leaves BlRef1
                ' as Nothing when that entity is not a block reference.
                BlRef1 = TryCast(selectionSet.Item(0), ZWCAD.ZcadBlockReference)
            Else
                selectionSet.Delete()
                Return
            End If
            selectionSet.Delete()
            ' The object name check ensures the entity is a plain block reference before its name
            ' is used to open the drawing of the same name.
            If BlRef1 Is Nothing OrElse BlRef1.ObjectName <> "AcDbBlockReference" Then Return
            OrientationIndex = GetOrientationIndex(BlRef1)
            If JumpToDWG(BlRef1.Name & ".dwg") Then
                ' The argument order mirrors the TelvovanProfil2 call in ProfileStart, with the
                ' orientation read from the block.
                argu = "(MBA_PROFIL3a """ & _
             LispText(Profile) & """ """ & _
             LispText(Param22) & """ """ & _
             LispText(Param21) & """ " & _
             LispNum(Param5) & " " & _
             LispNum(Param4) & " " & _
             LispNum(Param11) & " " & _
             LispNum(Param10) & " " & _
             LispNum(Param12) & " " & _
             OrientationIndex.ToString & " 1 """ & _
             LispText(Param1) & """ 0 0 0 " & _
             LispNum(Param14) & " " & _
             LispNum(Param15) & " " & _
             LispNum(Param16) & " " & _
             LispNum(Param17) & " " & _
             LispNum(Param18) & _
             ")" & Chr(13)
                ' Doubles are joined with the current culture's formatting, so a comma decimal
                ' separator would split one number into two LISP atoms. LispNum turns those commas
                ' into dots; the quoted names keep theirs.
                ' Chr(13) at the end acts as the Enter that submits the LISP expression on the
                ' command line.
                AcDoc.SendCommand(argu)

            End If
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return
        End Try
    End Sub

    Private Function LispNum(ByVal value As Object) As String
        ' Convert.ToString uses the current culture, so a value shown as "12,5" becomes "12.5".
        Return Convert.ToString(value).Replace(",", ".")
    End Function

    Private Function LispText(ByVal value As String) As String
        ' Nothing is returned as is. The string concatenation in FastDraw then treats it as empty.
        If value Is Nothing Then Return value
        ' Backslashes are doubled before quotes are escaped, so the backslashes added for quotes
        ' are not doubled again. For example, a"b\c becomes a\"b\\c.
        Return value.Replace("\", "\\").Replace("""", "\""")
    End Function

End Class
