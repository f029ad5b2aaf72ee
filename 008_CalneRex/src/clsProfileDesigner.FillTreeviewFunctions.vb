' Builds the profile designer's tree views: a fixed function tree, a recursive category tree read
' from a subcategory table, and drawing leaf nodes with optional thumbnail previews. fill_Category
' walks parent/child subcategory rows by calling itself and tags each node with both ids as
' "category|subcategory". Fill_Drawings loads the drawings for one category/subcategory pair,
' replaces the target node's children and appends thumbnails to the tree's image list, so its
' image indices depend on how many images were already loaded. Drawing updates are batched between
' BeginUpdate and EndUpdate, and the Finally block restores the cursor and update state.
Imports gGeneral = GrxCAD.ApplicationServices
Imports gDatabase = GrxCAD.DatabaseServices
Imports GrxCAD.GraphicsInterface
Imports gEditor = GrxCAD.EditorInput
Imports gRuntime = GrxCAD.Runtime
Imports gGeometry = GrxCAD.Geometry
Imports TVras

Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

#Region "Class Variables"

#End Region

#Region "Tree View stuff"

    ''' <summary>
    ''' Rebuilds the function tree as one root tagged "BoreWelding" with three children; the Tag
    ''' values, not the display texts, identify each function.
    ''' </summary>
    Private Sub Fill_TreeviewFunctions()
        Dim nTreeNode As TreeNode


        ' Clearing first keeps repeated calls from duplicating nodes and makes Nodes(0) below the
        ' root added next.
        TreeViewFunctions.Nodes.Clear()

        nTreeNode = New TreeNode
        nTreeNode.Text = txBoreWelding
        nTreeNode.Tag = "BoreWelding"
        TreeViewFunctions.Nodes.Add(nTreeNode)

        nTreeNode = New TreeNode
        nTreeNode.Text = txWelding
        nTreeNode.Tag = "Welding"
        TreeViewFunctions.Nodes(0).Nodes.Add(nTreeNode)

        nTreeNode = New TreeNode
        nTreeNode.Text = txBore
        nTreeNode.Tag = "Bore"
        TreeViewFunctions.Nodes(0).Nodes.Add(nTreeNode)

        nTreeNode = New TreeNode
        nTreeNode.Text = txBoreLong
        nTreeNode.Tag = "Slot"
        TreeViewFunctions.Nodes(0).Nodes.Add(nTreeNode)


    End Sub

    ''' <summary>
    ''' Adds subcategories under a_nde_TreeNode, depth-first: each child is filled with its own
    ''' children before it is attached. The default parent id 0 selects top-level rows, and a cycle
    ''' in parent ids would recurse without end.
    ''' </summary>
    Private Sub fill_Category(ByVal a_lng_CategoryID As Long, ByRef a_nde_TreeNode As TreeNode, Optional ByVal a_lng_SubCategoryIDF As Long = 0)
        Dim i As Long
        Dim nTreeNode As TreeNode
        ' For category 5 at top level the filter reads "CategoryIDF=5 AND SubCategoryIDF=0", and
        ' the matching rows come back sorted by Name.
        Dim lng_Rows() As DataRow = m_dts_SubCategory.Tables(0).Select("CategoryIDF=" & a_lng_CategoryID & " AND SubCategoryIDF=" & a_lng_SubCategoryIDF, "Name")

        If lng_Rows.Length > 0 Then
            For i = 0 To lng_Rows.Length - 1

                nTreeNode = New TreeNode
                nTreeNode.Text = lng_Rows(i)("Name")
                nTreeNode.Name = lng_Rows(i)("Name")
                ' For category 5 and subcategory 12 the tag is "5|12", which keeps both ids on the
                ' node.
                nTreeNode.Tag = a_lng_CategoryID & "|" & lng_Rows(i)("SubCategoryIDP")

                fill_Category(a_lng_CategoryID, nTreeNode, lng_Rows(i)("SubCategoryIDP"))

                ' ImageKey is a String, so VB converts 0 to the key "0".
                nTreeNode.ImageKey = 0
                nTreeNode.SelectedImageKey = 0

                a_nde_TreeNode.Nodes.Add(nTreeNode)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Replaces the children of a_nde_TreeNode with the drawings of one category/subcategory pair
    ''' and, when Preview is set, gives each one a thumbnail.
    ''' </summary>
    Private Sub Fill_Drawings(ByVal a_lng_CategoryID As Long, ByVal a_lng_SubCategoryID As Long, ByRef a_nde_TreeNode As TreeNode)

        Dim DeG2bmp As New deg2bmpClass
        Dim lng_DrawingIndex As Long
        Dim aImage As Bitmap
        Dim DrViewImg As Bitmap
        Dim g As Graphics

        Dim aDataSet As DataSet
        Dim aTreeNode As TreeNode
        Dim dwgimage As Image
        Dim destRec As Rectangle = New Rectangle
        Dim img() As Byte
        Dim TNSelect As TreeNode = Nothing

        'Reset
        Debug.Print("Start: " & Format(Now, "mm:ss:fff"))
        Try
            Me.Cursor = Cursors.WaitCursor
            TreeViewProfile.BeginUpdate()

            ' If no dataset or no rows comes back, the node's existing children are left
            ' untouched.
            aDataSet = g_obj_MD.DrawingLIBManager.getDrawingList(a_lng_CategoryID, a_lng_SubCategoryID)

            If Not IsNothing(aDataSet) Then
                If aDataSet.Tables(0).Rows.Count > 0 Then
                    Dim lng_SelectID As Long = -1
                    Dim lng_IDP As Long
                    If IsNumeric(CDrawing) Then lng_SelectID = CDrawing
                    ' The ImageList is shared by the whole tree, so new images are appended
                    ' after the thumbnails of any previously filled drawing node.
                    Dim int_ImageBase As Integer = ImageListTreeview.Images.Count

                    'add new nodes
                    a_nde_TreeNode.Nodes.Clear()
                    ' The base index holds the empty placeholder, so each thumbnail lands at base +
                    ' row index + 1, which is why ImageIndex below adds 1. This only lines up while every row
                    ' adds exactly one image.
                    ImageListTreeview.Images.Add(My.Resources.btnEmpty)
                    Debug.Print("Dataset loaded: " & Format(Now, "mm:ss:fff"))

                    For lng_DrawingIndex = 0 To aDataSet.Tables(0).Rows.Count - 1
                        aTreeNode = New TreeNode

                        ' Only the ".dwg" and ".DWG" spellings are removed; a mixed-case extension
                        ' such as ".Dwg" stays in the name.
                        aTreeNode.Text = Replace(Replace(aDataSet.Tables(0).Rows(lng_DrawingIndex)("NameOfDrawing"), ".dwg", ""), ".DWG", "")
                        aTreeNode.Name = aTreeNode.Text
                        lng_IDP = (aDataSet.Tables(0).Rows(lng_DrawingIndex)("DrawingIDP"))
                        If lng_SelectID = lng_IDP Then
                            TNSelect = aTreeNode
                        End If
                        ' The "DWG" prefix, for example "DWG42", tells drawing nodes apart from
                        ' the "category|subcategory" tags.
                        aTreeNode.Tag = "DWG" & aDataSet.Tables(0).Rows(lng_DrawingIndex)("DrawingIDP")

                        Debug.Print("ImgA" & lng_DrawingIndex.ToString & " " & Format(Now, "mm:ss:fff"))
                        If Preview Then
                            ' Column 3 of table "dwg" is read at the same row index as Tables(0),
                            ' so the two tables must be row-aligned.
                            img = CType(aDataSet.Tables("dwg").Rows(lng_DrawingIndex)(3), Byte())

                            Call DeG2bmp.GetDrawingPreview(Nothing, img)
                            Debug.Print("ImgB" & lng_DrawingIndex.ToString & " " & Format(Now, "mm:ss:fff"))

                            DrViewImg = CType(DeG2bmp.GetPicture, Bitmap)
                            dwgimage = DrViewImg

                            ' The canvas is 34x34, but the drawing is scaled into a box 32 pixels
                            ' wide.
                            aImage = New Bitmap(34, 34)
                            Debug.Print("ImgC" & lng_DrawingIndex.ToString & " " & Format(Now, "mm:ss:fff"))

                            Dim OrgImg As Image = dwgimage

                            g = Graphics.FromImage(aImage)
                            Debug.Print("ImgD" & lng_DrawingIndex.ToString & " " & Format(Now, "mm:ss:fff"))

                            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                            Debug.Print("ImgE" & lng_DrawingIndex.ToString & " " & Format(Now, "mm:ss:fff"))

                            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                            Dim intt As Integer = 32
                            Dim t, r As Integer
                            ' For a 400x200 source the ratio is 2, so t=16 and r=8, and the image
                            ' fills (0,8,32,16), centred vertically. For a 200x400 source t=64 and
                            ' r=-16, so the image is taller than the canvas and gets cropped.
                            t = System.Math.Round(intt / (dwgimage.Width / dwgimage.Height))
                            r = System.Math.Round((intt - t) / 2)

                            destRec = New Rectangle(0, r, intt, t)
                            Dim srcRect As New Rectangle(0, 0, dwgimage.Width, dwgimage.Height)

                            Debug.Print("ImgF" & lng_DrawingIndex.ToString & " " & Format(Now, "mm:ss:fff"))

                            g.DrawImage(OrgImg, destRec, srcRect, GraphicsUnit.Pixel)
                            ImageListTreeview.Images.Add(aImage)

                            g.Dispose()
                            Debug.Print("ImgG" & lng_DrawingIndex.ToString & " " & Format(Now, "mm:ss:fff"))

                            ' With base 10, the placeholder sits at 10 and row 0 gets index 11.
                            aTreeNode.ImageIndex = int_ImageBase + lng_DrawingIndex + 1
                            aTreeNode.SelectedImageIndex = int_ImageBase + lng_DrawingIndex + 1
                        End If

                        a_nde_TreeNode.Nodes.Add(aTreeNode)
                    Next

                    ' Sorting runs after the image indices are set, so reordering nodes does not
                    ' break their thumbnails.
                    SortNodes(a_nde_TreeNode.Nodes, True)
                    a_nde_TreeNode.Expand()
                End If
            End If
        Catch ex As gRuntime.Exception
            ' Only GrxCAD runtime exceptions are reported here. Any other exception propagates
            ' after the Finally block runs.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        Finally
            ' This runs even on error, so the cursor is reset and the BeginUpdate call is always
            ' balanced.
            Me.Cursor = Cursors.Default
            TreeViewProfile.EndUpdate()

        End Try
    End Sub


#End Region


End Class
