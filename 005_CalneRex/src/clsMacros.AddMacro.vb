' Adds, copies and fills macros in the macro manager. Each macro is a row of the dsMacro table
' tbMacro, and its placed blocks are rows of tbProfile, linked to the macro by its id in column 1.
' A new macro or copy is saved first and its MacroID is then read back from the last table row.
' That id is put into the third list view column, which the other methods read to find the
' selected macro. Profile rows come from the library dialog, from a chosen file, or from block
' references picked in the active ZwCAD drawing relative to a base point. AddMacro, AddRecord,
' AddFile and CopyMacro clear SaveOK and set it again only once their row is in place.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry

Partial Public Class clsMacros
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' txtBBezeichnung and txtBDatei supply the description and name for AddMacro, and each falls
    ''' back to a default when empty.
    ''' </summary>
    Friend WithEvents txtBBezeichnung As System.Windows.Forms.TextBox
    Friend WithEvents txtBDatei As System.Windows.Forms.TextBox
    ''' <summary>
    ''' txtTrans1 to txtTrans3 carry the block file, orientation code and layer that frmLib hands
    ''' back in AddRecord; txtTrans1 is emptied again after each call.
    ''' </summary>
    Friend WithEvents txtTrans3 As System.Windows.Forms.TextBox
    Friend WithEvents txtTrans2 As System.Windows.Forms.TextBox
    Friend WithEvents txtTrans1 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Refilled on every GetCategory call with the non-deleted subcategories in name order.
    ''' </summary>
    Private m_dts_SubCategory As DataSet

    ''' <summary>
    ''' Category goes to frmLib as the main category and must hold a number, since AddRecord stores
    ''' it through Convert.ToInt16; SubCategory goes to frmLib as the preselected subcategory.
    ''' </summary>
    Public Category As String
    Public SubCategory As String

#Region "Phrases"
    ''' <summary>
    ''' German prompt and message texts for the editor prompt and the message boxes.
    ''' </summary>
    Private txBasePoint As String = "Basispunkt wählen: "
    Private txProfileCombi As String = "Profilkombination"
    Private txSelectMacro As String = "Bitte zuerst ein Makro wählen"
    Private txTypeCannotCopy As String = "Nur Makros aus Profilen können kopiert werden, keine Skript- oder Lisp-Dateien"
    Private txTooLong As String = "Der Name ist zu lang (höchstens 50 Zeichen)"
#End Region

