' Lets the user pick a drawing from a database library, preview it with mirror and rotate options,
' and hand its parameters back to the caller. Each entry point (StartFromMacro, StartFromGlaze,
' StartWithParam, BlockSelect) sets mode flags and the S* selection fields and then opens the form
' modally. Load calls Fill_TreeView, which builds one root node, adds children through
' Fill_Category and Fill_Drawings, and stores the node to preselect in SNode. Selecting a drawing
' node loads that drawing's dataset, fills m_str_Parameters and the public Param fields, and
' ShowPreview draws the transformed thumbnail. OK packs the results into txtTrans1..3, while drag
' mode has ItemDrag write the drawing and a filled-in script template to the temp folder and drags
' that script out as a file drop.
Imports System.IO
Imports al = ZWCAD

Public Class frmLib

#Region " Declarations"

    ' Lokale Deklarationen
    Private DWGBMP As deg2bmpClass

    ' DataSets 
    Private m_dts_ParamLanguage As DataSet
    ''' <summary>
    ''' Reloaded with different filters. BlockSelect and the upward search in Fill_TreeView load all
    ''' undeleted subcategories, and Fill_TreeView then narrows it to one CategoryIDF. Fill_Category
    ''' and ItemDrag read whichever version was loaded last.
    ''' </summary>
    Private m_dts_SubCategory As DataSet
    Private m_dts_Category As DataSet
    ''' <summary>
    ''' Parameter substitution rows (ParamNr, ParamValue, SubValue), loaded by Fill_TreeView.
    ''' fill_parameters reads them, so the tree must be built before any drawing is selected.
    ''' </summary>
    Private m_dts_ParamStringTable As DataSet
    Private m_dts_SupplierExclusion As DataSet
    Private m_dts_DrawingList_TvTreeView As DataSet
    ''' <summary>
    ''' The currently selected drawing. Table 0 row 0 holds its fields, and table 1 row 0 column 3
    ''' holds the bytes used for both the preview and the file ItemDrag writes. BlockSelect replaces
    ''' it with its lookup result, AfterSelect reloads it, and fill_parameters and ItemDrag read it.
    ''' </summary>
    Private m_dts_DrawingListDWGBMP As DataSet

    ''' <summary>
    ''' m_bmp_Preview is the resized thumbnail without any transform. m_bmp_Preview1 is a clone of
    ''' it, flipped or rotated by ShowPreview and shown in PictureBox1; ShowPreview recreates it on
    ''' every call.
    ''' </summary>
    Public m_bmp_Preview1 As Bitmap
    Public m_bmp_Preview As Bitmap
    ' Alle Parameter des gewählten Profils
    Private m_str_Parameters(,) As String
    ' Gibt an, ob Bibliotheks-Dialog vom Macro-Manager aufgerufen wurde
    Private FromMacroManager As Boolean = False
    Private FromGlaze As Boolean = False
    ''' <summary>
    ''' Set only by StartWithParam. PictureBox1_MouseMove starts a drag only while it is True.
    ''' </summary>
    Private WithParam As Boolean = False
    ' Gibt an, ob Bibliotheks-dialog vom Rahmenbau aufgerufen wurde
    Private FromFrame As Boolean = True

    ''' <summary>
    ''' Filled by AfterSelect from the selected drawing's row. Profile is also the second field of
    ''' txtTrans2 outside macro mode.
    ''' </summary>
    Public DwgName As String
    Public Profile As String
    Public CateName As String

    ' Überprüflich der TreeView-Knoten auf gleichen Inhalt
    Public SDrawing, SCategory, SSubCategory, SDrawingIDP As String
    ' Merker für vorige SubCaegory
    Public SPreCategory As String
    ''' <summary>
    ''' The node that Load and Fill_TreeView select after the tree is built. Fill_Category sets it
    ''' to the folder matching SSubCategory. Fill_Drawings sets it to the first drawing, or to the
    ''' one matching SDrawingIDP.
    ''' </summary>
    Public SNode As TreeNode

    ' Rückgabewerte aus der Library zurück in den Rahmen
    Public Param1, Param2, Param2T As String
    ''' <summary>
    ''' Result strings for the caller. Only OK_Button_Click writes them, so they stay empty after
    ''' Cancel.
    ''' </summary>
    Public txtTrans1 As String = ""
    Public txtTrans2 As String = ""
    Public txtTrans3 As String = ""

    ''' <summary>
    ''' Filled through FixNullDouble, so a null or non-numeric column becomes 0. In frame mode, both
    ''' Param4 and Param5 must be above 0 before OK is enabled.
    ''' </summary>
    Public Param4 As Double
    Public Param5 As Double
    Public Param6 As Double
    ''' <summary>
    ''' Declared as Object but always receives the Double returned by FixNullDouble.
    ''' </summary>
    Public Param10 As Object
    Public Param11 As Double
    Public Param12 As Double
    Public Param13 As Double
    Public Param14 As Double
    Public Param15 As Double
    Public Param16 As Double
    Public Param17 As Double
    Public Param18 As Double
    ''' <summary>
    ''' Param21 falls back to "VKT" when the column is null or blank. Param22 is the drawing name
    ''' with ".dwg" or ".DWG" removed.
    ''' </summary>
    Public Param21 As String
    Public Param22 As String

#End Region

#Region " Language-Support"
    ''' <summary>
    ''' Texts used in message boxes and in Label1. The German wording is the default.
    ''' </summary>
    Dim txSelectBlock As String = "Block wählen: "
    Dim txNoBlock As String = "Kein Profil Block ausgewählt!"
    Dim txBlkNotFound As String = "Profil in der Datenbank nicht gefunden!"
    Dim txNotEnoughData As String = "Nicht genügend Daten, Objekt kann nicht verwendet werden"
    Dim txDragMode As String = "Drag-Modus aktiv: Ziehen Sie das Bild auf AutoCAD / LT"
#End Region

    ''' <summary>
    ''' Clears the selection strings so the comparisons against "" in Load and Fill_TreeView work
    ''' before any entry point has set them.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' The converter instance is reused for every preview that AfterSelect builds.
        DWGBMP = New deg2bmpClass
        SDrawing = "" : SCategory = "" : SSubCategory = "" : SDrawingIDP = "" : SPreCategory = ""
    End Sub

