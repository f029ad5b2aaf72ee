' Builds the contents of the profile designer's tree views: a fixed function tree, a recursive
' tree of subcategories read from m_dts_SubCategory, and a list of drawings under a given node,
' with optional scaled preview images. Each kind of node is told apart by its Tag: function nodes
' carry a fixed keyword, subcategory nodes carry "category|subcategory", and drawing nodes carry
' "DWG" plus the drawing ID. Fill_Drawings rebuilds ImageListTreeview on each call and keeps index
' 0 for an empty picture, so every drawing's image index is shifted by one.
Imports CalneRex.IDS
Imports TELVOVAN.Base
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Interop.Common
Imports ZwSoft.ZwCAD.Runtime
Imports ZWCADHOSTAPP = ZwSoft.ZwCAD.ApplicationServices.Core.Application

Partial Public Class clsProfileDesigner
    Inherits UserControl

#Region "Fields"

#End Region

#Region "Methods"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' List-Root of Treeview is set: Bore, Welding, Cutting
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub Fill_TreeviewFunctions()
        ' Clearing first lets the tree be rebuilt at any time, and it ensures that Nodes(0) below
        ' refers to the root added next.
        TreeViewFunctions.Nodes.Clear()

        Dim trvRootFunctionNode As New TreeNode
        trvRootFunctionNode.Text = txBoreWelding
        ' Tags are fixed keywords, so they stay the same whatever text txBoreWelding and the other
        ' labels hold.
        trvRootFunctionNode.Tag = "BoreWelding"
        TreeViewFunctions.Nodes.Add(trvRootFunctionNode)

        Dim trvFunctionNode As New TreeNode
        trvFunctionNode.Text = txWelding
        trvFunctionNode.Tag = "Welding"
        ' Children go under Nodes(0), the single root, and no sort follows, so Welding, Bore, Slot
        ' is their display order.
        TreeViewFunctions.Nodes(0).Nodes.Add(trvFunctionNode)

        trvFunctionNode = New TreeNode
        trvFunctionNode.Text = txBore
        trvFunctionNode.Tag = "Bore"
        TreeViewFunctions.Nodes(0).Nodes.Add(trvFunctionNode)

        trvFunctionNode = New TreeNode
        trvFunctionNode.Text = txBoreLong
        ' The long-bore entry is tagged "Slot", not "Bore".
        trvFunctionNode.Tag = "Slot"
        TreeViewFunctions.Nodes(0).Nodes.Add(trvFunctionNode)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' The Subcategories of the Treeview are filled.
    ''' </summary>
    ''' <param name="a_lng_CategoryID">The IDF of a category</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub fill_Category(ByVal a_lng_CategoryID As Long, ByRef a_nde_TreeNode As TreeNode, Optional ByVal a_lng_SubCategoryIDF As Long = 0)

        Dim lngCounter As Long
        Dim trvNode As TreeNode
        ' Picks rows of this category whose SubCategoryIDF equals the parent ID, sorted by Name;
        ' the default 0 selects the top level. The IDs are Long values joined into the filter
        ' text, so the filter stays numeric.
        Dim arr_drwDrawings() As DataRow = m_dts_SubCategory.Tables(0).Select("CategoryIDF=" & a_lng_CategoryID & " AND SubCategoryIDF=" & a_lng_SubCategoryIDF, "Name")
        If arr_drwDrawings.Length > 0 Then
            For lngCounter = 0 To arr_drwDrawings.Length - 1
                trvNode = New TreeNode
                trvNode.Text = arr_drwDrawings(lngCounter)("Name")
                trvNode.Name = arr_drwDrawings(lngCounter)("Name")
                ' For example, category 5 and subcategory 12 give the tag "5|12".
                trvNode.Tag = a_lng_CategoryID & "|" & arr_drwDrawings(lngCounter)("SubCategoryIDP")
                ' Recursing with this row's SubCategoryIDP as the parent fills the node's children
                ' before it is attached; recursion stops where no row names it as parent.
                Call fill_Category(a_lng_CategoryID, trvNode, CLng(arr_drwDrawings(lngCounter)("SubCategoryIDP")))
                ' The Integer 0 is converted to the string key "0" for both the normal and the
                ' selected image.
                trvNode.ImageKey = 0
                trvNode.SelectedImageKey = 0
                a_nde_TreeNode.Nodes.Add(trvNode)
            Next
        End If

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' The Drawings are drawn in the Treeview.
    ''' </summary>
    ''' <param name="a_lng_CategoryID">The IDF of a category</param>
    ''' <param name="a_lng_SubCategoryID">The IDF of a subcategory</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub Fill_Drawings(ByVal a_lng_CategoryID As Long, ByVal a_lng_SubCategoryID As Long, ByRef a_nde_TreeNode As TreeNode)
        ' Fetches the drawings of a category and subcategory, replaces the children of the given
        ' node with one node per drawing, and, when Preview is set, adds a thumbnail for each.
        Dim _deg2BmpC As New deg2bmpClass
        Dim g As Graphics
        Dim lngCounter As Long
        Dim bmpPreview As Bitmap
        Dim ds As DataSet
        Dim trvNode As TreeNode

        Dim newBitmap As Bitmap
        Dim drawingImage As Image
        Dim CDrawingID As Long
        Dim drawingPreviewImage As Image

        Dim destRect As New Rectangle
        Dim newWidth As Integer
        Dim newHeight As Integer

        Debug.Print("Start: " & Format(Now, "mm:ss:fff"))
        Dim nodToSelect As TreeNode = Nothing

        Try
            Me.Cursor = Cursors.WaitCursor
            ' Updates are suspended here and resumed in Finally, so redraw comes back even after
            ' an exception.
            Me.TreeViewProfile.BeginUpdate()

            ds = g_obj_MD.DrawingLIBManager.getDrawingList(a_lng_CategoryID, a_lng_SubCategoryID)
            If Not IsNothing(ds) Then
                If ds.Tables(0).Rows.Count > 0 Then
                    ' -1 stands for no current drawing; a numeric CDrawing is the drawing ID to
                    ' match.
                    Dim dwgIDF As Long = -1
                    If IsNumeric(CDrawing) Then dwgIDF = CDrawing
                    ' Images and child nodes are cleared only when rows exist, so an empty result
                    ' leaves the old contents in place.
                    Me.ImageListTreeview.Images.Clear()
                    a_nde_TreeNode.Nodes.Clear()

                    'NONE Picture
                    'Init None-Picture for Drawings
                    ImageListTreeview.Images.Add(My.Resources.btnEmpty)
                    Debug.Print("Dataset loaded: " & Format(Now, "mm:ss:fff"))
                    For lngCounter = 0 To ds.Tables(0).Rows.Count - 1
                        trvNode = New TreeNode
                        ' Replace drops every ".dwg" or ".DWG", so "Plate.dwg" becomes "Plate";
                        ' other casings such as ".Dwg" remain.
                        trvNode.Text = Replace(Replace(CStr(ds.Tables(0).Rows(lngCounter)("NameOfDrawing")), ".dwg", ""), ".DWG", "")
                        trvNode.Name = trvNode.Text
                        CDrawingID = CLng((ds.Tables(0).Rows(lngCounter)("DrawingIDP")))
                        If dwgIDF = CDrawingID Then nodToSelect = trvNode
                        ' For example, drawing ID 42 gets the tag "DWG42".
                        trvNode.Tag = "DWG" & ds.Tables(0).Rows(lngCounter)("DrawingIDP")
                        Debug.Print("ImgA" & lngCounter.ToString & " " & Format(Now, "mm:ss:fff"))
                        If Preview Then
                            ' Preview bytes come from column 3 of table "dwg" at the same row
                            ' index as Tables(0), so both tables must hold their rows in the same
                            ' order.
                            Dim arr() As Byte = CType(ds.Tables("dwg").Rows(lngCounter).Item(3), Byte())
                            _deg2BmpC.GetDrawingPreview(, arr)
                            Debug.Print("ImgB" & lngCounter.ToString & " " & Format(Now, "mm:ss:fff"))
                            bmpPreview = _deg2BmpC.GetPicture
                            drawingPreviewImage = bmpPreview
                            ' The image is drawn inside a 32x32 area of this 34x34 bitmap, which
                            ' leaves a two-pixel strip on the right and bottom.
                            newBitmap = New Bitmap(34, 34)
                            Debug.Print("ImgC" & lngCounter.ToString & " " & Format(Now, "mm:ss:fff"))
                            drawingImage = drawingPreviewImage
                            g = Graphics.FromImage(newBitmap)
                            Try
                                Debug.Print("ImgD" & lngCounter.ToString & " " & Format(Now, "mm:ss:fff"))
                                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                                g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                                g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                                Debug.Print("ImgE" & lngCounter.ToString & " " & Format(Now, "mm:ss:fff"))
                                g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                                newWidth = 32
                                Dim scaleFactor As Double = bmpPreview.Width / bmpPreview.Height
                                ' The preview is scaled to fit 32 pixels and keeps its aspect ratio.
                                ' For example, a 64x32 preview gives a ratio of 2 and a height of 16.
                                newHeight = CInt(newWidth / scaleFactor)
                                ' A tall preview would overflow, so it is capped by height
                                ' instead: 32x64 gives ratio 0.5 and height 64, which becomes
                                ' height 32 and width 16.
                                If newHeight > 32 Then
                                    newHeight = 32
                                    newWidth = CInt(32 * scaleFactor)
                                End If
                                Dim adjust As Integer = CInt((32 - newHeight) / 2)
                                ' Centres the image: a 64x32 preview gives the rectangle (0, 8,
                                ' 32, 16), and a 32x64 preview gives (8, 0, 16, 32).
                                destRect = New Rectangle(CInt((32 - newWidth) / 2), adjust, newWidth, newHeight)
                                Dim srcRect As New Rectangle(0, 0, bmpPreview.Width, bmpPreview.Height)
                                Debug.Print("ImgF" & lngCounter.ToString & " " & Format(Now, "mm:ss:fff"))
                                g.DrawImage(drawingImage, destRect, srcRect, GraphicsUnit.Pixel)
                                ' The image lands at index lngCounter + 1, because index 0 holds
                                ' the empty picture.
                                ImageListTreeview.Images.Add(newBitmap)
                            Finally
                                g.Dispose()
                                ' Only the source preview is disposed; newBitmap stays in use by
                                ' the image list.
                                bmpPreview.Dispose()
                            End Try
                            Debug.Print("ImgG" & lngCounter.ToString & " " & Format(Now, "mm:ss:fff"))

                            'Set The Picture ImageIndex
                            trvNode.ImageIndex = lngCounter + 1 'Image shift cause of [None]
                            trvNode.SelectedImageIndex = lngCounter + 1
                        End If

                        a_nde_TreeNode.Nodes.Add(trvNode)
                    Next

                    ' Sorting happens after all nodes are added; each node keeps its own image
                    ' index, so thumbnails stay matched.
                    Call SortNodes(a_nde_TreeNode.Nodes, True)
                    a_nde_TreeNode.Expand()

                End If
            End If

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            ' Only ZwCAD runtime exceptions are caught and shown; any other exception passes on
            ' after Finally runs.
            MessageBox.Show(ex.Message)

        Finally
            ' Restoring the cursor here pairs it with the wait cursor set at the start of Try.
            Me.Cursor = Cursors.Default
            Me.TreeViewProfile.EndUpdate()
        End Try

    End Sub

#End Region

End Class
