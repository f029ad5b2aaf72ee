''' <summary>
''' Lets the user pick a library drawing from a category and subcategory tree loaded through
''' g_obj_MD, previews it, and returns it with its parameters. A caller picks a mode with
''' StartFromMacro, StartFromGlaze, StartWithParam or BlockSelect; each primes the selection fields
''' and opens the form modally. Load then runs Fill_TreeView, which roots the tree at the start
''' subcategory and nests Fill_Category and Fill_Drawings beneath it. Selecting a drawing node loads
''' its row into the Param fields and m_str_Parameters, and ShowPreview applies the three view
''' checkboxes. OK packs the result into txtTrans1 to txtTrans3. In drag mode, dragging the preview
''' instead writes the drawing and a filled script to TEMP.
''' </summary>
Public Class frmLib
    ''' <summary>
    ''' Created in New. AfterSelect hands it the selected drawing's bytes and takes back the preview
    ''' bitmap it renders.
    ''' </summary>
    Dim DWGBMP As deg2bmpClass

    Dim m_dts_ParamLanguage As DataSet
    ''' <summary>
    ''' Reassigned by BlockSelect and Fill_TreeView. After Fill_TreeView it holds only the current
    ''' category's undeleted subcategories, which Fill_Category walks and ItemDrag searches to
    ''' choose a template.
    ''' </summary>
    Dim m_dts_SubCategory As DataSet
    Dim m_dts_Category As DataSet
    ''' <summary>
    ''' Parameter substitution rows (ParamNr, ParamValue, SubValue) loaded by Fill_TreeView.
    ''' fill_parameters depends on it, so a drawing can only be previewed after the tree has been
    ''' filled.
    ''' </summary>
    Dim m_dts_ParamStringTable As DataSet
    Dim m_dts_SupplierExclusion As DataSet
    Dim m_dts_DrawingList_TvTreeView As DataSet
    ''' <summary>
    ''' Holds the currently selected drawing. Table 0 row 0 carries its names, category ids and
    ''' Param columns; table 1 row 0 column 3 holds the drawing's bytes, used for both the preview
    ''' and the file ItemDrag writes. fill_parameters reads the same row through the table name
    ''' "DrawingList".
    ''' </summary>
    Dim m_dts_DrawingListDWGBMP As DataSet

    ''' <summary>
    ''' m_bmp_Preview is the resized, unrotated preview, replaced and disposed on each drawing
    ''' selection. m_bmp_Preview1 is a fresh clone of it with the view checkboxes applied, shown in
    ''' PictureBox1.
    ''' </summary>
    Public m_bmp_Preview1 As Bitmap
    Public m_bmp_Preview As Bitmap
    ''' <summary>
    ''' Redimensioned to (0, 22) on each selection. Only row 0 is used: columns 1 to 22 hold the
    ''' substituted Param1..Param22 texts and column 0 stays empty. ItemDrag resolves [n]
    ''' placeholders against it.
    ''' </summary>
    Dim m_str_Parameters(,) As String

    ''' <summary>
    ''' Mode flags set by the Start methods. FromFrame stays True unless StartFromMacro,
    ''' StartFromGlaze or StartWithParam clears it, so it also holds for BlockSelect. While it
    ''' holds, the default view is forced and OK requires Param4 and Param5 above zero.
    ''' </summary>
    Dim FromMacroManager As Boolean = False
    Dim FromGlaze As Boolean = False
    Dim WithParam As Boolean = False
    Dim FromFrame As Boolean = True

    Public DwgName As String
    Public Profile As String
    Public CateName As String

    ''' <summary>
    ''' Preselection hand-off: BlockSelect and the Start methods fill these before ShowDialog,
    ''' Fill_TreeView and the fill helpers read them, and Load and OK clear most of them. SNode ends
    ''' up on the node to select: the matching subcategory from Fill_Category, then the first or
    ''' matching drawing from Fill_Drawings.
    ''' </summary>
    Public SDrawing As String
    Public SCategory As String
    Public SSubCategory As String
    Public SDrawingIDP As String
    ''' <summary>
    ''' "0" means start from SSubCategory. Any other non-empty value is itself the subcategory id
    ''' the tree is rooted at.
    ''' </summary>
    Public SPreCategory As String
    Public SNode As TreeNode


    ''' <summary>
    ''' Values from the selected drawing's row, set in AfterSelect and read by OK_Button_Click and
    ''' ShowPreview. Param2T is the raw Param2 column run through FixNullDouble and kept as text, so
    ''' an empty or null column reads "0".
    ''' </summary>
    Public Param1 As String
    Public Param2 As String
    Public Param2T As String
    Public Param4 As Double
    Public Param5 As Double
    Public Param6 As Double
    Public Param10
    Public Param11 As Double
    Public Param12 As Double
    Public Param13 As Double
    Public Param14 As Double
    Public Param15 As Double
    Public Param16 As Double
    Public Param17 As Double
    Public Param18 As Double
    Public Param21 As String
    Public Param22 As String

    ''' <summary>
    ''' Results for the caller after an OK close; their layout depends on FromMacroManager.
    ''' </summary>
    Public txtTrans1 As String = ""
    Public txtTrans2 As String = ""
    Public txtTrans3 As String = ""

    ''' <summary>
    ''' Message texts shown through MsgBox and Label1.
    ''' </summary>
    Dim txSelectBlock As String = "Block wählen: "
    Dim txNoBlock As String = "Kein Profil Block ausgewählt!"
    Dim txBlkNotFound As String = "Profil in der Datenbank nicht gefunden!"
    Dim txNotEnoughData As String = "Nicht genügend Daten, Objekt kann nicht verwendet werden"
    Dim txDragMode As String = "Drag-Modus aktiv: Ziehen Sie das Bild auf AutoCAD / LT"

    ''' <summary>
    ''' In macro mode the three outputs are the file name with ".dwg", the view index from
    ''' BildIndex, and Param1 joined to Param2 by "_". Otherwise txtTrans1 is the drawing name
    ''' without extension and txtTrans2 is 18 semicolon-separated values in fixed order, starting
    ''' with the view index and the profile name. A value's position is its only label, so
    ''' reordering or inserting shifts every later field; view 7 with profile P and Param1 A gives
    ''' "7;P;A;…".
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If FromMacroManager = True Then
            txtTrans1 = Param22 & ".dwg"
            txtTrans2 = BildIndex()
            txtTrans3 = Param1 & "_" & Param2
        Else
            txtTrans1 = Param22
            txtTrans2 = BildIndex() & ";" & Profile & ";" & Param1 & ";" & Param2 & ";" & Param4 & ";" & Param5 & ";" & _
                Param6 & ";" & Param10 & ";" & Param11 & ";" & Param12 & ";" & Param13 & ";" & Param14 & ";" & _
                Param15 & ";" & Param16 & ";" & Param17 & ";" & Param18 & ";" & Param21 & ";" & Param22
        End If

        ' Clearing the preselection means a reused instance opens on its registry or caller
        ' defaults rather than on this drawing.
        SDrawing = ""
        SCategory = ""
        SSubCategory = ""
        SDrawingIDP = ""
        SNode = Nothing

        ' Setting DialogResult before Close makes ShowDialog return OK to its caller.
        DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub


    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()

    End Sub

#Region "Vorschau- und Drag/Drop Ansichtsrichtung auswählen"

    ''' <summary>
    ''' CheckBox1 is the quarter turn: ShowPreview rotates by Rotate270FlipNone and the drag script
    ''' gets R = 90. While it is checked, the image indices of CheckBox2 and CheckBox3 are 1 and 0
    ''' instead of 0 and 1, so the two mirror boxes swap pictures. Each box then redraws from the
    ''' unrotated m_bmp_Preview.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged

        If CheckBox1.Checked = True Then
            CheckBox2.ImageIndex = 1
            CheckBox3.ImageIndex = 0
        Else
            CheckBox2.ImageIndex = 0
            CheckBox3.ImageIndex = 1
        End If

        ShowPreview()
    End Sub

    ''' <summary>
    ''' CheckBox2 mirrors horizontally: FlipX in the preview and H = -1 in the drag script.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        ShowPreview()
    End Sub

    ''' <summary>
    ''' CheckBox3 mirrors vertically: Rotate180FlipX in the preview equals a flip about the
    ''' horizontal axis, and the drag script gets V = -1.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        ShowPreview()
    End Sub
#End Region

    ''' <summary>
    ''' Empty strings here mean no preselection, so Fill_TreeView falls back to the registry values.
    ''' </summary>
    Sub New()
        InitializeComponent()
        DWGBMP = New deg2bmpClass
        SDrawing = ""
        SCategory = ""
        SSubCategory = ""
        SDrawingIDP = ""
        SPreCategory = ""
    End Sub

    Private Sub frmLib_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' OK stays disabled until AfterSelect accepts a drawing.
        OK_Button.Enabled = False
        Me.Visible = True
        Me.BringToFront()
        ' Fill_TreeView must run first, because it loads the datasets that selection and
        ' fill_parameters read.
        Fill_TreeView()
        ' Only BlockSelect sets SDrawing. The first assignment selects the subcategory node
        ' Fill_Category stored in SNode; AfterSelect then runs Fill_Drawings, which repoints SNode
        ' at the drawing whose id equals SDrawingIDP. Clearing and assigning again selects that
        ' drawing. The Nothing in between makes it a change even when SNode was not repointed, so
        ' AfterSelect loads it.
        If Not SDrawing = "" Then
            TreeView1.SelectedNode = SNode
            TreeView1.SelectedNode = Nothing
            TreeView1.SelectedNode = SNode
            SNode.EnsureVisible()
            TreeView1.Focus()
        End If
        ' Cleared so later Fill_Drawings calls stop steering SNode toward the preselected drawing.
        ' SSubCategory and SPreCategory keep their values.
        SDrawing = ""
        SCategory = ""
        SDrawingIDP = ""
        SNode = Nothing
    End Sub