#Region " Load/UnLoad"
    ''' <summary>
    ''' Runs when ShowDialog opens the form. OK stays disabled until selecting a drawing enables it.
    ''' </summary>
    Private Sub frmLib_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        OK_Button.Enabled = False
        Me.Visible = True
        Me.BringToFront()
        Fill_TreeView()
        ' Only BlockSelect sets SDrawing, so only a dialog opened from a picked block preselects
        ' its drawing here.
        If Not SDrawing = "" Then
            ' The TreeView raises AfterSelect only when the selection changes. Because
            ' Fill_TreeView may already have selected SNode, the selection is set to Nothing and
            ' back so AfterSelect runs for it again.
            TreeView1.SelectedNode = SNode
            TreeView1.SelectedNode = Nothing
            TreeView1.SelectedNode = SNode
            SNode.EnsureVisible()
            TreeView1.Focus()
        End If
        ' Clears the block-derived selection so a later tree rebuild is not steered by it.
        ' SSubCategory and SPreCategory are kept.
        SDrawing = "" : SCategory = "" : SDrawingIDP = "" : SNode = Nothing
    End Sub

    ''' <summary>
    ''' Macro mode makes OK return "name.dwg", the picture index and "Param1_Param2", and
    ''' ShowPreview enables OK for every drawing.
    ''' </summary>
    Public Sub StartFromMacro()
        FromMacroManager = True : FromFrame = False
        Label1.Visible = False
        Me.ShowDialog()
    End Sub

    Public Sub StartFromGlaze()
        ' SPreCategory "0" makes Fill_TreeView take SSubCategory as its starting subcategory.
        FromGlaze = True : FromFrame = False : SPreCategory = "0"
        Label1.Visible = False
        Me.ShowDialog()
    End Sub

    ''' <summary>
    ''' CatNumber becomes the starting subcategory. SCategory "0" makes Fill_TreeView derive the
    ''' main category from that subcategory's row. OK is hidden because in this mode results leave
    ''' by dragging the preview.
    ''' </summary>
    Public Sub StartWithParam(ByVal CatNumber As String)
        WithParam = True : FromFrame = False
        SSubCategory = CatNumber : SCategory = "0" : SPreCategory = CatNumber
        OK_Button.Visible = False
        Label1.Text = txDragMode

        ' Any exception from dbini is swallowed so the dialog still opens.
        Try
            dbini()
        Catch ex As Exception
        End Try
        Me.ShowDialog()
    End Sub

    ' For Blockselect and preview 
    Public Sub BlockSelect()
        ' Attaches to an already running CAD instance through its COM ProgID. GetObject raises an
        ' error when none is running.
        Dim obAcad As al.ZcadApplication
        Dim oBlkRef As al.ZcadBlockReference = Nothing
        obAcad = CType(GetObject(, "ZWCAD+.Application"), al.ZcadApplication)
        Dim oAcadObjects As al.ZcadDocument = obAcad.ActiveDocument
        Dim VarPoint As Object = Nothing   ' First way to place the insert block
        Dim sObjName As String
        Dim oblock As al.ZcadBlock

        Try
            ' Prompts the user to pick an entity. If the pick raises an error and nothing was
            ' picked, the method returns without opening the dialog.
            oAcadObjects.Utility.GetEntity(oBlkRef, VarPoint, "Block wählen: ")
        Catch ex As Exception
            If oBlkRef Is Nothing Then
                Exit Sub
            Else
                MsgBox(txNoBlock, MsgBoxStyle.Critical)
            End If
        End Try

        ' Only block references continue. Any other picked object only shows txNoBlock.
        If Not oBlkRef.ObjectName = "AcDbBlockReference" Then
            ' Check ob überhaupt BlockReference
            MsgBox(txNoBlock, MsgBoxStyle.Critical)
        Else
            ' The lookup key is the block name plus ".dwg". For example, a block named "AB100"
            ' gives "AB100.dwg".
            SDrawing = oBlkRef.Name + ".dwg"
            ' A dynamic block reference carries an anonymous name, so its EffectiveName is used
            ' instead.
            If oBlkRef.IsDynamicBlock Then
                SDrawing = oBlkRef.EffectiveName + ".dwg"
            End If

            ' The name is at least four characters long because ".dwg" was appended, so
            ' Substring(0, 2) cannot go out of range.
            sObjName = SDrawing.Substring(0, 2)
            ' For names starting with "PR" or "*U", the block definition is searched for a nested
            ' TELVOVAN_DEF, TELVOVAN_DEF2 or TELVOVAN_DEF3 reference. Its PRF attribute replaces
            ' the drawing name, and the last match found wins.
            If sObjName = "PR" Or sObjName = "*U" Then
                ' The definition is looked up by the reference's own Name, which for a dynamic
                ' block is the anonymous name, not SDrawing.
                oblock = AcDoc.Blocks.Item(oBlkRef.Name)
                Dim ent As Object
                For Each ent In oblock
                    If ent.ObjectName = "AcDbBlockReference" Then
                        Dim subblock As al.ZcadBlockReference = ent
                        Dim tagname As String = subblock.Name.ToUpper
                        If tagname = "TELVOVAN_DEF" Or tagname = "TELVOVAN_DEF2" Or tagname = "TELVOVAN_DEF3" Then
                            ' get the attribute from the subblock
                            If subblock.HasAttributes Then
                                Dim tempattribs As Object = subblock.GetAttributes
                                ' GetAttributes returns an array. Each PRF attribute found
                                ' overwrites SDrawing, so the last match wins.
                                For i As Integer = 0 To tempattribs.Length - 1
                                    If tempattribs(i).Tagstring = "PRF" Then
                                        Dim propertyname As String = tempattribs(i).Textstring
                                        SDrawing = propertyname + ".dwg"
                                    End If
                                Next

                            End If

                        End If
                    End If
                Next
            End If

            ' Finds the drawing by file name. Its first row supplies the category, subcategory and
            ' drawing IDs that steer the tree build.
            m_dts_DrawingListDWGBMP = g_obj_MD.DrawingLIBManager.getDrawingList_PD(SDrawing)
            m_dts_SubCategory = g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", "Deleted=0", DORNERIO.doSubCategoryManager.EnumdoSubCategoryOrder.Name_Order_ASC)

            ' A Nothing result ends the method silently. An empty table shows txBlkNotFound.
            If Not IsNothing(m_dts_DrawingListDWGBMP) Then
                If m_dts_DrawingListDWGBMP.Tables.Item(0).Rows.Count > 0 Then
                    SCategory = CStr(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("CategoryIDP"))
                    SSubCategory = CStr(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("SubCategoryIDP"))
                    SDrawingIDP = m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("DrawingIDP").ToString
                    ' Alles BB mit einem Ladevorgang lesen
                    Dim DR_SubCategory() As DataRow = m_dts_SubCategory.Tables(0).Select("SubCategoryIDP=" + SSubCategory)
                    ' SPreCategory becomes the parent (SubCategoryIDF) of the drawing's
                    ' subcategory, so Fill_TreeView roots the tree one level above it. This
                    ' assumes the subcategory row exists.
                    SPreCategory = CStr(DR_SubCategory(0)("SubCategoryIDF"))
                    ' Load then uses SDrawing and the SNode set by Fill_Drawings to select the
                    ' drawing.
                    ShowDialog()
                Else
                    MsgBox(txBlkNotFound, MsgBoxStyle.Critical)
                End If
            End If
        End If

    End Sub

#End Region