#Region "Macro-Manager"

    ''' <summary>
    ''' Creates an empty Type 1 macro in the folder selected in the tree, shows it in the list,
    ''' selects it and runs the list click handler for it.
    ''' </summary>
    Private Sub AddMacro()

        Dim MacroId As Long, FromLib As Long, ListItem As Windows.Forms.ListViewItem

        Dim Name As String = txProfileCombi
        Dim Description As String

        Dim Desc As String = "", M2K As String, Flansch As String, PlusPlus As String
        Description = ""
        M2K = "" : Flansch = "" : PlusPlus = ""
        SaveOK = False

        ' The selected node must carry a tag other than "Root"; a folder tag has the form
        ' "id|subcategory", so "3|17" gives MacroId 3 and FromLib 17, and FromLib becomes the new
        ' row's SubCategoryID.
        If Not TreeView.SelectedNode.Tag Is Nothing And Not TreeView.SelectedNode.Tag = "Root" Then
            ' A tag without the separator is not a folder, so the user is asked to choose one and
            ' nothing is added.
            If InStr(Me.TreeView.SelectedNode.Tag, "|") > 0 Then
                MacroId = Mid(Me.TreeView.SelectedNode.Tag, 1, InStr(Me.TreeView.SelectedNode.Tag, "|") - 1)
                FromLib = Mid(Me.TreeView.SelectedNode.Tag, InStr(Me.TreeView.SelectedNode.Tag, "|") + 1)
            Else
                MsgBox(txSelectDestinationfolder, MsgBoxStyle.Information,
                    txMacroManager)
                Exit Sub
            End If

            'Neue Überschrift
            Description = txNewDescription
            Dim drNew As DataRow = dsMacro.Tables("tbMacro").NewRow
            ' Empty boxes keep the defaults: Profilkombination for the name and txNewDescription
            ' for the description.
            If txtBDatei.Text <> "" Then Name = txtBDatei.Text
            If txtBBezeichnung.Text <> "" Then Description = Me.txtBBezeichnung.Text
            drNew("Name") = Name
            drNew("Description") = Description
            drNew("SubCategoryID") = FromLib
            ' Type 1 is the only type that CopyMacro accepts for copying.
            drNew("Type") = 1           ' Make
            drNew("Filename") = ""      ' kein File
            drNew("SaveDate") = Today
            ' The local time is formatted as twelve digits from two-digit year to seconds, taken
            ' as a number and written in hexadecimal; the largest such value, 991231235959, is
            ' below 16^10, so the key has at most ten hex digits, and rows added within the same
            ' second get the same key.
            drNew("UKey") = Hex(Format(Now, "yyMMddHHmmss"))
            ' Rows created in expert mode are marked as locked.
            If Expert = True Then drNew("Locked") = True Else drNew("Locked") = False
            dsMacro.Tables("tbMacro").Rows.Add(drNew)
            ' After saving, the MacroID is read back from the last row of the table, which is the
            ' row just added because Rows.Add appends at the end.
            SaveXML()
            Dim RowNewCount As Integer = dsMacro.Tables("tbMacro").Rows.Count - 1
            Dim drNewDS As DataRow = dsMacro.Tables("tbMacro").Rows(RowNewCount)
            Dim MacroIdNew As Integer = drNewDS("MacroID")

            'Listview
            ListItem = Me.ListView.Items.Add(Name)
            ' The third column holds the MacroID; AddPicture, DeletePicture, AddRecord, AddFile,
            ' AddMacroFromDwg and CopyMacro read the selected macro's id from there.
            ListItem.SubItems.AddRange(New String() {Description, MacroIdNew})
            ' CheckLocked decides between the locked and the normal icon.
            If CheckLocked(Nothing, ListItem, True) = True Then ListItem.ImageKey = "LIM2Locked" Else ListItem.ImageKey = "LIM2"
            Me.ListView.Sort()
            ' Only the new item stays selected, and the click handler is then run for it as if the
            ' user had clicked it.
            Me.ListView.SelectedItems.Clear()
            ListItem.Selected = True
            ListView_Click(Nothing, Nothing)
            SaveOK = True
        Else
            MsgBox(txSelectDestinationfolder, MsgBoxStyle.Information,
                txMacroManager)
        End If
    End Sub

    ''' <summary>
    ''' Stores Img as JPEG bytes in the Picture column of the macro selected in the list and saves;
    ''' a list item must be selected, an empty id column does nothing, and ids above 32767 overflow
    ''' Convert.ToInt16.
    ''' </summary>
    Private Sub AddPicture(ByVal Img As Bitmap)
        Dim Ref As Integer = 0
        Dim drMacro() As System.Data.DataRow

        If Me.ListView.SelectedItems(0).SubItems.Item(2).Text <> "" Then
            Ref = Convert.ToInt16(Me.ListView.SelectedItems(0).SubItems.Item(2).Text)
            ' Select returns an array that is empty when no row has this id, in which case nothing
            ' is written.
            drMacro = dsMacro.Tables("tbMacro").Select("MacroID=" & Ref)
            If drMacro.Count > 0 Then
                Try
                    Dim im As System.IO.MemoryStream
                    im = New System.IO.MemoryStream
                    ' The image is encoded to JPEG in memory, and its bytes are copied out with
                    ' ToArray before the stream is closed.
                    Img.Save(im, System.Drawing.Imaging.ImageFormat.Jpeg)
                    Dim buf As Byte() = im.ToArray()
                    im.Close()
                    drMacro(0)("Picture") = buf
                    SaveXML()
                Catch ex As Exception
                    ' Any exception while encoding or saving ends here with a message; if only
                    ' SaveXML failed, the row already holds the new bytes.
                    MsgBox("ErrorAddPicture: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the selected macro's picture by setting the column to DBNull and saves, with the same
    ''' selection and id rules as AddPicture.
    ''' </summary>
    Private Sub DeletePicture()
        Dim Ref As Integer = 0
        Dim drMacro() As System.Data.DataRow

        If Me.ListView.SelectedItems(0).SubItems.Item(2).Text <> "" Then
            Ref = Convert.ToInt16(Me.ListView.SelectedItems(0).SubItems.Item(2).Text)
            drMacro = dsMacro.Tables("tbMacro").Select("MacroID=" & Ref)
            If drMacro.Count > 0 Then
                Try
                    drMacro(0)("Picture") = DBNull.Value
                    SaveXML()
                Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                    MsgBox("ErrorDeletePicture: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens frmLib in macro mode to pick a library block, then appends one tbProfile row for the
    ''' macro selected in the list, with a zero base offset and with the mirror values and rotation
    ''' given by the chosen orientation code.
    ''' </summary>
    Private Sub AddRecord()

        Dim FrmLib As New frmLib

        With FrmLib
            .SCategory = Me.Category            ' Hauptkat.
            .SPreCategory = Me.SubCategory      ' Unterkat.
            .StartFromMacro()   ' Nur Parameter füllen für Aufruf aus Macroverwaltung

            ' An empty txtTrans1 means no block was chosen, so the dialog is disposed and nothing
            ' is added or saved.
            If .txtTrans1 = "" Then
                .Dispose()
                Exit Sub
            Else
                ' The dialog's values are copied into this control's text boxes before the dialog
                ' is disposed.
                txtTrans1.Text = .txtTrans1
                txtTrans2.Text = .txtTrans2
                txtTrans3.Text = .txtTrans3
                .Dispose()

                Dim drNew As DataRow

                SaveOK = False
                If Me.ListView.SelectedItems(0).SubItems.Item(2).Text <> "" Then
                    drNew = dsMacro.Tables("tbProfile").NewRow
                    ' Column 1 links the row to the macro id from the list, and column 2 gets the
                    ' current Category.
                    drNew(1) = Convert.ToInt16(Me.ListView.SelectedItems(0).SubItems.Item(2).Text)       ' Profile
                    drNew(2) = Convert.ToInt16(Category)                                                 ' neue Category
                    drNew(3) = txtTrans1.Text           ' Datei= Blockname
                    drNew(4) = 0                        ' BasisX
                    drNew(5) = 0                        ' BasisY
                    '   Textformat CAD
                    '           0%         0%           0°
                    If txtTrans2.Text = "8" Then
                        drNew(6) = -1                   ' Transparent X
                        drNew(7) = -1                   ' Transparent Y
                        drNew(8) = 90                   ' Rotate

                    ElseIf txtTrans2.Text = "7" Then    '   100        0%        270°
                        drNew(6) = 1                    ' Transparent X
                        drNew(7) = -1                   ' Transparent Y
                        drNew(8) = 90                   ' Rotate

                    ElseIf txtTrans2.Text = "6" Then    '    0%       100%       180°
                        drNew(6) = -1                   ' Transparent X
                        drNew(7) = 1                    ' Transparent Y
                        drNew(8) = 90                   ' Rotate

                    ElseIf txtTrans2.Text = "5" Then    '   100       100        90°
                        drNew(6) = 1                    ' Transparent X
                        drNew(7) = 1                    ' Transparent Y
                        drNew(8) = 90                   ' Rotate

                    ElseIf txtTrans2.Text = "4" Then    '    0%         0%         0°

                        drNew(6) = -1                   ' Transparent X
                        drNew(7) = -1                   ' Transparent Y
                        drNew(8) = 0                    ' Rotate

                    ElseIf txtTrans2.Text = "3" Then    '   100        0%       270°
                        drNew(6) = 1                    ' Transparent X
                        drNew(7) = -1                   ' Transparent Y
                        drNew(8) = 0                    ' Rotate

                    ElseIf txtTrans2.Text = "2" Then    '    0%       100%       180°
                        drNew(6) = -1                   ' Transparent X
                        drNew(7) = 1                    ' Transparent Y
                        drNew(8) = 0                    ' Rotate

                    Else                                '   100       100        90°
                        drNew(6) = 1                    ' Transparent X
                        drNew(7) = 1                    ' Transparent Y
                        drNew(8) = 0                    ' Rotate
                    End If
                    ' An empty layer falls back to layer 0.
                    If txtTrans3.Text <> "" Then
                        drNew("Layer") = txtTrans3.Text
                    Else
                        drNew("Layer") = "0"
                    End If
                    drNew("SaveDate") = Today
                    drNew("UKey") = Hex(Format(Now, "yyMMddHHmmss"))
                    If Expert = True Then drNew("Locked") = True Else drNew("Locked") = False
                    SaveOK = True
                    dsMacro.Tables("tbProfile").Rows.Add(drNew)
                Else
                    MsgBox(txSelectMacro, MsgBoxStyle.Information,
                        txMacroManager)
                End If
                ' txtTrans1 is cleared and SaveXML runs whether or not a row was added.
                txtTrans1.Text = ""
                SaveXML()
            End If
        End With

    End Sub

    ''' <summary>
    ''' Appends a profile row for the selected macro that points to FilePath, with category 0, no
    ''' offset, factors 1 and 1, no rotation and layer 0; SaveXML runs even when the id column was
    ''' empty.
    ''' </summary>
    Private Sub AddFile(ByVal FilePath As String)
        Dim drNew As DataRow
        SaveOK = False
        If Me.ListView.SelectedItems(0).SubItems.Item(2).Text <> "" Then
            drNew = dsMacro.Tables("tbProfile").NewRow
            drNew(1) = Convert.ToInt16(Me.ListView.SelectedItems(0).SubItems.Item(2).Text)      ' Macro
            drNew(2) = 0                                                                        ' 2014-03-05
            drNew(3) = FilePath                 ' FilePath
            drNew(4) = 0                        ' BasisX
            drNew(5) = 0                        ' BasisY
            drNew(6) = 1                        ' Transparent X
            drNew(7) = 1                        ' Transparent Y
            drNew(8) = 0                        ' Rotate
            drNew("Layer") = "0"
            drNew("SaveDate") = Today
            drNew("UKey") = Hex(Format(Now, "yyMMddHHmmss"))
            If Expert = True Then drNew("Locked") = True Else drNew("Locked") = False
            SaveOK = True
            dsMacro.Tables("tbProfile").Rows.Add(drNew)
        Else
            MsgBox(txSelectMacro, MsgBoxStyle.Information,
                txMacroManager)
        End If
        SaveXML()
    End Sub

    ''' <summary>
    ''' Asks for a base point and a selection in the active drawing, then stores each selected block
    ''' reference as a profile row of the selected macro, asking for file paths for blocks the
    ''' drawing library does not know.
    ''' </summary>
    Private Sub AddMacroFromDwg()
        Dim pt As New Point3d(0, 0, 0)
        Dim myDoc As Document
        Dim myEd As Editor
        myDoc = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        myEd = myDoc.Editor
        ' The transaction is only used to read the selected entities and is never committed, so it
        ' is aborted when disposed and the drawing is not changed.
        Using myDb As ZwSoft.ZwCAD.DatabaseServices.TransactionManager = myDoc.Database.TransactionManager
            Using myT As Transaction = myDb.StartTransaction
                Dim Ref As Integer
                Dim Cat As Integer

                ' Nothing is asked unless a macro is selected in the list.
                If ListView.SelectedItems.Count = 0 Then Exit Sub
                Ref = Convert.ToInt16(Me.ListView.SelectedItems(0).SubItems.Item(2).Text)
                Dim RealFiles As String() = Nothing
                Dim Length As Integer = 0
                AcadActivate()
                Try
                    Dim ptr1 As New PromptPointOptions(txBasePoint)
                    Dim resPoint1 As PromptPointResult = myEd.GetPoint(ptr1)
                    If resPoint1.Status = PromptStatus.OK Then
                        pt = resPoint1.Value

                        Dim prOptions As New PromptSelectionOptions
                        prOptions.AllowDuplicates = False
                        Dim prSelection As PromptSelectionResult
                        prSelection = myEd.GetSelection(prOptions)
                        ' Any status other than OK ends the command here; after a cancelled base
                        ' point nothing at all is saved.
                        If prSelection.Status <> PromptStatus.OK Then
                            Exit Sub
                        End If
                        Dim ent As Entity

                        ' A block reference whose drawing has a library category above 0 is stored
                        ' at once; otherwise its name plus ".dwg" is collected once in RealFiles,
                        ' and other entity types are ignored. Picking A, A and B, where only A has
                        ' a category, stores A twice and lists B.dwg once.
                        For Each fName As SelectedObject In prSelection.Value
                            ' open and lock one block at a time for writing
                            ent = myDb.GetObject(fName.ObjectId, OpenMode.ForRead, True)
                            If ent.GetType().ToString = "ZwSoft.ZwCAD.DatabaseServices.BlockReference" Then
                                Dim bRef As BlockReference
                                bRef = CType(myT.GetObject(fName.ObjectId, OpenMode.ForRead),
                                    BlockReference)

                                Cat = GetCategory(bRef)
                                If Cat > 0 Then
                                    SaveBlockToDb(bRef, pt, Ref, Cat, bRef.Name & ".dwg")
                                ElseIf RealFiles Is Nothing OrElse Array.IndexOf(RealFiles, bRef.Name & ".dwg") < 0 Then
                                    ' RealFiles grows by one slot per new name, and Length counts
                                    ' the slots filled.
                                    ReDim Preserve RealFiles(Length)
                                    RealFiles(Length) = bRef.Name & ".dwg"
                                    Length += 1
                                End If
                            End If
                        Next

                        If Not RealFiles Is Nothing Then
                            If RealFiles.Count > 0 Then

                                Dim objBlocks As New frmBlockList
                                ' frmBlockList gets the missing names and returns AllPath, whose
                                ' entries are read by the same index as RealFiles.
                                objBlocks.Missed = RealFiles
                                Try
                                    objBlocks.ShowDialog()
                                Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                                    MsgBox("ErrorFrmBlockList: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
                                End Try
                                Dim AllPath() As String = objBlocks.AllPath
                                objBlocks.Dispose()
                                Try
                                    ' For each missing name the whole selection is scanned again,
                                    ' and every reference of that block is saved with category 0
                                    ' and its chosen path; a block with an empty path is skipped.
                                    For i As Integer = 0 To (RealFiles.Count - 1)
                                        For Each fName As SelectedObject In prSelection.Value
                                            ' open and lock one block at a time for writing
                                            ent = myDb.GetObject(fName.ObjectId, OpenMode.ForRead, True)
                                            If ent.GetType().ToString = "ZwSoft.ZwCAD.DatabaseServices.BlockReference" Then
                                                Dim bRef As BlockReference
                                                bRef = CType(myT.GetObject(fName.ObjectId, OpenMode.ForRead),
                                                    BlockReference)
                                                If bRef.Name & ".dwg" = RealFiles(i) Then
                                                    If AllPath(i) <> "" And Not IsNothing(AllPath(i)) Then
                                                        SaveBlockToDb(bRef, pt, Ref, 0, AllPath(i))
                                                    End If
                                                End If
                                            End If
                                        Next
                                    Next
                                Catch ex As Exception
                                    MsgBox("ErrorSavingBlocksToDb: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
                                End Try
                            End If
                        End If
                        ' All rows added above, from the library or through the dialog, are saved
                        ' here together; this also runs when nothing was added.
                        SaveXML()
                    End If
                Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                    MsgBox("ErrorAddMacroFromDwg: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
                End Try

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Appends a profile row for one block reference without saving it, so the caller must call
    ''' SaveXML. The offset is the insertion point minus the base point, rounded to four decimals: a
    ''' block at (150.123456, 20) with base point (100, 0) gives 50.1235 and 20. The row also gets
    ''' the X and Y scale factors, the rotation in degrees rounded to four decimals, and the layer.
    ''' </summary>
    Private Sub SaveBlockToDb(ByVal hBlock As BlockReference, ByVal P1 As Point3d, ByVal MacroId As Integer, ByVal Cat As Integer, ByVal Name As String)
        Dim x As Double = hBlock.Position.X - P1.X
        Dim y As Double = hBlock.Position.Y - P1.Y

        Dim drNew As DataRow = dsMacro.Tables("tbProfile").NewRow
        drNew(1) = MacroId                          ' Profile
        drNew(2) = Cat                              ' neue Category
        drNew(3) = Name                             ' Datei= Blockname
        drNew(4) = System.Math.Round(x, 4)          ' BasisX
        drNew(5) = System.Math.Round(y, 4)          ' BasisY
        drNew(6) = hBlock.ScaleFactors.X            ' Transparent X
        drNew(7) = hBlock.ScaleFactors.Y            ' Transparent Y
        drNew(8) = System.Math.Round(Trigo.RadToDeg(hBlock.Rotation), 4)            ' Rotate
        drNew("Layer") = hBlock.Layer            ' Layer
        drNew("SaveDate") = Today
        drNew("UKey") = Hex(Format(Now, "yyMMddHHmmss"))
        If Expert = True Then drNew("Locked") = True Else drNew("Locked") = False
        dsMacro.Tables("tbProfile").Rows.Add(drNew)
    End Sub

    ''' <summary>
    ''' Looks up the block's drawing file, its name plus ".dwg", in the drawing library and returns
    ''' CategoryIDP of the first match, or 0 when the lookup returns Nothing or no rows; 0 sends the
    ''' block to the path dialog in AddMacroFromDwg.
    ''' </summary>
    Private Function GetCategory(ByVal BlRef As BlockReference) As Integer

        Dim lg_dts_DrawingList_PD As DataSet = g_obj_MD.DrawingLIBManager.getDrawingList_PD(BlRef.Name & ".dwg")
        m_dts_SubCategory = g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", "Deleted=0", DORNERIO.doSubCategoryManager.EnumdoSubCategoryOrder.NAME_ASC)
        If Not IsNothing(lg_dts_DrawingList_PD) Then
            If lg_dts_DrawingList_PD.Tables(0).Rows.Count > 0 Then
                Return lg_dts_DrawingList_PD.Tables(0).Rows(0).Item("CategoryIDP")
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Duplicates the selected Type 1 macro as "Kopie von" plus its name, keeping description,
    ''' subcategory and picture, then copies each of its profile rows to the new macro id with the
    ''' same drawing, offsets, mirror values, rotation and layer.
    ''' </summary>
    Private Sub CopyMacro()

        Dim ListItem As Windows.Forms.ListViewItem, MacroIdNew As Integer

        Dim tbMacro As DataTable = dsMacro.Tables("tbMacro")
        Dim tbProfile As DataTable = dsMacro.Tables("tbProfile")
        Dim Name As String = txProfileCombi

        Dim Desc As String = ""
        Dim M2K As String = "", Flansch As String = "", PlusPlus As String = ""

        Dim Description As String = ""
        Dim MacroId As Integer, Type As Integer
        Dim SubCategoryID As Integer
        Dim Title As String
        Dim Rows() As System.Data.DataRow
        Dim MacroNew As String
        Dim drMacro As DataRow, drMacroDS As DataRow
        Dim RowNewCount As Integer
        Dim DateNew As String
        Dim NewDescription As String

        Dim Supplier As Integer
        Dim Dwg As String
        Dim DiffX As Double, DiffY As Double
        Dim MirX As Double, MirY As Double
        Dim Lay As String
        Dim row As DataRow, Rotate As Double

        If ListView.SelectedItems.Count > 0 Then

            ' The id from the list is expected to exist in tbMacro, since Rows(0) is read without
            ' a check.
            MacroId = Convert.ToInt16(Me.ListView.SelectedItems(0).SubItems.Item(2).Text)
            ' SELECT functions ALWAYS return an array
            Rows = tbMacro.Select("MacroID=" & MacroId)
            SaveOK = False
            Type = Rows(0)("Type")
            ' Types other than 1 are refused before anything is added.
            If Type <> 1 Then
                MsgBox(txTypeCannotCopy, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, txMacroManager)
                Exit Sub
            End If
            MacroNew = Rows(0)("Name")
            Title = Rows(0)("Description")
            SubCategoryID = Rows(0)("SubCategoryID")
            NewDescription = txNewDescription

            drMacro = tbMacro.NewRow
            Dim strName As String = "Kopie von " & MacroNew
            ' The ten-character prefix leaves room for source names of up to 40 characters; a
            ' longer name is refused before any row is added.
            If strName.Length > 50 Then
                MsgBox(txTooLong, MsgBoxStyle.SystemModal, txMacroManager)
                Exit Sub
            Else
                drMacro("Name") = strName
            End If
            drMacro("Description") = Title
            drMacro("SubCategoryID") = SubCategoryID
            drMacro("Type") = 1
            drMacro("Filename") = ""
            drMacro("SaveDate") = Today
            drMacro("UKey") = Hex(Format(Now, "yyMMddHHmmss"))
            drMacro("Picture") = Rows(0)("Picture")
            If Expert = True Then drMacro("Locked") = True Else drMacro("Locked") = False
            tbMacro.Rows.Add(drMacro)
            ' Saved before the new MacroID is read from the last row, as in AddMacro.
            SaveXML()
            RowNewCount = tbMacro.Rows.Count - 1
            drMacroDS = tbMacro.Rows(RowNewCount)
            MacroIdNew = drMacroDS("MacroID")

            ' Datum
            DateNew = Format(Today, "dd.MM.yyyy")

            'Add to List
            ListItem = Me.ListView.Items.Add("Kopie von " & MacroNew)
            ' Unlike in AddMacro, the copy's list item also gets a fourth column with today's date
            ' as dd.MM.yyyy.
            ListItem.SubItems.AddRange(New String() {Title, MacroIdNew, DateNew})
            ' LIST in clsMacros
            If CheckLocked(Nothing, ListItem, True) = True Then ListItem.ImageKey = "LIM2Locked" Else ListItem.ImageKey = "LIM2"

            If Not tbProfile Is Nothing Then
                If tbProfile.Rows.Count > 0 Then
                    ' The loop bound is fixed when the loop starts, and the added rows carry the
                    ' new id, so rows copied in this loop are never copied again.
                    For i As Integer = 0 To (tbProfile.Rows.Count - 1)
                        If tbProfile.Rows(i).Item(1) = MacroId Then

                            Supplier = tbProfile.Rows(i).Item("Supplier")
                            Dwg = tbProfile.Rows(i).Item("Dwg")
                            DiffX = tbProfile.Rows(i).Item("DiffX")
                            DiffY = tbProfile.Rows(i).Item("DiffY")
                            MirX = tbProfile.Rows(i).Item("MirrX")
                            MirY = tbProfile.Rows(i).Item("MirrY")
                            Rotate = tbProfile.Rows(i).Item("Rotate")
                            Lay = ""
                            ' A null layer is copied as an empty string.
                            If IsDBNull(tbProfile.Rows(i).Item("Layer")) Then Lay = "" Else Lay = tbProfile.Rows(i).Item("Layer")

                            row = tbProfile.NewRow

                            row("Supplier") = Supplier
                            row("Dwg") = Dwg
                            row("MacroID") = MacroIdNew
                            row("DiffX") = DiffX
                            row("DiffY") = DiffY
                            row("MirrX") = MirX
                            row("MirrY") = MirY
                            row("Rotate") = Rotate
                            row("Layer") = Lay
                            row("SaveDate") = Today
                            row("UKey") = Hex(Format(Now, "yyMMddHHmmss"))
                            If Expert = True Then row("Locked") = True Else row("Locked") = False
                            tbProfile.Rows.Add(row)
                        End If
                    Next
                    ' Zeilen hinzugefügt: Sichern in Masterdatei
                    DataGridView1_LostFocus(Nothing, Nothing)
                End If
            End If

            Me.ListView.Sort()
            Me.ListView.SelectedItems.Clear()
            ' Original focussed auch markieren
            ListItem.Focused = True
            ListItem.Selected = True
            SaveOK = True
        Else
            MsgBox(txSelectMacro, MsgBoxStyle.Information,
                txMacroManager)
            Exit Sub
        End If
    End Sub

#End Region

End Class
