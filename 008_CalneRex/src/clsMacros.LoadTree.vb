' Loads the macro database into dsMacro and shows it as a category tree, a macro list view and two
' category combo boxes; it also checks lock flags, writes a CAD insertion script for one macro and
' deletes categories together with everything under them. Tree node tags carry the IDs: a category
' node holds its CategoryID, a subcategory node holds "CategoryID|SubCategoryID", and CheckLocked
' and LoadTree tell the two apart by the "|". LoadTree builds category nodes and hands each to the
' recursive LoadSubcategory. LoadSubcategory records in ActiveNode the node whose tag equals Node,
' and LoadTree then selects it. dsMacro must already hold the tbCategory, tbSubCategory, tbMacro
' and tbProfile tables before these methods run.
Imports DORNERIO

Imports System.IO

Imports MBA_Lib

Partial Public Class clsMacros
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Set by LoadSubcategory when a subcategory tag matches Node, and read by LoadTree to select
    ''' and scroll to that node; it is not cleared between loads.
    ''' </summary>
    Private ActiveNode As TreeNode

    ''' <summary>
    ''' Receives temp-folder paths of drawings that CreateMacro fetches for supplier rows, indexed
    ''' by a counter local to each call.
    ''' </summary>
    Private DwgFiles As Object()

#Region "language"

    ''' <summary>
    ''' Captions for the list-view headers (the first four) and for message boxes: txLocked is used
    ''' by CheckLocked, the last four by CreateMacro.
    ''' </summary>
    Private txName As String = "Name"
    Private txDescr As String = "Beschreibung"
    Private txID As String = "ID"
    Private txDate As String = "Datum"
    Private txScriptError As String = "Fehler beim Schreiben des Skripts: "
    Private txDwgNotFound As String = "Zeichnung nicht gefunden"
    Private txInsertPoint As String = "Einfügepunkt wählen: "
    Private txLocked As String = "Dieser Eintrag ist gesperrt und kann nicht geändert werden"
    Private txNoPoint As String = "Kein Punkt gewählt"

