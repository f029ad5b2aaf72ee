' Creates and copies macros in the dsMacro DataSet and adds the tbProfile rows that belong to each
' macro. AddMacro and CopyMacro add a tbMacro row, call SaveXML, and then show the new row as the
' selected ListView item. The ListView's third column holds the MacroID, and AddPicture,
' DeletePicture, AddRecord, AddFile, AddMacroFromDwg and CopyMacro all read it from the first
' selected item. AddMacroFromDwg reads block references the user picks in the active CAD drawing
' and stores each one through SaveBlockToDb, measured from a picked base point. AddMacro,
' AddRecord and AddFile clear SaveOK on entry and set it only once their row is in place.
Partial Public Class clsMacros
    Inherits System.Windows.Forms.UserControl

#Region " private Enum "

   
#End Region 'private Enum
#Region " Public "

#End Region
#Region " Private "

#End Region

    ''' <summary>
    ''' txtBBezeichnung and txtBDatei supply the description and the name of a macro created by
    ''' AddMacro; when either is empty, the default text is used instead.
    ''' </summary>
    Friend WithEvents txtBBezeichnung As System.Windows.Forms.TextBox
    Friend WithEvents txtBDatei As System.Windows.Forms.TextBox
    ''' <summary>
    ''' These hold the three values frmLib returns in AddRecord: txtTrans1 is stored as the drawing
    ''' text, txtTrans2 is a code that picks mirroring and angle, and txtTrans3 is the layer.
    ''' </summary>
    Friend WithEvents txtTrans3 As System.Windows.Forms.TextBox
    Friend WithEvents txtTrans2 As System.Windows.Forms.TextBox
    Friend WithEvents txtTrans1 As System.Windows.Forms.TextBox

    ' ##############################################################################################################
    '               addMacro
    ' neues Macro anlegen
    ' ##############################################################################################################
