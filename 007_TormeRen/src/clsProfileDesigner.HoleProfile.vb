' Connects this profile control to a running Bricscad instance and to the drawing tree. It picks a
' block in the drawing and finds its source drawing name, inserts stored drawing data as a
' mirrored or rotated block at the view centre, keeps the tree selection in step with the
' subcategory ID, and swaps function controls into the tab pages. AutoCADini must run before any
' Bricscad call because it fills the shared Acad and AcDoc. m_bln_DrawingFound is reset by
' lblSubCategoryID_TextChanged and set by TreeViewSelect to stop the search. Auswahl, set on tree
' selection, decides whether the bore or the slot control answers ClsOptions events.
Imports System.IO
Imports BricscadApp
Imports BricscadDb

Partial Public Class clsProfileDesigner
   Inherits System.Windows.Forms.UserControl

   ''' <summary>
   ''' Lets the user pick a block in the active drawing, works out the drawing file name it came
   ''' from, and passes that name to JumpToDWG. If the picked object is not a block reference,
   ''' nothing further happens.
   ''' </summary>
   Private Sub HoleProfile()
      Dim PrevObjID As AcadBlockReference = Nothing
      Dim selobj As Object = Nothing
      Dim Dwgnam As String = ""

      Call AutoCADini()
      If AcDoc Is Nothing Then Exit Sub
      Call AcadActivate()

      Try
         ' Short pause after activating the Bricscad window, before the pick prompt is sent.
         Call Threading.Thread.Sleep(100)
         AcDoc.Utility.GetEntity(PrevObjID, selobj, txSelectBlock & " ")
      Catch ex As Exception
         If PrevObjID Is Nothing Then Exit Sub
         MsgBox(txNoBlockSelected, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)
      End Try


      ' Only a block reference goes on; any other picked entity falls through with no action.
      If PrevObjID.ObjectName <> "AcDbBlockReference" Then
      Else
         Dwgnam = PrevObjID.Name & ".dwg"
         If PrevObjID.IsDynamicBlock = True Then Dwgnam = PrevObjID.EffectiveName & ".dwg"
         ' Dwgnam always ends in ".dwg", so it has at least four characters and taking the first
         ' two cannot run past its end.
         Dim lsFirstLetters As String = Dwgnam.Substring(0, 2)
         Dim my_Att As Object
         Dim my_val As String

         If lsFirstLetters = "PR" Or lsFirstLetters = "*U" Then

            ' Looks up the definition by the reference's own Name, which may be anonymous, not by
            ' EffectiveName. A nested TELVOVAN_DEF block whose PRF attribute is set overrides the
            ' drawing name. If several match, the last one wins.
            Dim Blkref As AcadBlock = AcDoc.Blocks.Item(PrevObjID.Name)
            ' Late-bound loop variable; each entity in the definition is tested by its ObjectName
            ' before being cast.
            Dim objInBlk As Object

            For Each objInBlk In Blkref
               If (objInBlk.ObjectName = "AcDbBlockReference") Then
                  Dim e As AcadBlockReference = objInBlk
                  Select Case e.Name.ToUpper
                     Case "TELVOVAN_DEF", "TELVOVAN_DEF2", "TELVOVAN_DEF3"
                        If e.HasAttributes = True Then
                           my_Att = e.GetAttributes
                           ' Walks every attribute; each PRF tag found replaces Dwgnam, so with
                           ' several PRF tags the last one is used.
                           For intAttr As Integer = 0 To my_Att.Length - 1
                              If my_Att(intAttr).Tagstring = "PRF" Then
                                 my_val = my_Att(intAttr).Textstring
                                 Dwgnam = my_val & ".dwg"
                              End If
                           Next
                        End If
                  End Select
               End If
            Next
         End If

         ' Receives the drawing name, or the PRF override when one was found.
         Call JumpToDWG(Dwgnam)

      End If

   End Sub

   'Jump to selected Subcategory-Bitmap
   Private Sub TreeViewSelect(ByVal a_lng_CategoryIDP As Long, _
                              ByVal a_nde_CateNode As TreeNode, _
                              ByVal a_lng_SubCategoryID As Long, _
                              ByVal a_lng_DrawingID As Long)
      ' Depth-first search below a_nde_CateNode. Category node tags hold the subcategory ID after
      ' a "|" and drawing node tags are "DWG" plus the drawing ID. The search ends at the first
      ' matching drawing and sets m_bln_DrawingFound, so every recursion level stops.
      ' a_lng_CategoryIDP is only passed down.
      Dim cat, subcat As Integer
      For cat = 0 To a_nde_CateNode.Nodes.Count - 1
         If m_bln_DrawingFound = True Then Exit Sub
         ' Reaching a drawing node ends the scan of this level, including any siblings after it.
         If InStr(a_nde_CateNode.Nodes(cat).Tag, "DWG") > 0 Then Exit Sub ' its a drawing
         ' Takes the text after the first "|": tag "12|1090" gives InStr 3, Mid from 4 gives
         ' "1090", so 1090 is compared. A tag without "|" gives InStr 0, and the whole tag is
         ' converted.
         If CLng(Mid(a_nde_CateNode.Nodes(cat).Tag, (InStr(a_nde_CateNode.Nodes(cat).Tag, "|") + 1))) = a_lng_SubCategoryID Then
            TreeViewProfile.SelectedNode = a_nde_CateNode.Nodes(cat)
            'now check related Drawings
            For subcat = 0 To a_nde_CateNode.Nodes(cat).Nodes.Count - 1
               ' Clears the highlight of each drawing node passed before the match, so that only
               ' the found drawing stays grey.
               a_nde_CateNode.Nodes(cat).Nodes(subcat).BackColor = Color.Transparent
               If a_nde_CateNode.Nodes(cat).Nodes(subcat).Tag = "DWG" & a_lng_DrawingID Then
                  TreeViewProfile.SelectedNode = a_nde_CateNode.Nodes(cat).Nodes(subcat)
                  a_nde_CateNode.Nodes(cat).Nodes(subcat).BackColor = Color.LightGray
                  m_bln_DrawingFound = True
                  Exit Sub
               End If
            Next
         Else
            ' Not the wanted subcategory: search its children with the same arguments.
            Call TreeViewSelect(a_lng_CategoryIDP, _
                                a_nde_CateNode.Nodes(cat), _
                                a_lng_SubCategoryID, _
                                a_lng_DrawingID)
         End If
      Next
   End Sub

   ''' <summary>
   ''' Inserts the drawing chosen in the tree as a block at the current view centre, then starts a
   ''' move so the user can place it. Nothing happens unless the selected node is a drawing node.
   ''' </summary>
   Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

      ' Takes the first two characters of the subcategory's remarks; "$2" switches on the mirror
      ' remapping further down. With no row, a null value or remarks shorter than two characters,
      ' it stays empty.
      Dim strFunc As String = ""

      Call SaveSettings()

      Dim dr() As DataRow = m_dts_SubCategory.Tables(0).Select("SubcategoryIDP=" & SubCategoryId)
      If dr.Count > 0 Then
         If Not IsDBNull(dr(0).Item("remarks")) Then
            Dim strB As String = dr(0).Item("remarks").ToString
            If strB.Length > 1 Then
               strFunc = Mid$(strB, 1, 2)
            End If
         End If
      End If

      If InStr(TreeViewProfile.SelectedNode.Tag, "DWG") > 0 Then

         Dim apled As AcadBlockReference
         Dim TestValue As String
         Dim ang As Double
         Dim Scax, Scay As Double
         Dim Scaxneg, Scayneg As Double
         Dim myangl As Double
         Dim vct As Object

         'Get the data of the Drawing
         Dim Bmp() As Byte = m_dts_DrawingListDWGBMP.Tables(1).Rows(0).Item(3)

         'Create File
         Dim File As String = Environ("TEMP") + "\" & m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("NameOfDrawing")
         ' Writes the drawing bytes to a file in the TEMP folder; it is deleted again after the
         ' insert.
         Dim BWstream As New FileStream(File, FileMode.Create, FileAccess.Write)
         BWstream.Write(Bmp, 0, Bmp.GetUpperBound(0) + 1)
         BWstream.Close()

         Call AutoCADini()
         If AcDoc Is Nothing Then Exit Sub
         Call AcadActivate()

         ' The layer name is Param1 & "_" & Param2, and Param1 falls back to "AL" when shorter
         ' than two characters.
         If Param1.Length < 2 Then Param1 = "AL"
         TestValue = Param1 & "_" & Param2

         Dim mm As Boolean = False
         Debug.Print("Cecklayer: " & Now.ToString)
         If CheckLayer(TestValue, AcDoc, False) = True Then
            mm = True
         End If

         ' Check box 2 mirrors in X, check box 3 mirrors in Y and check box 1 rotates by 90
         ' degrees. These are the defaults; the "$2" case below may replace them.
         Scaxneg = CDbl(IIf(CheckBox2.Checked = True, -1.0, 1.0))
         Scayneg = CDbl(IIf(CheckBox3.Checked = True, -1.0, 1.0))
         myangl = CDbl(IIf(CheckBox1.Checked = True, 90.0, 0.0))

         Scax = Scaxneg
         Scay = Scayneg
         ang = myangl
         vct = AcDoc.GetVariable("VIEWCTR")
         ' VIEWCTR is in UCS coordinates; InsertBlock takes a world point, so it is translated
         ' first.
         vct = AcDoc.Utility.TranslateCoordinates(vct, BricscadDb.AcCoordinateSystem.acUCS, BricscadDb.AcCoordinateSystem.acWorld, 0)

         ' For "$2" drawings, a Y mirror is swapped for an equal combination without a negative Y
         ' scale. Scale (1,-1) at 0 degrees becomes (-1,1) at 180, and (-1,-1) at 0 becomes (1,1)
         ' at 180. Each maps a point (x,y) to the same place. The 90 degree cases become 270 in
         ' the same way.
         If strFunc = "$2" Then
            If Scaxneg = 1 And Scayneg = -1 And ang = 0 Then
               Scax = -1
               Scay = 1
               ang = 180
            End If

            If Scaxneg = 1 And Scayneg = -1 And ang = 90 Then
               Scax = -1
               Scay = 1
               ang = 270
            End If

            If Scaxneg = -1 And Scayneg = -1 And ang = 0 Then
               Scax = 1
               Scay = 1
               ang = 180
            End If

            If Scaxneg = -1 And Scayneg = -1 And ang = 90 Then
               Scax = 1
               Scay = 1
               ang = 270
            End If

         End If

         myangl = DegToRad(ang)
         ' Scale Z is always 1; the angle goes in as radians.
         apled = AcDoc.ModelSpace.InsertBlock(vct, Environ("Temp") + "\" + DwgName, Scax, Scay, 1, myangl)

         ' The layer is set only when CheckLayer accepts the name; otherwise the block stays on
         ' the layer it was inserted on.
         If CheckLayer(TestValue, AcDoc, False) = True Then
            apled.Layer = TestValue
         End If
         apled.Update()

         If IO.File.Exists(File) Then
            IO.File.Delete(File)
         End If

         ' Moves the last created entity, the block just inserted, using the view centre as base
         ' point. The command ends after the base point, so the user gives the destination.
         TestValue = "_move _l" & vbCrLf & "(getvar " & Chr(34) & "VIEWCTR" & Chr(34) & ")" & vbCr

         AcDoc.SendCommand(TestValue)


      End If

   End Sub

   ''' <summary>
   ''' Runs the pick-and-find flow in HoleProfile.
   ''' </summary>
   Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
      Call HoleProfile()
   End Sub

   ' Create the preview bitmap of the drawing data
   Private Sub GetPreview(ByVal Data() As Byte)
      Dim BMP As Bitmap
      Dim data1() As Byte = Data
      Dim stream As New MemoryStream()
      DWGBMP.GetDrawingPreview(Nothing, data1)

      BMP = CType(DWGBMP.GetPicture, Bitmap)

      BMP = converttoblack(BMP)
      ' Saving to a BMP stream and reading it back gives an Image that resizeImage can take.
      BMP.Save(stream, System.Drawing.Imaging.ImageFormat.Bmp)

      Dim Bild As Image = Image.FromStream(stream)
      Dim resized As Bitmap = CType(resizeImage(Bild, 240), Bitmap)

      ' Clears the parameter array to one row, indexes 0 to 22, before fill_parameters refills row
      ' 0.
      ReDim m_str_Parameters(0, 22)
      ' -> Now the Parameter of the DrawingID (0) would be filled into the Array (all Parameters!)
      fill_parameters(0)

      m_bmp_Preview = Nothing
      m_bmp_Preview = resized

   End Sub

   ''' <summary>
   ''' Opens the tree at the subcategory whose ID was written into the label, for example by the
   ''' tool strip buttons. The flag is reset first so that a new search can run.
   ''' </summary>
   Private Sub lblSubCategoryID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSubCategoryID.TextChanged

      Dim drFunctions() As DataRow
      Dim intSubCategoryID As Integer
      Dim cat As Integer

      m_bln_DrawingFound = False

      If Not IsNothing(m_dts_SubCategory) Then
         If lblSubCategoryID.Text <> "" Then
            ' Convert.ToInt16 throws for text that is not a number or is above 32767.
            intSubCategoryID = Convert.ToInt16(lblSubCategoryID.Text)
            drFunctions = m_dts_SubCategory.Tables(0).Select("SubCategoryIDP = " & intSubCategoryID)

            If drFunctions.Length > 0 Then 'open/select corresponding nodes
               'Collapse Categories
               For cat = 0 To TreeViewProfile.Nodes.Count - 1
                  TreeViewProfile.Nodes(cat).Collapse()
                  If m_bln_DrawingFound = True Then Exit For
                  If TreeViewProfile.Nodes(cat).Tag = drFunctions(0).Item("CategoryIDF") Then
                     Call SelectSubCategory(drFunctions(0).Item("CategoryIDF"), _
                                             TreeViewProfile.Nodes(cat), intSubCategoryID)
                  End If
               Next
            End If

         End If

      End If

   End Sub

   ''' <summary>
   ''' Each non-empty drawing name in the label is passed to JumpToDWG; any exception it raises is
   ''' ignored.
   ''' </summary>
   Private Sub lblDrawingName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDrawingName.TextChanged

      Try
         If lblDrawingName.Text <> "" Then
            JumpToDWG((lblDrawingName.Text))
         End If
      Catch ex As Exception
      End Try

   End Sub

   Private Sub AutoCADini()

      'get the running Bricscad application and its active document
      Try
         ' GetObject with no path attaches to a Bricscad instance that is already running and
         ' throws if none is running.
         Acad = CType(GetObject(, "BricscadApp.AcadApplication"), AcadApplication)
         ' If this fails, Acad and AcDoc are cleared. Callers stop after the
         ' message.
         AcDoc = Acad.ActiveDocument
      Catch ex As Exception
         Acad = Nothing
         AcDoc = Nothing
         MsgBox(Err.Description, MsgBoxStyle.SystemModal)
      End Try

   End Sub

   ''' <summary>
   ''' Each tool strip button writes a fixed subcategory ID into lblSubCategoryID; its TextChanged
   ''' handler then selects the matching tree node.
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
   ''' Rebuilds the tabs for the chosen function. All tab pages are removed, then only TabPage3 and
   ''' TabPage4 are added back and emptied. The same function control instances are docked in again
   ''' each time.
   ''' </summary>
   Private Sub TreeViewFunctions_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewFunctions.AfterSelect

      Dim max As Integer
      Dim ctl0 As Control
      Dim ctl1 As Control
      Dim i As Integer
      Dim clstest As UserControl
      Dim tests As UserControl
      Dim ClsFuncT As UserControl

      'First remove Tabpages
      For max = TabControl1.TabPages.Count - 1 To 0 Step -1
         ' Runs from the end so that removing pages does not shift the indexes still to visit.
         TabControl1.TabPages.Remove(TabControl1.TabPages(max))
      Next

      'Get the selected Tabpages
      TabControl1.TabPages.Add(TabPage3)
      TabControl1.TabPages.Add(TabPage4)


      'Remove all Controls out of the Tabpage of the drawing preview
      For i = TabPage3.Controls.Count - 1 To 0 Step -1
         ctl0 = TabPage3.Controls.Item(i)
         TabPage3.Controls.Remove(ctl0)
      Next

      'Remove all Controls out of the Tabpage of the walz Values
      For i = TabPage4.Controls.Count - 1 To 0 Step -1
         ctl1 = TabPage4.Controls.Item(i)
         TabPage4.Controls.Remove(ctl1)
      Next

      Select Case TreeViewFunctions.SelectedNode.Tag
         Case "Welding"
            ClsFuncT = ClsFuncW
            ClsFuncT.Dock = DockStyle.Fill
            TabPage3.Controls.Add(ClsFuncT)
            ClsFuncW.Start()

         Case "Bore"
            clstest = ClsFunc
            clstest.Dock = DockStyle.Fill
            TabPage3.Controls.Add(clstest)
            ClsFunc.Start()

            ' Auswahl 0 routes ClsOptions events to the bore control.
            Auswahl = 0
            ClsOptions.Dock = DockStyle.Fill
            TabPage4.Controls.Add(ClsOptions)

         Case "Slot"
            tests = ClsFuncS
            tests.Dock = DockStyle.Fill
            TabPage3.Controls.Add(tests)
            ClsFuncS.Start()

            ' Auswahl 1 routes ClsOptions events to the slot control.
            Auswahl = 1
            ClsOptions.Dock = DockStyle.Fill
            TabPage4.Controls.Add(ClsOptions)

         ' For "Thread" both tabs stay empty, and Auswahl keeps its previous value.
         Case "Thread"
      End Select

   End Sub

   'Change the Bitmap
   Private Sub ReplaceBmp(ByVal PreBmp As Bitmap) Handles ClsFunc.LoadBmp, ClsFuncS.LoadBmp
      ' Raised by the bore and slot controls whenever they have a new preview bitmap.
      ShowPreview(PreBmp)
   End Sub

   'Create the Block
   Private Sub ClsOptions_GetBlock() Handles ClsOptions.GetBlock
      'Bore
      If Auswahl = 0 Then
         ' Starts block creation. The control answers through SendBlockname, which passes the name
         ' on to ClsOptions.Execute.
         ClsFunc.CreateBlock()
      'Slot
      ElseIf Auswahl = 1 Then
         ClsFuncS.CreateBlock()
      End If

   End Sub

   'Insert the Block
   Private Sub ClsFunc_SendBlockname(ByVal Blkname As String) Handles ClsFunc.SendBlockname
      ' Final step of the create chain: the block name from the bore control goes back to
      ' ClsOptions to be inserted.
      ClsOptions.Execute(Blkname)
   End Sub

   Private Sub ClsFuncs_SendBlockname(ByVal Blkname As String) Handles ClsFuncS.SendBlockname
      ' Same as for the bore control, for block names raised by the slot control.
      ClsOptions.Execute(Blkname)
   End Sub

   'Get the Attributes from the Block
   Private Sub ClsOptions_GetAttri(ByVal bodim As String) Handles ClsOptions.GetAttri

      'Bore
      If Auswahl = 0 Then
         ' The text from ClsOptions goes to the control chosen by Auswahl; any other value of
         ' Auswahl does nothing.
         ClsFunc.GetAttrifromBlock(bodim)
      'Slot
      ElseIf Auswahl = 1 Then
         ClsFuncS.GetAttrifromBlock(bodim)
      End If

   End Sub


End Class
