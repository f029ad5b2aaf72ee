' Sets up the profile designer control. The constructor creates the helper objects, fills the
' parameter-name table and restores settings from the current user's registry key. The Load
' handler then loads category, subcategory and drawing data, builds the owner-drawn profile tree,
' fills the distribution combo box and fills the favorites list. The datasets filled by
' PrepareTreeViewProfile are shared state that Fill_TreeViewProfile and LoadFavorites read, so the
' Load order matters. Tree nodes are told apart by their Tag: a plain category ID, an ID after
' "|", or text containing "DWG". DrawNode, SelectSubCategory and JumpToDWG all depend on this
' scheme. JumpToDWG looks up a drawing by name, copies its parameters into shared fields and
' selects it in the tree.
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection

Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

#Region "Init variables"
    Public RestoreMe As Boolean = False
    Dim ClsSym As clsAntSym

    Dim WithEvents ClsFuncS As clsSlot
    Dim WithEvents ClsOptions As clsBoreOptions
    Dim WithEvents ClsFuncW As clsWelding
    ''' <summary>
    ''' Starts as Nothing, so code that reads it must allow for no boundary being set yet.
    ''' </summary>
    Dim Bound1 As PointF() = Nothing
    Dim blnMoving As Boolean = False
    ''' <summary>
    ''' Set by callers before JumpToDWG; when True, a successful jump runs Button3_Click once and
    ''' then resets the flag to False.
    ''' </summary>
    Public AutoEx As Boolean = False

    Dim Auswahl As Integer = 0
    ''' <summary>
    ''' Public flag that outside code can set; it is not read anywhere in the code here.
    ''' </summary>
    Public DrawView As Boolean = False
    Dim SubCategoryId As Integer = 0
    Dim CategoryId As Integer = 0
    ''' <summary>
    ''' Persisted tree node key, read in GetSettings and written in SaveSettings. If it contains
    ''' "|", Fill_TreeViewProfile keeps only the numeric part after the bar.
    ''' </summary>
    Dim CNode As String = ""
    Dim CDrawing As String = ""

    Dim PrgName As String = ""
    ''' <summary>
    ''' Controls whether the tree shows images and taller rows, and how far DrawNode shifts category
    ''' and subcategory text to the left. GetSettings turns it off when the registry holds "False".
    ''' </summary>
    Dim Preview As Boolean = True
    ''' <summary>
    ''' Path of the favorites XML file. LoadFavorites resolves it, and CreateXmlFavorites writes to
    ''' it, so it must be set before that call.
    ''' </summary>
    Dim xmlDb As String = ""
    ''' <summary>
    ''' Has 22 slots, indexes 0 to 21, filled by GetParamNames so that slot n holds the label for
    ''' parameter n.
    ''' </summary>
    Dim ParamsNames(21) As String

    'parameter fields name
    Friend txMaterial As String = "Material"
    ''' <summary>
    ''' Labels used as parameter names in ParamsNames and as user-interface text. The "?" entries
    ''' are placeholders that are shown as they are.
    ''' </summary>
    Friend txUnit As String = "Linientyp"
    Friend txParam3 As String = "?"
    Friend txWidth As String = "Breite mm"
    Friend txHeight As String = "Höhe mm"
    Friend txWeight As String = "Gewicht kg/m"
    Friend txParam7 As String = "Ix cm4"
    Friend txParam8 As String = "?"
    Friend txParam9 As String = "?"
    Friend txFlat As String = "Flansch-/Materialstärke"
    Friend txBridge As String = "Stegdicke"
    Friend txRad As String = "Radius"
    Friend txSurface As String = "Oberfläche"
    Friend txW1 As String = "W1"
    Friend txW2 As String = "W2"
    Friend txW3 As String = "W3"
    Friend txFlatLeft As String = "Lappentiefe Links"
    Friend txFlatRight As String = "Lappentiefe Rechts"
    Friend txParam19 As String = "Glaseinstand Links"
    Friend txParam20 As String = "Glaseinstand Rechts"
    Friend txForm As String = "Profilform"

    ''' <summary>
    ''' Fills slot 3 of ParamsNames; txParam3 is not used for that slot.
    ''' </summary>
    Friend txDescr As String = "Bezeichnung"


    ''' <summary>
    ''' Used as the title of message boxes, such as the favorites error in LoadFavorites.
    ''' </summary>
    Friend txProfiledesigner As String = "CALDATEC - Profildesigner"
    Friend txSelectBlock As String = "Block wählen:"
    Friend txNoBlockSelected As String = "Kein Profil Block ausgewählt!"
    Friend txBoreWelding As String = "Bohrung / Schweissung"
    Friend txBore As String = "Bohrung"
    Friend txBoreLong As String = "Langloch"
    Friend txThread As String = "Gewinde"
    Friend txWelding As String = "Schweissung"
    ''' <summary>
    ''' These four labels fill ComboBox1 in FillCombo, and their add order sets the combo box index
    ''' of each mode.
    ''' </summary>
    Friend txAllocate As String = "Verteilen"
    Friend txRestLeft As String = "Restmass links"
    Friend txRestRight As String = "Restmass rechts"
    Friend txLeftRight As String = "Restmass links und rechts"
    Friend txSelectPoint As String = "Punkt wählen für Umgrenzung "
    Friend txNoBoundary As String = "Keine Umgrenzung gefunden.. "
    Friend txDetails As String = "Detailbereich ein- oder ausschalten"
    Friend txFavorites As String = "Favoriten"
    Friend txXmlFail As String = "Problem beim Zugriff auf die xml-Datei"
    Friend txAlready As String = "Dieser Eintrag ist bereits vorhanden"
    Friend txDelete As String = "Wollen Sie alle markierten Einträge löschen?"
    Friend txEditName As String = "Bezeichnung bearbeiten"
