' Lets the user pick a profile block in the running CAD drawing and jump to the matching drawing
' in the profile TreeView. It also inserts the selected catalogue drawing into model space at the
' view centre, applying mirror and rotation from the check boxes. The toolbar buttons write fixed
' subcategory IDs into lblSubCategoryID, and its TextChanged handler collapses the tree and hands
' the search to SelectSubCategory; TreeViewSelect is the recursive search that highlights a
' drawing node. The module fields Acad and AcDoc are filled by AutoCADini, which must run before
' any drawing access. The function tree hosts the bore, slot or welding control in TabPage3, and
' Auswahl routes ClsOptions events to the bore or slot control.
Option Explicit On
Imports GcadVbaLib
Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Bore function control: TreeViewFunctions_AfterSelect hosts it in TabPage3 when the "Bore"
    ''' node is chosen, and ClsOptions requests reach it while Auswahl is 0.
    ''' </summary>
    Private WithEvents ClsFunc As clsBore

    ''' <summary>
    ''' Turns a picked block reference into a drawing file name and passes it to JumpToDWG. The name
    ''' is the block name plus ".dwg", or the effective name for dynamic blocks. Names starting "PR"
    ''' or "*U" are overridden by the PRF attribute of a nested TELVOVAN_DEF block. For example, a
    ''' reference "PR_A" whose definition holds TELVOVAN_DEF with PRF = "X" yields "X.dwg".
    ''' </summary>
    Private Sub HoleProfile()
        Dim Blockname As String
        Dim Blockname1 As String
        Dim kkk As Object
        Dim objBlkRef As GcadBlockReference
        Dim PickedObject As Object
        Dim BlockNamePr As String
        Dim attList As Object    ' GcadAttributeReference
        Dim objBlk As GcadBlock
        ' Acad and AcDoc must be set before GetEntity below, so the connection and activation come
        ' first.
        AutoCADini()
        AcadActivate()

        ' Cleared so that, after a failed pick, the Nothing test in the Catch block can tell
        ' whether any entity was returned.
        objBlkRef = Nothing
        PickedObject = Nothing
        BlockNamePr = ""
        ' Selektieren des Profil Designs in AutoCAD
        Try
            System.Threading.Thread.Sleep(100)
            ' GetEntity fills the block reference and pick point by reference; cancelling or
            ' missing raises the exception caught below.
            AcDoc.Utility.GetEntity(objBlkRef, PickedObject, txSelectBlock & " ")
        Catch ex As GrxCAD.Runtime.Exception
            ' Nothing returned means the user aborted the pick, so the routine ends without a
            ' message.
            If objBlkRef Is Nothing Then
                Exit Sub
            Else
                'Kein Objekt selektiert
                MsgBox(txNoBlockSelected, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)
            End If
        End Try
        ' Any picked entity that is not a block reference ends the routine silently.
        If objBlkRef.ObjectName <> "AcDbBlockReference" Then Exit Sub

        ' Name des selektierten Profils
        BlockNamePr = objBlkRef.Name & ".dwg"
        ' A dynamic block reference carries an anonymous block name, so its EffectiveName is used
        ' to get the definition's real name.
        If objBlkRef.IsDynamicBlock Then BlockNamePr = objBlkRef.EffectiveName & ".dwg"      '<-- None standard BlockName

        ' Wenn Profildesign einfach
        Dim strFirstTwoChars As String = BlockNamePr.Substring(0, 2)
        ' Only "PR…" and "*U…" names trigger the scan of the definition; any other name goes
        ' straight to JumpToDWG.
        If strFirstTwoChars = "PR" Or strFirstTwoChars = "*U" Then

            ' Looks up the definition by the reference's own Name (not EffectiveName), i.e. the
            ' definition the reference actually points to.
            objBlk = AcDoc.Blocks.Item(objBlkRef.Name)
            ' Late-bound walk over every entity in the block definition; only nested block
            ' references are examined.
            For Each kkk In objBlk
                If kkk.ObjectName = "AcDbBlockReference" Then
                    With CType(kkk, GcadBlockReference)
                        ' Name des BlockREF
                        Blockname = .Name.ToUpper
                        ' hier überprüfen, ob es sich um die gewünschten Defpunkte handelt
                        Select Case Blockname
                            ' The three definition-block names are treated alike; names are
                            ' upper-cased above, so the match ignores case.
                            Case Is = "TELVOVAN_DEF", "TELVOVAN_DEF2", "TELVOVAN_DEF3" ' Parameter Block Reference
                                ' hat der Parameter-Defblock Attribute?
                                If .HasAttributes Then
                                    ' Alle Attribute des Defblocks
                                    attList = .GetAttributes()
                                    ' Every PRF tag found overwrites BlockNamePr, so with several
                                    ' definition blocks the last PRF encountered wins.
                                    For iAtt As Integer = 0 To attList.Length - 1
                                        ' Wenn das Attribut "PRF" existiert, speichere seine Inhalte (Profil dwg)
                                        If attList(iAtt).Tagstring = "PRF" Then
                                            ' The attribute holds the profile drawing name without
                                            ' extension, hence ".dwg" is appended.
                                            Blockname1 = attList(iAtt).Textstring
                                            BlockNamePr = Blockname1 & ".dwg"
                                        End If
                                    Next
                                End If
                        End Select
                    End With
                End If
            Next

        End If
        ' Jump to DWG in Treeview
        JumpToDWG(BlockNamePr)
    End Sub

    ''' <summary>
    ''' Recursive search under a category node. A subcategory node's tag holds text with the ID
    ''' after "|"; a drawing node's tag is "DWG" plus the drawing ID. Example: tag "12|1090" gives
    ''' Mid after "|" = "1090", so it matches subcategory 1090. A match selects that node, then
    ''' scans its children for "DWG" &amp; a_lng_DrawingID. Non-matching, non-drawing nodes are
    ''' searched one level deeper. a_lng_CategoryIDP is only passed through.
    ''' </summary>
    Private Sub TreeViewSelect(ByVal a_lng_CategoryIDP As Long, ByVal a_nde_CateNode As TreeNode, ByVal a_lng_SubCategoryID As Long, ByVal a_lng_DrawingID As Long)
        Dim int_MainCount As Integer
        Dim int_SubCount As Integer
        For int_MainCount = 0 To a_nde_CateNode.Nodes.Count - 1
            ' m_bln_DrawingFound is shared across all recursion levels, so once a deeper call
            ' finds the drawing every outer loop stops here.
            If m_bln_DrawingFound Then Exit Sub
            'Have we found the right node?
            If InStr(CStr(a_nde_CateNode.Nodes.Item(int_MainCount).Tag), "DWG") > 0 Then
                ' A drawing node at this level means no further subcategories follow, so the scan
                ' of this level ends.
                Exit Sub
            ElseIf CLng(Mid(CStr(a_nde_CateNode.Nodes.Item(int_MainCount).Tag), InStr(CStr(a_nde_CateNode.Nodes.Item(int_MainCount).Tag), "|") + 1)) = a_lng_SubCategoryID Then
                'Assign newly found node to treeview
                TreeViewProfile.SelectedNode = a_nde_CateNode.Nodes(int_MainCount)
                'Loop thru subcategories
                For int_SubCount = 0 To a_nde_CateNode.Nodes(int_MainCount).Nodes.Count - 1
                    'check for right drawing (get rid of color)
                    a_nde_CateNode.Nodes(int_MainCount).Nodes.Item(int_SubCount).BackColor = Color.Transparent
                    'Did we find the right node?
                    If a_nde_CateNode.Nodes(int_MainCount).Nodes.Item(int_SubCount).Tag = "DWG" & CStr(a_lng_DrawingID) Then
                        'Assign newly found node to treeview
                        TreeViewProfile.SelectedNode = a_nde_CateNode.Nodes(int_MainCount).Nodes.Item(int_SubCount)
                        ' Sibling nodes visited before the match had their highlight cleared by
                        ' the loop, so the found node is the grey one.
                        a_nde_CateNode.Nodes(int_MainCount).Nodes.Item(int_SubCount).BackColor = Color.LightGray
                        ' Set only here; lblSubCategoryID_TextChanged resets it before each new
                        ' search.
                        m_bln_DrawingFound = True
                        Exit Sub
                    End If
                Next int_SubCount
            Else
                'Look thru the subsubcategories
                TreeViewSelect(a_lng_CategoryIDP, a_nde_CateNode.Nodes(int_MainCount), a_lng_SubCategoryID, a_lng_DrawingID)
            End If
        Next int_MainCount
    End Sub


    ''' <summary>
    ''' Writes the selected drawing's bytes to the TEMP folder, inserts them at the view centre on
    ''' layer Param1_Param2 when that layer exists, deletes the temp file, and starts a MOVE so the
    ''' user can place the block. The first two characters of the subcategory remarks decide whether
    ''' mirroring is remapped.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim strRemarks As String = ""
        ' temporäre Datei in den Windows TEMP Ordner schreiben
        SaveSettings()
        ' SubCategoryId must name a row in the subcategory table; otherwise strRemarks stays empty
        ' and no remapping happens.
        Dim row() As System.Data.DataRow = m_dts_SubCategory.Tables(0).Select("SubcategoryIDP=" & SubCategoryId)
        If row.Count > 0 Then
            If Not IsDBNull(row(0)("remarks")) Then
                Dim s As String = CStr(row(0)("remarks").ToString)
                ' Remarks shorter than two characters leave strRemarks empty, so the "$2" branch
                ' below is skipped.
                If s.Length > 1 Then
                    strRemarks = Mid(s, 1, 2)
                End If
            End If
        End If

        ' Only drawing nodes (tag contains "DWG") trigger an insert; a category or subcategory
        ' selection does nothing.
        If InStr(CStr(TreeViewProfile.SelectedNode.Tag), "DWG") > 0 Then
            ' Takes column 3 of the first row of table 1, so the drawing dataset must already be
            ' loaded for the selected drawing.
            Dim bytFiles() As Byte = CType(m_dts_DrawingListDWGBMP.Tables(1).Rows(0).Item(3), Byte())

            Dim objWriter As System.IO.FileStream
            Dim TEMPFile As String = Environ("TEMP") & "\" & m_dts_DrawingListDWGBMP.Tables(0).Rows(0)("NameOfDrawing")
            objWriter = New System.IO.FileStream(TEMPFile, IO.FileMode.Create, IO.FileAccess.Write)
            ' GetUpperBound(0) + 1 is the array length, so the whole byte array is written.
            objWriter.Write(bytFiles, 0, bytFiles.GetUpperBound(0) + 1)
            objWriter.Close()
            AutoCADini()
            AcadActivate()
            ' A Param1 shorter than two characters falls back to "AL", giving a layer name such as
            ' "AL_" & Param2.
            If Param1.Length < 2 Then Param1 = "AL"
            Dim s_SelLayer As String = Param1 & "_" & Param2
            Dim layerexists As Boolean = False
            Debug.Print("Cecklayer: " & DateAndTime.Now.ToString)
            If CheckLayer(s_SelLayer, AcDoc, False) Then layerexists = True
            ' Insert DWG rotated at the center of the screen
            Dim Ang As Double
            Dim Y, X As Double, viewCtr As Object, Y1, X1, Ang1 As Double
            ' find the center of the drawing

            ' Gegenteilige Spiegelung nutzen
            ' durch Spiegelung von Y dreht sich ein DWG Spiegelverkehrt (wie beim spiegeln)
            ' Begründung: Bei bloßem Box rechtsklick im DWG Editor verursacht gegenteiliges Spiegelverhalten
            ' um diesen Fehler zu vermeiden, muss der Befehl mit Rechtsklick ausgeführt werden.

            X = IIf(CheckBox2.Checked, -1, 1)
            ' CheckBox2 mirrors in X, CheckBox3 mirrors in Y (scale -1) and CheckBox1 rotates by
            ' 90 degrees; unchecked boxes give scale 1 and angle 0.
            Y = IIf(CheckBox3.Checked, -1, 1)
            Ang = IIf(CheckBox1.Checked, 90, 0)
            X1 = X
            Y1 = Y
            Ang1 = Ang
            ' VIEWCTR is reported in UCS, while InsertBlock expects a world point, hence the
            ' translation on the next line.
            viewCtr = AcDoc.GetVariable("VIEWCTR")
            'wenn Speigelkonstellationen vorliegen oder nicht
            viewCtr = AcDoc.Utility.TranslateCoordinates(viewCtr, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
            ' For "$2" profiles a Y mirror is replaced by an X mirror plus 180 degrees, which is
            ' geometrically equal because scale(1,-1) = rotate180 × scale(-1,1). Example: X=1,
            ' Y=-1, Ang=90 gives X1=-1, Y1=1, Ang1=270; X=-1, Y=-1 becomes an unmirrored 180
            ' degree turn. Cases with Y=1 stay unchanged.
            If strRemarks = "$2" Then
                If X = 1 And Y = -1 And Ang = 0 Then
                    X1 = -1 : Y1 = 1 : Ang1 = 180
                ElseIf X = 1 And Y = -1 And Ang = 90 Then
                    X1 = -1 : Y1 = 1 : Ang1 = 270
                ElseIf X = -1 And Y = -1 And Ang = 0 Then
                    X1 = 1 : Y1 = 1 : Ang1 = 180
                ElseIf X = -1 And Y = -1 And Ang = 90 Then
                    X1 = 1 : Y1 = 1 : Ang1 = 270
                End If
            End If
            ' InsertBlock takes its rotation in radians, so the degree angle is converted first.
            Dim Alpha As Double = CDbl(Trigo.DegToRad(Ang1))
            Dim blockRef = AcDoc.ModelSpace.InsertBlock(viewCtr, Environ("Temp") & "\" & DwgName, X1, Y1, 1, Alpha)
            ' The layer is only assigned when CheckLayer reports it exists; otherwise the block
            ' stays on whatever layer it was inserted on.
            If CheckLayer(s_SelLayer, AcDoc, False) Then blockRef.Layer = s_SelLayer

            blockRef.Update()
            ' InsertBlock has already read the file, so the temporary copy can be removed.
            If System.IO.File.Exists(TEMPFile) = True Then
                System.IO.File.Delete(TEMPFile)
            End If
            Dim s As String
            ' "_l" selects the last created entity (the inserted block), the line break ends
            ' selection, and the LISP expression supplies the view centre as base point. MOVE then
            ' waits for the user to pick the destination.
            s = "_move _l" & vbCrLf & "(getvar ""VIEWCTR"")" & vbCr
            AcDoc.SendCommand(s)
        End If
    End Sub

    ''' <summary>
    ''' Starts the pick-and-jump sequence of HoleProfile.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        HoleProfile()
    End Sub

    ''' <summary>
    ''' Extracts the embedded preview with DWGBMP and converts it to black. It round-trips the image
    ''' through a BMP memory stream and scales it to 240 with resizeImage before storing it in
    ''' m_bmp_Preview. It also resets the parameter table to one row of 23 columns (0 to 22) and
    ''' fills row 0.
    ''' </summary>
    Private Sub GetPreview(ByVal Data() As Byte)
        Dim bmpImage As Bitmap
        ' Preview Drawing
        Dim PrevData() As Byte = Data
        Dim ms As New System.IO.MemoryStream()
        DWGBMP.GetDrawingPreview(Nothing, PrevData)
        bmpImage = CType(DWGBMP.GetPicture, Bitmap)
        bmpImage = converttoblack(bmpImage)
        bmpImage.Save(ms, Imaging.ImageFormat.Bmp)
        Dim img As Drawing.Image = Drawing.Image.FromStream(ms)
        Dim paramimg As Image = resizeImage(img, 240)
        ' ReDim without Preserve discards all earlier parameter values before fill_parameters
        ' rebuilds row 0.
        ReDim m_str_Parameters(0, 22)
        fill_parameters(0)
        m_bmp_Preview = Nothing
        m_bmp_Preview = CType(paramimg, Bitmap)
    End Sub

    ''' <summary>
    ''' Navigates the profile tree for the subcategory ID in the label, using the category found in
    ''' the subcategory table. The found flag is cleared first so TreeViewSelect and
    ''' SelectSubCategory can search again.
    ''' </summary>
    Private Sub lblSubCategoryID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSubCategoryID.TextChanged
        Dim bas_int_Count As Integer
        Dim int_SubCategoryID As Integer
        Dim arr_row() As System.Data.DataRow


        m_bln_DrawingFound = False
        If IsNothing(m_dts_SubCategory) Then Exit Sub
        'Check for valid value
        If lblSubCategoryID.Text = "" Then Exit Sub

        ' Convert.ToInt16 throws for non-numeric text or IDs outside the Int16 range.
        int_SubCategoryID = Convert.ToInt16(lblSubCategoryID.Text)
        'First find right category
        arr_row = m_dts_SubCategory.Tables(0).Select("SubCategoryIDP = " & int_SubCategoryID)
        ' An ID with no subcategory row leaves the tree as it is.
        If arr_row.Length <= 0 Then Exit Sub
        'Find Right Category
        For bas_int_Count = 0 To TreeViewProfile.Nodes.Count - 1
            ' Each top-level node visited before the drawing is found is collapsed, including the
            ' one about to be searched.
            TreeViewProfile.Nodes(bas_int_Count).Collapse()
            'Have we found the right node??
            If m_bln_DrawingFound Then Exit For
            ' Tag and CategoryIDF are compared late-bound, so a numeric tag and a numeric column
            ' value compare by value.
            If TreeViewProfile.Nodes(bas_int_Count).Tag = arr_row(0)("CategoryIDF") Then
                'Categoryfound
                'Now find the right Subcategory
                SelectSubCategory(CLng(arr_row(0)("CategoryIDF")), TreeViewProfile.Nodes(bas_int_Count), int_SubCategoryID)
            End If
        Next bas_int_Count

    End Sub
    ''' <summary>
    ''' Any exception from JumpToDWG is swallowed, so a name with no matching node leaves the tree
    ''' unchanged without a message.
    ''' </summary>
    Private Sub lblDrawingName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDrawingName.TextChanged
        Dim strDrawingName As String

        Try
            If lblDrawingName.Text = "" Then Exit Sub
            strDrawingName = lblDrawingName.Text
            JumpToDWG(strDrawingName)
        Catch excError As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Attaches to the running CAD instance with GetObject and no path, and stores the application
    ''' and active document in the shared fields. Only GrxCAD.Runtime.Exception is caught; on that
    ''' path a message appears and Acad and AcDoc keep their previous values.
    ''' </summary>
    Private Sub AutoCADini()
        Try
            Acad = CType(GetObject(, "GCAD.Application"), GcadApplication)
            AcDoc = Acad.ActiveDocument

        Catch excError As GrxCAD.Runtime.Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            Exit Sub
        End Try
    End Sub
#Region "Subcategory IDs"
    ''' <summary>
    ''' Each toolbar button only writes a fixed subcategory ID; lblSubCategoryID_TextChanged does
    ''' the navigation. Writing the same text again raises no TextChanged, so the tree is not
    ''' searched again.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        lblSubCategoryID.Text = "1090"
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        lblSubCategoryID.Text = "1091"
    End Sub
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        lblSubCategoryID.Text = "1092"
    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        lblSubCategoryID.Text = "1084"
    End Sub
    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        lblSubCategoryID.Text = "1204"
    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        lblSubCategoryID.Text = "1089"
    End Sub
    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        lblSubCategoryID.Text = "1088"
    End Sub

    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        lblSubCategoryID.Text = "1110"
    End Sub
    Private Sub ToolStripButton9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click
        lblSubCategoryID.Text = "1107"
    End Sub

    Private Sub ToolStripButton10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton10.Click
        lblSubCategoryID.Text = "1127"
    End Sub
    Private Sub ToolStripButton25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton25.Click
        lblSubCategoryID.Text = "1101"
    End Sub

    ''' <summary>
    ''' Handlers from here without a Handles clause run only if they are attached to a button
    ''' elsewhere.
    ''' </summary>
    Private Sub ToolStripButton26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lblSubCategoryID.Text = "1095"
    End Sub
    Private Sub ToolStripButton27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lblSubCategoryID.Text = "1115"
    End Sub

    Private Sub ToolStripButton28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lblSubCategoryID.Text = "1119"
    End Sub
    Private Sub ToolStripButton29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lblSubCategoryID.Text = "1104"
    End Sub

    Private Sub ToolStripButton30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lblSubCategoryID.Text = "1103"
    End Sub
    Private Sub ToolStripButton11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton11.Click
        lblSubCategoryID.Text = "1154"
    End Sub

    Private Sub ToolStripButton12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton12.Click
        lblSubCategoryID.Text = "1152"
    End Sub
    Private Sub ToolStripButton13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton13.Click
        lblSubCategoryID.Text = "1188"
    End Sub

    Private Sub ToolStripButton14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton14.Click
        lblSubCategoryID.Text = "1145"
    End Sub
    Private Sub ToolStripButton15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton15.Click
        lblSubCategoryID.Text = "1167"
    End Sub

    Private Sub ToolStripButton16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton16.Click
        lblSubCategoryID.Text = "1165"
    End Sub
    Private Sub ToolStripButton17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton17.Click
        lblSubCategoryID.Text = "1151"
    End Sub

    Private Sub ToolStripButton18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton18.Click
        lblSubCategoryID.Text = "1150"
    End Sub
    Private Sub ToolStripButton19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton19.Click
        lblSubCategoryID.Text = "1161"
    End Sub

    Private Sub ToolStripButton20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton20.Click
        lblSubCategoryID.Text = "1155"
    End Sub

    Private Sub ToolStripButton31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lblSubCategoryID.Text = "1450"
    End Sub

    Private Sub ToolStripButton32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lblSubCategoryID.Text = "1146"
    End Sub

    Private Sub ToolStripButton21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton21.Click
        lblSubCategoryID.Text = "1678"
    End Sub

    Private Sub ToolStripButton22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton22.Click
        lblSubCategoryID.Text = "1674"
    End Sub

    Private Sub ToolStripButton23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton23.Click
        lblSubCategoryID.Text = "1676"
    End Sub

    Private Sub ToolStripButton24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton24.Click
        lblSubCategoryID.Text = "1672"
    End Sub

    Private Sub ToolStripButton33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lblSubCategoryID.Text = "1677"
    End Sub

    Private Sub ToolStripButton34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lblSubCategoryID.Text = "1671"
    End Sub
    Private Sub ToolStripButton35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lblSubCategoryID.Text = "1679"
    End Sub
    Private Sub ToolStripButton36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lblSubCategoryID.Text = "1704"
    End Sub
    Private Sub ToolStripButton37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lblSubCategoryID.Text = "1675"
    End Sub

#End Region
    ''' <summary>
    ''' Rebuilds the function tabs for the chosen function node: it empties the tab control, re-adds
    ''' TabPage3 and TabPage4, and hosts the matching control in TabPage3. Bore and slot also place
    ''' ClsOptions in TabPage4 and set Auswahl. "Welding" leaves Auswahl unchanged, and "Thread"
    ''' only clears the tabs.
    ''' </summary>
    Private Sub TreeViewFunctions_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        ' Tabpage 1 and 2 ausblenden
        For i As Integer = TabControl1.TabPages.Count - 1 To 0 Step -1

            TabControl1.TabPages.Remove(TabControl1.TabPages(i))

        Next i

        ' alle controls löschen
        TabControl1.TabPages.Add(TabPage3)

        TabControl1.TabPages.Add(TabPage4)

        For i As Integer = 0 To TabPage3.Controls.Count - 1

            Dim tb As System.Windows.Forms.Control = TabPage3.Controls(i)

            TabPage3.Controls.Remove(tb)

        Next i

        For i As Integer = 0 To TabPage4.Controls.Count - 1

            Dim tb As System.Windows.Forms.Control = TabPage4.Controls(i)

            TabPage4.Controls.Remove(tb)

        Next i

        ' Clsfunktion aufrufen
        Dim pr As Object
        ' The node tag is compared as a string under late binding; a tree selection is expected to
        ' exist here.
        pr = TreeViewFunctions.SelectedNode.Tag

        If pr = "Welding" Then

            Dim uc As UserControl
            uc = ClsFuncW
            ' Werte von der Clsfunktion übertragene
            uc.Dock = DockStyle.Fill
            TabPage3.Controls.Add(uc)
            ClsFuncW.Start()

        ElseIf pr = "Bore" Then

            Dim uc As UserControl
            uc = ClsFunc
            ' Werte von der Clsfunktion übertragene
            uc.Dock = DockStyle.Fill
            TabPage3.Controls.Add(uc)
            ClsFunc.Start()
            ' Auswahl 0 sends ClsOptions' GetBlock and GetAttri requests to the bore control.
            Auswahl = 0
            ' The same ClsOptions instance is reused, moving into TabPage4 each time bore or slot
            ' is chosen.
            ClsOptions.Dock = DockStyle.Fill
            TabPage4.Controls.Add(ClsOptions)

        ElseIf pr = "Slot" Then

            Dim uc As UserControl
            uc = ClsFuncS
            ' Werte von der Clsfunktion übertragene
            uc.Dock = DockStyle.Fill
            TabPage3.Controls.Add(uc)
            ClsFuncS.Start()
            ' Auswahl 1 sends ClsOptions' requests to the slot control instead.
            Auswahl = 1
            ClsOptions.Dock = DockStyle.Fill
            TabPage4.Controls.Add(ClsOptions)


        ElseIf pr = "Thread" Then

        End If


    End Sub
    ' Clsfunkt
    Private Sub ReplaceBmp(ByVal PreBmp As Bitmap) Handles ClsFuncS.LoadBmp
        ' The slot control's preview bitmap is passed on to the designer's preview display.
        ShowPreview(PreBmp)
    End Sub
    ''' <summary>
    ''' Routes the options panel's block request to the active function control; an Auswahl other
    ''' than 0 or 1 does nothing.
    ''' </summary>
    Private Sub ClsOptions_GetBlock() Handles ClsOptions.GetBlock
        If Auswahl = 0 Then
            ClsFunc.CreateBlock()
        ElseIf Auswahl = 1 Then
            ClsFuncS.CreateBlock()
        End If


    End Sub
    ''' <summary>
    ''' Hands the block name produced by a function control back to ClsOptions.Execute.
    ''' </summary>
    Private Sub ClsFunc_SendBlockname(ByVal Blkname As String)
        ClsOptions.Execute(Blkname)
    End Sub
    Private Sub ClsFuncs_SendBlockname(ByVal Blkname As String) Handles ClsFuncS.SendBlockname
        ClsOptions.Execute(Blkname)
    End Sub
    ''' <summary>
    ''' Passes bodim unchanged to whichever function control Auswahl selects.
    ''' </summary>
    Private Sub ClsOptions_GetAttri(ByVal bodim As String) Handles ClsOptions.GetAttri
        If Auswahl = 0 Then
            ClsFunc.GetAttrifromBlock(bodim)
        ElseIf Auswahl = 1 Then
            ClsFuncS.GetAttrifromBlock(bodim)
        End If


    End Sub
End Class