#Region "Starten von der Bibliothek..."
    ''' <summary>
    ''' Macro mode: with no preselection the tree opens at the registry category and subcategory,
    ''' and OK returns the short three-part result.
    ''' </summary>
    Public Sub StartFromMacro()
        FromMacroManager = True
        FromFrame = False
        Label1.Visible = False
        Me.ShowDialog()
    End Sub

    ''' <summary>
    ''' SPreCategory "0" makes Fill_TreeView start from SSubCategory, which this method leaves as it
    ''' is.
    ''' </summary>
    Public Sub StartFromGlaze()
        FromGlaze = True
        FromFrame = False
        SPreCategory = "0"
        Label1.Visible = False
        Me.ShowDialog()
    End Sub

    ''' <summary>
    ''' Drag mode: CatNumber becomes both the start subcategory and SPreCategory, and SCategory "0"
    ''' makes Fill_TreeView read the category from that subcategory's row. OK is hidden because the
    ''' result leaves by dragging the preview.
    ''' </summary>
    Public Sub StartWithParam(ByVal CatNumber As String)
        WithParam = True
        FromFrame = False
        SSubCategory = CatNumber
        SCategory = "0"
        SPreCategory = CatNumber
        OK_Button.Visible = False
        Label1.Text = txDragMode
        ' Any exception from dbini is discarded and the dialog still opens.
        Try
            dbini()
        Catch ex As Exception

        End Try
        Me.ShowDialog()
    End Sub

    ''' <summary>
    ''' Lets the user pick a block reference in the active drawing of the running CAD application,
    ''' finds the library drawing behind it, and opens the dialog preselected on it. The dialog does
    ''' not open when the pick fails, when it is not a block reference, or when the lookup returns
    ''' Nothing. An empty lookup shows txBlkNotFound instead.
    ''' </summary>
    Public Sub BlockSelect()
        ' GetObject attaches to the already running application instance through COM.
        Dim objBRXApp As BricscadApp.AcadApplication = GetObject(Nothing, "BricscadApp.AcadApplication")
        Dim BRXDoc As BricscadApp.AcadDocument = objBRXApp.ActiveDocument
        Dim AcBlkRef As BricscadDb.AcadBlockReference = Nothing
        Dim RetPt As Object = Nothing
        '
        Dim AcBlk As BricscadDb.AcadBlock
        Dim athing
        Dim AcBlkRef2 As BricscadDb.AcadBlockReference
        Dim objects
        Dim erg() As DataRow

        Dim i As Integer

        Try
            ' GetEntity raises when the pick fails, for example when the user cancels. With no
            ' reference returned, the method ends quietly.
            BRXDoc.Utility.GetEntity(AcBlkRef, RetPt, "Block wählen: ")
        Catch ex As Exception
            If AcBlkRef Is Nothing Then Exit Sub
            MsgBox(txNoBlock, MsgBoxStyle.Critical)
        End Try

        If Not AcBlkRef.ObjectName = "AcDbBlockReference" Then
            MsgBox(txNoBlock, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' Dynamic block references carry an anonymous name, so EffectiveName gives the definition
        ' name. Appending ".dwg" first guarantees at least four characters, so Substring(0, 2)
        ' below cannot run past the end: a block named "A" gives "A.dwg" and the prefix "A.".
        SDrawing = AcBlkRef.Name & ".dwg"
        If AcBlkRef.IsDynamicBlock = True Then
            SDrawing = AcBlkRef.EffectiveName & ".dwg"
        End If
        ' For names starting "PR" or "*U", a nested TELVOVAN_DEF, TELVOVAN_DEF2 or TELVOVAN_DEF3
        ' reference with a PRF attribute overrides the drawing name. The last PRF found wins.
        Select Case SDrawing.Substring(0, 2)
            Case "PR", "*U"
                ' The nested references are read from the definition of the picked block, looked
                ' up by the reference's name.
                AcBlk = AcDoc.Blocks.Item(AcBlkRef.Name)
                For Each athing In AcBlk
                    If athing.ObjectName = "AcDbBlockReference" Then
                        AcBlkRef2 = CType(athing, BricscadDb.AcadBlockReference)
                        Select Case AcBlkRef2.Name.ToUpper
                            Case "TELVOVAN_DEF", "TELVOVAN_DEF2", "TELVOVAN_DEF3"
                                If AcBlkRef2.HasAttributes Then
                                    objects = AcBlkRef2.GetAttributes()
                                    For i = 0 To objects.Length - 1
                                        If objects(i).Tagstring = "PRF" Then
                                            Dim BName As String = objects(i).Textstring
                                            SDrawing = BName & ".dwg"
                                        End If
                                    Next
                                End If
                        End Select
                    End If
                Next
        End Select
        ' The drawing is looked up by file name; table 0 row 0 supplies its category, subcategory
        ' and drawing id.
        m_dts_DrawingListDWGBMP = g_obj_MD.DrawingLIBManager.getDrawingList_PD(SDrawing)
        ' Loaded unfiltered so the drawing's subcategory row is found whatever its category.
        m_dts_SubCategory = g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", "Deleted=0", DORNERIO.doSubCategoryManager.EnumdoSubCategoryOrder.SortedBySubCategories)
        If Not IsNothing(m_dts_DrawingListDWGBMP) Then
            If m_dts_DrawingListDWGBMP.Tables(0).Rows.Count > 0 Then
                SCategory = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("CategoryIDP")
                SSubCategory = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("SubCategoryIDP")
                SDrawingIDP = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("DrawingIDP").ToString
                erg = m_dts_SubCategory.Tables(0).Select("SubCategoryIDP=" & SSubCategory)
                ' SPreCategory becomes the parent of the drawing's subcategory. Fill_TreeView
                ' therefore roots the tree one level up, and Fill_Category, matching SSubCategory,
                ' marks the drawing's own subcategory as SNode. A non-empty SDrawingIDP also skips
                ' the Remarks redirect walk.
                SPreCategory = erg(0).Item("SubCategoryIDF")

                Me.ShowDialog()
            Else
                MsgBox(txBlkNotFound, MsgBoxStyle.Critical)

            End If
        End If

    End Sub
#End Region


    ''' <summary>
    ''' Rebuilds TreeView1 around a single root node for the start subcategory. The category comes
    ''' from SCategory or the registry, and the start subcategory from SPreCategory, SSubCategory or
    ''' the registry. Then come the redirect walk, the category lookup, the dataset loads and node
    ''' building. MvStep records the stage reached, so the one error message names where it stopped:
    ''' "FillTreeView - C5" means the start subcategory was not found in its category.
    ''' </summary>
    Private Sub Fill_TreeView()
        Dim lng_Category As String = ""
        Dim m_lng_Category As Int32 = 0
        Dim m_lng_SubCategory As Int32 = 0
        Dim str_Category As String = ""
        Dim Text2 As String = ""
        Dim Text As String = ""
        Dim erg() As DataRow
        Dim erg2() As DataRow
        Dim tempnode As Long
        Dim TempnodeF As Long
        Dim Temp As Integer
        Dim deleted As Boolean = False
        '
        Dim TN As TreeNode
        Dim CheckItem1 As String
        Dim CatName As String
        Dim CatNode As TreeNode
        '
        Dim mvsql As String = ""
        Dim mvSubCatF As String = ""
        Dim mvCatF As Int32 = 0
        Dim mvTreeNode As TreeNode
        Dim mvrowcount As Integer = 0
        Dim mvstr As String = ""
        Dim mvstr1 As String = ""
        Dim MvStep As String = "A"

        Me.PictureBox1.Image = Nothing
        Try

            ' An empty SCategory falls back to the stored registry value; a failed read leaves it
            ' empty.
            If SCategory = "" Then
                Try


                    lng_Category = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category")


                Catch exlr As Exception

                End Try
            Else
                lng_Category = SCategory
            End If

            If SPreCategory = "" Then
                Try
                    str_Category = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory")

                Catch exlr As Exception

                End Try
            Else
                ' With "0", SSubCategory is the start and also replaces SPreCategory, so the later
                ' Fill_Drawings calls see the real id.
                If SPreCategory = "0" Then
                    str_Category = SSubCategory
                    SPreCategory = SSubCategory
                Else
                    str_Category = SPreCategory
                End If
            End If
            MvStep = "B"
            ' Both values must now be numeric. An empty or non-numeric value throws, and the
            ' method ends with the step B message.
            m_lng_SubCategory = Convert.ToInt32(str_Category)
            m_lng_Category = Convert.ToInt32(lng_Category)
            '


            'Find SubCategoryIDF from Passed SubCategoryIDP
            If SPreCategory <> "" And SDrawingIDP = "" Then
                m_dts_SubCategory = g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", "Deleted=0", DORNERIO.doSubCategoryManager.EnumdoSubCategoryOrder.SortedBySubCategories)

                Do While m_lng_SubCategory > 0
                    TempnodeF = 0
                    erg2 = m_dts_SubCategory.Tables(0).Select("SubCategoryIDP = " & m_lng_SubCategory)
                    If erg2.Length > 0 Then
                        TempnodeF = erg2(0).Item("CategoryIDF")
                        If TempnodeF = 1 Then
                            Try

                                If Mid(Trim(erg2(0).Item("Remarks")), 1, 1) = "$" Then
                                    m_lng_SubCategory = CInt(Mid(Trim(erg2(0).Item("Remarks")), 4))
                                    If m_lng_SubCategory <= 0 Then m_lng_SubCategory = 0
                                Else
                                    m_lng_SubCategory = CInt(erg2(0).Item("Remarks"))
                                    If m_lng_SubCategory <= 0 Then m_lng_SubCategory = 0
                                End If
                            Catch ex As Exception
                                str_Category = m_lng_SubCategory
                                SSubCategory = m_lng_SubCategory
                                Exit Do

                            End Try
                        Else
                            str_Category = m_lng_SubCategory
                            SSubCategory = m_lng_SubCategory
                            Exit Do
                        End If
                    Else
                        Exit Do

                    End If
                Loop
            End If
            '-----------------------------------------------
            If lng_Category = "0" Or lng_Category = "" Then
                m_dts_SubCategory = g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", "Deleted=0", DORNERIO.doSubCategoryManager.EnumdoSubCategoryOrder.SortedBySubCategories)

                erg = m_dts_SubCategory.Tables(0).Select("SubCategoryIDP=" & str_Category)

                lng_Category = erg(0).Item("CategoryIDF")
                m_lng_Category = Convert.ToInt16(lng_Category)
            End If
            MvStep = "C"
            m_dts_ParamLanguage = g_obj_MD.ParameterLanguageManager.getParameterLanguageList


            MvStep = "C1"

            ' From here m_dts_SubCategory holds only this category's undeleted subcategories, the
            ' set Fill_Category and ItemDrag search.
            m_dts_SubCategory = g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", "CategoryIDF=" & lng_Category & " AND Deleted=0", DORNERIO.doSubCategoryManager.EnumdoSubCategoryOrder.SortedBySubCategories)
            MvStep = "C2"
            m_dts_Category = g_obj_MD.CategoryManager.getAllCategory_PDTreeview
            MvStep = "C3"
            m_dts_ParamStringTable = g_obj_MD.getAllParameterSubstitute
            MvStep = "C4"
            ' The root text combines the category name and the start subcategory name as "A | B";
            ' a missing row fails at step C5 or C7.
            erg = m_dts_SubCategory.Tables(0).Select("SubCategoryIDP=" & m_lng_SubCategory)
            MvStep = "C5"
            Text2 = erg(0).Item("Name")
            MvStep = "C6"
            erg = m_dts_Category.Tables(0).Select("CategoryIDP=" & m_lng_Category)
            MvStep = "C7"
            Text = erg(0).Item("CategoryName")
            MvStep = "C8"
            TreeView1.Nodes.Clear()
            MvStep = "D"
            ' The root's Tag is the bare subcategory id, with neither "|" nor "DWG", so selecting
            ' the root loads nothing in AfterSelect. A category with subcategories gets the
            ' children of the start subcategory nested below the root; otherwise drawings go
            ' straight under it.
            If m_dts_SubCategory.Tables(0).Rows.Count > 0 Then
                CatNode = New TreeNode
                CatNode.Text = Text & " | " & Text2
                CatNode.Tag = m_lng_SubCategory
                TreeView1.Nodes.Add(CatNode)
                Fill_Category(lng_Category, CatNode, m_lng_SubCategory)
                CatNode.Expand()
            Else
                CatNode = New TreeNode
                CatNode.Text = Text & " | " & Text2
                CatNode.Tag = m_lng_SubCategory
                TreeView1.Nodes.Add(CatNode)
                Fill_Drawings(m_lng_Category, m_lng_SubCategory, CatNode)
                CatNode.Expand()
            End If
            MvStep = "E"
            ' A start subcategory without children lists its drawings under the root and selects
            ' SNode, the first or preselected drawing. The Nothing in between forces AfterSelect
            ' even if that node was already selected.
            If CatNode.Nodes.Count = 0 Then
                Fill_Drawings(m_lng_Category, m_lng_SubCategory, CatNode)
                CatNode.Expand()
                TreeView1.SelectedNode = CatNode
                If Not SNode Is Nothing Then
                    TreeView1.SelectedNode = Nothing
                    TreeView1.SelectedNode = SNode
                    SNode.EnsureVisible()
                End If
            End If
            Exit Sub
        Catch ex As Exception
            MsgBox("FillTreeView - " & MvStep & ": " & Err.Description)

        End Try
    End Sub

    ''' <summary>
    ''' Recursively adds, depth first, every subcategory whose SubCategoryIDF equals
    ''' a_lng_SubCategoryIDF under a_nde_TreeNode, attaching each node's own children before the
    ''' node itself is added. The parameter m_dts_Category is the category id as text and hides the
    ''' field of that name. A node matching SSubCategory becomes SNode and is expanded and scrolled
    ''' into view.
    ''' </summary>
    Private Sub Fill_Category(ByVal m_dts_Category As String, ByRef a_nde_TreeNode As TreeNode, Optional ByVal a_lng_SubCategoryIDF As Long = 0)
        Dim i As Long = 0
        Dim erg() As DataRow

        Dim new_node As TreeNode = Nothing

        Me.PictureBox1.Image = Nothing

        Try
            erg = m_dts_SubCategory.Tables(0).Select("SubCategoryIDF=" & a_lng_SubCategoryIDF)

            If erg.Length > 0 Then

                For i = 0 To erg.Length - 1
                    new_node = New TreeNode
                    new_node.Text = erg(i).Item("Name")
                    ' The Tag holds "category | subcategory", for example "12 | 40". AfterSelect
                    ' splits it at "|" and converts "12 " and " 40" to 12 and 40.
                    new_node.Tag = m_dts_Category & " | " & erg(i).Item("SubCategoryIDP")
                    Fill_Category(m_dts_Category, new_node, erg(i).Item("SubCategoryIDP"))
                    a_nde_TreeNode.Nodes.Add(new_node)
                    System.Diagnostics.Debug.Print(erg(i).Item("SubCategoryIDP"))
                    ' In this comparison Nothing equals "", so an empty SSubCategory matches no
                    ' row.
                    If Not SSubCategory = Nothing Then

                        If SSubCategory = erg(i).Item("SubCategoryIDP") Then
                            SNode = new_node
                            new_node.Expand()
                            new_node.EnsureVisible()
                        End If
                    End If
                Next
            End If

            Exit Sub
        Catch ex As Exception
            ' Each recursion level has its own handler, so an error shows one message and stops
            ' only that level; nodes already added remain.
            MsgBox("FillCategory: " & Err.Description)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the children of a_nde_TreeNode, subcategory nodes included, with one node per
    ''' drawing of the given category and subcategory. When the query returns Nothing or no rows,
    ''' the node keeps its children.
    ''' </summary>
    Private Sub Fill_Drawings(ByVal a_lng_CategoryID As Long, ByVal a_lng_SubCategoryID As Long, ByRef a_nde_TreeNode As TreeNode)

        Dim i As Long
        Dim m_dts As DataSet

        Dim new_node As TreeNode
        Try

            ' While SPreCategory is still "0", the query asks for subcategory 0 instead of the
            ' given one.
            If SPreCategory = "0" Then
                m_dts = g_obj_MD.DrawingLIBManager.getDrawingList_PD(a_lng_CategoryID, 0)
            Else
                m_dts = g_obj_MD.DrawingLIBManager.getDrawingList_PD(a_lng_CategoryID, a_lng_SubCategoryID)

            End If

            If Not IsNothing(m_dts) Then
                If m_dts.Tables(0).Rows.Count > 0 Then
                    a_nde_TreeNode.Nodes.Clear()
                    For i = 0 To m_dts.Tables(0).Rows.Count - 1

                        new_node = New TreeNode
                        ' The display text drops ".dwg" or ".DWG". Replace is case-sensitive, so
                        ' "Door.Dwg" keeps its extension.
                        new_node.Text = Replace(Replace(m_dts.Tables(0).Rows(i).Item("NameOfDrawing"), ".dwg", ""), ".DWG", "")
                        ' The Tag is "DWG" plus the id, e.g. "DWG315"; AfterSelect strips the
                        ' first three characters to get 315.
                        new_node.Tag = "DWG" & m_dts.Tables.Item(0).Rows(i).Item("DrawingIDP") ' Drawing

                        ' SNode falls back to the first drawing and moves to the one whose id
                        ' equals SDrawingIDP, if there is one.
                        If i = 0 Then
                            SNode = new_node
                        End If


                        a_nde_TreeNode.Nodes.Add(new_node)

                        'Check if the selected Drawing from Bezeichnung is the same
                        If SDrawingIDP = m_dts.Tables.Item(0).Rows(i).Item("DrawingIDP").ToString Then
                            SNode = new_node
                        End If

                    Next

                End If
            End If
            Me.PictureBox1.Image = Nothing
            Exit Sub
        Catch ex As Exception
            MsgBox("FillDrawings: " & Err.Description)
        End Try


    End Sub


    ''' <summary>
    ''' Two kinds of node act here. A subcategory node (Tag with "|") gets its drawings loaded
    ''' beneath it. A drawing node (Tag with "DWG") becomes the current drawing, with preview,
    ''' parameters and OK state refreshed. The root node does nothing.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim m_lng_Category As Long
        Dim m_lng_Drawing As Long
        Dim m_lng_SubCategory As Long
        Dim m_bmp_Preview1 As Bitmap
        '
        Dim erg() As DataRow

        Me.PictureBox1.Image = Nothing

        If InStr(TreeView1.SelectedNode.Tag, "|") > 0 Then

            m_lng_Category = Mid(TreeView1.SelectedNode.Tag, 1, InStr(TreeView1.SelectedNode.Tag, "|") - 1)
            m_lng_SubCategory = Mid(TreeView1.SelectedNode.Tag, InStr(TreeView1.SelectedNode.Tag, "|") + 1)
            Fill_Drawings(m_lng_Category, m_lng_SubCategory, TreeView1.SelectedNode)


        End If

        If InStr(TreeView1.SelectedNode.Tag, "DWG") > 0 Then
            m_lng_Drawing = Mid(TreeView1.SelectedNode.Tag, 4)
            ' The lookup by numeric id returns a dataset shaped like the one BlockSelect gets by
            ' name.
            m_dts_DrawingListDWGBMP = g_obj_MD.DrawingLIBManager.getDrawingList_PD(m_lng_Drawing)
            If IsNothing(m_dts_DrawingListDWGBMP) = False Then

                If m_dts_DrawingListDWGBMP.Tables(0).Rows.Count > 0 Then
                    ' Zusätzl. Dim.
                    Dim mvb() As Byte
                    mvb = m_dts_DrawingListDWGBMP.Tables(1).Rows(0).Item(3)

                    Dim objIMS As New System.IO.MemoryStream
                    Dim m_bmp_SourceImage As Bitmap
                    Dim m_bmp_NewImage As Bitmap
                    ' Preview pipeline: DWGBMP renders the bytes, white and black are swapped, and
                    ' the result is saved as BMP into objIMS, read back and shrunk to fit 240
                    ' pixels. The stream stays open until resizeImage has copied the image,
                    ' because an Image created from a stream keeps reading that stream.
                    DWGBMP.GetDrawingPreview(Nothing, mvb)
                    m_bmp_SourceImage = DWGBMP.GetPicture
                    m_bmp_NewImage = Me.converttoblack(m_bmp_SourceImage)
                    m_bmp_NewImage.Save(objIMS, System.Drawing.Imaging.ImageFormat.Bmp)
                    Dim a_bmp_OriginalImage As Image = Image.FromStream(objIMS)

                    ' The previous preview is disposed before being replaced; ShowPreview only
                    ' ever works on clones of it.
                    If m_bmp_Preview IsNot Nothing Then m_bmp_Preview.Dispose()
                    m_bmp_Preview = Nothing
                    m_bmp_Preview = resizeImage(a_bmp_OriginalImage, 240)
                    a_bmp_OriginalImage.Dispose()
                    objIMS.Dispose()
                    m_bmp_NewImage.Dispose()

                    ' fill_parameters fills row 0, columns 1 to 22.
                    ReDim m_str_Parameters(0, 22)

                    fill_parameters(0)

                    Profile = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Name")
                    CateName = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("CategoryName")
                    Param2 = m_str_Parameters(0, 2)
                    Param2T = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param2") & "", 0)
                    DwgName = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("NameOfDrawing")
                    Param22 = Replace(Replace(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("NameOfDrawing"), ".dwg", ""), ".DWG", "")
                    ' Param21 defaults to "VKT" when the column is null or blank; fill_parameters
                    ' still takes the column as stored.
                    If IsDBNull(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param21")) Then
                        Param21 = "VKT"
                    Else
                        If Trim(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param21")) = "" Then
                            Param21 = "VKT"
                        Else
                            Param21 = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param21") & ""
                        End If
                    End If


                    Param5 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("param5"), 0)
                    Param6 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param6"), 0)
                    Param4 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param4"), 0)
                    Param11 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param11"), 0)
                    Param10 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param10"), 0)
                    Param12 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param12"), 0)
                    Param13 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param13"), 0)
                    Param14 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param14"), 0)
                    Param15 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param15"), 0)
                    Param16 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param16"), 0)
                    Param17 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param17"), 0)
                    Param18 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param18"), 0)
                    'Systemwert des Profiltyps ermitteln
                    Dim mvdts As DataSet
                    ' Param1 is the SubValue of the ParamNr 1 substitution row that matches the
                    ' stored value, or else the stored value itself; fill_parameters applies the
                    ' same rule to every column.
                    mvdts = g_obj_MD.getAllParameterSubstitute
                    erg = mvdts.Tables(0).Select("ParamNr=1 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param1") & "'")
                    If erg.Length > 0 Then
                        Param1 = erg(0).Item("SubValue") & ""
                    Else
                        Param1 = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param1") & ""
                    End If

                    ' Frame mode always starts with CheckBox1 and CheckBox3 checked, which is view
                    ' index 7 if CheckBox2 is off. Changing Checked raises the handlers, which
                    ' call ShowPreview before the explicit call below.
                    If FromFrame = True Then
                        CheckBox1.Checked = True
                        CheckBox3.Checked = True
                    End If

                    ShowPreview()

                    ' Set after ShowPreview so this decision wins: frame mode needs Param4 and
                    ' Param5 above zero, and every other mode enables OK.
                    If FromFrame = True Then
                        If Param4 > 0 And Param5 > 0 Then
                            OK_Button.Enabled = True
                        Else
                            OK_Button.Enabled = False
                            MsgBox(txNotEnoughData, MsgBoxStyle.Information)
                        End If
                    Else
                        OK_Button.Enabled = True
                    End If

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Turns a database value into a Double. DBNull, and anything whose Val is 0 ("", "0", "abc"),
    ''' gives DefaultValue; everything else goes through CDbl. Val only gates the conversion, and
    ''' the returned number comes from CDbl: "12.5" passes Val and is then parsed by CDbl.
    ''' </summary>
    Function FixNullDouble(ByVal vField As Object, Optional ByVal DefaultValue As Double = 0) As Double
        If IsDBNull(vField) Then
            Return DefaultValue
        Else
            If Val(vField) = Val("") Then
                Return DefaultValue
            Else
                Return CDbl(vField)
            End If
        End If
    End Function

#Region "Image resize and convert"
    ''' <summary>
    ''' Copies the bitmap pixel by pixel, turning opaque white (ARGB FFFFFFFF) into black and black
    ''' into white, and keeping every other colour. A white sheet with black lines becomes a black
    ''' sheet with white lines. GetPixel and SetPixel make the cost grow with the pixel count.
    ''' </summary>
    Private Function converttoblack(ByVal fr_bm As Bitmap) As Bitmap
        Dim new_bm As Bitmap
        Dim pixelcolor As Color
        Dim var_height, _
            var_width As Long

        new_bm = New Bitmap(fr_bm.Width, fr_bm.Height)
        For var_height = 0 To fr_bm.Height - 1
            For var_width = 0 To fr_bm.Width - 1
                pixelcolor = fr_bm.GetPixel(var_width, var_height)
                If pixelcolor.ToArgb = &HFFFFFFFF Then
                    pixelcolor = Color.Black

                ElseIf pixelcolor.ToArgb = Color.Black.ToArgb Then
                    pixelcolor = Color.White
                End If
                new_bm.SetPixel(var_width, var_height, pixelcolor)
            Next
        Next

        converttoblack = new_bm
    End Function
    ''' <summary>
    ''' Returns a copy that fits inside a sIze by sIze square with its aspect ratio kept; images
    ''' already inside keep their size. The dimension that exceeds sIze by more sets the scale: 480
    ''' x 300 at 240 exceeds by 240 and 60, so the width decides, the factor is 0.5 and the result
    ''' is 240 x 150. Any exception returns Nothing.
    ''' </summary>
    Function resizeImage(ByVal a_image As Image, ByVal sIze As Integer) As Image
        Dim tnPicture As Image
        Dim bmpPicture As Bitmap
        Dim CounterHeight As Double
        Dim CounterWidth As Double
        Dim aspectRatio As Double
        Dim intWidth As Integer
        Dim intHeight As Integer
        Try
            'Start with original image
            tnPicture = a_image
            bmpPicture = New Bitmap(tnPicture)
            CounterHeight = bmpPicture.Height
            CounterWidth = bmpPicture.Width
            'Check to see if it meets maximum dimension criteria
            If CounterWidth > sIze Or CounterHeight > sIze Then
                Dim Shrinker As Double
                Dim ratioX As Double
                Dim ratioY As Double
                'Resize Image to fit in picturesize variable
                '(which is a square that the image should fit inside)
                ratioX = CounterWidth - sIze
                ratioY = CounterHeight - sIze
                If ratioY > ratioX Then
                    Shrinker = sIze / CounterHeight
                Else
                    Shrinker = sIze / CounterWidth
                End If
                'Set the Width and Height
                CounterWidth = CounterWidth * Shrinker
                CounterHeight = CounterHeight * Shrinker
            End If
            intWidth = Convert.ToInt32(CounterWidth)
            intHeight = Convert.ToInt32(CounterHeight)
            ' GetThumbnailImage creates a new image, so disposing bmpPicture afterwards leaves the
            ' result intact; a_image is not disposed here.
            tnPicture = bmpPicture.GetThumbnailImage(intWidth, intHeight, Nothing, Nothing)
            bmpPicture.Dispose()
            resizeImage = tnPicture
        Catch
            resizeImage = Nothing
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Redraws PictureBox1 from a clone of m_bmp_Preview, so flips never build up on the stored
    ''' preview. The mirrors are applied before the quarter turn, in the order CheckBox2, CheckBox3,
    ''' CheckBox1. With all three checked, the image is mirrored both ways and then turned.
    ''' </summary>
    Private Sub ShowPreview()
        Me.PictureBox1.Image = Nothing
        m_bmp_Preview1 = m_bmp_Preview.Clone

        If CheckBox2.Checked = True Then
            m_bmp_Preview1.RotateFlip(RotateFlipType.RotateNoneFlipX)
        End If

        If CheckBox3.Checked = True Then
            m_bmp_Preview1.RotateFlip(RotateFlipType.Rotate180FlipX)
        End If

        If CheckBox1.Checked = True Then
            m_bmp_Preview1.RotateFlip(RotateFlipType.Rotate270FlipNone)
        End If

        Me.PictureBox1.Image = m_bmp_Preview1
        ' Macro mode always allows OK. In the other modes the button ends enabled exactly when
        ' Param4 is nonzero, and in frame mode AfterSelect overrides this afterwards.
        If FromMacroManager = True Then
            OK_Button.Enabled = True
        Else
            If Param2T <> "1" Or Param2T <> "8" Then OK_Button.Enabled = False Else OK_Button.Enabled = True
            If Param4 = 0 Then OK_Button.Enabled = False Else OK_Button.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' For each n from 1 to 22, looks up the substitution row with ParamNr n whose ParamValue
    ''' matches column "Param" &amp; n of row a_int_Index. It stores that row's SubValue, or the
    ''' stored value when no row matches, as text in m_str_Parameters(a_int_Index, n). Null columns
    ''' become "" through the &amp; "" concatenation.
    ''' </summary>
    Private Sub fill_parameters(ByVal a_int_Index As Integer)
        Dim erg() As DataRow

        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=1 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param1") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 1) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 1) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param1") & ""
        End If
        erg = Nothing


        ' Param2 is the only one AfterSelect copies out to a field; the others reach the caller
        ' only through the template placeholders.
        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=2 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param2") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 2) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 2) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param2") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=3 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param3") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 3) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 3) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param3") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=4 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param4") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 4) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 4) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param4") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=5 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param5") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 5) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 5) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param5") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=6 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param6") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 6) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 6) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param6") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=7 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param7") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 7) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 7) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param7") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=8 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param8") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 8) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 8) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param8") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=9 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param9") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 9) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 9) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param9") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=10 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param10") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 10) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 10) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param10") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=11 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param11") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 11) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 11) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param11") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=12 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param12") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 12) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 12) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param12") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=13 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param13") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 13) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 13) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param13") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=14 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param14") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 14) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 14) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param14") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=15 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param15") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 15) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 15) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param15") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=16 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param16") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 16) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 16) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param16") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=17 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param17") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 17) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 17) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param17") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=18 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param18") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 18) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 18) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param18") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=19 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param19") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 19) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 19) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param19") & ""
        End If
        erg = Nothing


        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=20 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param20") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 20) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 20) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param20") & ""
        End If
        erg = Nothing


        ' Unlike the Param21 field, no "VKT" default applies here, so a blank column leaves
        ' placeholder [21] empty.
        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=21 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param21") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 21) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 21) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param21") & ""
        End If
        erg = Nothing


        ' Column Param22 feeds only placeholder [22]; the Param22 field that OK returns is the
        ' drawing name instead.
        erg = m_dts_ParamStringTable.Tables(0).Select("ParamNr=22 AND ParamValue='" & m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param22") & "'")
        If erg.Length > 0 Then
            m_str_Parameters(a_int_Index, 22) = erg(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 22) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param22") & ""
        End If
        erg = Nothing


    End Sub

    ''' <summary>
    ''' Encodes the three view boxes as 1, plus 1 for CheckBox2, 2 for CheckBox3 and 4 for
    ''' CheckBox1. This gives 1 with none checked and 8 with all; CheckBox3 and CheckBox1 together
    ''' give 7. The conditions exclude each other, so at most one assignment runs.
    ''' </summary>
    Private Function BildIndex() As Byte
        'Kurzformen
        ' Sym X-Ch Y-Ch + Kurzbez
        '  1   2   3   4 
        ' 21, 22, 23, 24,
        'Produktion
        'Profilinfo  - 3D-View
        'Profilinfo  -   3     4
        '  5     6    7     8
        ' 25, 26, 27, 28
        ' 
        Dim RetVal As Byte = 1

        If CheckBox2.Checked = True And CheckBox3.Checked = False And CheckBox1.Checked = False Then RetVal = 2
        If CheckBox2.Checked = False And CheckBox3.Checked = True And CheckBox1.Checked = False Then RetVal = 3
        If CheckBox2.Checked = True And CheckBox3.Checked = True And CheckBox1.Checked = False Then RetVal = 4
        If CheckBox2.Checked = False And CheckBox3.Checked = False And CheckBox1.Checked = True Then RetVal = 5
        If CheckBox2.Checked = True And CheckBox3.Checked = False And CheckBox1.Checked = True Then RetVal = 6
        If CheckBox2.Checked = False And CheckBox3.Checked = True And CheckBox1.Checked = True Then RetVal = 7
        If CheckBox2.Checked = True And CheckBox3.Checked = True And CheckBox1.Checked = True Then RetVal = 8
        Return RetVal
    End Function

    ''' <summary>
    ''' Starts the drag only in drag mode, with the left button held and a drawing node selected.
    ''' The mirror boxes become -1 or 1 and the rotation box 90 or 0 for the script's "&amp;H &amp;V
    ''' &amp;R" line. ItemDrag then writes the files, and the drag carries TEMP\template.scr as a
    ''' file drop.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove

        If WithParam = False Then Exit Sub
        If MouseButtons = Windows.Forms.MouseButtons.Left Then

            If InStr(TreeView1.SelectedNode.Tag, "DWG") > 0 Then

                Dim H As String
                Dim V As String
                Dim R As String

                If CheckBox2.Checked = True Then
                    H = "-1"
                Else
                    H = "1"
                End If
                If CheckBox3.Checked = True Then
                    V = "-1"
                Else
                    V = "1"
                End If
                If CheckBox1.Checked = True Then
                    R = "90"
                Else
                    R = "0"
                End If
                ItemDrag(TreeView1.SelectedNode, m_str_Parameters, H, V, R)
                Dim vDropOutObjs(0) As String
                vDropOutObjs(0) = Environ("TEMP") & "\template.scr"
                Dim a_strdat_DropDataBRX As String() = vDropOutObjs
                Dim ado_DragObj As New DataObject
                ado_DragObj.SetData(DataFormats.FileDrop, a_strdat_DropDataBRX)
                ' DoDragDrop blocks until the drop finishes or is cancelled. The form then closes
                ' either way without setting DialogResult, so ShowDialog returns Cancel.
                Me.DoDragDrop(ado_DragObj, DragDropEffects.Move)
                Me.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the selected drawing's bytes to TEMP under its NameOfDrawing, overwriting any file of
    ''' that name, then turns a template script from the application folder into TEMP\template.scr.
    ''' Subcategories whose Remarks start with "$2" use template2.scr, which copies "&amp;H &amp;V
    ''' &amp;R" lines unchanged. All others use template.scr, where such a line becomes the H V R
    ''' values, e.g. "-1 1 90". If the chosen template is missing, no script is written, and the
    ''' drop refers to whatever TEMP\template.scr already holds.
    ''' </summary>
    Sub ItemDrag(ByVal TreeNode As TreeNode, ByVal m_str_Parameters As Array, _
           ByVal H As String, ByVal V As String, ByVal R As String)
        Dim temp = TreeNode

        ' The template follows the subcategory of the dragged drawing, which may not be the one
        ' the dialog opened with.
        Dim m_dts1 As Object = m_dts_SubCategory.Tables(0).Select("SubcategoryIDP=" & m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("SubCategoryIDP"))

        Dim BRXData() As Byte

        BRXData = m_dts_DrawingListDWGBMP.Tables(1).Rows(0).Item(3)

        Dim myFile As New System.IO.FileStream(Environ("TEMP") & "\" & m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("NameOfDrawing"), System.IO.FileMode.Create, System.IO.FileAccess.Write)
        myFile.Write(BRXData, 0, BRXData.GetUpperBound(0) + 1)
        myFile.Close()
        Dim SCRFILE As String
        Dim BVar As String
        ' With no row for that subcategory, the drawing file is written but no script.
        If m_dts1.Length <= 0 Then
            Exit Sub
        Else
            '  Welche Template wird herangezogen
            If Mid(Trim(m_dts1(0)("remarks") & ""), 1, 2) = "$2" Then '
                ' 2 richtungen und nicht Spiegelungen
                If Dir(Application.StartupPath & "\template2.scr") <> "" Then

                    ' File number 1 reads the template and 2 writes the script; both are closed
                    ' after the last line.
                    FileOpen(1, System.Windows.Forms.Application.StartupPath & "\template2.scr", OpenMode.Input)
                    FileOpen(2, Environ("TEMP") & "\template.scr", OpenMode.Output)
                    Do While Not EOF(1)
                        BVar = LineInput(1)
                        ' Each "[n]" is replaced by m_str_Parameters(0, n), one placeholder name
                        ' per pass together with all its copies, until no "[" is left. "_scale
                        ' [4]" with 1.5 in column 4 becomes "_scale 1.5". The text between the
                        ' brackets must be an index from 0 to 22.
                        Do While True
                            If InStr(BVar, "[") > 0 Then
                                SCRFILE = Mid(BVar, InStr(BVar, "[") + 1, InStr(BVar, "]") - InStr(BVar, "[") - 1)

                                BVar = Replace(BVar, "[" & SCRFILE & "]", m_str_Parameters(0, SCRFILE))
                            End If
                            If InStr(BVar, "[") <= 0 Then Exit Do
                        Loop
                        ' A line containing "&F" becomes two lines: "_insert" and the quoted path
                        ' made of TEMP, a backslash, and the node text, which is the drawing name
                        ' without extension.
                        If InStr(BVar, "&F") > 0 Then
                            PrintLine(2, "_insert")
                            PrintLine(2, """" & Environ("Temp") & "\" & temp.Text & """")
                        Else
                            PrintLine(2, BVar)
                        End If

                    Loop

                    FileClose(2)
                    FileClose(1)
                End If

            Else

                If Dir(Application.StartupPath & "\template.scr") <> "" Then

                    FileOpen(1, System.Windows.Forms.Application.StartupPath & "\template.scr", OpenMode.Input)
                    FileOpen(2, Environ("TEMP") & "\template.scr", OpenMode.Output)
                    Do While Not EOF(1)
                        BVar = LineInput(1)
                        ' Same placeholder substitution as in the "$2" branch.
                        Do While True
                            If InStr(BVar, "[") > 0 Then
                                SCRFILE = Mid(BVar, InStr(BVar, "[") + 1, InStr(BVar, "]") - InStr(BVar, "[") - 1)
                                BVar = Replace(BVar, "[" & SCRFILE & "]", m_str_Parameters(0, SCRFILE))
                            End If
                            If InStr(BVar, "[") <= 0 Then Exit Do
                        Loop
                        If InStr(BVar, "&F") > 0 Then
                            PrintLine(2, "_insert")
                            PrintLine(2, """" & Environ("Temp") & "\" & temp.Text & """")
                        ElseIf InStr(BVar, "&H &V &R") > 0 Then
                            PrintLine(2, H & " " & V & " " & R)

                        Else
                            PrintLine(2, BVar)
                        End If

                    Loop
                    FileClose(2)
                    FileClose(1)
                End If
            End If
        End If
    End Sub
End Class
