' Sets up the profile designer control. The constructor creates the helper objects, builds the
' table of parameter captions and restores saved settings from the current user's registry. The
' Load handler then fills the profile tree, the function tree, the distribution combo box and the
' favorites list. All registry paths are built from PrgName, which SaveSettings and GetSettings
' copy into ProgName before use. Favorites come from an XML DataSet and are matched against the
' category DataSets that PrepareTreeViewProfile loads, so the tree has to be prepared first.
' JumpToDWG looks up a drawing by name, copies its parameters into shared fields and selects its
' node in the tree.
Imports System.Xml
Imports Microsoft.Win32
Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

    Public RestoreMe As Boolean = False
    Dim blnMoving As Boolean = False

    ''' <summary>
    ''' When True, JumpToDWG runs Button3_Click once after selecting the drawing and then sets this
    ''' back to False; otherwise it only shows the preview.
    ''' </summary>
    Public AutoEx As Boolean = False
    Dim Auswahl As Integer = 0
    Dim DrawView As Boolean = False
    Private WithEvents ClsFuncS As clsSlot
    Private WithEvents ClsOptions As clsBoreOptions
    Private WithEvents ClsFuncW As clsWelding
    Dim SubCategoryId As Integer = 0
    Dim CategoryId As Integer = 0
    ''' <summary>
    ''' Key of the last selected tree node, saved to and read from the registry;
    ''' Fill_TreeViewProfile takes the part after "|" as the subcategory id.
    ''' </summary>
    Dim CNode As String = ""
    Dim CDrawing As String = ""
    Dim PrgName As String = ""
    ''' <summary>
    ''' Starts True and becomes False only when the registry value "Preview" reads "False". It
    ''' decides the tree's image list, its item height and the 42 pixel text shift in DrawNode.
    ''' </summary>
    Dim Preview As Boolean = True
    ''' <summary>
    ''' Path of the favorites XML file, set in LoadFavorites before CreateXmlFavorites writes to it.
    ''' </summary>
    Dim xmlDb As String = ""
    ''' <summary>
    ''' Has 22 slots, with index 0 left empty so that index n holds the caption for parameter n (for
    ''' example, 7 holds txParam7).
    ''' </summary>
    Dim ParamsNames(21) As String
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ClsFunc = New clsBore
        ClsFuncS = New clsSlot
        ClsOptions = New clsBoreOptions
        ClsFuncW = New clsWelding
        DWGBMP = New deg2bmpClass
        RsXml = New DataSet
        ' The name is read after InitializeComponent has run. PrgName must be set before
        ' GetSettings, because every registry key below is built from it.
        PrgName = "TELVOVAN-Tools\" & Me.Name
        GetParamNames()
        dbini()
        GetSettings()
    End Sub

    Private Sub clsProfileDesigner_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Order matters here: PrepareTreeViewProfile loads m_dts_SubCategory and m_dts_Category,
        ' which LoadFavorites then queries.
        PrepareTreeViewProfile()
        Fill_TreeviewFunctions()
        FillCombo()
        LoadFavorites()
        ' Assigned last, so this default is what the box shows once loading finishes, whatever
        ' value it had before.
        TextBoxDist1.Text = "120"

    End Sub
    ' set the data from last quiet
    Private Sub SaveSettings()
        Dim ctl As Control

        ' ProgName is assigned first because the key paths below are built from it.
        ProgName = PrgName
        ' Each top-level control is passed twice, once for each second argument. Only this
        ' control's own Controls collection is walked here.
        For Each ctl In Controls
            SaveControls(ctl, 64)
        Next

        For Each ctl In Controls
            SaveControls(ctl, 1983)
        Next

        ' CNode and CDrawing are stored as values under the program's key so that GetSettings can
        ' read them back.
        basRegistry.set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\CNode", CNode)
        basRegistry.set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\CDrawing", CDrawing)

    End Sub
    ' get the data from last quiet
    Private Sub GetSettings()
        Dim ctl As Control
        ProgName = PrgName
        For Each ctl In Controls
            ' Unlike SaveSettings, only one reading pass is made, using the first of the two
            ' arguments.
            ReadControls(ctl, 64)
        Next

        RestoreToolstrips(ToolStripContainer1)

        CNode = basRegistry.read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\CNode")
        CDrawing = basRegistry.read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\CDrawing")
        Dim fa As String
        fa = basRegistry.read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\Favorites")
        ' Only the exact string "False" unchecks the menu item; any other value, including an
        ' empty one, leaves it as designed.
        If fa = "False" Then WerkzeugkästenAnzeigenToolStripMenuItem.Checked = False
        Dim pw As String
        pw = basRegistry.read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\Preview")
        If pw = "False" Then
            Preview = False
            VorschauAnzeigenToolStripMenuItem.Checked = False
        End If
        ' These menu checks follow the collapsed state the split panels have after the restore
        ' steps above.
        If SplitContainer1.Panel2Collapsed = True Then
            DetailbereichAnzeigenToolStripMenuItem.Checked = False
        End If
        If SplitContainerTv2.Panel1Collapsed = True Then
            FavoritenAnzeigenToolStripMenuItem.Checked = False
        End If
    End Sub
    Private Sub FillCombo()
        ' The list is cleared first, so calling this again does not add duplicate entries. Index 0
        ' selects txAllocate.
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add(txAllocate)
        ComboBox1.Items.Add(txRestLeft)
        ComboBox1.Items.Add(txRestRight)
        ComboBox1.Items.Add(txLeftRight)
        ComboBox1.SelectedIndex = 0

    End Sub
    Private Sub GetParamNames()
        ParamsNames(0) = ""
        ParamsNames(1) = txMaterial
        ParamsNames(2) = txUnit
        ParamsNames(3) = txDescr
        ParamsNames(4) = txWidth
        ParamsNames(5) = txHeight
        ParamsNames(6) = txWeight
        ParamsNames(7) = txParam7
        ParamsNames(8) = txParam8
        ParamsNames(9) = txParam9
        ParamsNames(10) = txFlat
        ParamsNames(11) = txBridge
        ParamsNames(12) = txRad
        ParamsNames(13) = txSurface
        ParamsNames(14) = txW1
        ParamsNames(15) = txW2
        ParamsNames(16) = txW3
        ParamsNames(17) = txFlatLeft
        ParamsNames(18) = txFlatRight
        ParamsNames(19) = txParam19
        ParamsNames(20) = txParam20
        ParamsNames(21) = txForm
    End Sub
    Private Sub LoadFavorites()
        ' fill favorites tv only , to avoid complexity inside the new class
        Dim Descr As String
        Dim CateId As Integer
        Dim SubCateId As Integer
        Dim FDrawings() As DataRow
        Dim FCategories() As DataRow
        Dim lstvItem As ListViewItem


        Dim SubCategory As String


        ListViewFavorites.Items.Clear()
        ListViewFavorites.Columns(0).Text = txFavorites
        ListViewFavorites.Columns(0).Width = 300
        ' A width of zero hides the second column, which holds only the subcategory id.
        ListViewFavorites.Columns(1).Width = 0

        Dim row As DataRow
        Dim i As Integer
        Try
            xmlDb = basRegistry.read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\xmlpath")
            ' When no path is stored, the file is expected under the common application data
            ' folder.
            If xmlDb = "" Then xmlDb = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\PD-Favorites.xml"
            ' If the file exists, its path is written back to the registry, and the key is created
            ' first when OpenSubKey returns Nothing. If the file is missing, an empty favorites
            ' file is created at this path instead.
            If System.IO.File.Exists(xmlDb) Then
                Dim rk As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CALDATEC\" & ProgName)
                If Not rk Is Nothing Then
                    rk.Close()
                    basRegistry.set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\xmlpath", xmlDb)
                Else
                    basRegistry.create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName)
                    basRegistry.set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\xmlpath", xmlDb)
                End If
            Else
                CreateXmlFavorites()
            End If
            ' A fresh DataSet replaces whatever an earlier call had loaded.
            RsXml = New DataSet
            RsXml.ReadXml(xmlDb)

            ' Each favorite is resolved through its subcategory, and rows without a matching
            ' subcategory are skipped. Example: SubCategoryID 12 with Name "X" selects
            ' SubCategoryIDP=12, follows its CategoryIDF to the category name "C", and adds "C -
            ' X" with Tag "12". If no category matches, the text becomes " - X".
            For i = 0 To RsXml.Tables("tbFavorites").Rows.Count - 1
                row = RsXml.Tables("tbFavorites").Rows.Item(i)
                SubCateId = row("SubCategoryID")
                Descr = row("Name")
                FDrawings = m_dts_SubCategory.Tables(0).Select("SubCategoryIDP=" & SubCateId.ToString)
                If FDrawings.Count > 0 Then
                    SubCategory = FDrawings(0)("Name")

                    CateId = FDrawings(0)("CategoryIDF")
                    Dim CateName As String = ""
                    FCategories = m_dts_Category.Tables(0).Select("CategoryIDP=" & CateId.ToString)
                    If FCategories.Count > 0 Then
                        CateName = FCategories(0)("CategoryName")
                    End If
                    lstvItem = New ListViewItem()
                    lstvItem.Text = CateName & " - " & Descr
                    lstvItem.Tag = SubCateId.ToString
                    lstvItem.SubItems.Add(SubCateId.ToString)
                    ListViewFavorites.Items.Add(lstvItem)
                End If
            Next
        Catch ex As System.Exception
            ' Any failure, including one rethrown by CreateXmlFavorites, is reported in a modal
            ' box. Items added before the failure stay in the list.
            MsgBox(txXmlFail & ": " & Err.Description, MsgBoxStyle.SystemModal, txProfiledesigner)
        End Try
    End Sub
    ''' <summary>
    ''' Writes an empty tbFavorites table together with its schema, so that the ReadXml call in
    ''' LoadFavorites finds the table with zero rows.
    ''' </summary>
    Private Sub CreateXmlFavorites()
        Dim dts As New DataSet
        Try
            'Schema erzeugen / Create Schema
            dts.Tables.Add(New DataTable("tbFavorites"))
            With dts.Tables("tbFavorites")
                .Columns.Add(New DataColumn("Id", GetType(System.Int32)))
                .Columns.Add(New DataColumn("SubCategoryID", GetType(System.Int32)))
                .Columns.Add(New DataColumn("Name", GetType(System.String)))
                .Columns.Add(New DataColumn("ChangeDate", GetType(System.DateTime)))
                .Columns.Add(New DataColumn("Usr", GetType(System.String)))
                ' Id numbers new rows starting at 1.
                .Columns(0).AutoIncrement = True
                .Columns(0).AutoIncrementSeed = 1
            End With
            dts.WriteXml(xmlDb, XmlWriteMode.WriteSchema)
        Catch ex As System.Exception
            ' Rethrown so that the handler in LoadFavorites reports the error.
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' strName has to be the full manifest resource name. The icon is decoded from the resource
    ''' stream into a new Bitmap.
    ''' </summary>
    Public Function GetEmbeddedIcon(ByVal strName As String) As Bitmap

        Dim curAsm As Reflection.Assembly
        Dim objStream As System.IO.Stream

        ' Get the current executing assembly

        curAsm = Reflection.Assembly.GetExecutingAssembly

        ' Get a stream pointing at the icon resource in the assembly
        objStream = curAsm.GetManifestResourceStream(strName)

        'Return the icon
        Return (New System.Drawing.Bitmap(objStream))

    End Function

    ''' <summary>
    ''' Searches the child nodes depth first for the node whose tag ends in the wanted subcategory
    ''' id, selects it, and then selects its first drawing child. The search stops once
    ''' m_bln_DrawingFound is set, or when a child tag contains "DWG", which marks the drawing
    ''' level. a_lng_CategoryIDP is only passed down unchanged.
    ''' </summary>
    Private Sub SelectSubCategory(ByVal a_lng_CategoryIDP As Long, _
                                  ByVal a_nde_CateNode As TreeNode, _
                                  ByVal a_lng_SubCategoryID As Long)
        Dim i As Integer = 0
        Dim j As Integer = 0

        For i = 0 To a_nde_CateNode.Nodes.Count - 1
            If m_bln_DrawingFound = True Then
                Exit Sub
            End If
            If InStr(a_nde_CateNode.Nodes.Item(i).Tag, "DWG") > 0 Then
                Exit Sub
            End If
            ' The id is the text after the first "|". For "5|17", InStr gives 2, so Mid starts at
            ' 3 and yields 17. A tag without "|" is parsed whole, because InStr returns 0 and Mid
            ' then starts at 1.
            If CLng(Mid(a_nde_CateNode.Nodes.Item(i).Tag, (InStr(a_nde_CateNode.Nodes.Item(i).Tag, "|") + 1))) = a_lng_SubCategoryID Then
                TreeViewProfile.SelectedNode = a_nde_CateNode.Nodes.Item(i)
                For j = 0 To a_nde_CateNode.Nodes.Item(i).Nodes.Count - 1
                    m_bln_DrawingFound = True
                    If InStr(a_nde_CateNode.Nodes.Item(i).Nodes(j).Tag, "DWG") > 0 Then
                        TreeViewProfile.SelectedNode = a_nde_CateNode.Nodes.Item(i).Nodes(j)
                        m_bln_DrawingFound = True
                        Exit Sub
                    End If
                Next
            Else
                SelectSubCategory(a_lng_CategoryIDP, a_nde_CateNode.Nodes.Item(i), a_lng_SubCategoryID)
            End If
        Next
    End Sub

    '
    ' sucht nach übergebenem Profil - 
    '
    Public Function JumpToDWG(ByVal a_str_DWGNAme As String) As Boolean
        ' Without g_obj_MD nothing is looked up and the function returns False.
        If g_obj_MD Is Nothing Then
        Else
            ' Any "$" in the name is turned into a space before the lookup.
            m_dts_DrawingListDWGBMP = g_obj_MD.DrawingLIBManager.getDrawingList_PD(Replace(a_str_DWGNAme, "$", " "))
            If Not IsNothing(m_dts_DrawingListDWGBMP) Then
                ' Table 0 holds the drawing row and table 1 holds the preview bytes, taken from
                ' column index 3 of its first row.
                If m_dts_DrawingListDWGBMP.Tables(0).Rows.Count > 0 Then
                    Call GetPreview(CType(m_dts_DrawingListDWGBMP.Tables(1).Rows(0).Item(3), Byte()))
                    Profile = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Name")
                    CateName = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("CategoryName")
                    ' Param2 comes from the current parameter array, not from the drawing row.
                    Param2 = m_str_Parameters(0, 2)
                    ' Appending "" turns a DBNull value into an empty string before FixNullDouble
                    ' applies its default of 0.
                    Param2T = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param2") & "", 0)
                    DwgName = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("NameOfDrawing")
                    ' Removes only the lower-case or upper-case extension, so "A.dwg" becomes "A",
                    ' while a mixed-case ".Dwg" stays.
                    Param22 = Replace(Replace(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("NameOfDrawing"), ".dwg", ""), ".DWG", "")
                    ' A null or blank Param21 falls back to "VKT".
                    If IsDBNull(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param21")) Then
                        Param21 = "VKT"
                    ElseIf Trim(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param21")) = "" Then
                        Param21 = "VKT"
                    Else
                        Param21 = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param21") & ""
                    End If
                    Param5 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("param5"), 0)
                    Param4 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param4"), 0)
                    Param11 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param11"), 0)
                    Param10 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param10"), 0)
                    Param12 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param12"), 0)
                    Param1 = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param1") & ""
                    Param14 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param14"), 0)
                    Param15 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param15"), 0)
                    Param16 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param16"), 0)
                    Param17 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param17"), 0)
                    Param18 = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param18"), 0)
                    ' Cleared before the search so that the loop below can stop as soon as the
                    ' flag is set during selection.
                    m_bln_DrawingFound = False

                    If Me.TreeViewProfile.Nodes.Count > 0 Then
                        For k As Integer = 0 To TreeViewProfile.Nodes.Count - 1

                            If m_bln_DrawingFound = True Then Exit For
                            ' Top-level node tags hold CategoryIDP, as set in FillTreeview, so
                            ' only the drawing's own category is searched.
                            If Me.TreeViewProfile.Nodes(k).Tag = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("CategoryIDP") Then
                                TreeViewSelect(CLng(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("CategoryIDP")), TreeViewProfile.Nodes.Item(k), CLng(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("SubCategoryIDP")), CLng(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("DrawingIDP")))
                            End If
                        Next
                        If AutoEx Then
                            Button3_Click(Nothing, Nothing)
                            AutoEx = False
                        Else
                            ShowPreview(Nothing)
                        End If
                    End If
                    ' True is returned whenever a drawing row was found, even if the tree was
                    ' empty and nothing was selected.
                    Return True
                End If
            End If
        End If
        Return False
    End Function
    ' Intialisierung des Profildesigners
    '
    Private Sub PrepareTreeViewProfile()
        ' Requires g_obj_MD. Only subcategories with Deleted=0 are loaded, and these DataSets feed
        ' both the tree and LoadFavorites.
        m_dts_ParamLanguage = g_obj_MD.ParameterLanguageManager.getParameterLanguageList()
        m_dts_SubCategory = g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", "Deleted=0", 1)
        m_dts_Category = g_obj_MD.CategoryManager.getAllCategory_PDTreeview()

        m_dts_ParamStringTable = g_obj_MD.getAllParameterSubstitute()

        Fill_TreeViewProfile()
    End Sub

    ''' <summary>
    ''' Draws each node's Name instead of its Text, so that the "$" placeholder on category nodes is
    ''' never shown. The tests run in order: "$" first, then tags with "|", then tags with "DWG";
    ''' nodes matching none of these get no text.
    ''' </summary>
    Private Sub DrawNode(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles TreeViewProfile.DrawNode
        Dim moveXX As Integer = 0
        ' With preview on, text on category and subcategory nodes moves 42 pixels to the left;
        ' drawing nodes keep their left edge.
        If Preview Then moveXX = 42
        If e.Node.Text = "$" Then
            ' Text is centered vertically: with a top of 100 and a bottom of 126 it is drawn at y
            ' = 113 - 7 = 106.
            Dim location As New Point( _
            e.Node.Bounds.Left - moveXX, _
            CInt((e.Node.Bounds.Top + e.Node.Bounds.Bottom) / 2 - 7))

            TextRenderer.DrawText( _
                e.Graphics, _
                e.Node.Name, _
                If(e.Node.NodeFont, TreeViewProfile.Font), _
                location, _
                e.Node.ForeColor _
                )
        ElseIf InStr(e.Node.Tag, "|") > 0 Then
            ' Kategorieknoten
            Dim location As New Point( _
            e.Node.Bounds.Left - moveXX, _
            CInt((e.Node.Bounds.Top + e.Node.Bounds.Bottom) / 2 - 7))

            TextRenderer.DrawText( _
                e.Graphics, _
                e.Node.Name, _
                If(e.Node.NodeFont, TreeViewProfile.Font), _
                location, _
                e.Node.ForeColor _
                )
        ElseIf InStr(e.Node.Tag, "DWG") > 0 Then
            Dim location As New Point( _
            e.Node.Bounds.Left, _
            CInt((e.Node.Bounds.Top + e.Node.Bounds.Bottom) / 2 - 7))

            TextRenderer.DrawText( _
                e.Graphics, _
                e.Node.Name, _
                If(e.Node.NodeFont, TreeViewProfile.Font), _
                location, _
                e.Node.ForeColor _
                )
        End If
    End Sub

    Private Sub Fill_TreeViewProfile()
        Debug.Print("Fill_TreeViewProfile1")
        ' Item height is 26 with preview and 20 without, but it grows to 1.5 times the font height
        ' when the font is taller than two thirds of that. Example: a font height of 16 keeps 26
        ' with preview (16 is not above 17.3), but gives 24 without (16 is above 13.3).
        Dim hh As Integer = TreeViewProfile.Font.Height
        Dim ih As Integer = 26
        If Not Preview Then
            ih = 20
            TreeViewProfile.ImageList = Nothing
        Else
            TreeViewProfile.ImageList = ImageListTreeview
        End If
        If hh > ih / 1.5 Then ih = CInt(hh * 1.5)
        TreeViewProfile.ItemHeight = ih
        TreeViewProfile.Indent = 27
        Debug.Print("Fill_TreeViewProfile2")
        FillTreeview(TreeViewProfile, False)

        If m_dts_Category.Tables(0).Rows.Count > 0 Then
            Debug.Print("Fill_TreeViewProfile3")
            Dim LastNode As String = ""
            If CNode <> "" Then
                ' For a CNode of "3|42" the label receives "42"; a CNode without "|" is used as it
                ' is.
                If InStr(CNode, "|") > 0 Then
                    LastNode = CLng(Mid(CNode, (InStr(CNode, "|") + 1)))
                Else
                    LastNode = CNode
                End If
                lblSubCategoryID.Text = ""
                lblSubCategoryID.Text = LastNode
            End If
        Else
            lblSubCategoryID.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the whole tree: one top-level node per category row, tagged with its CategoryIDP
    ''' and labelled by Name. fill_Category adds its children.
    ''' </summary>
    Private Sub FillTreeview(ByVal tv As TreeView, ByVal hide As Boolean)
        tv.Nodes.Clear()
        If m_dts_Category.Tables(0).Rows.Count > 0 Then
            Debug.Print("Fill_TreeView1")
            For j As Integer = 0 To m_dts_Category.Tables(0).Rows.Count - 1

                Dim tnCate As TreeNode = New TreeNode()
                ' The "$" text marks category nodes for DrawNode, which draws the Name instead.
                tnCate.Text = "$"
                tnCate.Name = m_dts_Category.Tables(0).Rows(j).Item("CategoryName")
                tnCate.Tag = m_dts_Category.Tables(0).Rows(j).Item("CategoryIDP")
                ' The integer 0 is converted to the key "0" in the image list.
                tnCate.ImageKey = 0
                tnCate.SelectedImageKey = 0
                tv.Nodes.Add(tnCate)
                tv.Refresh()
                fill_Category(CLng(m_dts_Category.Tables(0).Rows(j).Item("CategoryIDP")), tnCate, 0)
            Next
        End If
    End Sub

End Class