#End Region

    ''' <summary>
    ''' SetView ticks exactly one of these items to match the current list-view mode.
    ''' </summary>
    Friend WithEvents ListViewToolStripButton As ToolStripDropDownButton
    Friend WithEvents ListToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DetailsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LargeIconsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SmallIconsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TileToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' Adds a nullable "Picture" column of type Object to tbMacro when the XML file lacks it, and
    ''' rewrites the file only in that case, so a file that is already current is left untouched;
    ''' with no file the method returns before touching dsMacro.
    ''' </summary>
    Private Sub DbUpdate()
        'TO INSERT NEW FIELD FOR DATABASE
        'FOLLOWING CODE ADD CAPABILITY TO ADD FIELD AN UPDATE DATABASE VERSION
        '========================================================================
        If File.Exists(dbMacPath) Then
            Dim field_add As Boolean
            ' ReadXml merges into existing tables, so clearing first keeps the read from adding
            ' rows on top of those already held.
            dsMacro.Clear()
            dsMacro.ReadXml(dbMacPath)
            field_add = False
            Dim DataColum_add As Boolean
            Dim dc As DataColumn
            Dim dcChold As DataColumn
            DataColum_add = False
            Try
                ' 1. check dataset version
                For Each dcChold In dsMacro.Tables("tbMacro").Columns
                    If dcChold.ColumnName = "Picture" Then
                        DataColum_add = True
                    End If
                Next dcChold

                ' DataColum_add is True only if some existing column is named "Picture"; otherwise
                ' the column is created and field_add marks the file for saving.
                If Not DataColum_add Then
                    dc = New DataColumn()
                    dc.ColumnName = "Picture"
                    dc.DataType = GetType(Object)
                    dc.AllowDBNull = True
                    dsMacro.Tables("tbMacro").Columns.Add(dc)
                    field_add = True
                End If

            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                MsgBox("ErrorSubDbUpdate: " & Err.Description, vbSystemModal, txMacroManager)
            End Try
            If field_add Then dsMacro.WriteXml(dbMacPath)
        Else
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Column order Name, Description, ID, Date is relied on elsewhere: CheckLocked reads the macro
    ''' ID from SubItems(2), the third column.
    ''' </summary>
    Private Sub SetUpListViewColumns()

        Dim ch As ColumnHeader
        ' The Name column is added while in SmallIcon mode so its 90-pixel width sets the icon
        ' label width; switching to Details afterwards keeps that column.
        SetView(View.SmallIcon)
        ch = ListView.Columns.Add(txName)
        ch.Width = 90 'To force width of SmallIcon's column


        SetView(View.Details)

        ' ch still points to the Name column here, so this widens Name to 130 for Details mode.
        ch.Width = 130
        ch = ListView.Columns.Add(txDescr)
        ch.Width = 130
        ch = ListView.Columns.Add(txID)
        ch.Width = 40

        'Add Date
        ch = ListView.Columns.Add(txDate)
        ch.Width = 100

    End Sub
    ''' <summary>
    ''' Maps each View value to its menu item; an unknown value asserts in debug builds and falls
    ''' back to Details, so the list view always ends in a mode that has a ticked item.
    ''' </summary>
    Private Sub SetView(ByVal View As System.Windows.Forms.View)

        Dim Item As ToolStripMenuItem = Nothing
        Select Case View
            Case View.Details : Item = DetailsToolStripMenuItem
            Case View.LargeIcon : Item = LargeIconsToolStripMenuItem
            Case View.List : Item = ListToolStripMenuItem
            Case View.SmallIcon : Item = SmallIconsToolStripMenuItem
            Case View.Tile : Item = TileToolStripMenuItem
            Case Else
                Debug.Fail("Unexpected View")
                View = View.Details
                Item = DetailsToolStripMenuItem
        End Select

        Dim it As ToolStripMenuItem
        ' Unticks every other item so only one mode shows as checked.
        For Each it In ListViewToolStripButton.DropDownItems
            If it Is Item Then
                it.Checked = True
            Else
                it.Checked = False
            End If
        Next

        ListView.View = View
    End Sub


    'Add CheckLocked (Macro Locker)

    Private Sub LoadTree()

        ' Adds tvRoot to TreeView on every call, so the tree should be empty beforehand;
        ' categories come from tbCategory in row order, each followed by its subcategory subtree.
        TreeView.AllowDrop = True

        tvRoot.Text = txMacroManager
        tvRoot.Tag = "Root"
        tvRoot.ImageKey = "my computer"
        tvRoot.SelectedImageKey = "my computer"
        TreeView.Sort()
        TreeView.Nodes.Add(tvRoot)

        If dsMacro.Tables("tbCategory").Rows.Count > 0 Then
            Dim i As Integer
            For i = 0 To dsMacro.Tables("tbCategory").Rows.Count - 1

                Dim tvNode As TreeNode = New TreeNode

                ' The category node tag is the plain CategoryID text, which CheckLocked reads as a
                ' category because it has no "|".
                tvNode.Text = dsMacro.Tables("tbCategory").Rows(i)("CategoryName")
                tvNode.Tag = dsMacro.Tables("tbCategory").Rows(i)("CategoryID").ToString

                ' NoMessage is True so building the tree raises no message boxes; in Expert mode
                ' CheckLocked returns False and locked categories get the normal icon.
                If CheckLocked(tvNode, Nothing, True) = True Then
                    tvNode.ImageKey = "hard driveLocked"
                    tvNode.SelectedImageKey = "hard driveLocked"
                Else
                    tvNode.ImageKey = "hard drive"
                    tvNode.SelectedImageKey = "hard drive"
                End If

                tvRoot.Nodes.Add(tvNode)

                ' SubCategoryID defaults to 0, so this loads the subcategories sitting directly
                ' under the category, and each of those loads its own children.
                LoadSubcategory(dsMacro.Tables("tbCategory").Rows(i)("CategoryID"), tvNode)

                ' Node holding "3|12" means a subcategory was last active: the part before the
                ' bar, 3, is compared with the category tag and category 3 is fully expanded; a
                ' plain "3" only expands that category one level.
                If InStr(Node, "|") > 0 Then
                    If CLng(Mid(Node, 1, InStr(Node, "|") - 1)) = tvNode.Tag Then
                        tvNode.ExpandAll()
                    End If
                Else

                    If tvNode.Tag = Node Then
                        tvNode.Expand()
                    End If

                End If
                ' Runs inside the loop, so the selection is reapplied after each category;
                ' EnsureVisible expands the parents of ActiveNode and scrolls it into view.
                If Not ActiveNode Is Nothing Then
                    TreeView.SelectedNode = ActiveNode
                    ActiveNode.EnsureVisible()
                End If
            Next
        End If

        ' The root is expanded last so the categories are visible even when no node matched Node.
        tvRoot.Expand()

    End Sub


    'new feature MakroLocker (Sperre abrufbar)

    ''' <summary>
    ''' 17.02.2015: This lines for Locking one,  IF Cat -> is locked IF sub -> is locked   IF macro -> is locked
    ''' </summary>
    Private Function CheckLocked(Optional ByVal node As TreeNode = Nothing, Optional ByVal Item As ListViewItem = Nothing, Optional ByVal NoMessage As Boolean = False) As Object

        ' Returns a Boolean held in an Object. A node tag "4|17" is split at the bar and 17 is
        ' looked up in tbSubCategory; a tag "4" is looked up in tbCategory; a missing row leaves
        ' the result False. When both node and Item are given, a lock on either makes the result
        ' True.
        Dim lngID As Integer
        CheckLocked = False
        If Not node Is Nothing Then
            If InStr(node.Tag, "|") > 0 Then
                lngID = CLng(Mid(node.Tag, InStr(node.Tag, "|") + 1))
                Dim drs As DataRow() = dsMacro.Tables("tbSubCategory").Select("SubcategoryID=" & lngID)
                If drs.Count > 0 Then
                    If drs(0)("Locked") = True Then CheckLocked = True
                End If
            Else
                lngID = CLng(node.Tag)
                Dim drs As DataRow() = dsMacro.Tables("tbCategory").Select("CategoryID=" & lngID)
                If drs.Count > 0 Then
                    If drs(0)("Locked") = True Then CheckLocked = True
                End If
            End If
        End If

        If Not Item Is Nothing Then
            ' The macro ID is taken from the third list column and converted to Int16, so an ID
            ' above 32767 raises an OverflowException here.
            Dim lngMacroID As Integer = Convert.ToInt16(Item.SubItems(2).Text)
            Dim dst As DataRow() = dsMacro.Tables("tbMacro").Select("MacroID=" & lngMacroID)
            If dst.Count > 0 Then
                If dst(0)("Locked") = True Then CheckLocked = True
            End If
        End If


        'Expert: IF false: So Check macro is locked or not (true= Message) IF true: So macro is locked: So Unlock this programprosses!!! (false= no message) ...
        'expert = false ... so macro locked
        'expert = true ... so macro unlocked

        'Note: 
        'Expert = false --> so Macro locked
        'Expert = true --> so Macro unlocked


        If Expert = True Then
            If CheckLocked = True Then CheckLocked = False
        Else
            If CheckLocked = True Then
                If Not NoMessage Then MsgBox(txLocked, vbCritical, txMacroManager)
            End If
        End If
    End Function

    ''' <summary>
    ''' Recursive, depth first: selects the subcategories of CategoryID whose parent SubCategoryIDF
    ''' equals SubCategoryID (0 for the top level), builds each child's subtree before attaching it,
    ''' and stops where a subcategory has no children.
    ''' </summary>
    Private Sub LoadSubcategory(ByVal CategoryID As Long, ByRef tvNode As TreeNode, Optional ByVal SubCategoryID As Long = 0)

        Dim drs As DataRow() = dsMacro.Tables("tbSubCategory").Select("CategoryID=" & CategoryID & " AND " & "SubCategoryIDF=" & SubCategoryID)
        If drs.Length > 0 Then

            Dim i As Integer

            For i = 0 To drs.Length - 1

                Dim sbNode As TreeNode = New TreeNode
                sbNode.Text = drs(i)("SubCategoryName")
                ' Category 3 with subcategory 12 gives the tag "3|12", the same form stored in
                ' Node and parsed by CheckLocked.
                sbNode.Tag = CategoryID & "|" & drs(i)("SubCategoryID")

                'this lines for Locking one,  IF cat -> is locked IF sub -> is locked   IF macro -> is locked
                If CheckLocked(sbNode, Nothing, True) Then

                    ' Only locked subcategories get explicit image keys; unlocked ones show the
                    ' TreeView default image.
                    sbNode.ImageKey = "ClosedFolderLocked"
                    sbNode.SelectedImageKey = "OpenFolderLocked"
                End If

                LoadSubcategory(CategoryID, sbNode, drs(i)("SubCategoryID"))
                tvNode.Nodes.Add(sbNode)

                'from node to active node for fast access
                If sbNode.Tag = Node Then
                    ' Gives LoadTree a direct reference to the node to select, avoiding a search
                    ' through the finished tree.
                    ActiveNode = sbNode
                End If

            Next

        End If

    End Sub

    'Prevent Program's error
    Private Sub Fill_Category(ByVal Category As String)

        ' Fills ComboBox1 with column 1 (the name) of each category row and selects the entry
        ' whose column 0 equals Category; rows with a null name are skipped, and the list is
        ' cleared even when no data comes back.
        m_dts_Category = g_obj_MD.CategoryManager.getAllCategory_PDTreeview

        ComboBox1.Items.Clear()

        If Not m_dts_Category Is Nothing Then

            If m_dts_Category.Tables(0).Rows.Count > 0 Then

                Dim i As Long

                For i = 0 To m_dts_Category.Tables(0).Rows.Count - 1

                    'Prevent Program's error
                    If IsDBNull(m_dts_Category.Tables(0).Rows(CType(i, Integer))(1)) = False Then
                        ComboBox1.Items.Add(m_dts_Category.Tables(0).Rows(CType(i, Integer))(1))
                        'Prevent Program's error
                        If IsDBNull(m_dts_Category.Tables(0).Rows(CType(i, Integer))(0)) = False Then
                            If m_dts_Category.Tables(0).Rows(CType(i, Integer))(0).ToString = Category Then
                                ComboBox1.SelectedItem = m_dts_Category.Tables(0).Rows(CType(i, Integer))(1)
                            End If
                        End If

                    End If

                Next 'next i
            End If

        End If

    End Sub
    Private Sub Fill_SubCategory(ByVal Category As String, ByVal SubCategory As String)

        ' Category is joined straight into the filter text, so it must be an ID in a form the
        ' filter accepts; only top-level, non-deleted subcategories are returned, sorted by name.
        m_dts_SubCategory = g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", "CategoryIDF=" & Category & " AND Deleted=0 AND SubCategoryIDF=0", doSubCategoryManager.EnumdoSubCategoryOrder.ByName)

        ComboBox2.Items.Clear()

        If Not m_dts_SubCategory Is Nothing Then

            If m_dts_SubCategory.Tables(0).Rows.Count > 0 Then

                Dim i As Long

                For i = 0 To m_dts_SubCategory.Tables(0).Rows.Count - 1

                    'Prevent Program's error
                    If IsDBNull(m_dts_SubCategory.Tables(0).Rows(CType(i, Integer))(1)) = False Then

                        ComboBox2.Items.Add(m_dts_SubCategory.Tables(0).Rows(CType(i, Integer))(1))

                        'Prevent Program's error
                        If IsDBNull(m_dts_SubCategory.Tables(0).Rows(CType(i, Integer))(0)) = False Then

                            If m_dts_SubCategory.Tables(0).Rows(CType(i, Integer))(0).ToString = SubCategory Then
                                ComboBox2.SelectedItem = m_dts_SubCategory.Tables(0).Rows(CType(i, Integer))(1)
                            End If
                        End If

                    End If

                Next 'next i
                ' When no entry matched SubCategory, the first entry is selected so the box never
                ' stays empty while rows exist.
                If ComboBox2.SelectedItem = Nothing Then
                    ComboBox2.SelectedIndex = 0
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Writes AntMacro.scr in the temp folder and returns its path, or "" when dsMacro or tbProfile
    ''' is empty or no point is picked. Each tbProfile row whose column 1 equals MacroID adds one
    ''' layer line and one insert line, placed relative to a single picked point.
    ''' </summary>
    Private Function CreateMacro(ByVal AutoCAD As ZWCAD.ZcadApplication, ByVal MacroID As Integer)
        Dim i As Integer
        Dim r As Double
        Dim FileName As String
        Dim MakroCategory As Integer
        Dim tb_Profile As DataTable = dsMacro.Tables("tbProfile")
        Dim InsertPoint(2) As Object
        Dim Layer As String = "0"
        Dim n As Integer = 0

        Dim xscale As Double
        Dim yscale As Double
        Dim aa As Integer = 0
        Dim Log As Boolean

        If Not dsMacro Is Nothing Then
            If tb_Profile.Rows.Count > 0 Then


                'new feature: getPoint on insering first and then read prompt
                Dim scrPath As String = Path.GetTempPath()
                Dim ScrName As String = "AntMacro.scr"

                Dim Datei As String = scrPath + ScrName
                ' Any older script is removed first, so the file holds only the commands written
                ' by this call.
                If File.Exists(Datei) Then
                    File.Delete(Datei)
                End If
                Dim sw As StreamWriter = New StreamWriter(Datei)

                Try


                    sw.Write(";Script created by CALDATEC-MBA Macro-Manager - Copyright 2015 CALDATEC AG CH-0000 Exampletown")
                    sw.WriteLine()

                    If Not AutoCAD Is Nothing Then
                        ' Written only when a CAD application is passed; without one the script is
                        ' written for the origin.
                        sw.Write("(setvar ""OSNAPCOORD"" 1)")
                        sw.WriteLine()
                    End If

                    'getPoint, then read prompt from "select the Insertion Point"
                    Dim ipoint(2) As Object
                    Dim test As Object

                    If AutoCAD Is Nothing Then
                        ipoint(0) = 0.0
                        ipoint(1) = 0.0
                        ipoint(2) = 0.0
                    Else

                        AcadActivate()
                        AutoCAD.Visible = True
                        AutoCAD.ActiveDocument.Activate()

                        ' The user picks the base point once; it is turned from world into current
                        ' UCS coordinates before the per-row offsets are added.
                        test = AutoCAD.ActiveDocument.Utility.GetPoint(, txInsertPoint) 'MessageBox with optional 'Select the Insertion Point' - text
                        'If you use this Sub in AutoCAD then comment it out.
                        test = AutoCAD.ActiveDocument.Utility.TranslateCoordinates(test, ZWCAD.ZcCoordinateSystem.zcWorld, ZWCAD.ZcCoordinateSystem.zcUCS, 0)

                        If IsNothing(test) Then
                            MsgBox(txNoPoint, vbSystemModal, txMacroManager)
                            ' Returning inside Try still runs Finally, so the writer is closed and
                            ' a header-only script remains on disk.
                            Return ""
                        Else
                            ipoint(0) = test(0)
                            ipoint(1) = test(1)
                            ipoint(2) = test(2)
                        End If


                    End If


                    'LOOP THROUGH EACH ROW OF MACROS

                    For i = 0 To tb_Profile.Rows.Count - 1


                        ' Profile columns are read by position: 1 macro ID, 2 category, 3 file
                        ' name, 4 and 5 X and Y offsets, 6 and 7 scales, 8 rotation.
                        If tb_Profile.Rows(i).Item(1) = MacroID Then

                            'GET MACRO CATEGORY FROM DATASET

                            MakroCategory = tb_Profile.Rows(i).Item(2)
                            'BUILD THE INSERT LINE SUBSTRING

                            FileName = tb_Profile.Rows(i).Item(3)

                            ' A null layer falls back to layer "0".
                            If Not IsDBNull(tb_Profile.Rows(i)("Layer")) Then
                                Layer = tb_Profile.Rows(i)("Layer")
                            Else
                                Layer = "0"
                            End If

                            ' Picked point (100, 50, 0) with offsets 10 and -5 gives (110, 45, 0);
                            ' Z is never offset.
                            InsertPoint(0) = ipoint(0) + tb_Profile.Rows(i).Item(4)
                            InsertPoint(1) = ipoint(1) + tb_Profile.Rows(i).Item(5)
                            InsertPoint(2) = ipoint(2)

                            xscale = tb_Profile.Rows(i).Item(6)
                            ' A stored scale of 0 means 1, and a rotation above 360 is reset to 0.
                            If xscale = 0 Then xscale = 1
                            yscale = tb_Profile.Rows(i).Item(7)
                            If yscale = 0 Then yscale = 1
                            r = tb_Profile.Rows(i).Item(8)
                            If r > 360 Then r = 0


                            ' Log marks a drawing that could not be found for this row; it is
                            ' reset per row so each missing drawing raises its own message.
                            Log = False
                            'Is File On Server

                            If tb_Profile.Rows(i)("Supplier") = 0 Then
                                'Change ScriptText for new Feature: getPoint
                                If File.Exists(FileName) Then
                                    ' _-Layer _M makes the layer current, creating it when absent,
                                    ' so the following insert lands on it.
                                    sw.Write("_-Layer _M " & Layer & " ")
                                    sw.WriteLine()
                                    ' Decimal commas are turned into dots because script input
                                    ' expects dots: under a locale that prints 110.5 as "110,5",
                                    ' the value is written as "110.5". The file name is quoted so
                                    ' paths with spaces stay one argument.
                                    sw.Write("_-Insert """ & FileName & """ " & Replace(InsertPoint(0).ToString, ",", ".") & "," _
                                              & Replace(InsertPoint(1).ToString, ",", ".") & "," & Replace(InsertPoint(2).ToString, ",", ".") _
                                              & " " & Replace(xscale.ToString, ",", ".") & " " & Replace(yscale.ToString, ",", ".") & " " & Replace(r.ToString, ",", "."))
                                    sw.WriteLine()
                                Else
                                    Log = True
                                End If


                            Else

                                'Array: 

                                DwgFiles(aa) = scrPath & FileName

                                ' Delete the stale copy first, so an older file of this name
                                ' does not stay behind in the temp folder.
                                If File.Exists(scrPath & FileName) Then
                                    ' The stale copy is removed so only a file freshly saved from
                                    ' the drawing library is inserted.
                                    File.Delete(scrPath & FileName)
                                End If
                                aa = aa + 1
                                ReDim DwgFiles(aa)

                                ' The returned set holds drawing details in table 0 and file bytes
                                ' in table 1, paired by row index n; only drawings whose
                                ' CategoryIDP matches the macro's category are written out.
                                Dim dsDwg As DataSet = g_obj_MD.DrawingLIBManager.getDrawingList_PD(FileName) 'SAVE DWG ON DISK

                                If dsDwg.Tables(0).Rows.Count > 0 Then

                                    Dim bytes As Byte()
                                    Dim fs As FileStream
                                    Debug.Print(dsDwg.Tables(0).Rows.Count)
                                    Debug.Print(dsDwg.Tables(1).Rows.Count)


                                    For n = 0 To dsDwg.Tables(1).Rows.Count - 1

                                        If dsDwg.Tables(0).Rows(n)("CategoryIDP") = MakroCategory Then

                                            bytes = CType(dsDwg.Tables(1).Rows(n).Item(3), Byte())

                                            fs = New FileStream(scrPath & dsDwg.Tables(0).Rows(n)("NameOfDrawing"), FileMode.Create, FileAccess.Write)

                                            Try
                                                ' GetUpperBound plus one is the array length, so the
                                                ' whole blob is written; Finally closes the stream
                                                ' even if the write throws.
                                                fs.Write(bytes, 0, bytes.GetUpperBound(0) + 1)
                                            Finally
                                                fs.Close()
                                            End Try
                                        End If
                                    Next


                                    'WRITE SCRIPT STRING

                                    'Change ScriptText for new Feature: getPoint
                                    sw.Write("_-Layer _M " & Layer & " ")
                                    sw.WriteLine()
                                    sw.Write("_-Insert """ & scrPath & FileName & """ " & Replace(InsertPoint(0).ToString, ",", ".") & "," _
                                         & Replace(InsertPoint(1).ToString, ",", ".") & "," & Replace(InsertPoint(2).ToString, ",", ".") _
                                              & " " & Replace(xscale.ToString, ",", ".") & " " & Replace(yscale.ToString, ",", ".") & " " & Replace(r.ToString, ",", "."))
                                    sw.WriteLine()
                                Else
                                    ' No rows from the drawing library counts as a missing
                                    ' drawing.
                                    Log = True
                                End If

                            End If

                            ' The message is shown per missing row and the loop carries on, so the
                            ' script still holds the rows that were found.
                            If Log Then
                                MsgBox(txDwgNotFound, vbCritical, txMacroManager)

                            End If

                        End If

                    Next

                Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                    ' Only CAD runtime exceptions are caught; Finally closes the writer again,
                    ' which a StreamWriter permits.
                    sw.Close()
                    MsgBox(txScriptError & Err.Description, vbCritical + vbSystemModal, txMacroManager)
                Finally
                    sw.Close()
                End Try

                ' The path is returned even after a caught error, so the caller receives whatever
                ' part of the script was written.
                Return Datei
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' Removes every macro of the subcategory through DeleteMacro before marking the first matching
    ''' subcategory row as deleted in dsMacro; nothing reaches the XML file until the dataset is
    ''' saved.
    ''' </summary>
    Private Sub DeleteSubCategory(ByVal CategoryId As String)

        Dim drs As DataRow() = dsMacro.Tables("tbMacro").Select("SubCategoryID=" & CategoryId)
        If drs.Count > 0 Then
            Dim i As Integer

            'Delete All Macro for this SubCategory
            For i = 0 To drs.Count - 1
                DeleteMacro(drs(i)("MacroID"))
            Next
        End If

        'Delete SubCategory in DataSet
        Dim drsb As DataRow() = dsMacro.Tables("tbSubCategory").Select("SubcategoryID=" & CategoryId)
        If drsb.Count > 0 Then
            drsb(0).Delete()
        End If

    End Sub

    ''' <summary>
    ''' Selects every subcategory row carrying this CategoryID, at any depth, cascades each through
    ''' DeleteSubCategory, and only then deletes the category row itself.
    ''' </summary>
    Private Sub DeleteCategory(ByVal CategoryId As String)

        Dim drs As DataRow() = dsMacro.Tables("tbSubCategory").Select("CategoryID=" & CategoryId)
        If drs.Count > 0 Then
            Dim i As Integer

            'Delete All SubCategory for this Category
            For i = 0 To drs.Count - 1
                DeleteSubCategory(drs(i)("SubCategoryID"))
            Next
        End If

        'Delete Category in DataSet
        Dim drsb As DataRow() = dsMacro.Tables("tbCategory").Select("CategoryID=" & CategoryId)
        If drsb.Count > 0 Then
            drsb(0).Delete()
        End If

    End Sub


End Class