#Region "Language"
    ''' <summary>
    ''' Localised texts: txBasePoint is the base point prompt in AddMacroFromDwg, txProfileCombi is
    ''' the default name of a new macro, and the other three are messages shown by AddRecord,
    ''' AddFile and CopyMacro.
    ''' </summary>
    Private txBasePoint As String
    Private txProfileCombi As String
    Private txSelectMacro As String
    Private txTypeCannotCopy As String
    Private txTooLong As String
#End Region

    ''' <summary>
    ''' Creates a macro under the TreeView node the user selected, saves it, and shows it as the
    ''' selected ListView item. The node tag must have the form number|number: a tag "12|34" puts 12
    ''' into CatIDP and stores 34 as SubCategoryID. A tag without a bar, or the tag "Root", only
    ''' shows txSelectDestinationfolder.
    ''' </summary>
    Private Sub AddMacro()
        Dim CatIDP As Long
        Dim NewMac As String = txProfileCombi ' "Neues Macro"
        Dim NewDesc As String
        Dim NewDate As String = ""
        Dim DBDate As String = ""
        Dim TMac As String = ""
        Dim TDesc As String = ""
        Dim TDate As String = ""
        Dim Dummy As String = ""
        Dim TProfilNbr As Long
        Dim TCatIDP As String = ""

        ' Every early exit leaves this False, so only a macro that was fully added reports
        ' success.
        SaveOK = False
        'Kategorie-ID herauslesen
        If Not TreeView.SelectedNode.Tag Is Nothing And Not TreeView.SelectedNode.Tag = "Root" Then
            If InStr(TreeView.SelectedNode.Tag, "|") > 0 Then
                ' Mid and InStr split the tag at its first bar, and both parts are converted
                ' implicitly to Long, which throws when a part is not numeric.
                CatIDP = Mid(TreeView.SelectedNode.Tag, 1, InStr(TreeView.SelectedNode.Tag, "|") - 1)
                TProfilNbr = Mid(TreeView.SelectedNode.Tag, InStr(TreeView.SelectedNode.Tag, "|") + 1)
            Else
                MsgBox(txSelectDestinationfolder, MsgBoxStyle.Information, txMacroManager)
                Exit Sub
            End If
            'Macro anlegen
            '-------------
            NewDesc = txNewDescription
            Dim WdsMacro As DataRow
            WdsMacro = dsMacro.Tables("tbMacro").NewRow
            If txtBDatei.Text <> "" Then
                NewMac = txtBDatei.Text
            End If
            If txtBBezeichnung.Text <> "" Then
                NewDesc = txtBBezeichnung.Text
            End If


            WdsMacro("Name") = NewMac
            WdsMacro("Description") = NewDesc
            WdsMacro("SubCategoryID") = TProfilNbr
            ' Type 1 marks an ordinary macro, and CopyMacro refuses to copy rows of any other
            ' type.
            WdsMacro("Type") = 1
            WdsMacro("Filename") = ""
            WdsMacro("SaveDate") = Today
            ' UKey is the hexadecimal form of a twelve-digit timestamp with one-second resolution,
            ' so rows created within the same second receive the same key.
            WdsMacro("UKey") = Hex(Format(Now, "yyMMddHHmmss"))
            ' In Expert mode the row is created already locked; every row this class adds follows
            ' the same rule.
            If Expert Then
                WdsMacro("Locked") = True
            Else
                WdsMacro("Locked") = False
            End If
            dsMacro.Tables("tbMacro").Rows.Add(WdsMacro)

            Call SaveXML()

            ' Rows.Add appends, so the last row is the one just added. Its MacroID, which this
            ' method never sets, becomes the hidden third ListView column that the picture and
            ' profile methods read back.
            Dim NewTagNbr As Integer = dsMacro.Tables("tbMacro").Rows.Count - 1
            Dim dgRow As DataRow = dsMacro.Tables("tbMacro").Rows(NewTagNbr)

            'ListView füllen -----------------------------------------------------------
            Dim CatNbr As Integer = dgRow("MacroID")
            Dim lvItem As ListViewItem = ListView.Items.Add(NewMac)
            lvItem.SubItems.AddRange(New String() {NewDesc, CatNbr})

            If CheckLocked(Nothing, lvItem, True) = True Then
                lvItem.ImageKey = ("LIM2Locked")
            Else
                lvItem.ImageKey = ("LIM2")
            End If

            ' Sorting can move the new item, so the selection is cleared and set on lvItem itself,
            ' and ListView_Click then runs the same handling a user click on it would.
            ListView.Sort()
            ListView.SelectedItems.Clear()
            lvItem.Selected = True

            ListView_Click(Nothing, Nothing)
            SaveOK = True
        Else
            MsgBox(txSelectDestinationfolder, MsgBoxStyle.Information, txMacroManager)
        End If
    End Sub

    ''' <summary>
    ''' Stores Img as JPEG bytes in the Picture column of the macro matching the selected item's
    ''' MacroID, then saves. SelectedItems(0) needs an existing selection, and Convert.ToInt16
    ''' throws for ids above 32767. An empty id, or an id with no matching row, changes nothing.
    ''' </summary>
    Private Sub AddPicture(ByVal Img As Bitmap)
        Dim MacNbr As Integer = 0
        If ListView.SelectedItems(0).SubItems(2).Text <> "" Then
            MacNbr = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)
            ' Filter für das dsMacro. 
            Dim customDVMac As DataRow() = dsMacro.Tables("tbMacro").Select("MacroID=" & MacNbr)
            If customDVMac.Count > 0 Then
                Dim ms As System.IO.MemoryStream
                Dim buf() As Byte
                ' A failure while encoding, assigning or saving is reported with Err.Description;
                ' if it happens before the assignment, Picture keeps its old bytes.
                Try
                    ms = New System.IO.MemoryStream()
                    Img.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
                    buf = ms.ToArray
                    ms.Close()
                    customDVMac(0)("Picture") = buf
                    Call SaveXML()
                Catch ex As Exception
                    MsgBox("ErrorAddPicture: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the selected macro's picture by writing DBNull to Picture and saving, using the same
    ''' lookup and preconditions as AddPicture.
    ''' </summary>
    Private Sub DeletePicture()
        Dim MacNbr As Integer = 0
        If ListView.SelectedItems(0).SubItems(2).Text <> "" Then
            MacNbr = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)
            ' Filter für das dsMacro. 
            Dim customDVMac As DataRow() = dsMacro.Tables("tbMacro").Select("MacroID=" & MacNbr)
            If customDVMac.Count > 0 Then
                Try
                    customDVMac(0)("Picture") = System.DBNull.Value
                    Call SaveXML()
                Catch ex As GrxCAD.Runtime.Exception
                    MsgBox("ErrorDeletePicture: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens frmLib with the current Category and SubCategory and adds one tbProfile row to the
    ''' selected macro from what the dialog returns. Index 1 receives the MacroID, since CopyMacro
    ''' matches Item(1) against the source macro; index 2 receives Category, index 3 the returned
    ''' text, and indexes 4 and 5 a zero offset.
    ''' </summary>
    Private Sub AddRecord()
        Dim frm As frmLib
        frm = New frmLib
        frm.SCategory = Me.Category 'MACHINE_TYPE
        frm.SPreCategory = SubCategory 'SUPPLIER
        frm.StartFromMacro()

        ' An empty txtTrans1 means the dialog returned nothing, so the form is disposed and
        ' nothing is added or saved.
        If frm.txtTrans1 = "" Then
            frm.Dispose()
            Exit Sub
        Else
            txtTrans1.Text = frm.txtTrans1
            txtTrans2.Text = frm.txtTrans2
            txtTrans3.Text = frm.txtTrans3
            frm.Dispose()
            SaveOK = False
            If ListView.SelectedItems(0).SubItems(2).Text <> "" Then
                Dim wds As DataRow
                wds = dsMacro.Tables("tbProfile").NewRow
                wds(1) = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)
                wds(2) = Convert.ToInt16(Category)
                wds(3) = txtTrans1.Text
                wds(4) = 0
                wds(5) = 0
                ' The code in txtTrans2 sets the signs in indexes 6 and 7 and the angle in index
                ' 8. Codes 8 to 5 give 90 and codes 4 and 3 give 0, with sign pairs (-1,-1),
                ' (1,-1), (-1,1), (1,1) in falling code order. For example, "3" gives 1, -1, 0,
                ' while "2" gives -1, 1, 0. Any other text, including empty, gives 1, 1, 0.
                If txtTrans2.Text = "8" Then
                    wds(6) = -1
                    wds(7) = -1
                    wds(8) = 90
                ElseIf txtTrans2.Text = "7" Then
                    wds(6) = 1
                    wds(7) = -1
                    wds(8) = 90
                ElseIf txtTrans2.Text = "6" Then
                    wds(6) = -1
                    wds(7) = 1
                    wds(8) = 90
                ElseIf txtTrans2.Text = "5" Then
                    wds(6) = 1
                    wds(7) = 1
                    wds(8) = 90
                ElseIf txtTrans2.Text = "4" Then
                    wds(6) = -1
                    wds(7) = -1
                    wds(8) = 0
                ElseIf txtTrans2.Text = "3" Then
                    wds(6) = 1
                    wds(7) = -1
                    wds(8) = 0
                ElseIf txtTrans2.Text = "2" Then
                    wds(6) = -1
                    wds(7) = 1
                    wds(8) = 0
                Else
                    wds(6) = 1
                    wds(7) = 1
                    wds(8) = 0
                End If
                If txtTrans3.Text <> "" Then
                    wds("Layer") = txtTrans3.Text
                Else
                    ' An empty layer from the dialog falls back to layer "0".
                    wds("Layer") = "0"
                End If
                wds("SaveDate") = Today
                wds("UKey") = Hex(Format(Now, "yyMMddHHmmss"))
                If Expert Then
                    wds("Locked") = True
                Else
                    wds("Locked") = False
                End If
                SaveOK = True
                dsMacro.Tables("tbProfile").Rows.Add(wds)
            Else
                MsgBox(txSelectMacro, MsgBoxStyle.Information, txMacroManager)
            End If
            ' The reset and SaveXML run whether or not a row was added, so a selected item with an
            ' empty id still triggers a save.
            txtTrans1.Text = ""
            Call SaveXML()
        End If

    End Sub
    ''' <summary>
    ''' Adds a tbProfile row that refers to FilePath for the selected macro, with category 0, zero
    ''' offset, factors 1 and 1, angle 0 and layer "0".
    ''' </summary>
    Private Sub AddFile(ByVal FilePath As String)
        SaveOK = False
        If ListView.SelectedItems(0).SubItems(2).Text <> "" Then
            Dim wds As DataRow
            wds = dsMacro.Tables("tbProfile").NewRow
            wds(1) = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)
            wds(2) = 0
            wds(3) = FilePath
            wds(4) = 0
            wds(5) = 0
            wds(6) = 1
            wds(7) = 1
            wds(8) = 0
            wds("Layer") = "0"
            wds("SaveDate") = Today
            wds("UKey") = Hex(Format(Now, "yyMMddHHmmss"))
            If Expert Then
                wds("Locked") = True
            Else
                wds("Locked") = False
            End If
            SaveOK = True
            dsMacro.Tables("tbProfile").Rows.Add(wds)
        Else
            MsgBox(txSelectMacro, MsgBoxStyle.Information, txMacroManager)
        End If
        ' SaveXML runs even when the selected item had no id and no row was added.
        Call SaveXML()
    End Sub

    ''' <summary>
    ''' Builds profile rows for the selected macro from block references picked in the active
    ''' drawing, measured from a picked base point. Blocks whose drawing has a category are stored
    ''' at once. The remaining blocks are collected by name, offered in frmBlockList so the user can
    ''' assign files, and then stored with category 0 and the chosen path.
    ''' </summary>
    Private Sub AddMacroFromDwg()
        Dim P0 As New GrxCAD.Geometry.Point3d(0, 0, 0)


        Dim doc As GrxCAD.ApplicationServices.Document
        Dim ed As GrxCAD.EditorInput.Editor

        doc = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        ed = doc.Editor

        Dim tm As GrxCAD.DatabaseServices.TransactionManager = doc.Database.TransactionManager
        Try
            ' The transaction is used only to open entities for reading and is never committed; an
            ' Exit Sub inside it still disposes it through Using.
            Using myT As GrxCAD.DatabaseServices.Transaction = tm.StartTransaction
                If ListView.SelectedItems.Count = 0 Then
                    Exit Sub
                End If

                ' Convert.ToInt16 throws on an empty or non-numeric id and on ids above 32767;
                ' that exception is not a GrxCAD.Runtime.Exception, so it leaves the method once
                ' the Finally has disposed the transaction manager.
                Dim MacNbr As Integer = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)
                Dim MissedBlocks As String() = Nothing
                Dim MissCounter As Integer = 0

                AcadActivate()

                Try
                    Dim pPtOpts As GrxCAD.EditorInput.PromptPointOptions = New GrxCAD.EditorInput.PromptPointOptions(txBasePoint)
                    Dim pPtRes As GrxCAD.EditorInput.PromptPointResult = ed.GetPoint(pPtOpts)

                    ' A cancelled or failed point prompt ends the command without adding any rows
                    ' or saving.
                    If pPtRes.Status = GrxCAD.EditorInput.PromptStatus.OK Then
                        P0 = pPtRes.Value

                        'selection


                        Dim pKeyOpts As GrxCAD.EditorInput.PromptSelectionOptions = New GrxCAD.EditorInput.PromptSelectionOptions()
                        pKeyOpts.AllowDuplicates = False
                        Dim pSSRes As GrxCAD.EditorInput.PromptSelectionResult = ed.GetSelection(pKeyOpts)
                        ' Any result other than OK ends the command here.
                        If pSSRes.Status <> GrxCAD.EditorInput.PromptStatus.OK Then
                            Exit Sub
                        End If
                        Dim objId As GrxCAD.EditorInput.SelectedObject
                        For Each objId In pSSRes.Value
                            Dim ent As GrxCAD.DatabaseServices.Entity

                            ent = tm.GetObject(objId.ObjectId, GrxCAD.DatabaseServices.OpenMode.ForRead, True)
                            ' The type is compared by its full name, so only objects whose exact
                            ' type is BlockReference are used; all other entities are skipped.
                            If ent.GetType.ToString = "GrxCAD.DatabaseServices.BlockReference" Then
                                Dim BlRef As GrxCAD.DatabaseServices.BlockReference
                                BlRef = myT.GetObject(objId.ObjectId, GrxCAD.DatabaseServices.OpenMode.ForRead)
                                Dim Category As Integer
                                ' A positive category means the drawing library knows the file
                                ' named after the block, so the block is stored under that
                                ' category with that file name.
                                Category = GetCategory(BlRef)
                                If Category > 0 Then
                                    SaveBlockToDb(BlRef, P0, MacNbr, Category, BlRef.Name & ".dwg")
                                Else
                                    ' The array grows by one for each distinct missed block name.
                                    ' It stays Nothing when every block was found.
                                    If MissedBlocks Is Nothing OrElse Array.IndexOf(MissedBlocks, BlRef.Name & ".dwg") < 0 Then
                                        ReDim Preserve MissedBlocks(MissCounter)
                                        MissedBlocks(MissCounter) = BlRef.Name & ".dwg"
                                        MissCounter += 1
                                    End If
                                End If
                            End If
                        Next


                        If Not MissedBlocks Is Nothing Then
                            If MissedBlocks.Count > 0 Then
                                ' The loop below pairs AllFiles(a) with MissedBlocks(a), so
                                ' AllPath is read as parallel to Missed; an entry that is empty or
                                ' Nothing skips that block.
                                Dim MBL As New frmBlockList
                                MBL.Missed = MissedBlocks
                                Try
                                    MBL.ShowDialog()
                                Catch ex As GrxCAD.Runtime.Exception
                                    MsgBox("ErrorFrmBlockList: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
                                End Try
                                Dim AllFiles() As String = MBL.AllPath
                                MBL.Dispose()
                                Try
                                    ' Each missed name is matched against the whole selection
                                    ' again, so every reference of that block gets its own row
                                    ' with its own position, scale and rotation. For example,
                                    ' three references of one unknown block appear once in the
                                    ' list but produce three rows here.
                                    For a As Integer = 0 To MissedBlocks.Count - 1
                                        For Each objId2 As GrxCAD.EditorInput.SelectedObject In pSSRes.Value
                                            Dim ent2 As GrxCAD.DatabaseServices.Entity
                                            ent2 = tm.GetObject(objId2.ObjectId, GrxCAD.DatabaseServices.OpenMode.ForRead, True)

                                            If ent2.GetType.ToString = "GrxCAD.DatabaseServices.BlockReference" Then
                                                Dim BlRef As GrxCAD.DatabaseServices.BlockReference
                                                BlRef = myT.GetObject(objId2.ObjectId, GrxCAD.DatabaseServices.OpenMode.ForRead)
                                                If BlRef.Name & ".dwg" = MissedBlocks(a) Then
                                                    If AllFiles(a) <> "" And Not IsNothing(AllFiles(a)) Then
                                                        SaveBlockToDb(BlRef, P0, MacNbr, 0, AllFiles(a))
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
                        ' SaveBlockToDb does not save, so this single call writes all rows added
                        ' in both passes.
                        Call SaveXML()
                    End If
                Catch ex As GrxCAD.Runtime.Exception
                    MsgBox("ErrorAddMacroFromDwg: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
                End Try
            End Using
        Finally
            ' The transaction manager is disposed here on every exit path, including the early
            ' exits inside the Using block.
            If Not tm Is Nothing Then
                tm.Dispose()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Adds one tbProfile row for hBlock without saving. The row holds the X and Y offset of its
    ''' insertion point from P1, rounded to four decimals, its X and Y scale factors, and its
    ''' rotation (radians) passed through Trigo.RadToDeg and rounded. Z is ignored. For example, a
    ''' block at (120.5, 40) with base point (100, 10) stores 20.5 and 30.
    ''' </summary>
    Private Sub SaveBlockToDb(ByVal hBlock As GrxCAD.DatabaseServices.BlockReference, _
                              ByVal P1 As GrxCAD.Geometry.Point3d, _
                              ByVal MacroId As Integer, ByVal Cat As Integer, ByVal Name As String)

        Dim x As Double = hBlock.Position.X - P1.X
        Dim y As Double = hBlock.Position.Y - P1.Y

        Dim wds As DataRow
        wds = dsMacro.Tables("tbProfile").NewRow
        wds(1) = MacroId
        wds(2) = Cat
        wds(3) = Name
        wds(4) = Math.Round(x, 4)
        wds(5) = Math.Round(y, 4)
        wds(6) = hBlock.ScaleFactors.X
        wds(7) = hBlock.ScaleFactors.Y
        wds(8) = Math.Round(Trigo.RadToDeg(hBlock.Rotation), 4)
        wds("Layer") = hBlock.Layer
        wds("SaveDate") = Today
        wds("UKey") = Hex(Format(Now, "yyMMddHHmmss"))
        If Expert Then
            wds("Locked") = True
        Else
            wds("Locked") = False
        End If
        dsMacro.Tables("tbProfile").Rows.Add(wds)
    End Sub

    ''' <summary>
    ''' Returns CategoryIDP from the first row g_obj_MD's drawing list yields for the block name
    ''' plus .dwg, or 0 when that list is Nothing or empty. Every call also reloads
    ''' m_dts_SubCategory with the subcategories where Deleted=0, using the Sub_CategoryDESC
    ''' ordering.
    ''' </summary>
    Private Function GetCategory(ByVal BlRef As GrxCAD.DatabaseServices.BlockReference) As Integer
        Dim dts_DrawingList As DataSet
        dts_DrawingList = g_obj_MD.DrawingLIBManager.getDrawingList_PD(BlRef.Name & ".dwg")
        m_dts_SubCategory = g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", "Deleted=0", DORNERIO.doSubCategoryManager.EnumdoSubCategoryOrder.Sub_CategoryDESC)


        If Not IsNothing(dts_DrawingList) Then
            If dts_DrawingList.Tables(0).Rows.Count > 0 Then
                Return dts_DrawingList.Tables(0).Rows(0).Item("CategoryIDP")
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function


    ' ##############################################################################################################
    '               copyMacro
    ' neues Macro anlegen
    ' ##############################################################################################################
    Private Sub CopyMacro()
        ' Duplicates the selected macro as a new tbMacro row named "Kopie von " plus the source
        ' name, with the same description, sub-category and picture, and then copies its tbProfile
        ' rows to the new MacroID. Only Type 1 macros are copied. customDVMac(0) is read without a
        ' count check, so the selected MacroID must exist in tbMacro.
        Dim CatIDP As Long
        Dim NewMac As String = txProfileCombi '"Neues Macro"
        Dim NewDesc As String
        Dim NewDate As String = ""
        Dim DBDate As String = ""
        Dim TMac As String = ""
        Dim TDesc As String = ""
        Dim TDate As String = ""
        Dim Dummy As String = ""
        Dim TType As String = ""
        Dim TCatIDP As String = ""

        Dim TbMacro As DataTable = dsMacro.Tables("tbMacro")
        Dim TbProfile As DataTable = dsMacro.Tables("tbProfile")

        If ListView.SelectedItems.Count > 0 Then
            'MacroID,Type überprüfen
            Dim MacNbr As Integer = Convert.ToInt16(ListView.SelectedItems(0).SubItems(2).Text)
            ' Filter für das dsMacro = Selection
            Dim customDVMac As DataRow() = TbMacro.Select("MacroID=" & MacNbr)
            Dim TTyp As Integer = CInt(customDVMac(0)("Type"))
            If TTyp <> 1 Then
                'ausser Macro kann Nichts kopiert werden
                MsgBox(txTypeCannotCopy, MsgBoxStyle.Critical, txMacroManager)
                Exit Sub
            End If
            'Werte aus customDVMac nach TMac, ... zurückschreiben
            TMac = CStr(customDVMac(0)("Name"))
            TDesc = CStr(customDVMac(0)("Description"))
            Dim TCatIDP2 As Integer = customDVMac(0)("SubCategoryID")

            NewDesc = txNewDescription

            Dim WdsMacro As DataRow
            WdsMacro = TbMacro.NewRow
            Dim tstr As String = "Kopie von " + TMac
            ' The prefix "Kopie von " has ten characters, so a source name longer than 40
            ' characters goes over the 50-character limit and stops the copy before any row is
            ' added. A name of exactly 40 characters gives 50 and passes.
            If tstr.Length > 50 Then
                MsgBox(txTooLong, MsgBoxStyle.SystemModal, txMacroManager)
                Exit Sub
            Else
                WdsMacro("Name") = tstr
            End If

            WdsMacro("Description") = TDesc
            WdsMacro("SubCategoryID") = TCatIDP2
            WdsMacro("Type") = 1
            WdsMacro("Filename") = ""
            WdsMacro("SaveDate") = Today
            WdsMacro("UKey") = Hex(Format(Now, "yyMMddHHmmss"))
            WdsMacro("Picture") = customDVMac(0)("Picture")
            If Expert Then
                WdsMacro("Locked") = True
            Else
                WdsMacro("Locked") = False
            End If
            TbMacro.Rows.Add(WdsMacro)

            Call SaveXML()

            ' As in AddMacro, the last row is the one just appended, and its MacroID becomes the
            ' owner of the copied profile rows.
            Dim NewTagNbr As Integer = TbMacro.Rows.Count - 1
            Dim NewRow As DataRow = TbMacro.Rows(NewTagNbr)

            'ListView füllen -----------------------------------------------------------
            Dim MacNr As Integer = NewRow("MacroID")
            NewDate = Format(Today, "dd.MM.yyyy")
            Dim lvItem As ListViewItem = ListView.Items.Add("Kopie von " + TMac)
            ' Unlike AddMacro, this item gets a fourth column holding today's date in dd.MM.yyyy
            ' form.
            lvItem.SubItems.AddRange(New String() {TDesc, MacNr, NewDate})

            If CheckLocked(Nothing, lvItem, True) = True Then
                lvItem.ImageKey = ("LIM2Locked")
            Else
                lvItem.ImageKey = ("LIM2")
            End If

            'Files copieren
            If Not TbProfile Is Nothing Then
                If TbProfile.Rows.Count > 0 Then
                    ' The upper bound is evaluated once before the loop, so copies appended inside
                    ' it are never visited; only rows whose Item(1) equals the source MacroID are
                    ' duplicated.
                    For ir As Integer = 0 To TbProfile.Rows.Count - 1
                        If TbProfile.Rows(ir).Item(1) = MacNbr Then
                            Dim TSupp As Integer = TbProfile.Rows(ir)("Supplier")
                            Dim TDwg As String = TbProfile.Rows(ir)("Dwg")
                            Dim TDiffX As Double = TbProfile.Rows(ir)("DiffX")
                            Dim TDiffY As Double = TbProfile.Rows(ir)("DiffY")
                            Dim TMirrX As Double = TbProfile.Rows(ir)("MirrX")
                            Dim TMirrY As Double = TbProfile.Rows(ir)("MirrY")
                            Dim TRotate As Double = TbProfile.Rows(ir)("Rotate")
                            Dim TLayer As String = ""
                            ' Only Layer is checked for DBNull and copied as an empty string; a
                            ' DBNull in any other field read above would throw when converted.
                            If IsDBNull(TbProfile.Rows(ir)("Layer")) Then
                                TLayer = ""
                            Else
                                TLayer = TbProfile.Rows(ir)("Layer")
                            End If
                            Dim WdsProfile As DataRow
                            WdsProfile = TbProfile.NewRow
                            WdsProfile("Supplier") = TSupp
                            WdsProfile("Dwg") = TDwg
                            WdsProfile("MacroID") = MacNr
                            WdsProfile("DiffX") = TDiffX
                            WdsProfile("DiffY") = TDiffY
                            WdsProfile("MirrX") = TMirrX
                            WdsProfile("MirrY") = TMirrY
                            WdsProfile("Rotate") = TRotate
                            WdsProfile("Layer") = TLayer
                            WdsProfile("SaveDate") = Today
                            WdsProfile("UKey") = Hex(Format(Now, "yyMMddHHmmss"))
                            If Expert Then
                                WdsProfile("Locked") = True
                            Else
                                WdsProfile("Locked") = False
                            End If
                            TbProfile.Rows.Add(WdsProfile)
                        End If
                    Next
                    ' The profile copies are added after the SaveXML call above, and this handler
                    ' runs once after the loop, only when tbProfile had rows.
                    Call DataGridView1_LostFocus(Nothing, Nothing)
                End If
            End If


            ListView.Sort()
            ListView.SelectedItems.Clear()
            ' Focus and selection are set on lvItem after sorting, so the new copy stays current
            ' wherever the sort placed it.
            lvItem.Focused = True
            lvItem.Selected = True

            SaveOK = True
        Else
            MsgBox(txSelectMacro, MsgBoxStyle.Information, txMacroManager)
        End If
    End Sub


End Class
