' Fills the profile designer's tree views: a fixed tree of welding and bore functions, a category
' tree built recursively from the subcategory table, and a list of drawings with optional scaled
' preview icons. fill_Category walks subcategory rows by parent id and attaches them under a given
' node. Fill_Drawings fetches the drawings for a category and subcategory pair and adds one child
' node per drawing. Each kind of node carries its key in the Tag in its own format: a plain
' function word, "categoryID|subcategoryID" or "DWG" plus the drawing id. Preview icons in
' ImageListTreeview are indexed by row position plus one, with index 0 the empty image, so the
' list and the nodes are rebuilt together.
Imports TormeRen.basInit



Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

#Region " Treeview "

    Private Sub Fill_TreeviewFunctions()

        Dim objNode As TreeNode

        ' Clearing first means Nodes(0) below is always the BoreWelding root added next, and
        ' repeated calls do not duplicate nodes.
        TreeViewFunctions.Nodes.Clear()

        'BoreWelding
        objNode = New TreeNode
        objNode.Text = txBoreWelding
        objNode.Tag = "BoreWelding"
        TreeViewFunctions.Nodes.Add(objNode)

        'Welding
        objNode = New TreeNode
        objNode.Text = txWelding
        objNode.Tag = "Welding"
        TreeViewFunctions.Nodes(0).Nodes.Add(objNode)

        'Bore
        objNode = New TreeNode
        objNode.Text = txBore
        objNode.Tag = "Bore"
        TreeViewFunctions.Nodes(0).Nodes.Add(objNode)

        'BoreLong
        objNode = New TreeNode
        objNode.Text = txBoreLong
        objNode.Tag = "Slot"
        TreeViewFunctions.Nodes(0).Nodes.Add(objNode)

    End Sub

    ''' <summary>
    ''' Children of a node are the rows whose SubCategoryIDF equals the parent's SubCategoryIDP, and
    ''' the default 0 selects the top level. Recursion stops at rows with no matching children.
    ''' </summary>
    Private Sub fill_Category(ByVal a_lng_CategoryID As Long, ByRef a_nde_TreeNode As TreeNode, Optional ByVal a_lng_SubCategoryIDF As Long = 0)

        Dim rowsSubCategory() As DataRow
        Dim objNode As TreeNode
        Dim i As Long

        ' The filter is built from Long values only, and the result is ordered by Name, so
        ' siblings appear alphabetically.
        rowsSubCategory = m_dts_SubCategory.Tables(0).Select("CategoryIDF=" & a_lng_CategoryID & " AND SubCategoryIDF=" & a_lng_SubCategoryIDF, "Name")

        If rowsSubCategory.Length > 0 Then

            For i = 0 To rowsSubCategory.Length - 1

                objNode = New TreeNode
                objNode.Text = rowsSubCategory(i).Item("Name")
                objNode.Name = rowsSubCategory(i).Item("Name")
                ' For example, category 5 and subcategory 12 give the tag "5|12".
                objNode.Tag = a_lng_CategoryID & "|" & rowsSubCategory(i).Item("SubCategoryIDP")

                ' Grandchildren are attached before this node joins its parent, so each subtree is
                ' complete when added.
                Call fill_Category(a_lng_CategoryID, objNode, rowsSubCategory(i).Item("SubCategoryIDP"))

                objNode.ImageKey = CStr(0)
                objNode.SelectedImageKey = CStr(0)

                a_nde_TreeNode.Nodes.Add(objNode)

            Next

        End If

    End Sub

    Private Sub Fill_Drawings(ByVal a_lng_CategoryID As Long, ByVal a_lng_SubCategoryID As Long, ByRef a_nde_TreeNode As TreeNode)

        Dim objdeg2bmpClass As New deg2bmpClass

        Dim dtsDwg As DataSet
        Dim objNode As TreeNode

        Dim Bitmap As System.Drawing.Bitmap
        Dim myimage As System.Drawing.Image
        Dim myimageA As System.Drawing.Image
        Dim myimageC As System.Drawing.Bitmap
        Dim myGraphics As System.Drawing.Graphics
        Dim rSource As Rectangle
        Dim rDestination As New Rectangle
        Dim lngDwgIDP As Long

        Dim bytImage() As Byte

        Dim i As Long

        Debug.Print("Start: " & Format(Now, "mm:ss:fff"))
        Dim n_CurrentDwgImageNode As TreeNode = Nothing

        Try
            Me.Cursor = Cursors.WaitCursor

            TreeViewProfile.BeginUpdate()

            dtsDwg = basInit.g_obj_MD.DrawingLIBManager.getDrawingList(a_lng_CategoryID, a_lng_SubCategoryID)

            If Not IsNothing(dtsDwg) Then

                If dtsDwg.Tables(0).Rows.Count > 0 Then

                    Dim i_CurrentDwgIDP As Long = -1

                    If IsNumeric(CDrawing) Then i_CurrentDwgIDP = CDrawing

                    ' Both are cleared together so that row i's icon sits at image index i + 1,
                    ' behind the empty image added at index 0.
                    ImageListTreeview.Images.Clear()
                    a_nde_TreeNode.Nodes.Clear()

                    ImageListTreeview.Images.Add(My.Resources.btnEmpty)
                    Debug.Print("Dataset loaded: " & Format(Now, "mm:ss:fff"))

                    For i = 0 To dtsDwg.Tables(0).Rows.Count - 1

                        objNode = New TreeNode
                        ' Only the exact ".dwg" and ".DWG" endings are removed. Other casings stay
                        ' in the text.
                        objNode.Text = Replace(Replace(dtsDwg.Tables(0).Rows(i).Item("NameOfDrawing"), ".dwg", ""), ".DWG", "")
                        objNode.Name = objNode.Text

                        lngDwgIDP = dtsDwg.Tables(0).Rows(i).Item("DrawingIDP")

                        If i_CurrentDwgIDP = lngDwgIDP Then n_CurrentDwgImageNode = objNode

                        objNode.Tag = "DWG" & dtsDwg.Tables(0).Rows(i).Item("DrawingIDP")

                        Debug.Print("ImgA" & i.ToString & " " & Format(Now, "mm:ss:fff"))

                        If Preview Then

                            ' Reads column 3 of the "dwg" table with the same row index i, so that
                            ' table must list rows in the same order as Tables(0).
                            bytImage = dtsDwg.Tables("dwg").Rows(i).Item(3)

                            objdeg2bmpClass.GetDrawingPreview(Nothing, bytImage)

                            Debug.Print("ImgB" & i.ToString & " " & Format(Now, "mm:ss:fff"))

                            Bitmap = objdeg2bmpClass.GetPicture

                            myimageA = Bitmap

                            ' The canvas is 34 by 34 pixels, while the drawing is scaled to 32
                            ' pixels wide.
                            myimageC = New System.Drawing.Bitmap(34, 34)

                            Debug.Print("ImgC" & i.ToString & " " & Format(Now, "mm:ss:fff"))

                            myimage = myimageA

                            myGraphics = System.Drawing.Graphics.FromImage(myimageC)

                            Debug.Print("ImgD" & i.ToString & " " & Format(Now, "mm:ss:fff"))

                            myGraphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                            myGraphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                            myGraphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

                            Debug.Print("ImgE" & i.ToString & " " & Format(Now, "mm:ss:fff"))

                            myGraphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

                            Dim IconSize As Integer = 32

                            ' The aspect ratio is kept and the image is centred vertically. A
                            ' 200x100 preview gives height 16 and offset 8, so it is drawn at (0,
                            ' 8, 32, 16). A 100x200 preview gives height 64 and offset -16, and
                            ' the overflow is clipped.
                            Dim CalculatedHeight As Integer = CInt(IconSize / (myimageA.Width / myimageA.Height))
                            Dim Dif As Integer = CInt((IconSize - CalculatedHeight) / 2)

                            rDestination = New Rectangle(0, Dif, IconSize, CalculatedHeight)

                            rSource = New Rectangle(0, 0, myimageA.Width, myimageA.Height)

                            Debug.Print("ImgF" & i.ToString & " " & Format(Now, "mm:ss:fff"))

                            myGraphics.DrawImage(myimage, rDestination, rSource, GraphicsUnit.Pixel)
                            ImageListTreeview.Images.Add(myimageC)
                            myGraphics.Dispose()
                            Bitmap.Dispose()
                            Debug.Print("ImgG" & i.ToString & " " & Format(Now, "mm:ss:fff"))

                            ' When Preview is off, no index is set here.
                            objNode.ImageIndex = i + 1
                            objNode.SelectedImageIndex = i + 1

                        End If

                        a_nde_TreeNode.Nodes.Add(objNode)

                    Next

                    ' Sorting happens after images are assigned, and each index stays with its
                    ' node.
                    SortNodes(a_nde_TreeNode.Nodes, True)

                    a_nde_TreeNode.Expand()

                End If

            End If

        Catch ex As Exception

            ' Errors are only shown to the user, and any nodes added before the failure remain in
            ' the tree.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)

        Finally

            Me.Cursor = Cursors.Default
            ' BeginUpdate is called inside the Try, so this always pairs with it and the cursor is
            ' restored even after an error.
            TreeViewProfile.EndUpdate()

        End Try

    End Sub


#End Region

#Region " Variables "

#End Region

End Class
