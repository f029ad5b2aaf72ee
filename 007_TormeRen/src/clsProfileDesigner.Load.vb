' Builds and restores the profile designer control: the constructor creates helper objects and
' reads saved settings, and the Load handler fills the profile tree, function tree, distribution
' combo and favorites list in that order. The profile tree is built from category and subcategory
' datasets kept in shared fields, owner-drawn from each node's Name, and searched by parsing node
' tags of the form "prefix|id". JumpToDWG looks up a drawing by name, copies its row values into
' the parameter fields, selects its node and then previews or runs it. Favorites come from an XML
' file whose path is kept in the registry, and a schema-only file is created when none exists.
Imports TD = Teigha.DatabaseServices
Imports Ted = Teigha.EditorInput
Imports Tg = Teigha.Geometry
Imports TR = Teigha.Runtime
Imports BD = Bricscad.DatabaseServices
Imports Bed = Bricscad.EditorInput
Imports Bg = Bricscad.Geometry
Imports BR = Bricscad.Runtime
Imports Bas = Bricscad.ApplicationServices

Partial Public Class clsProfileDesigner
    Inherits UserControl

    Private RestoreMe As Boolean = False
    Private blnMoving As Boolean = False
    ''' <summary>
    ''' One-shot flag read by JumpToDWG: when True, the found drawing is processed through
    ''' Button3_Click instead of previewed, and the flag is cleared afterwards.
    ''' </summary>
    Private AutoEx As Boolean = False
    Private Auswahl As Integer = 0
    Private DrawView As Boolean = False
    Private SubCategoryId As Integer = 0
    Private CategoryId As Integer = 0
    ''' <summary>
    ''' Saved tree position, written by SaveSettings and read by GetSettings; it is either a plain
    ''' id or "prefix|id", and Fill_TreeViewProfile takes the part after "|".
    ''' </summary>
    Private CNode As String = ""
    Private CDrawing As String = ""
    ''' <summary>
    ''' Built from the control's Name and used as the program segment of every registry path below.
    ''' </summary>
    Private PrgName As String = ""
    ''' <summary>
    ''' Cleared only when the stored Preview value is the string "False"; it controls the tree image
    ''' list, row height and the left shift applied in DrawNode.
    ''' </summary>
    Private Preview As Boolean = True
    ''' <summary>
    ''' Full path of the favorites XML file, resolved in LoadFavorites and used by
    ''' CreateXmlFavorites, so it must be set before that method runs.
    ''' </summary>
    Private xmlDb As String = ""
    ''' <summary>
    ''' Indexes 0 to 21, filled by GetParamNames so that index n holds the label for parameter n.
    ''' </summary>
    Private ParamsNames(21) As String
    Private WithEvents ClsFuncS As clsSlot
    Private Bound1 As ArrayList = Nothing
    Private WithEvents ClsOptions As clsBoreOptions
    Private WithEvents ClsFuncW As clsWelding


    ''' <summary>
    ''' Interface texts used as parameter labels, combo entries, prompts and message box texts.
    ''' </summary>
    Private txMaterial As String = "Material"

    Private txUnit As String = "Linientyp"

    Private txParam3 As String = "?"

    Private txWidth As String = "Breite mm"

    Private txHeight As String = "Höhe mm"

    Private txWeight As String = "Gewicht kg/m"

    Private txParam7 As String = "Ix cm4"

    Private txParam8 As String = "?"

    Private txParam9 As String = "?"

    Private txFlat As String = "Flansch-/Materialstärke"

    Private txBridge As String = "Stegdicke"

    Private txRad As String = "Radius"

    Private txSurface As String = "Oberfläche"

    Private txW1 As String = "W1"

    Private txW2 As String = "W2"

    Private txW3 As String = "W3"

    Private txFlatLeft As String = "Lappentiefe Links"

    Private txFlatRight As String = "Lappentiefe Rechts"

    Private txParam19 As String = "Glaseinstand Links"

    Private txParam20 As String = "Glaseinstand Rechts"

    Private txForm As String = "Profilform"

    Private txDescr As String = "Bezeichnung"

    Private txProfiledesigner As String = "CALDATEC - Profildesigner"

    Private txSelectBlock As String = "Block wählen:"

    Private txNoBlockSelected As String = "Kein Profil Block ausgewählt!"

    Private txBoreWelding As String = "Bohrung / Schweissung"

    Private txBore As String = "Bohrung"

    Private txBoreLong As String = "Langloch"

    Private txThread As String = "Gewinde"

    Private txWelding As String = "Schweissung"

    Private txAllocate As String = "Verteilen"

    Private txRestLeft As String = "Restmass links"

    Private txRestRight As String = "Restmass rechts"

    Private txLeftRight As String = "Restmass links und rechts"

    Private txSelectPoint As String = "Punkt wählen für Umgrenzung "

    Private txNoBoundary As String = "Keine Umgrenzung gefunden.. "

    Private txDetails As String = "Detailbereich ein- oder ausschalten"

    Private txFavorites As String = "Favoriten"

    Private txXmlFail As String = "Problem beim Zugriff auf die xml-Datei"

    Private txAlready As String = "Dieser Eintrag ist bereits vorhanden"

    Private txDelete As String = "Wollen Sie alle markierten Einträge löschen?"

    Private txEditName As String = "Bezeichnung bearbeiten"

    ''' <summary>
    ''' Order matters here: GetParamNames reads the text fields, which are already initialised, and
    ''' GetSettings runs last so the restored values override the designer defaults.
    ''' </summary>
    Public Sub New()

        InitializeComponent()
        ClsFunc = New clsBore
        ClsFuncS = New clsSlot
        ClsOptions = New clsBoreOptions
        ClsFuncW = New clsWelding
        DWGBMP = New deg2bmpClass()
        RsXml = New DataSet
        ' The registry paths in GetSettings, SaveSettings and LoadFavorites are all built from
        ' this name.
        PrgName = "TELVOVAN-Tools\" & Me.Name
        GetParamNames()
        dbini()
        GetSettings()
    End Sub

    Private Sub clsProfileDesigner_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' PrepareTreeViewProfile must come before LoadFavorites, because favorites look up the
        ' subcategory and category datasets that it loads.
        PrepareTreeViewProfile()
        Fill_TreeviewFunctions()
        FillCombo()
        LoadFavorites()
        ' Default distance shown each time the control loads, regardless of the saved settings.
        TextBoxDist1.Text = "120"
    End Sub

    ''' <summary>
    ''' Stores the control values through SaveControls in two passes with different mode arguments,
    ''' then the current node and drawing so that GetSettings can restore them.
    ''' </summary>
    Private Sub SaveSettings()
        ' ProgName is set before any registry call, since the registry paths below are built from
        ' it.
        ProgName = PrgName
        For Each ctl As Control In Me.Controls
            SaveControls(ctl, 64)
        Next
        For Each ctl As Control In Me.Controls
            SaveControls(ctl, 1983)
        Next
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\CNode", CNode)
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\CDrawing", CDrawing)
    End Sub

    ''' <summary>
    ''' Restores control values and toolstrip layout, then the saved node and drawing, and keeps the
    ''' menu check marks consistent with the restored state.
    ''' </summary>
    Private Sub GetSettings()
        ProgName = PrgName

        For Each ctl As Control In Me.Controls
            ReadControls(ctl, 64)
        Next

        RestoreToolstrips(ToolStripContainer1)

        CNode = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\CNode")
        CDrawing = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\CDrawing")

        Dim sFav As String = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\Favorites")
        ' Only the exact string "False" changes anything; a missing or empty value leaves the menu
        ' item checked.
        If sFav = "False" Then
            WerkzeugkästenAnzeigenToolStripMenuItem.Checked = False
        End If

        Dim sPre As String = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\Preview")
        If sPre = "False" Then
            Preview = False
            VorschauAnzeigenToolStripMenuItem.Checked = False
        End If
        ' The menu checks follow the panel collapse state as it stands after ReadControls, not a
        ' separate stored value.
        If SplitContainer1.Panel2Collapsed Then
            DetailbereichAnzeigenToolStripMenuItem.Checked = False
        End If

        If SplitContainerTv2.Panel1Collapsed Then
            FavoritenAnzeigenToolStripMenuItem.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' The item order defines the meaning of SelectedIndex: 0 distribute, 1 rest left, 2 rest
    ''' right, 3 rest on both sides, with 0 preselected.
    ''' </summary>
    Private Sub FillCombo()
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add(txAllocate)
        ComboBox1.Items.Add(txRestLeft)
        ComboBox1.Items.Add(txRestRight)
        ComboBox1.Items.Add(txLeftRight)
        ComboBox1.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Index 0 stays empty so that indexes line up with parameter numbers, for example
    ''' ParamsNames(10) is the flange/material thickness label; index 3 gets the description text
    ''' rather than txParam3.
    ''' </summary>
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

    ''' <summary>
    ''' Rebuilds the favorites list from the XML file, labelling each entry with its category name
    ''' and storing the subcategory id for later selection.
    ''' </summary>
    Private Sub LoadFavorites()
        ListViewFavorites.Items.Clear()
        ListViewFavorites.Columns(0).Text = txFavorites
        ListViewFavorites.Columns(0).Width = 300
        ' A zero-width second column keeps the subcategory id out of sight while still storing it
        ' as a subitem.
        ListViewFavorites.Columns(1).Width = 0
        Dim sProfile As String, lSubCatId As Integer
        Try
            xmlDb = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\xmlpath")

            If xmlDb = "" Then
                ' With no stored path, falls back to a fixed file under the common application
                ' data folder.
                xmlDb = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\PD-Favorites.xml"
            End If

            If System.IO.File.Exists(xmlDb) Then
                ' The registry key is opened only to test whether it exists; when it is missing it
                ' is created before the path is written.
                Dim progKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CALDATEC\" & ProgName)
                If Not progKey Is Nothing Then
                    progKey.Close()
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName + "\xmlpath", xmlDb)
                Else
                    create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName)
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName + "\xmlpath", xmlDb)
                End If
            Else
                ' When the file is missing, an empty schema-only file is written and the path is
                ' not stored in the registry in this pass.
                CreateXmlFavorites()
            End If


            RsXml = New DataSet
            RsXml.ReadXml(xmlDb)

            For X As Integer = 0 To RsXml.Tables("tbFavorites").Rows.Count - 1
                With RsXml.Tables("tbFavorites").Rows(X)
                    lSubCatId = .Item("SubCategoryID")
                    sProfile = .Item("Name")
                    ' Favorites whose subcategory is not in the loaded subcategory set (deleted
                    ' ones are filtered out when loading) are skipped without any message.
                    Dim drSubCat() As System.Data.DataRow = m_dts_SubCategory.Tables(0).Select("SubCategoryIDP=" & lSubCatId.ToString)
                    If drSubCat.Count > 0 Then
                        Dim sSubCat As String = drSubCat(0).Item("Name")
                        Dim lCatId As Integer = drSubCat(0).Item("CategoryIDF")
                        Dim sCatName As String = ""
                        'Categoriename holen
                        Dim drCat() As System.Data.DataRow = m_dts_Category.Tables(0).Select("CategoryIDP=" & lCatId.ToString)
                        ' When the category is missing, the entry is still added, with an empty
                        ' category part, for example " - HEB 100".
                        If drCat.Count > 0 Then
                            sCatName = drCat(0).Item("CategoryName")
                        End If
                        Dim lvItem As New ListViewItem()
                        lvItem.Text = sCatName & " - " & sProfile
                        ' The subcategory id is kept both in Tag and in the hidden second column.
                        lvItem.Tag = lSubCatId.ToString
                        lvItem.SubItems.Add(lSubCatId.ToString)
                        ListViewFavorites.Items.Add(lvItem)
                    End If
                End With
            Next
        Catch ex As Exception
            ' Any failure in reading, lookup or casting ends the loop; entries added before the
            ' failure stay in the list.
            MsgBox(txXmlFail & ": " & Err.Description, MsgBoxStyle.SystemModal, txProfiledesigner)
        End Try

    End Sub

    ''' <summary>
    ''' Writes an empty favorites table with its schema, so later ReadXml calls return typed columns
    ''' and an auto-increment Id that starts at 1.
    ''' </summary>
    Private Sub CreateXmlFavorites()
        Dim objXmlData As New DataSet
        Try
            objXmlData.Tables.Add(New DataTable("tbFavorites"))
            With objXmlData.Tables("tbFavorites")
                .Columns.Add(New DataColumn("Id", GetType(System.Int32)))
                .Columns.Add(New DataColumn("SubCategoryID", GetType(System.Int32)))
                .Columns.Add(New DataColumn("Name", GetType(System.String)))
                .Columns.Add(New DataColumn("ChangeDate", GetType(System.DateTime)))
                .Columns.Add(New DataColumn("Usr", GetType(System.String)))
                .Columns(0).AutoIncrement = True
                .Columns(0).AutoIncrementSeed = 1
            End With

            ' Any exception here is discarded; a write failure then appears only as the load error
            ' reported by LoadFavorites.
            objXmlData.WriteXml(xmlDb, XmlWriteMode.WriteSchema)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' strName must be the full manifest resource name; when no such resource exists, the stream is
    ''' Nothing and the Bitmap constructor throws.
    ''' </summary>
    Public Function GetEmbeddedIcon(ByVal strName As String) As Bitmap
        Return New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(strName))
    End Function


    ''' <summary>
    ''' Depth-first search below a node for the subcategory whose tag ends in "|id", selecting it
    ''' and then its first drawing child; m_bln_DrawingFound is shared across recursion levels so
    ''' that the outer loops stop too.
    ''' </summary>
    Private Sub SelectSubCategory(ByVal a_lng_CategoryIDP As Long, ByVal a_nde_CateNode As TreeNode, ByVal a_lng_SubCategoryID As Long)
        Dim i As Integer = 0
        Dim j As Integer = 0

        For i = 0 To a_nde_CateNode.Nodes.Count - 1

            If m_bln_DrawingFound = True Then Exit For

            ' Drawing nodes come after subcategory nodes, so the first tag containing "DWG" ends
            ' the scan at this level.
            If InStr(a_nde_CateNode.Nodes(i).Tag, "DWG") > 0 Then
                Exit For
            End If

            ' The id is the text after the first "|"; for the tag "12|345", InStr returns 3 and
            ' Mid from position 4 gives 345. A tag without "|" is parsed whole.
            If CLng(Mid(a_nde_CateNode.Nodes(i).Tag, InStr(a_nde_CateNode.Nodes(i).Tag, "|") + 1)) = a_lng_SubCategoryID Then
                TreeViewProfile.SelectedNode = a_nde_CateNode.Nodes(i)
                For j = 0 To a_nde_CateNode.Nodes(i).Nodes.Count - 1

                    m_bln_DrawingFound = True
                    If InStr(a_nde_CateNode.Nodes(i).Nodes(j).Tag, "DWG") > 0 Then
                        TreeViewProfile.SelectedNode = a_nde_CateNode.Nodes(i).Nodes(j)
                        m_bln_DrawingFound = True
                        Exit Sub
                    End If
                Next
            Else
                ' A non-matching child is searched recursively, so nested subcategories are
                ' covered.
                SelectSubCategory(a_lng_CategoryIDP, a_nde_CateNode.Nodes(i), a_lng_SubCategoryID)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns False when the data manager is missing or no drawing matches, and True whenever a
    ''' row is found, even if the tree is empty.
    ''' </summary>
    Public Function JumpToDWG(ByVal a_str_DWGNAme As String) As Boolean

        If g_obj_MD Is Nothing Then
            Exit Function
        End If
        ' A "$" in the requested name stands for a space before the lookup.
        m_dts_DrawingListDWGBMP = g_obj_MD.DrawingLIBManager.getDrawingList_PD((Replace(a_str_DWGNAme, "$", " ")))

        If m_dts_DrawingListDWGBMP Is Nothing = False Then
            If m_dts_DrawingListDWGBMP.Tables(0).Rows.Count > 0 Then
                ' The preview image comes from the fourth column of the second table, while every
                ' other value is read from the first row of the first table.
                GetPreview(m_dts_DrawingListDWGBMP.Tables(1).Rows(0).Item(3))
                Profile = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Name")
                CateName = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("CategoryName")
                ' Unlike the other parameters, Param2 is taken from the parameter array, not from
                ' the drawing row.
                Param2 = m_str_Parameters(0, 2)
                Param2T = FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param2") & "", 0)
                DwgName = CStr(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("NameOfDrawing"))
                ' Removes the extension in upper or lower case, so "HEB100.dwg" becomes "HEB100".
                Param22 = Replace(Replace(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("NameOfDrawing"), ".dwg", ""), ".DWG", "")
                ' A null or blank Param21 falls back to "VKT".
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

                ' Reset before the search so that an earlier success does not stop the loop at
                ' once.
                m_bln_DrawingFound = False
                If TreeViewProfile.Nodes.Count > 0 Then
                    Dim i As Integer = 0
                    For i = 0 To TreeViewProfile.Nodes.Count - 1
                        If m_bln_DrawingFound = True Then Exit For
                        ' Top-level nodes carry CategoryIDP in Tag (see FillTreeview), so only the
                        ' matching category branch is searched.
                        If TreeViewProfile.Nodes(i).Tag = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("CategoryIDP") Then
                            TreeViewSelect(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("CategoryIDP"), _
                                           TreeViewProfile.Nodes(i), _
                                           m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("SubCategoryIDP"), _
                                          m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("DrawingIDP"))
                        End If

                    Next

                    ' AutoEx is cleared after use so that later jumps only show the preview.
                    If AutoEx = True Then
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
    ''' Loads parameter languages, non-deleted subcategories sorted by name, categories and
    ''' parameter substitutes into shared fields, and then builds the tree; the favorites code and
    ''' the tree depend on these datasets.
    ''' </summary>
    Private Sub PrepareTreeViewProfile()
        m_dts_ParamLanguage = g_obj_MD.ParameterLanguageManager.getParameterLanguageList()
        m_dts_SubCategory = g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", "Deleted=0", DORNERIO.doSubCategoryManager.EnumdoSubCategoryOrder._Name)
        m_dts_Category = g_obj_MD.CategoryManager.getAllCategory_PDTreeview()
        m_dts_ParamStringTable = g_obj_MD.getAllParameterSubstitute()
        Fill_TreeViewProfile()
    End Sub


    ''' <summary>
    ''' Owner draw that paints each node's Name instead of its Text; the vertical position is the
    ''' node midline minus 7, for example Top 100 and Bottom 130 give y = 108.
    ''' </summary>
    Private Sub DrawNode(ByVal sender As Object, ByVal e As DrawTreeNodeEventArgs) Handles TreeViewProfile.DrawNode
        Dim crosshairs_w As Integer = 0
        ' With preview images on, category and subcategory labels are moved 45 pixels left, while
        ' drawing nodes keep the bounds' left edge.
        If Preview Then crosshairs_w = 45

        ' Category nodes have Text "$" and are recognised by it, since their Tag holds only the
        ' id.
        If e.Node.Text = "$" Then
            Dim pt = New Point(e.Node.Bounds.Left - crosshairs_w, (e.Node.Bounds.Top + e.Node.Bounds.Bottom) / 2 - 7)
            TextRenderer.DrawText(e.Graphics, e.Node.Name, e.Node.NodeFont, pt, e.Node.ForeColor)

        ElseIf InStr(e.Node.Tag, "|") > 0 Then
            Dim pt = New Point(e.Node.Bounds.Left - crosshairs_w, (e.Node.Bounds.Top + e.Node.Bounds.Bottom) / 2 - 7)
            TextRenderer.DrawText(e.Graphics, e.Node.Name, e.Node.NodeFont, pt, e.Node.ForeColor)
        ElseIf InStr(e.Node.Tag, "DWG") > 0 Then
            Dim pt = New Point(e.Node.Bounds.Left, (e.Node.Bounds.Top + e.Node.Bounds.Bottom) / 2 - 7)
            TextRenderer.DrawText(e.Graphics, e.Node.Name, e.Node.NodeFont, pt, e.Node.ForeColor)
        End If
    End Sub

    ''' <summary>
    ''' Sets row height and images according to Preview, builds the tree and shows the saved
    ''' subcategory id in lblSubCategoryID.
    ''' </summary>
    Private Sub Fill_TreeViewProfile()
        Dim intheight As Integer = TreeViewProfile.Font.Height
        Dim int As Integer = 26
        If Preview = False Then
            int = 20
            TreeViewProfile.ImageList = Nothing
        Else
            TreeViewProfile.ImageList = ImageListTreeview
        End If
        ' Row height grows with the font: with preview on, the base is 26 and the threshold is
        ' 26/1.5 ≈ 17.3, so a font height of 20 gives 30, while 15 keeps 26.
        If intheight > int / 1.5 Then int = intheight * 1.5
        TreeViewProfile.ItemHeight = int
        TreeViewProfile.Indent = 27
        FillTreeview(TreeViewProfile, False)
        If m_dts_Category.Tables(0).Rows.Count > 0 Then
            Dim sSubCatId As String = ""
            If CNode <> "" Then
                If InStr(CNode, "|") > 0 Then
                    ' Same "prefix|id" parsing as SelectSubCategory: "7|42" gives "42", and a
                    ' CNode without "|" is used as it stands.
                    sSubCatId = CLng(Mid(CNode, InStr(CNode, "|") + 1))
                Else
                    sSubCatId = CNode
                End If
                lblSubCategoryID.Text = ""
                lblSubCategoryID.Text = sSubCatId
            End If
        Else
            lblSubCategoryID.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch with one root per category row, each holding its category id
    ''' in Tag, and then fills the children through fill_Category.
    ''' </summary>
    Private Sub FillTreeview(tv As TreeView, hide As Boolean)
        tv.Nodes.Clear()
        If m_dts_Category.Tables(0).Rows.Count > 0 Then

            For intRow As Integer = 0 To m_dts_Category.Tables(0).Rows.Count - 1
                Dim nde As New TreeNode
                ' Text is only a marker recognised by DrawNode; the displayed label is the Name
                ' set on the next line.
                nde.Text = "$"
                nde.Name = m_dts_Category.Tables(0).Rows(intRow)("CategoryName")
                nde.Tag = m_dts_Category.Tables(0).Rows(intRow)("CategoryIDP")
                nde.ImageKey = 0
                nde.SelectedImageKey = 0
                tv.Nodes.Add(nde)
                tv.Refresh()
                fill_Category(m_dts_Category.Tables(0).Rows(intRow)("CategoryIDP"), nde, 0)
            Next
        End If
    End Sub

End Class