#Region " Befüllung Treeview"
    ''' <summary>
    ''' Builds a root node labelled "Category | Subcategory" and its children. First it resolves the
    ''' main category (HC) and the starting subcategory from the S* fields or the registry. Then it
    ''' may walk the subcategory chain upward, loads the lookup tables, and adds either folders or
    ''' drawings. Any exception lands in one message box that names the last step label reached.
    ''' </summary>
    Private Sub Fill_TreeView()
        'Aufbau des Treeview nach Hauptkategorie>>Unterkategorie
        Dim HC As String = "" : Dim m_int_OldLanguageID As Integer = 0 : Dim m_lng_CategoryID As Integer = 0
        Dim m_str_CategoryName As String = "" : Dim m_str_ProfilType_Language_Category_Setting As String = ""
        ' Progress label ("A", "B", "C", "C1"…"C8", "D", "E") shown in the error message, so a
        ' failure can be placed between two steps.
        Dim m_str_SubCategoryName As String = "" : Dim m_str_ActionName As String = "A"
        Dim TrN As TreeNode
        ' Bild immer löschen im Preview
        PictureBox1.Image = Nothing
        Try
            ' Aktuelle HC aus registry oder durch Parameter
            If SCategory = "" Then
                ' A failed registry read leaves HC empty.
                Try
                    HC = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category")
                Catch ex As Exception
                End Try
            Else
                HC = SCategory
            End If

            ' Damit alle Profile aufgelistet werden.
            If SPreCategory = "" Then
                Try
                    m_str_ProfilType_Language_Category_Setting = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory")
                Catch ex As Exception
                End Try
            Else
                ' "0" means the caller supplied SSubCategory directly. SPreCategory is replaced by
                ' that value, so later checks see the real ID.
                If SPreCategory = "0" Then
                    m_str_ProfilType_Language_Category_Setting = SSubCategory
                    SPreCategory = SSubCategory

                Else
                    m_str_ProfilType_Language_Category_Setting = SPreCategory
                End If

            End If

            ' Vom Hauptframe aus
            m_str_ActionName = "B"

            ' Convert.ToInt32 throws on an empty or non-numeric string. The catch then reports
            ' step "B".
            m_int_OldLanguageID = Convert.ToInt32(m_str_ProfilType_Language_Category_Setting)
            m_lng_CategoryID = Convert.ToInt32(HC)

            ' The upward walk runs only when a starting subcategory was supplied and no drawing ID
            ' is set. BlockSelect sets SDrawingIDP, so the walk is skipped for picked blocks.
            If SPreCategory <> "" And SDrawingIDP = "" Then
                'Case Aufruf aus dem Hauptframe und Draph-MD
                ' Alle Sub-Suchen die einen Profil übergeben haben

                ' Alle unterkategorien lesen
                m_dts_SubCategory = g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", "Deleted=0", DORNERIO.doSubCategoryManager.EnumdoSubCategoryOrder.Name_Order_ASC)

                Dim m_bol_SetSubCategory As Boolean = False
                ' Climbs while rows belong to main category 1, following Remarks to the next ID.
                ' For example, row 12 has CategoryIDF 1 and Remarks "$2d7", so the walk moves to
                ' 7. If row 7 has CategoryIDF 3, the flag is set and the walk stops at 7.
                While m_int_OldLanguageID > 0
                    Dim m_SubcategoryIDF As Int64 = 0
                    Dim DR_Category() As DataRow = m_dts_SubCategory.Tables(0).Select("SubCategoryIDP = " + CStr(m_int_OldLanguageID))
                    If DR_Category.Length > 0 Then
                        m_SubcategoryIDF = CLng(DR_Category(0)("CategoryIDF"))
                        ' Nur bei Hauptkategorie 1 wird weiter nach oben gesucht
                        If m_SubcategoryIDF = 1 Then
                            Try
                                ' Test auf Drawingid in Hex Format
                                If Mid(Trim(CStr(DR_Category(0)("Remarks"))), 1, 1) = "$" Then
                                    m_int_OldLanguageID = CInt(Mid(Trim(CStr(DR_Category(0)("Remarks"))), 4))
                                    ' A non-positive ID ends the loop through the While condition
                                    ' without setting the flag. The string setting and
                                    ' SSubCategory then keep their old value, while
                                    ' m_int_OldLanguageID holds 0.
                                    If m_int_OldLanguageID <= 0 Then
                                        m_int_OldLanguageID = 0
                                    End If
                                Else
                                    m_int_OldLanguageID = CInt(DR_Category(0)("Remarks"))
                                    If m_int_OldLanguageID <= 0 Then
                                        m_int_OldLanguageID = 0
                                    End If
                                End If

                            Catch ex As Exception
                                ' An unconvertible Remarks value stops the walk at the current ID
                                ' and accepts it.
                                m_bol_SetSubCategory = True
                                Exit While
                            End Try
                        Else
                            m_bol_SetSubCategory = True
                            Exit While
                        End If
                    Else
                        ' An ID with no row ends the walk without the flag, in the same way as a
                        ' non-positive ID.
                        Exit While
                    End If
                End While

                ' Only a walk that stopped on a row outside category 1, or on an unreadable
                ' Remarks value, changes the starting subcategory.
                If m_bol_SetSubCategory Then
                    m_str_ProfilType_Language_Category_Setting = CStr(m_int_OldLanguageID)
                    SSubCategory = CStr(m_int_OldLanguageID)
                End If
            End If

            ' Nun die Hauptkategorie bestirnmen
            ' Alles anzeigen

            If HC = "0" Or HC = "" Then
                ' Alle unterkategorien lesen
                m_dts_SubCategory = g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", "Deleted=0", DORNERIO.doSubCategoryManager.EnumdoSubCategoryOrder.Name_Order_ASC)

                ' Looks up the starting subcategory's row. Its CategoryIDF becomes HC, and
                ' DR_Category(0) throws if no row matches.
                Dim DR_Category() As DataRow = m_dts_SubCategory.Tables(0).Select("SubCategoryIDP=" + CStr(m_str_ProfilType_Language_Category_Setting))
                HC = CStr(DR_Category(0)("CategoryIDF"))
                ' Convert.ToInt16 requires the category ID to fit in the Int16 range. A larger ID
                ' throws and is reported under the current step label.
                m_lng_CategoryID = Convert.ToInt16(HC)
            End If
            m_str_ActionName = "C"
            m_dts_ParamLanguage = g_obj_MD.ParameterLanguageManager.getParameterLanguageList
            m_str_ActionName = "C1"
            ' From here on, m_dts_SubCategory holds only the subcategories of category HC, and
            ' Fill_Category builds from this narrowed set.
            m_dts_SubCategory = g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", "CategoryIDF=" + HC + " AND Deleted=0", DORNERIO.doSubCategoryManager.EnumdoSubCategoryOrder.Name_Order_ASC)
            m_str_ActionName = "C2"
            m_dts_Category = g_obj_MD.CategoryManager.getAllCategory_PDTreeview

            m_str_ActionName = "C3"
            m_dts_ParamStringTable = g_obj_MD.getAllParameterSubstitute
            m_str_ActionName = "C4"
            ' The root subcategory must belong to HC. Otherwise this selection is empty, and the
            ' index on the next line throws under step "C5".
            Dim DRSubCat() As DataRow = m_dts_SubCategory.Tables(0).Select("SubCategoryIDP=" + CStr(m_int_OldLanguageID))
            m_str_ActionName = "C5"
            m_str_SubCategoryName = CStr(DRSubCat(0)("Name"))
            m_str_ActionName = "C6"
            ' An empty result here likewise throws at the next line and is reported as step "C7".
            Dim DRCategory() As DataRow = m_dts_Category.Tables(0).Select("CategoryIDP=" + CStr(m_lng_CategoryID))
            m_str_ActionName = "C7"
            m_str_CategoryName = CStr(DRCategory(0)("CategoryName"))

            m_str_ActionName = "C8"
            TreeView1.Nodes.Clear()
            m_str_ActionName = "D"

            ' If the category has subcategories, folder nodes hang below the root. Otherwise the
            ' root receives drawings directly.
            If m_dts_SubCategory.Tables(0).Rows.Count > 0 Then
                ' Angepasst an Frame
                TrN = New TreeNode
                TrN.Text = m_str_CategoryName + " | " + m_str_SubCategoryName
                ' The root tag is a plain integer with neither "|" nor "DWG", so selecting the
                ' root makes AfterSelect load nothing.
                TrN.Tag = m_int_OldLanguageID
                TreeView1.Nodes.Add(TrN)
                ' The first argument is the category ID string, which Fill_Category copies into
                ' each folder tag.
                Fill_Category(HC, TrN, m_int_OldLanguageID)
                TrN.Expand()
            Else
                TrN = New TreeNode
                TrN.Text = m_str_CategoryName + " | " + m_str_SubCategoryName
                TrN.Tag = m_int_OldLanguageID
                TreeView1.Nodes.Add(TrN)
                Fill_Drawings(m_lng_CategoryID, m_int_OldLanguageID, TrN)
                TrN.Expand()
            End If
            m_str_ActionName = "E"
            ' A root that gained no child folders is filled with drawings and selected. SNode is
            ' then reselected through Nothing so AfterSelect fires for it.
            If TrN.Nodes.Count = 0 Then
                Fill_Drawings(m_lng_CategoryID, m_int_OldLanguageID, TrN)
                TrN.Expand()
                TreeView1.SelectedNode = TrN
                If Not SNode Is Nothing Then
                    TreeView1.SelectedNode = Nothing
                    TreeView1.SelectedNode = SNode
                    SNode.EnsureVisible()
                End If
            End If

        Catch ex As Exception
            ' Error Buffer, da darf es nicht passieren, welche record sind defekt.... 
            MsgBox("FillTreeView - " + m_str_ActionName + ": " + Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Recursively adds every subcategory whose SubCategoryIDF equals a_lng_SubCategoryIDF, then
    ''' each one's own children, below a_nde_TreeNode. The parent links must form a tree, because
    ''' the recursion has no depth limit. The optional default Nothing becomes 0 for Int64, which
    ''' selects subcategories without a parent.
    ''' </summary>
    Private Sub Fill_Category(ByVal m_dts_Category As String, ByRef a_nde_TreeNode As TreeNode, _
                   Optional ByVal a_lng_SubCategoryIDF As Int64 = Nothing)
        ' Welche Kategorie ist darüber?
        ' ------------------------------
        Dim i As Int64 = 0
        Dim NewNode As TreeNode = Nothing
        ' Bild immer löschen im Preview
        PictureBox1.Image = Nothing
        Try
            Dim DRCat() As DataRow = m_dts_SubCategory.Tables(0).Select("SubCategoryIDF=" + CStr(a_lng_SubCategoryIDF))
            If DRCat.Length > 0 Then
                For i = 0 To DRCat.Length - 1
                    NewNode = New System.Windows.Forms.TreeNode
                    ' The folder tag is "category | subcategory", for example "3 | 17".
                    ' AfterSelect splits it at "|" to load that folder's drawings.
                    NewNode.Text = CStr(DRCat(i)("Name"))
                    ' Category Nummer kommt hier dazu, diese wird bei der Auswahl gelesen.
                    NewNode.Tag = m_dts_Category + " | " & DRCat(i)("SubCategoryIDP")
                    ' The child's own subtree is built before the child is attached, so each
                    ' folder is complete when added.
                    Fill_Category(m_dts_Category, NewNode, CLng(DRCat(i)("SubCategoryIDP")))
                    'Ordner immer anzeigen (auch wenn wie leer)
                    'die Unteroedner sollen nun offen angezeigt werden
                    a_nde_TreeNode.Nodes.Add(NewNode)
                    ' Writes each added subcategory ID to the debug output only.
                    Debug.Print(CStr(DRCat(i)("SubCategoryIDP")))
                    ' Suche nach welche Kategorie verwendet wird
                    If SSubCategory <> Nothing Then
                        ' A late-bound comparison of the string with the column value. A match
                        ' becomes SNode and is expanded, and with several matches the last one
                        ' wins.
                        If SSubCategory = DRCat(i)("SubCategoryIDP") Then
                            SNode = NewNode
                            NewNode.Expand()
                            NewNode.EnsureVisible()
                        End If
                    End If
                Next

            End If
        Catch ex As Exception
            MsgBox("FillCategory: " + Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the drawings of one category and subcategory as "DWG&lt;id&gt;" nodes under
    ''' a_nde_TreeNode. As a side effect it sets SNode, which Fill_TreeView and Load use for
    ''' preselection.
    ''' </summary>
    Private Sub Fill_Drawings(ByVal a_lng_CategoryID As Int64, ByVal a_lng_SubCategoryID As Int64, ByRef a_nde_TreeNode As TreeNode)
        Dim i As Int64 = 0
        Dim NewNode As TreeNode = Nothing
        Dim m_dts_DrawingList_TvTreeView As DataSet
        Try
            ' When SPreCategory is still "0", drawings are requested with subcategory 0 instead of
            ' the passed one.
            If SPreCategory = "0" Then
                'Beim Aufruf aus dem TELVOVAN-Frame
                m_dts_DrawingList_TvTreeView = g_obj_MD.DrawingLIBManager.getDrawingList_PD(a_lng_CategoryID, 0)
            Else
                m_dts_DrawingList_TvTreeView = g_obj_MD.DrawingLIBManager.getDrawingList_PD(a_lng_CategoryID, a_lng_SubCategoryID)
            End If

            If Not IsNothing(m_dts_DrawingList_TvTreeView) Then
                ' Existing children are removed only when drawings were found, so a folder without
                ' drawings keeps its subfolders.
                If m_dts_DrawingList_TvTreeView.Tables(0).Rows.Count > 0 Then
                    ' Treeview immer leeren
                    a_nde_TreeNode.Nodes.Clear()
                    ' Only the ".dwg" and ".DWG" spellings are removed. A name such as "A.Dwg"
                    ' keeps its extension in the node text.
                    For i = 0 To m_dts_DrawingList_TvTreeView.Tables(0).Rows.Count - 1
                        NewNode = New System.Windows.Forms.TreeNode
                        ' Remove wieder rein, weil auch andere namen vorkommen, welche mit "DWG" enden.
                        NewNode.Text = Replace(Replace(CStr(m_dts_DrawingList_TvTreeView.Tables(0).Rows(i)("NameOfDrawing")), ".dwg", ""), ".DWG", "")

                        ' For example, DrawingIDP 42 gives the tag "DWG42". AfterSelect reads the
                        ' ID from the fourth character onward.
                        NewNode.Tag = "DWG" & m_dts_DrawingList_TvTreeView.Tables(0).Rows(i)("DrawingIDP")

                        ' The first drawing is the default selection. A row matching SDrawingIDP
                        ' replaces it below.
                        If i = 0 Then SNode = NewNode

                        a_nde_TreeNode.Nodes.Add(NewNode)
                        ' Der selektierte Node soll gemäß DrawingIDP ermittelt werden
                        If SDrawingIDP = m_dts_DrawingList_TvTreeView.Tables(0).Rows(i)("DrawingIDP").ToString Then
                            SNode = NewNode
                        End If
                    Next
                End If
            End If

            ' Clears the preview, so the picture box is blank until AfterSelect shows a drawing.
            Me.PictureBox1.Image = Nothing

        Catch ex As Exception
            MsgBox("FillDrawings: " + Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the two tag kinds. A folder tag ("x | y") loads drawings under the selected node. A
    ''' drawing tag ("DWG&lt;id&gt;") loads the record, builds the preview, fills the parameters and
    ''' decides whether OK is enabled.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Bild immer löschen im Preview
        PictureBox1.Image = Nothing
        'TreeView wenn Kategorie klicken kann man sehen was darunter kommt
        'TreeView wenn Profil klicken kann man den Bild und parameter sehen
        ' Check auf verschiedenen Zeichnungsart

        If InStr(CStr(TreeView1.SelectedNode.Tag), "|") > 0 Then
            ' These locals shadow the form fields SCategory and SSubCategory, so the fields are
            ' not changed here. For the tag "3 | 17", the category is 3 and the subcategory 17.
            Dim SCategory As Int64 = CLng(Mid(CStr(TreeView1.SelectedNode.Tag), 1, InStr(CStr(TreeView1.SelectedNode.Tag), "|") - 1))
            Dim SSubCategory As Int64 = CLng(Mid(CStr(TreeView1.SelectedNode.Tag), InStr(CStr(TreeView1.SelectedNode.Tag), "|") + 1))
            ' Calling Fill_Drawings also moves SNode to the first drawing of this folder.
            Fill_Drawings(SCategory, SSubCategory, TreeView1.SelectedNode)
        End If

        ' The drawing check is separate from the folder check, so a tag containing both "|" and
        ' "DWG" would run both branches.
        If InStr(CStr(TreeView1.SelectedNode.Tag), "DWG") > 0 Then
            ' Reads the drawing ID after the "DWG" prefix, so "DWG42" gives 42.
            Dim m_lng_DrawingListID As Int64 = CLng(Mid(CStr(TreeView1.SelectedNode.Tag), 4))
            Dim m_byt_Bitmap() As Byte
            Dim memoryStream1 As MemoryStream
            Dim m_bmp_Thumbnail1 As Image
            Dim imgThumbnail As Image
            Dim m_obj_Image As Bitmap
            ' Daten für Preview lesen
            m_dts_DrawingListDWGBMP = g_obj_MD.DrawingLIBManager.getDrawingList_PD(m_lng_DrawingListID)

            ' A Nothing dataset or an empty table leaves the previous parameters and preview state
            ' as they were.
            If Not IsNothing(m_dts_DrawingListDWGBMP) Then
                ' Preview vorhanden
                If m_dts_DrawingListDWGBMP.Tables.Item(0).Rows.Count > 0 Then

                    ' Daten aus Datenbank
                    m_byt_Bitmap = CType(m_dts_DrawingListDWGBMP.Tables(1).Rows(0).Item(3), Byte())

                    ' The image is converted, written as BMP to a stream and read back, so the
                    ' thumbnail is built from the stream rather than from the converter's picture.
                    memoryStream1 = New MemoryStream
                    ' Takes the drawing's stored bytes, which table 1 row 0 column 3 must hold,
                    ' and GetPicture returns the resulting image.
                    DWGBMP.GetDrawingPreview(Nothing, m_byt_Bitmap)

                    m_obj_Image = CType(DWGBMP.GetPicture, Bitmap)

                    'Test: Bild wenn weisse Line auf weißen Hintergrund, dann atuomatisch schwarze Line auf weißen HIntergrund
                    m_obj_Image = converttoblack(m_obj_Image)

                    ' The Position reset is required because Image.FromStream reads from the
                    ' current position.
                    m_obj_Image.Save(memoryStream1, System.Drawing.Imaging.ImageFormat.Bmp)
                    memoryStream1.Position = 0

                    imgThumbnail = Image.FromStream(memoryStream1)
                    ' Scales the image down so it fits 240 pixels. resizeImage returns a new
                    ' image, so the stream and the intermediate images can be disposed right
                    ' after.
                    m_bmp_Thumbnail1 = resizeImage(imgThumbnail, 240)
                    imgThumbnail.Dispose()
                    memoryStream1.Dispose()
                    m_obj_Image.Dispose()

                    ' The previous thumbnail is disposed before being replaced, so repeated
                    ' selections do not keep old bitmaps alive.
                    If m_bmp_Preview IsNot Nothing Then m_bmp_Preview.Dispose()
                    m_bmp_Preview = Nothing
                    m_bmp_Preview = CType(m_bmp_Thumbnail1, Bitmap)
                    ' Bitmap für Postview im Datengrid zuweisen
                    ReDim m_str_Parameters(0, 22)
                    ' Alle Parameter aus den dataset lesen
                    fill_parameters(0)
                    ' Requires the table to have Name and CategoryName columns. These values go
                    ' back to the caller through Profile and CateName.
                    Profile = CStr(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Name"))
                    CateName = CStr(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("CategoryName"))
                    ' Das Datagrid ist an und für sich Synchron mit der Datenbank, deshalb lesen wir die Parameter per Index.
                    ' Das Beste ist, wir kopieren die Parameter in eine Parameter-Datenmenge, weil es auch mit Zugriffsoverhead verbunden ist.
                    Param2 = m_str_Parameters(0, 2)
                    ' Param2 is the substituted display text. Param2T is the raw value as a number
                    ' string, for example "8" gives 8 and then "8". Appending "" turns a DBNull
                    ' into "", which FixNullDouble maps to 0.
                    Param2T = CStr(FixNullDouble(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param2") & "", 0))

                    ' und all de Parameter welche wir brauchen.
                    DwgName = CStr(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("NameOfDrawing"))
                    ' Param22 is derived from the drawing's file name, not from its Param22
                    ' column.
                    Param22 = Replace(Replace(CStr(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("NameOfDrawing")), ".dwg", ""), ".DWG", "")
                    ' A null or blank Param21 falls back to "VKT". Any other value is kept as is.
                    If IsDBNull(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param21")) Then
                        Param21 = "VKT"
                    Else
                        If Trim(CStr(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param21"))) = "" Then
                            Param21 = "VKT"
                        Else
                            Param21 = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param21") & ""
                        End If
                    End If

                    ' Each numeric parameter becomes 0 when it is null or has no leading number.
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
                    ' Reloads the substitute table instead of using m_dts_ParamStringTable. The
                    ' lookup rule is the same as in fill_parameters.
                    Dim m_dts_SQL_ParamSubstituteTable As DataSet
                    m_dts_SQL_ParamSubstituteTable = g_obj_MD.getAllParameterSubstitute
                    ' Apostrophes are doubled so the value is valid inside the filter's quoted
                    ' literal. For example, O'X becomes 'O''X'.
                    Dim DR_ParamSubstituteTable() As DataRow = m_dts_SQL_ParamSubstituteTable.Tables(0).Select("ParamNr=1 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param1") & "", "'", "''") & "'")
                    If DR_ParamSubstituteTable.Length > 0 Then
                        Param1 = DR_ParamSubstituteTable(0)("SubValue") & ""
                    Else
                        Param1 = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param1") & ""
                    End If

                    ' In frame mode both checkboxes are ticked for every drawing. Each change
                    ' raises its CheckedChanged handler and redraws the preview.
                    If FromFrame = True Then
                        CheckBox1.Checked = True
                        CheckBox3.Checked = True
                    End If
                    ' ShowPreview also sets OK, but the check below runs afterwards and has the
                    ' final say.
                    ShowPreview()
                    ' Outside frame mode any loaded drawing enables OK. In frame mode both Param4
                    ' and Param5 must be positive.
                    If FromFrame = False Then
                        OK_Button.Enabled = True
                    Else
                        If Param4 > 0 And Param5 > 0 Then
                            OK_Button.Enabled = True
                        Else
                            OK_Button.Enabled = False
                            MsgBox(txNotEnoughData, MsgBoxStyle.Information)
                        End If

                    End If
                End If
            End If
        End If
    End Sub
#End Region

#Region " Modul-Funktionen "

    ''' <summary>
    ''' Maps null or zero-like values to DefaultValue, and otherwise converts with CDbl.
    ''' </summary>
    Public Overloads Function FixNullDouble(ByVal vField As Object, Optional ByVal DefaultValue As Double = 0.0R) As Double
        'Rückgabe, falls Null, gibt sonst aus dem Feld den Content "vField" zurück, nur ein Double

        If IsDBNull(vField) Then
            ' DBNull returns DefaultValue.
            Return DefaultValue
        ElseIf (Val(vField) = Val("")) Then
            ' Val("") is 0, so any value whose leading numeric part is 0 returns the default, for
            ' example 0, "0", "" or "abc".
            Return DefaultValue
        Else
            ' CDbl must succeed here. A string such as "12abc" passes the Val test (12) but makes
            ' CDbl throw.
            Return CDbl(vField)
        End If
    End Function
#End Region

#Region " Bild Funktionen"
    ''' <summary>
    ''' Returns a new bitmap of the same size in which opaque white (ARGB -1) and opaque black (ARGB
    ''' -16777216) swap places, pixel by pixel. Other colours and any alpha variants are copied
    ''' unchanged. The source bitmap is left to the caller to dispose.
    ''' </summary>
    Private Function converttoblack(ByVal fr_bm As Bitmap) As Bitmap
        Dim dr_btm As New Bitmap(fr_bm.Width, fr_bm.Height)

        Dim x As Long, y As Long
        Dim Color As Color


        ' Preview-Bild Pixel für Pixel durchlaufen.
        For y = 0 To fr_bm.Height - 1
            For x = 0 To fr_bm.Width - 1
                ' Ermittle die jeweilige Farbe
                Color = fr_bm.GetPixel(x, y)
                ' Comparing ToArgb values matches only fully opaque pure white and pure black.
                If Color.ToArgb = -1 Then
                    ' weisser Hintergrund
                    Color = Color.Black
                ElseIf Color.ToArgb = -16777216 Then
                    ' schwarzer Hintergrung
                    Color = Color.White
                End If
                dr_btm.SetPixel(x, y, Color)
            Next

        Next
        ' neues Bild mit schwarzem Hintergrund
        Return dr_btm
    End Function
    ''' <summary>
    ''' Shrinks an image so that the dimension exceeding sIze by more becomes sIze, keeping the
    ''' aspect ratio. For example, 480×300 with size 240 gives differences 240 and 60, scale 0.5,
    ''' and a 240×150 result. Images already within sIze keep their size.
    ''' </summary>
    Public Function resizeImage(ByVal a_image As Image, ByVal sIze As Integer) As Image
        ' Ändere die größe des Images wenn zuviel groß ist
        Try

            Dim ImgOriginal As Image = a_image
            Dim BmpOriginal As New Bitmap(ImgOriginal)
            Dim dblHeight As Double = BmpOriginal.Height
            Dim dblWidth As Double = BmpOriginal.Width

            ' The Or means one side over the limit is enough to scale both.
            If dblWidth > sIze Or dblHeight > sIze Then
                Dim differenceWidth As Double
                Dim differenceHeight As Double
                Dim scalepercent As Double
                differenceWidth = dblWidth - sIze
                differenceHeight = dblHeight - sIze
                ' The side with the larger overshoot decides the factor. On a tie, the width does.
                If differenceHeight > differenceWidth Then
                    scalepercent = sIze / dblHeight
                Else
                    scalepercent = sIze / dblWidth
                End If
                dblWidth = dblWidth * scalepercent
                dblHeight = dblHeight * scalepercent
            End If
            ' Convert.ToInt32 rounds the scaled sizes to the nearest integer.
            Dim nWidth As Integer = System.Convert.ToInt32(dblWidth)
            Dim nHeight As Integer = System.Convert.ToInt32(dblHeight)
            ' GetThumbnailImage returns a new image, which is why the copy can be disposed right
            ' after.
            Dim imgReturn As Image = BmpOriginal.GetThumbnailImage(nWidth, nHeight, Nothing, Nothing)
            BmpOriginal.Dispose()
            Return imgReturn
        Catch
            ' Any failure returns Nothing. AfterSelect then stores a Nothing preview, and
            ' ShowPreview exits without drawing.
            Return Nothing
        End Try
    End Function
#End Region

#Region " Button OK/Cancel/Preview"

    ''' <summary>
    ''' Builds the result strings, clears the selection fields for the next opening, and closes with
    ''' DialogResult.OK.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If FromMacroManager = True Then
            ' Macro mode returns the file name with ".dwg", the picture index alone, and Param1
            ' and Param2 joined by "_".
            txtTrans1 = Param22 + ".dwg"
            txtTrans2 = CStr(BildIndex())
            txtTrans3 = Param1 + "_" + Param2
        Else
            txtTrans1 = Param22
            ' Eighteen semicolon-separated fields: picture index, Profile, Param1, Param2,
            ' Param4–6, Param10–18, Param21, Param22. The Doubles are turned to text with the
            ' current culture, so 12.5 may become "12,5".
            txtTrans2 = CStr(BildIndex()) + ";" + Profile + ";" + Param1 + ";" + Param2 + ";" + CStr(Param4) + ";" + CStr(Param5) + ";" + CStr(Param6) + ";" & Param10 & ";" & Param11 & ";" & Param12 & ";" & Param13 & ";" & Param14 & ";" & Param15 & ";" & Param16 & ";" & Param17 & ";" & Param18 & ";" & Param21 & ";" & Param22
        End If

        ' Drawing nodes sollen wieder auf leer
        SDrawing = "" : SCategory = "" : SSubCategory = "" : SDrawingIDP = "" : SNode = Nothing
        ' Setting DialogResult returns control to the caller's ShowDialog with OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Swaps the icons of CheckBox2 and CheckBox3 while the rotate box is ticked, then redraws.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Checkbox umkehr/ Bild-index umkehr
        If CheckBox1.Checked = True Then
            ' Image index 1 on CheckBox2 and 0 on CheckBox3 while rotated, and the reverse when
            ' not.
            CheckBox2.ImageIndex = 1
            CheckBox3.ImageIndex = 0
        Else
            CheckBox2.ImageIndex = 0
            CheckBox3.ImageIndex = 1
        End If
        ShowPreview()
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox2.CheckedChanged
        ShowPreview()
    End Sub

    Private Sub CheckBox3_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox3.CheckedChanged
        ShowPreview()
    End Sub

    ''' <summary>
    ''' Redraws the preview from the untransformed thumbnail and re-evaluates the OK button. All
    ''' checkbox handlers call this method.
    ''' </summary>
    Private Sub ShowPreview()
        PictureBox1.Image = Nothing
        ' Without a thumbnail there is nothing to draw, and OK is left as it is.
        If m_bmp_Preview Is Nothing Then Exit Sub

        ' The flips work on a clone, so m_bmp_Preview stays untransformed for the next redraw.
        m_bmp_Preview1 = CType(m_bmp_Preview.Clone, Bitmap)

        'Rückgabe - Drehwinkel berechnen - BildIndex zb. 8 = alles gesetzt HFR, Dialog gedreht mit Checkboxen
        ' Gedrehte und gespiegelte Bilder erzeugen und drüber darstellen

        'Spiegeln oder Drehen 
        If CheckBox2.Checked = True Then
            ' CheckBox2 mirrors left to right.
            m_bmp_Preview1.RotateFlip(RotateFlipType.RotateNoneFlipX)
        End If

        If CheckBox3.Checked = True Then
            ' Rotate180FlipX gives the same result as a vertical mirror, so CheckBox3 mirrors top
            ' to bottom.
            m_bmp_Preview1.RotateFlip(RotateFlipType.Rotate180FlipX)
        End If


        If CheckBox1.Checked = True Then
            ' The rotation is applied after both mirrors. Changing this order changes the picture
            ' when mirror and rotation are combined.
            m_bmp_Preview1.RotateFlip(RotateFlipType.Rotate270FlipNone)
        End If
        PictureBox1.Image = CType(m_bmp_Preview1, Image)

        ' Macro mode always enables OK. Otherwise the Param4 test runs last and decides the state:
        ' OK is enabled exactly when Param4 is non-zero.
        If FromMacroManager Then
            OK_Button.Enabled = True
        Else
            If Not Param2T = "1" Or Not Param2T = "8" Then
                OK_Button.Enabled = False
            Else
                OK_Button.Enabled = True
            End If

            If Param4 = 0 Then
                OK_Button.Enabled = False
            Else
                OK_Button.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills row a_int_Index of m_str_Parameters, columns 1 to 22, with Param1..Param22 of the
    ''' "DrawingList" table. Each value is replaced by its SubValue when the substitute table has a
    ''' row with the same ParamNr and ParamValue, and kept as raw text otherwise; DBNull becomes "".
    ''' Column 0 stays empty. For example, a raw Param2 of "8" with a row (2, '8', 'X') puts 'X'
    ''' into column 2. The array must already be sized, as AfterSelect does with ReDim (0, 22).
    ''' </summary>
    Private Sub fill_parameters(ByVal a_int_Index As Integer)
        ' Lese alle aus der Datenbank-Datenmenge nach a_int_Index in das Datagrid  

        ' Je nach Register unterschiedliche Behandlung
        ' hier wird die Bezeichnung für den Parameter zurückgegeben, die Biblio überspielt das aber
        ' mit der dem regher zugrundeliegenden Bezeichnungsliste

        Dim DRParamS() As DataRow

        ' Apostrophes are doubled so the raw value fits in the filter's quoted literal.
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=1 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param1") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 1) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 1) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param1") & ""
        End If
        ' Every block below repeats this lookup for the next parameter number. Only the first
        ' matching substitute row is used.
        DRParamS = Nothing

        'Terminologie lesen aus Param2 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=2 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param2") & "", "'", "''") & "'")
        ' Column n always holds parameter n, so ItemDrag placeholders such as "[2]" address these
        ' columns directly.
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 2) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 2) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param2") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param3 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=3 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param3") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 3) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 3) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param3") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param4 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=4 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param4") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 4) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 4) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param4") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param5 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=5 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param5") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 5) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 5) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param5") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param6 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=6 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param6") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 6) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 6) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param6") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param7 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=7 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param7") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 7) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 7) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param7") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param8 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=8 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param8") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 8) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 8) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param8") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param9 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=9 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param9") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 9) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 9) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param9") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param10 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=10 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param10") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 10) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 10) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param10") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param11 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=11 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param11") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 11) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 11) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param11") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param12 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=12 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param12") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 12) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 12) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param12") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param13 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=13 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param13") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 13) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 13) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param13") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param14 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=14 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param14") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 14) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 14) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param14") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param15 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=15 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param15") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 15) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 15) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param15") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param16 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=16 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param16") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 16) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 16) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param16") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param17 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=17 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param17") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 17) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 17) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param17") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param18 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=18 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param18") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 18) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 18) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param18") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param19 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=19 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param19") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 19) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 19) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param19") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param20 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=20 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param20") & "", "'", "''") & "'")
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 20) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 20) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param20") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param21 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=21 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param21") & "", "'", "''") & "'")
        ' Column 21 holds the substituted or raw database value. The Param21 field set in
        ' AfterSelect is read separately and defaults to "VKT", so the two can differ.
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 21) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 21) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param21") & ""
        End If
        DRParamS = Nothing
        'Terminologie lesen aus Param22 , DB behandlung
        DRParamS = m_dts_ParamStringTable.Tables(0).Select("ParamNr=22 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param22") & "", "'", "''") & "'")
        ' Column 22 comes from the Param22 database column, whereas the Param22 field holds the
        ' drawing name without its extension.
        If DRParamS.Length > 0 Then
            m_str_Parameters(a_int_Index, 22) = DRParamS(0)("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 22) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index)("Param22") & ""
        End If
        ' Row a_int_Index is now complete for ItemDrag's template replacement.
        DRParamS = Nothing
    End Sub

    ''' <summary>
    ''' Encodes the three checkboxes as 1 + CheckBox2 + 2×CheckBox3 + 4×CheckBox1. For example,
    ''' nothing ticked gives 1, CheckBox2 and CheckBox3 ticked give 4, and all three give 8.
    ''' </summary>
    Private Function BildIndex() As Byte
        'Rückgabe - Drehwinkel berechnen - BildIndex zb. 8 = alles gesetzt HFR, Dialog gedreht mit Checkboxen
        BildIndex = 1

        ' Each line tests one full combination and at most one matches, so the start value 1
        ' remains only when nothing is ticked.
        If CheckBox2.Checked = True And CheckBox3.Checked = False And CheckBox1.Checked = False Then BildIndex = 2
        If CheckBox2.Checked = False And CheckBox3.Checked = True And CheckBox1.Checked = False Then BildIndex = 3
        If CheckBox2.Checked = True And CheckBox3.Checked = True And CheckBox1.Checked = False Then BildIndex = 4
        If CheckBox2.Checked = False And CheckBox3.Checked = False And CheckBox1.Checked = True Then BildIndex = 5
        If CheckBox2.Checked = True And CheckBox3.Checked = False And CheckBox1.Checked = True Then BildIndex = 6
        If CheckBox2.Checked = False And CheckBox3.Checked = True And CheckBox1.Checked = True Then BildIndex = 7
        If CheckBox2.Checked = True And CheckBox3.Checked = True And CheckBox1.Checked = True Then BildIndex = 8

    End Function
#End Region

#Region "DragMode"
    ' Bild durch mouse auf einem DWG verschieben
    Private Sub PictureBox1_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        ' Wenn ein Zeichnungsbild selektiert ist, können wir es wegziehen
        If WithParam = True Then
            ' Dragging with the left button over the preview of a selected drawing writes the
            ' template and drawing into the temp folder. It then offers the filled template.scr as
            ' a file drop and closes the form after the drag ends.
            If MouseButtons = Windows.Forms.MouseButtons.Left Then
                ' Only a selected drawing node starts a drag. Folder nodes are ignored.
                If InStr(CStr(TreeView1.SelectedNode.Tag), "DWG") > 0 Then

                    ' Welchen Modus Flip
                    Dim H As String
                    ' H and V are "-1" for mirrored and "1" for not mirrored. R is "90" when
                    ' rotated and "0" when not. ItemDrag writes them into the "&H &V &R" line.
                    If CheckBox2.Checked Then H = "-1" Else H = "1"
                    Dim V As String
                    If CheckBox3.Checked Then V = "-1" Else V = "1"
                    Dim R As String
                    If CheckBox1.Checked Then R = "90" Else R = "0"
                    ' The template must be written before the drag starts, because the drop target
                    ' reads the file from the temp folder.
                    ItemDrag(TreeView1.SelectedNode, m_str_Parameters, H, V, R)
                    Dim strFiles(0 To 0) As String
                    ' The dropped file is always %TEMP%\template.scr, whichever template it was
                    ' generated from.
                    strFiles(0) = Environ("TEMP") + "\" + "template" + ".scr"
                    Dim Data As Windows.Forms.DataObject = New System.Windows.Forms.DataObject()
                    Data.SetData(Windows.Forms.DataFormats.FileDrop, strFiles)
                    ' DoDragDrop blocks until the drop completes or is cancelled.
                    DoDragDrop(Data, DragDropEffects.Move)
                    ' The form closes after any drag, without setting a DialogResult of OK.
                    Me.Close()

                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Writes the selected drawing's bytes to %TEMP% under its file name, then generates
    ''' %TEMP%\template.scr from template2.scr or template.scr in the application folder. In each
    ''' line, "[n]" is replaced with column n of m_str_Parameters, and "&amp;F" lines become an
    ''' insert of the temp drawing. The parameter m_str_Parameters shadows the form field of the
    ''' same name, and MouseMove passes that field in.
    ''' </summary>
    Public Sub ItemDrag(ByVal TreeNode As TreeNode, ByVal m_str_Parameters As System.Array, ByVal H As String, ByVal V As String, ByVal R As String)

        ' The node text, which is the drawing name without its extension, becomes the file name in
        ' the "_insert" line.
        Dim TPnode As TreeNode = TreeNode
        ' The template follows the subcategory of the dragged drawing, which may not be the one
        ' the dialog opened with.
        Dim DRSubCategory() As DataRow = m_dts_SubCategory.Tables(0).Select("SubcategoryIDP=" + CStr(m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("SubCategoryIDP")))

        ' The template choice follows the subcategory of the dragged drawing, which can differ
        ' from the one the dialog opened with.
        Dim temp() As Byte
        temp = CType(m_dts_DrawingListDWGBMP.Tables(1).Rows(0).Item(3), Byte())
        ' FileMode.Create replaces any file of the same name already in the temp folder.
        Dim fs As FileStream = New FileStream(Environ("TEMP") + "\" & m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("NameOfDrawing"), FileMode.Create, FileAccess.Write)
        ' GetUpperBound(0) + 1 is the array length, so all bytes are written.
        fs.Write(temp, 0, temp.GetUpperBound(0) + 1)
        fs.Close()

        ' Durchlaufen aller Parameter welche im template.scr eingebaut werden können
        ' Es kommt viel: $2d3 und remarks als jew, welche im echten Dialog nicht vorkommen.

        Dim m_str_Param As String 'Variablen in template.scr
        Dim m_str_Data As String 'Param-Data

        ' Without a subcategory row no template is written, and MouseMove still offers whatever
        ' template.scr is already in the temp folder.
        If DRSubCategory.Length <= 0 Then
        ElseIf Mid(Trim(CStr(DRSubCategory(0)("remarks") & "")), 1, 2) = "$2" Then
            ' Dir returns "" for a missing file, in which case no template is generated.
            If Dir(Application.StartupPath + "\" + "template2" + ".scr") <> "" Then
                ' File numbers 1 and 2 are fixed, so they must not already be open elsewhere while
                ' this runs.
                FileOpen(1, Application.StartupPath + "\" + "template2" + ".scr", OpenMode.Input)
                FileOpen(2, Environ("TEMP") + "\" + "template" + ".scr", OpenMode.Output)


                ' The template is processed line by line until the end of the file.
                Do Until EOF(1)  ' Zum Ende der Datei durchlaufen.
                    m_str_Data = LineInput(1)
                    ' Replace removes every occurrence of a placeholder, so the loop ends once no
                    ' "[" remains. The text between the brackets must be a number from 0 to 22,
                    ' because it is used as the array column. For example, "_scale [4]" with
                    ' column 4 holding "1.5" becomes "_scale 1.5".
                    While (InStr(m_str_Data, "[") > 0)
                        m_str_Param = Mid(m_str_Data, InStr(m_str_Data, "[") + 1, InStr(m_str_Data, "]") - InStr(m_str_Data, "[") - 1)
                        m_str_Data = Replace(m_str_Data, "[" + m_str_Param + "]", m_str_Parameters(0, m_str_Param))
                    End While

                    ' Dies hat keine Gültigkeit im Drag-Modus
                    ' Generell einmal rein und die richtige Bezeichnung auf dem Treeview.
                    If InStr(m_str_Data, "&F") > 0 Then
                        ' A line containing "&F" is replaced by two lines: "_insert" and the
                        ' quoted temp path plus the node text.
                        PrintLine(2, "_insert")
                        PrintLine(2, """" + Environ("Temp") + "\" + TPnode.Text + """")
                    Else
                        PrintLine(2, m_str_Data)
                    End If
                Loop
                ' Output is closed before input, so the whole script is on disk before the drag
                ' offers it.
                FileClose(2)
                FileClose(1)
            End If
        Else
            ' The default template also supports the "&H &V &R" line, which template2.scr does
            ' not.
            If Dir(Application.StartupPath + "\" + "template" + ".scr") <> "" Then
                FileOpen(1, Application.StartupPath + "\" + "template" + ".scr", OpenMode.Input)
                FileOpen(2, Environ("TEMP") + "\" + "template" + ".scr", OpenMode.Output)


                Do Until EOF(1)  ' Zum Ende der Datei durchlaufen.
                    m_str_Data = LineInput(1)
                    While (InStr(m_str_Data, "[") > 0)
                        m_str_Param = Mid(m_str_Data, InStr(m_str_Data, "[") + 1, InStr(m_str_Data, "]") - InStr(m_str_Data, "[") - 1)
                        m_str_Data = Replace(m_str_Data, "[" + m_str_Param + "]", m_str_Parameters(0, m_str_Param))
                    End While

                    ' Dies hat keine Gültigkeit im Drag-Modus
                    ' Generell einmal rein und die richtige Bezeichnung auf dem Treeview.
                    If InStr(m_str_Data, "&F") > 0 Then
                        ' The same "&F" replacement as for template2.scr.
                        PrintLine(2, "_insert")
                        PrintLine(2, """" + Environ("Temp") + "\" + TPnode.Text + """")
                    Else
                        If InStr(m_str_Data, "&H &V &R") > 0 Then
                            ' For example, mirrored horizontally and rotated gives the line "-1 1
                            ' 90".
                            PrintLine(2, H + " " + V + " " + R)
                        Else
                            PrintLine(2, m_str_Data)
                        End If


                    End If
                Loop
                ' Both files are closed here so the drop target can read the finished script.
                FileClose(2)
                FileClose(1)
            End If
        End If


    End Sub
#End Region

End Class