#End Region

#Region "Common"
    '##############################################################################################################################
    Public Sub New()
        InitializeComponent()
        ' InitializeComponent must run first, because GetSettings reads the child controls and
        ' restores the tool strips that it creates.
        ClsFunc = New clsBore
        ClsFuncS = New clsSlot
        ClsOptions = New clsBoreOptions
        ClsFuncW = New clsWelding
        DWGBMP = New deg2bmpClass
        RsXml = New DataSet
        ' Builds the settings name from the control's Name as it stands after InitializeComponent.
        ' Every registry path below uses it through Common.ProgName.
        PrgName = "TELVOVAN-Tools\" & Me.Name
        ' The tx fields already hold their values here, because field initializers run before the
        ' rest of the constructor body.
        GetParamNames()
        dbini()
        GetSettings()
    End Sub

    ''' <summary>
    ''' Order matters: PrepareTreeViewProfile loads the category and subcategory datasets, and
    ''' LoadFavorites looks favorites up in them.
    ''' </summary>
    Private Sub clsProfileDesigner_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        PrepareTreeViewProfile()
        Fill_TreeviewFunctions()
        FillCombo()
        LoadFavorites()
        ' Gives the distance box a default of 120 each time the control loads.
        TextBoxDist1.Text = "120"
    End Sub

    ''' <summary>
    ''' Writes control state for every top-level control, once with each of two mode values. It then
    ''' stores the current node and drawing keys under the program's registry key, where GetSettings
    ''' reads them back.
    ''' </summary>
    Private Sub SaveSettings()

        Common.ProgName = PrgName
        For Each ctl As Control In Me.Controls
            Common.SaveControls(ctl, 64)
        Next
        For Each ctl As Control In Me.Controls
            Common.SaveControls(ctl, 1983)
        Next
        basRegistry.Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & Common.ProgName & "\CNode") = CNode
        basRegistry.Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & Common.ProgName & "\CDrawing") = CDrawing


    End Sub

    ''' <summary>
    ''' Restores control state and tool strip layout, then the saved node and drawing keys. Only the
    ''' exact string "False" for Favorites or Preview turns a menu check off; any other value,
    ''' including a missing one, leaves the designer default.
    ''' </summary>
    Private Sub GetSettings()
        Dim RestoreMe As String

        Common.ProgName = PrgName
        For Each ctl As Control In Me.Controls
            Common.ReadControls(ctl, 64)
        Next

        Common.RestoreToolstrips(ToolStripContainer1)

        CNode = basRegistry.read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & Common.ProgName & "\CNode")
        CDrawing = basRegistry.read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & Common.ProgName & "\CDrawing")
        RestoreMe = basRegistry.read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & Common.ProgName & "\Favorites")
        If RestoreMe = "False" Then WerkzeugkästenAnzeigenToolStripMenuItem.Checked = False
        RestoreMe = basRegistry.read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & Common.ProgName & "\Preview")
        If RestoreMe = "False" Then
            Preview = False
            VorschauAnzeigenToolStripMenuItem.Checked = False
        End If
        ' Keeps the menu check marks in step with the panel collapse state that was just restored.
        If SplitContainer1.Panel2Collapsed = True Then DetailbereichAnzeigenToolStripMenuItem.Checked = False
        If SplitContainerTv2.Panel1Collapsed Then FavoritenAnzeigenToolStripMenuItem.Checked = False


    End Sub

    Private Sub FillCombo()
        ' Clearing first lets the method run again without adding duplicate entries; selecting
        ' index 0 makes the first mode the default.
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add(txAllocate)
        ComboBox1.Items.Add(txRestLeft)
        ComboBox1.Items.Add(txRestRight)
        ComboBox1.Items.Add(txLeftRight)
        ComboBox1.SelectedIndex = 0
    End Sub

    Private Sub GetParamNames()
        ' Slot 0 stays empty so that parameter numbers 1 to 21 index the array directly; for
        ' example, slot 10 holds the flange or material thickness label.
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

    ''' <summary>
    ''' Column 1 is given zero width, so it holds the subcategory ID out of sight while column 0
    ''' shows the label.
    ''' </summary>
    Private Sub LoadFavorites()
        ListViewFavorites.Items.Clear()
        ListViewFavorites.Columns(0).Text = txFavorites
        ListViewFavorites.Columns(0).Width = 300
        ListViewFavorites.Columns(1).Width = 0
        Dim PD_Sname As String
        Dim PD_ID As Integer

        Try
            ' The saved registry path wins. With no saved path, it falls back to a fixed file
            ' under the common application data folder.
            xmlDb = basRegistry.read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & Common.ProgName & "\xmlpath")
            If xmlDb = "" Then
                xmlDb = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\" & "PD-Favorites.xml"
            End If
            ' An existing file's path is written back to the registry, and the program key is
            ' created first if it is missing. A new file is only created here; its path gets saved
            ' on the next load that finds it.
            If File.Exists(xmlDb) Then
                Dim progKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CALDATEC\" & Common.ProgName)
                If progKey IsNot Nothing Then
                    progKey.Close()
                    basRegistry.Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & Common.ProgName & "\xmlpath") = xmlDb
                Else
                    create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\" & Common.ProgName)
                    basRegistry.Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & Common.ProgName & "\xmlpath") = xmlDb
                End If
            Else
                CreateXmlFavorites()
            End If
            ' A fresh DataSet stops tables from an earlier load from mixing with the file
            ' contents.
            RsXml = New DataSet
            RsXml.ReadXml(xmlDb)

            ' Each favorite row gives a subcategory ID. That ID is matched to a subcategory row,
            ' whose CategoryIDF is then matched to a category. A favorite whose subcategory is not
            ' in the loaded data is skipped.
            For i As Integer = 0 To RsXml.Tables("tbFavorites").Rows.Count - 1
                Dim r As DataRow = RsXml.Tables("tbFavorites").Rows(i)
                PD_ID = r("SubCategoryID")
                PD_Sname = r("Name")
                Dim rows() As DataRow

                'hier nur teil suchen
                rows = m_dts_SubCategory.Tables(0).Select("SubCategoryIDP=" & PD_ID.ToString)
                If rows.Count > 0 Then

                    Dim cat As String = rows(0)("Name")
                    Dim CategoryIDF As Integer = rows(0)("CategoryIDF")
                    Dim sCat As String = ""
                    Dim rows2() As DataRow

                    'hier nur teil suchen kategorie
                    rows2 = m_dts_Category.Tables(0).Select("CategoryIDP=" & CategoryIDF.ToString)
                    ' If the category is not found, sCat stays empty and the item text starts with
                    ' " - ".
                    If rows2.Count > 0 Then sCat = rows2(0)("CategoryName")


                    Dim lvi As New ListViewItem
                    ' For example, category "Steel" and favorite "HEA 100" with ID 42 give the
                    ' text "Steel - HEA 100", with "42" in both the Tag and the hidden column.
                    lvi.Text = sCat & " - " & PD_Sname
                    lvi.Tag = PD_ID.ToString
                    lvi.SubItems.Add(PD_ID.ToString)
                    ListViewFavorites.Items.Add(lvi)


                End If

            Next

        Catch myerror As GrxCAD.Runtime.Exception
            MsgBox(txXmlFail & ": " & Err.Description, MsgBoxStyle.SystemModal, txProfiledesigner)
        End Try

    End Sub

    ''' <summary>
    ''' Creates an empty favorites file whose table layout matches what LoadFavorites reads.
    ''' </summary>
    Private Sub CreateXmlFavorites()
        Dim dataSetA As New DataSet

        Try
            dataSetA.Tables.Add(New DataTable("tbFavorites"))
            With dataSetA.Tables("tbFavorites")
                .Columns.Add(New DataColumn("Id", GetType(Integer)))
                .Columns.Add(New DataColumn("SubCategoryID", GetType(Integer)))
                .Columns.Add(New DataColumn("Name", GetType(String)))
                .Columns.Add(New DataColumn("ChangeDate", GetType(DateTime)))
                .Columns.Add(New DataColumn("Usr", GetType(String)))
                ' Id numbers itself from 1 on each new row, so callers adding favorites don't
                ' supply it.
                .Columns(0).AutoIncrement = True
                .Columns(0).AutoIncrementSeed = 1
            End With

            ' Write the new xml-file
            dataSetA.WriteXml(xmlDb, XmlWriteMode.WriteSchema)

        Catch myError As GrxCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' strName must be the full manifest resource name. If no resource has that name,
    ''' GetManifestResourceStream returns Nothing and the Bitmap constructor throws.
    ''' </summary>
    Function GetEmbeddedIcon(ByVal strName As String) As Bitmap
        ' use reflection to get an executing assembly
        Dim ass As [Assembly] = [Assembly].GetExecutingAssembly
        Return New Bitmap(ass.GetManifestResourceStream(strName))
    End Function


    ''' <summary>
    ''' Walks the children of a_nde_CateNode depth-first looking for the subcategory with the given
    ''' ID, then selects its first drawing child. m_bln_DrawingFound is shared across recursive
    ''' calls and stops every level once it is set.
    ''' </summary>
    Private Sub SelectSubCategory(ByVal a_lng_CategoryIDP As Long, ByVal a_nde_CateNode As System.Windows.Forms.TreeNode, _
ByVal a_lng_SubCategoryID As Long)


        Dim SubCategorieNodeIndex As Integer = 0
        Dim DrawingNodeIndex As Integer = 0


        For SubCategorieNodeIndex = 0 To a_nde_CateNode.Nodes.Count - 1
            'cancel loop when drawing is found
            If m_bln_DrawingFound = True Then
                'reload funtion call correctly allocate list of subcategorys
                Exit Sub
            End If
            ' Finding a drawing node at this level means there are no subcategories left to search
            ' under this parent.
            If InStr(CStr(a_nde_CateNode.Nodes.Item(SubCategorieNodeIndex).Tag), "DWG") > 0 Then Exit Sub

            'When Node Subcategory was found
            If CLng(Mid$(CStr(a_nde_CateNode.Nodes.Item(SubCategorieNodeIndex).Tag), InStr(CStr(a_nde_CateNode.Nodes.Item(SubCategorieNodeIndex).Tag), "|") + 1)) = a_lng_SubCategoryID Then

                ' The matching subcategory is selected first, so it stays selected if no child has
                ' a "DWG" tag.
                TreeViewProfile.SelectedNode = a_nde_CateNode.Nodes.Item(SubCategorieNodeIndex)

                For DrawingNodeIndex = 0 To a_nde_CateNode.Nodes.Item(SubCategorieNodeIndex).Nodes.Count - 1

                    'Mark Drawing records as choosen

                    m_bln_DrawingFound = True
                    If InStr(CStr(a_nde_CateNode.Nodes.Item(SubCategorieNodeIndex).Nodes.Item(DrawingNodeIndex).Tag), "DWG") > 0 Then
                        TreeViewProfile.SelectedNode = a_nde_CateNode.Nodes.Item(SubCategorieNodeIndex).Nodes.Item(DrawingNodeIndex)

                        m_bln_DrawingFound = True
                        Exit Sub
                    End If

                Next DrawingNodeIndex

            Else

                'Recursive call
                SelectSubCategory(a_lng_CategoryIDP, a_nde_CateNode.Nodes.Item(SubCategorieNodeIndex), a_lng_SubCategoryID)

            End If
        Next SubCategorieNodeIndex

    End Sub

    ''' <summary>
    ''' Returns False when there is no data manager or no matching drawing. Returns True whenever
    ''' the lookup finds rows, even if no tree node matches the category.
    ''' </summary>
    Function JumpToDWG(ByVal a_str_DWGNAme As String) As Boolean
        'for selection in treeview

        If g_obj_MD Is Nothing Then
            Exit Function
        End If

        ' Spaces are stored as "$" in names passed in, so they are converted back before the
        ' lookup; for example "HEA$100.dwg" becomes "HEA 100.dwg".
        m_dts_DrawingListDWGBMP = g_obj_MD.DrawingLIBManager.getDrawingList_PD(Replace(a_str_DWGNAme, "$", " "))

        If Not IsNothing(m_dts_DrawingListDWGBMP) Then

            If m_dts_DrawingListDWGBMP.Tables(0).Rows.Count > 0 Then
                ' The preview comes from column 3 of the first row of the second table, while the
                ' parameters come from the first row of the first table.
                GetPreview(m_dts_DrawingListDWGBMP.Tables(1).Rows(0)(3))
                Profile = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Name")
                CateName = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("CategoryName")
                Param2 = m_str_Parameters(0, 2)
                Param2T = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param2") & "", 0)
                DwgName = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("NameOfDrawing")
                ' Removes the extension in either case: "HEA100.dwg" and "HEA100.DWG" both give
                ' "HEA100".
                Param22 = Replace(Replace(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("NameOfDrawing"), ".dwg", ""), ".DWG", "")
                ' Param21 falls back to "VKT" when the column is DBNull or only whitespace.
                If IsDBNull(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param21")) Then
                    Param21 = "VKT"
                Else
                    If Trim(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param21")) = "" Then
                        Param21 = "VKT"
                    Else
                        Param21 = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("Param21") & ""
                    End If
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

                Dim i As Integer

                ' The flag is reset here because SelectSubCategory, through TreeViewSelect, only
                ' sets it; otherwise a hit from an earlier jump would end this search at once.
                m_bln_DrawingFound = False
                If TreeViewProfile.Nodes.Count > 0 Then
                    For i = 0 To TreeViewProfile.Nodes.Count - 1
                        'cancel loop when drawing is found
                        If m_bln_DrawingFound = True Then Exit For

                        ' Root category nodes hold their CategoryIDP in Tag, set by FillTreeview,
                        ' so a match selects the branch to search.
                        If TreeViewProfile.Nodes.Item(i).Tag = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("CategoryIDP") Then
                            'load treeview
                            TreeViewSelect(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("CategoryIDP"), TreeViewProfile.Nodes.Item(i), m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("SubCategoryIDP"), m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("DrawingIDP"))
                        End If
                    Next i

                    ' AutoEx runs the button action once and is then cleared. Otherwise the
                    ' preview is refreshed for the drawing that is now selected.
                    If AutoEx Then
                        Button3_Click(Nothing, Nothing)
                        AutoEx = False
                    Else
                        ShowPreview(Nothing)
                    End If


                End If

                Return True

            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' Loads the shared datasets from g_obj_MD and then builds the tree from them. Unlike
    ''' JumpToDWG, it does not check g_obj_MD for Nothing.
    ''' </summary>
    Private Sub PrepareTreeViewProfile()
        'prepare treeview

        m_dts_ParamLanguage = g_obj_MD.ParameterLanguageManager.getParameterLanguageList()

        ' Only subcategories with Deleted=0 are loaded, sorted by name, so deleted ones appear
        ' neither in the tree nor in the favorites.
        m_dts_SubCategory = g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", "Deleted=0", DORNERIO.doSubCategoryManager.EnumdoSubCategoryOrder.SortOnSubCategoryName)

        m_dts_Category = g_obj_MD.CategoryManager.getAllCategory_PDTreeview()

        m_dts_ParamStringTable = g_obj_MD.getAllParameterSubstitute()

        Fill_TreeViewProfile()
    End Sub

    ''' <summary>
    ''' Owner-draw handler that paints the node's Name rather than its Text; category nodes carry
    ''' "$" as Text. A node whose tag has neither "|" nor "DWG" and whose text isn't "$" gets no
    ''' text drawn.
    ''' </summary>
    Private Sub DrawNode(sender As Object, e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles TreeViewProfile.DrawNode
        Dim x As Integer = 0

        If Preview Then
            ' With preview images on, category and subcategory text moves 45 pixels left; drawing
            ' text is never shifted.
            x = 45
        End If

        If e.Node.Text = "$" Then
            ' Centres the text vertically: with Top 0 and Bottom 26, the Y position is 13 - 7 = 6.
            Dim p As Point = New Point(e.Node.Bounds.Left - x, (e.Node.Bounds.Top + e.Node.Bounds.Bottom) / 2 - 7)
            TextRenderer.DrawText(e.Graphics, e.Node.Name, e.Node.NodeFont,
                                  p, e.Node.ForeColor)
        Else

            If InStr(e.Node.Tag, "|") > 0 Then
                Dim p As Point = New Point(e.Node.Bounds.Left - x, (e.Node.Bounds.Top + e.Node.Bounds.Bottom) / 2 - 7)
                TextRenderer.DrawText(e.Graphics, e.Node.Name, e.Node.NodeFont,
                                      p, e.Node.ForeColor)
            Else
                If InStr(e.Node.Tag, "DWG") > 0 Then

                    Dim p As Point = New Point(e.Node.Bounds.Left, (e.Node.Bounds.Top + e.Node.Bounds.Bottom) / 2 - 7)
                    TextRenderer.DrawText(e.Graphics, e.Node.Name, e.Node.NodeFont,
                                          p, e.Node.ForeColor)

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets row height and images from Preview, rebuilds the tree, and then shows the saved node
    ''' key in lblSubCategoryID.
    ''' </summary>
    Private Sub Fill_TreeViewProfile()
        Dim nodeh As Integer = TreeViewProfile.Font.Height
        Dim Height As Integer = 26
        Dim Previewstatus = Preview

        If Not Previewstatus Then
            Height = 20
            TreeViewProfile.ImageList = Nothing
        Else
            TreeViewProfile.ImageList = ImageListTreeview
        End If

        ' Rows grow to fit the font: with preview on (base 26) and a font height of 20, 20 >
        ' 17.33, so the height becomes 30. With preview off (base 20) and a font height of 14, it
        ' becomes 21.
        If nodeh > Height / 1.5 Then Height = nodeh * 1.5
        TreeViewProfile.ItemHeight = Height

        TreeViewProfile.Indent = 27
        FillTreeview(TreeViewProfile, False)

        If m_dts_Category.Tables(0).Rows.Count > 0 Then
            Dim tmpCNode As String = ""
            If CNode <> "" Then
                If InStr(CNode, "|") > 0 Then
                    ' Keeps only the numeric part after "|"; for example, "3|118" gives 118, which
                    ' is stored back as the string "118".
                    tmpCNode = (CLng(Mid$(CNode, InStr(CNode, "|") + 1)))
                Else
                    tmpCNode = CNode
                End If
                lblSubCategoryID.Text = ""
                lblSubCategoryID.Text = tmpCNode
            End If
        Else
            ' With no categories, the label is cleared even if a node key was saved.
            lblSubCategoryID.Text = ""
        End If


    End Sub

    ''' <summary>
    ''' Clears the tree and adds one root node per category; fill_Category then adds that category's
    ''' subcategories under each root.
    ''' </summary>
    Private Sub FillTreeview(ByVal tv As System.Windows.Forms.TreeView, ByVal hide As Boolean)
        ' Filling the treeview with categorys, subcategorys and drawings

        Dim tn As TreeNode

        tv.Nodes.Clear()

        'Categories
        If m_dts_Category.Tables(0).Rows.Count > 0 Then
            For r = 0 To m_dts_Category.Tables(0).Rows.Count - 1
                'main categories
                tn = New System.Windows.Forms.TreeNode
                ' "$" as Text marks a category node for DrawNode, and the visible category name is
                ' kept in Name.
                tn.Text = "$"
                tn.Name = m_dts_Category.Tables(0).Rows(r)("CategoryName")
                ' The tag is the category ID, which JumpToDWG compares with a drawing's
                ' CategoryIDP to find its branch.
                tn.Tag = m_dts_Category.Tables(0).Rows(r)("CategoryIDP")
                tn.ImageKey = "0"
                tn.SelectedImageKey = "0"
                tv.Nodes.Add(tn)
                tv.Refresh()

                'subcategories
                fill_Category(m_dts_Category.Tables(0).Rows(r)("CategoryIDP"), tn, 0)
            Next r
        End If
    End Sub

#End Region


End Class
