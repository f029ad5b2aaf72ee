' Lets the profile designer control work with a running ZWCAD+ document, mainly through the
' late-bound Acad and AcDoc objects that AutoCADini sets and every CAD step here needs first.
' HoleProfile reads a drawing name from a block the user picks and passes it to JumpToDWG. The
' toolbar buttons write a subcategory ID into lblSubCategoryID, and its TextChanged handler
' selects the matching tree node, using the shared m_bln_DrawingFound flag to stop searching.
' Button2 writes the loaded drawing bytes to the temp folder and inserts them at the view centre,
' mirrored and rotated by the check boxes. The function tree swaps child controls into the tab
' pages, and the Auswahl field then routes ClsOptions requests to the bore or slot control.
Imports System.Data.OleDb
Imports System.IO
Imports System.Drawing
Imports System.IO.MemoryStream
Imports System.Drawing.Imaging
Imports System.Drawing.Image
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Has the user pick a block reference and works out which drawing it came from. PR… and
    ''' anonymous *U… blocks are searched for a nested TELVOVAN_DEF block whose PRF attribute names
    ''' the drawing; any other block uses its own name.
    ''' </summary>
    Private Sub HoleProfile()
        Dim ins As ZWCAD.ZcadBlock
        Dim ent As ZWCAD.ZcadBlockReference = Nothing
        Dim references As Object
        Dim Bez1 As String
        Dim Attris As Object
        Dim DwgName As String
        Dim FirstInsertionPnt As Object

        DwgName = ""

        ' AcDoc is assigned inside AutoCADini, so it must run before GetEntity and the Blocks
        ' lookup below.
        AutoCADini()
        basInit.AcadActivate()
        Try
            System.Threading.Thread.Sleep(100)

            ' GetEntity fills ent and FirstInsertionPnt by reference; the prompt text gets a
            ' trailing space before the user's input.
            AcDoc.Utility.GetEntity(ent, FirstInsertionPnt, txSelectBlock & " ")
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            ' If the pick throws before ent is set, the routine returns without a message; if ent
            ' was already set, the message appears and processing goes on with that entity.
            If ent Is Nothing Then Exit Sub
            MsgBox(txNoBlockSelected, vbCritical & vbSystemModal)
        End Try

        ' Any picked entity other than a block reference ends the routine without jumping.
        If Not ent.ObjectName = "AcDbBlockReference" Then
            Exit Sub
        End If
        'Determine DWG Name
        Dim BName As String
        DwgName = ent.Name & ".dwg"
        ' ".dwg" has already been appended, so the string has at least four characters and
        ' Substring(0, 2) cannot go out of range; "PR_12" gives "PR", "*U7" gives "*U".
        BName = DwgName.Substring(0, 2)
        If BName = "PR" Or BName = "*U" Then
            ' Loads the block definition behind the picked reference and walks every entity inside
            ' it.
            ins = AcDoc.Blocks.Item(ent.Name)
            For Each references In ins
                If references.ObjectName = "AcDbBlockReference" Then
                    Dim blk As ZWCAD.ZcadBlockReference
                    blk = references
                    Bez1 = blk.Name.ToUpper
                    ' The name was upper-cased first, so "telvovan_def" matches too, while the tag
                    ' test on PRF below is case-sensitive.
                    If Bez1 = "TELVOVAN_DEF" Or Bez1 = "TELVOVAN_DEF2" Or Bez1 = "TELVOVAN_DEF3" Then
                        If blk.HasAttributes Then
                            Attris = blk.GetAttributes()
                            ' Attris is late-bound, so Length, Tagstring and Textstring are
                            ' resolved at run time.
                            For i As Integer = 0 To Attris.Length - 1
                                If Attris(i).Tagstring = "PRF" Then
                                    ' The last PRF attribute found across all TELVOVAN_DEF blocks
                                    ' wins. If none is found, the block name plus ".dwg" is used.
                                    DwgName = CStr(Attris(i).Textstring) & ".dwg"
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' DwgName is either "<block name>.dwg" or "<last PRF value>.dwg"; a PRF of "AB12" gives
        ' "AB12.dwg".
        JumpToDWG(DwgName)
    End Sub

    ''' <summary>
    ''' Searches depth-first under a_nde_CateNode for the subcategory node, then for its drawing
    ''' node tagged "DWG&lt;id&gt;", selects and highlights it, and sets m_bln_DrawingFound. The
    ''' flag has to be False before the first call, or the search exits straight away.
    ''' </summary>
    Private Sub TreeViewSelect(ByVal a_lng_CategoryIDP As Long, ByVal a_nde_CateNode As TreeNode, ByVal a_lng_SubCategoryID As Long, ByVal a_lng_DrawingID As Long)
        Dim i As Integer
        Dim y As Integer
        For i = 0 To (a_nde_CateNode.Nodes.Count - 1)
            If m_bln_DrawingFound Then
                Exit For
            End If
            'Check if this is the node where the DWG Nodes are in
            If InStr(a_nde_CateNode.Nodes(i).Tag, "DWG") > 0 Then
                Exit For
            End If
            'Search in the child nodes
            If CLng(Mid(a_nde_CateNode.Nodes(i).Tag, InStr(a_nde_CateNode.Nodes(i).Tag, "|") + 1)) = a_lng_SubCategoryID Then
                TreeViewProfile.SelectedNode = a_nde_CateNode.Nodes(i)
                ' Each drawing node checked before the match has its highlight cleared to
                ' Transparent.
                For y = 0 To (a_nde_CateNode.Nodes(i).Nodes.Count - 1)
                    a_nde_CateNode.Nodes(i).Nodes(y).BackColor = Color.Transparent
                    ' Drawing tags are compared as text, e.g. ID 77 must equal "DWG77" exactly.
                    If a_nde_CateNode.Nodes(i).Nodes(y).Tag = "DWG" & a_lng_DrawingID Then
                        TreeViewProfile.SelectedNode = a_nde_CateNode.Nodes(i).Nodes(y)
                        a_nde_CateNode.Nodes(i).Nodes(y).BackColor = Color.LightGray
                        m_bln_DrawingFound = True
                        ' Exit Sub leaves only this level of recursion; callers higher up see the
                        ' flag on their next loop pass and stop.
                        Exit Sub
                    End If
                Next 'For y = 0 To (a_nde_CateNode.Nodes(i).Nodes.Count - 1)
            Else
                ' A subcategory node that doesn't match is searched recursively for deeper
                ' subcategories.
                TreeViewSelect(a_lng_CategoryIDP, a_nde_CateNode.Nodes(i), a_lng_SubCategoryID, a_lng_DrawingID)
            End If
        Next 'For i = 0 To (a_nde_CateNode.Nodes.Count - 1)
    End Sub

    ''' <summary>
    ''' Inserts the drawing behind the selected tree node into model space at the view centre, on
    ''' layer Param1_Param2 when that layer checks out, then starts a move of the new block.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim remarks As String = ""

        SaveSettings()

        ' remarks keeps the first two characters of the subcategory's remarks field; "$2" later
        ' switches the mirroring rules, and values shorter than two characters leave it empty.
        Dim r() As DataRow = m_dts_SubCategory.Tables(0).Select("SubcategoryIDP=" & SubCategoryId)
        If r.Count > 0 Then
            If IsDBNull(r(0).Item("remarks")) = False Then
                Dim myValue As String = r(0).Item("remarks").ToString
                If myValue.Length > 1 Then
                    remarks = Mid(myValue, 1, 2)

                End If
            End If
        End If

        ' Runs only when the selected node is a drawing node, whose tag contains "DWG".
        If TreeViewProfile.SelectedNode IsNot Nothing AndAlso InStr(TreeViewProfile.SelectedNode.Tag, "DWG") > 0 Then
            Dim path As String

            ' read from the dataset
            Dim DDWG As Byte() = m_dts_DrawingListDWGBMP.Tables(1).Rows(0).Item(3)

            ' save to disk
            path = Environ$("TEMP") & "\" & m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("NameOfDrawing")
            Dim writtenFile As IO.FileStream
            writtenFile = New IO.FileStream(path, IO.FileMode.Create, IO.FileAccess.Write)
            ' GetUpperBound(0) + 1 equals the array length, so the whole byte array is written.
            writtenFile.Write(DDWG, 0, DDWG.GetUpperBound(0) + 1)
            writtenFile.Close()

            AutoCADini()
            basInit.AcadActivate()

            ' A Param1 shorter than two characters becomes "AL", giving a layer name such as "AL_"
            ' & Param2.
            If Param1.Length < 2 Then Param1 = "AL"
            'Zeichenebene setzen

            Dim Layername As String
            Layername = Param1 & "_" & Param2
            Dim Layer1 As Boolean = False

            Debug.Print("Cecklayer: " & Now.ToString)

            If CheckLayer(Layername, AcDoc, False) Then Layer1 = True

            Dim Cx, Cy As Double
            Dim AngleR As Double
            ' A scale of -1 mirrors the block on that axis: CheckBox2 mirrors in X, CheckBox3 in
            ' Y, and CheckBox1 turns it 90 degrees.
            Cx = IIf(CheckBox2.Checked, -1.0, 1.0)
            Cy = IIf(CheckBox3.Checked, -1.0, 1.0)
            AngleR = IIf(CheckBox1.Checked, 90.0, 0.0)

            Dim CxT, CyT As Double
            Dim AngleT As Double
            Dim pf As Object


            CxT = Cx
            CyT = Cy
            AngleT = AngleR


            ' VIEWCTR is read in UCS coordinates and converted to world coordinates, which the
            ' insertion point expects.
            pf = AcDoc.GetVariable("VIEWCTR")
            pf = AcDoc.Utility.TranslateCoordinates(pf, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)

            ' For "$2" profiles a negative Y scale is swapped for a same-looking form, because a
            ' 180° turn flips both axes. Scale (1,-1) at 0° becomes (-1,1) at 180°, and (-1,-1) at
            ' 0° becomes (1,1) at 180°; the 90° cases become 270°. Only one branch can fire,
            ' because each sets AngleT to 180 or 270.
            If remarks = "$2" Then
                ' Das ursprüngliche Profil soll so aussehen

                '1.Quadrant
                '2.Quadrant
                '3.Quadrant
                '4.Quadrant

                If Cx = 1 And Cy = -1 And AngleT = 0 Then
                    CxT = -1
                    CyT = 1
                    AngleT = 180
                End If
                If Cx = 1 And Cy = -1 And AngleT = 90 Then
                    CxT = -1
                    CyT = 1
                    AngleT = 270
                End If

                If Cx = -1 And Cy = -1 And AngleT = 0 Then
                    CxT = 1
                    CyT = 1
                    AngleT = 180
                End If
                If Cx = -1 And Cy = -1 And AngleT = 90 Then
                    CxT = 1
                    CyT = 1
                    AngleT = 270
                End If
            Else

            End If


            Dim NewBlockRef As ZWCAD.ZcadBlockReference
            Dim AngleX As Double
            ' InsertBlock takes its rotation in radians; 270 degrees passes about 4.712.
            AngleX = DegToRad(AngleT)

            NewBlockRef = AcDoc.ModelSpace.InsertBlock(pf, Environ("TEMP") & "\" & DwgName, CxT, CyT, 1, AngleX)
            ' The layer is set only when CheckLayer confirms it; otherwise the block stays on the
            ' current layer.
            If CheckLayer(Layername, AcDoc, False) Then NewBlockRef.Layer = Layername
            '--- Der Befehl Update aktualisiert die Blockreferenz und blendet sie im aktiven Blick ein
            NewBlockRef.Update()
            ' The temp file is deleted once the insert has read it into the drawing.
            If File.Exists(path) Then
                File.Delete(path)
            End If
            ' Sends MOVE on the last-created entity, ends selection with the line break, and gives
            ' VIEWCTR as the base point through a LISP getvar expression, so the command then
            ' waits for the user to pick the destination.
            Dim strCmd As String = "_move _l" & vbCrLf & "(getvar " & Chr(34) & "VIEWCTR" & Chr(34) & ")" & vbCr
            AcDoc.SendCommand(strCmd)
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        HoleProfile()
    End Sub

    ''' <summary>
    ''' Turns drawing bytes into a black-converted preview scaled to 240 and stored in
    ''' m_bmp_Preview, and resets the parameter array before fill_parameters(0) fills it.
    ''' </summary>
    Private Sub GetPreview(ByVal Data() As Byte)
        '(Imports System.IO.MemoryStream, System.Drawing and System.Drawing.Image)

        Dim bmpOriginal As Bitmap
        Dim data1() As Byte = Data
        Dim ms As New MemoryStream

        DWGBMP.GetDrawingPreview(Nothing, data1)
        bmpOriginal = CType(DWGBMP.GetPicture, Bitmap)

        bmpOriginal = converttoblack(bmpOriginal)
        bmpOriginal.Save(ms, ImageFormat.Bmp)
        ' The stream is rewound so FromStream reads the bitmap from its first byte.
        ms.Position = 0

        Dim imgOrg As Image = Bitmap.FromStream(ms)
        Dim img As Image = resizeImage(imgOrg, 240)
        ' An upper bound of 22 gives 23 elements, indices 0 through 22.
        m_str_Parameters = New String(0, 22) {}
        'Muster-Parameter eintrag in die komponenete
        fill_parameters(0)
        m_bmp_Preview = Nothing
        m_bmp_Preview = img

    End Sub

    ''' <summary>
    ''' Clears the found flag, then finds the subcategory's parent category among the root nodes and
    ''' hands it to SelectSubCategory.
    ''' </summary>
    Private Sub lblSubCategoryID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSubCategoryID.TextChanged
        m_bln_DrawingFound = False
        If IsNothing(m_dts_SubCategory) = True Then Exit Sub
        If lblSubCategoryID.Text = "" Then Exit Sub
        Dim lng_SubCategoryID As Integer
        ' Convert.ToInt16 throws for non-numeric text or values above 32767.
        lng_SubCategoryID = Convert.ToInt16(lblSubCategoryID.Text)
        Dim dtr_DWGBMPData() As DataRow = m_dts_SubCategory.Tables(0).Select("SubCategoryIDP = " & lng_SubCategoryID)

        If dtr_DWGBMPData.Length > 0 Then
            ' Every root node visited is collapsed; the loop ends once the flag has been set.
            For i As Integer = 0 To TreeViewProfile.Nodes.Count - 1
                TreeViewProfile.Nodes(i).Collapse()
                If m_bln_DrawingFound Then
                    Exit For
                End If
                ' The root tag is compared with the CategoryIDF field of the first matching
                ' subcategory row.
                If TreeViewProfile.Nodes(i).Tag = dtr_DWGBMPData(0)("CategoryIDF") Then
                    SelectSubCategory(CLng(dtr_DWGBMPData(0)("CategoryIDF")), TreeViewProfile.Nodes(i), lng_SubCategoryID)
                End If
            Next
        End If
    End Sub

    Private Sub lblDrawingName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDrawingName.TextChanged
        Try

            ' Any exception from JumpToDWG is caught and dropped, so a bad name leaves the view
            ' unchanged without a message.
            If lblDrawingName.Text = "" Then Exit Sub
            JumpToDWG(lblDrawingName.Text)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' GetObject without a path attaches to a running ZWCAD+ instance and sets the shared Acad and
    ''' AcDoc objects. Failures are shown to the user.
    ''' </summary>
    Private Sub AutoCADini()
        '*************************************************************************************
        'AutoCAD ActiveDom abholen
        '*************************************************************************************

        Try
            Acad = GetObject(, "ZWCAD+.Application")
            AcDoc = Acad.ActiveDocument
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            ' On either failure Acad and AcDoc keep whatever values they held before.
            MsgBox(Err.Description, vbSystemModal)
        Catch ex As Exception
            MsgBox(Err.Description, vbSystemModal)

        End Try
    End Sub


    ''' <summary>
    ''' Each toolbar button writes a fixed subcategory ID into lblSubCategoryID, and its TextChanged
    ''' handler selects that subcategory in the tree.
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

    Private Sub ToolStripButton26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton26.Click
        lblSubCategoryID.Text = "1095"
    End Sub

    Private Sub ToolStripButton27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton27.Click
        lblSubCategoryID.Text = "1115"
    End Sub

    Private Sub ToolStripButton28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton28.Click
        lblSubCategoryID.Text = "1119"
    End Sub

    Private Sub ToolStripButton29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton29.Click
        lblSubCategoryID.Text = "1104"
    End Sub

    Private Sub ToolStripButton30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton30.Click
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

    Private Sub ToolStripButton31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton31.Click
        lblSubCategoryID.Text = "1450"
    End Sub

    Private Sub ToolStripButton32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton32.Click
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

    Private Sub ToolStripButton33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton33.Click
        lblSubCategoryID.Text = "1677"
    End Sub

    Private Sub ToolStripButton34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton34.Click
        lblSubCategoryID.Text = "1671"
    End Sub

    Private Sub ToolStripButton35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton35.Click
        lblSubCategoryID.Text = "1679"
    End Sub

    Private Sub ToolStripButton36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton36.Click
        lblSubCategoryID.Text = "1704"
    End Sub

    Private Sub ToolStripButton37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton37.Click
        lblSubCategoryID.Text = "1675"
    End Sub
    ''' <summary>
    ''' Rebuilds the two tab pages for the chosen function: all pages are removed, TabPage3 and
    ''' TabPage4 are re-added and emptied, and the matching control is docked in. Bore sets Auswahl
    ''' to 0 and Slot to 1; Welding and Thread leave it unchanged, and Thread adds nothing.
    ''' </summary>
    Private Sub TreeViewFunctions_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewFunctions.AfterSelect
        Dim ctl As Control
        Dim Userc As UserControl

        ' Pages and controls are removed from the last index down, so removing one doesn't shift
        ' the indices still to be visited.
        For n As Integer = TabControl1.TabPages.Count - 1 To 0 Step -1
            TabControl1.TabPages.Remove(TabControl1.TabPages.Item(n))
        Next n
        TabControl1.TabPages.Add(TabPage3)
        TabControl1.TabPages.Add(TabPage4)
        For a As Integer = TabPage3.Controls.Count - 1 To 0 Step -1
            ctl = TabPage3.Controls.Item(a)
            TabPage3.Controls.Remove(ctl)
        Next

        For a As Integer = TabPage4.Controls.Count - 1 To 0 Step -1
            ctl = TabPage4.Controls.Item(a)
            TabPage4.Controls.Remove(ctl)
        Next


        ' The node's Tag is compared with these strings; any other tag leaves both pages empty.
        Select Case TreeViewFunctions.SelectedNode.Tag
            Case "Welding"
                Userc = ClsFuncW
                Userc.Dock = DockStyle.Fill
                TabPage3.Controls.Add(Userc)
                ClsFuncW.Start()
            Case "Bore"
                Userc = ClsFunc
                Userc.Dock = DockStyle.Fill
                TabPage3.Controls.Add(Userc)
                ClsFunc.Start()
                Auswahl = 0

                ClsOptions.Dock = DockStyle.Fill
                TabPage4.Controls.Add(ClsOptions)

            Case "Slot"
                Userc = ClsFuncS
                Userc.Dock = DockStyle.Fill
                TabPage3.Controls.Add(Userc)
                ClsFuncS.Start()
                Auswahl = 1

                ClsOptions.Dock = DockStyle.Fill
                TabPage4.Controls.Add(ClsOptions)
            Case "Thread"

        End Select

    End Sub

    ''' <summary>
    ''' Preview bitmaps raised by both the bore and the slot control are shown through ShowPreview.
    ''' </summary>
    Private Sub ReplaceBmp(ByVal PreBmp As System.Drawing.Bitmap) Handles ClsFunc.LoadBmp, ClsFuncS.LoadBmp
        ShowPreview(PreBmp)
    End Sub

    ''' <summary>
    ''' ClsOptions asks for a block, and Auswahl decides which function control creates it; any
    ''' value other than 0 or 1 does nothing.
    ''' </summary>
    Private Sub ClsOptions_GetBlock() Handles ClsOptions.GetBlock
        If Auswahl = 0 Then
            ClsFunc.CreateBlock()
        ElseIf Auswahl = 1 Then
            ClsFuncS.CreateBlock()
        End If
    End Sub


    ''' <summary>
    ''' Block names reported by the bore control go to ClsOptions.Execute; the slot control's
    ''' handler below does the same.
    ''' </summary>
    Private Sub ClsFunc_SendBlockname(ByVal Blkname As String) Handles ClsFunc.SendBlockname
        ClsOptions.Execute(Blkname)
    End Sub

    Private Sub ClsFuncs_SendBlockname(ByVal Blkname As String) Handles ClsFuncS.SendBlockname
        ClsOptions.Execute(Blkname)
    End Sub


    ''' <summary>
    ''' Reads the attributes through the control chosen by Auswahl, the same routing as for
    ''' GetBlock.
    ''' </summary>
    Private Sub ClsOptions_GetAttri(ByVal bodim As String) Handles ClsOptions.GetAttri
        If Auswahl = 0 Then
            ClsFunc.GetAttrifromBlock(bodim)
        ElseIf Auswahl = 1 Then
            ClsFuncS.GetAttrifromBlock(bodim)

        End If
    End Sub
End Class
