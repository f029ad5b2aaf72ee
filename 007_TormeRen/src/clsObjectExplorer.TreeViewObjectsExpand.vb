' Builds the object explorer's tree on demand for a BricsCAD drawing: a node whose first child is
' tagged "dummy" gets its real children only when it is expanded. Expanding the "Model" node lists
' the document's groups through GetGroups, which records their handles and member handles in
' EntList. It then lists the model-space block references through GetContent, which skips any
' handle already in EntList. Expanding a block reference lists the entities of its block
' definition in the same way. ChangeTreeItem sets each node's text and image from a kind number
' and records that kind in ComboFilter, which FillComboFilter later turns into filter entries.
Imports BricscadApp, Teigha
Imports BricscadDb
Imports System.Windows.Forms
Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

    'Variables to hold the string to be matched with resources strings

    Private Sub TreeViewObjectsExpand(ByVal xNode As TreeNode)
        If InvokeRequired Then
            ' When called from a worker thread, the call is sent to the UI thread with Invoke,
            ' which waits for it to finish; the call made there sees InvokeRequired as False and
            ' takes the Else branch.
            Dim d As New DelgTreeViewObjectsExpand(AddressOf TreeViewObjectsExpand)
            Invoke(d, New Object() {xNode})
        Else
            Dim Node As TreeNode = xNode
            Dim ELIST As Object() = {}
            If Node.Tag = "Root" Then
                Exit Sub
            End If
            Try
                Cursor = Cursors.WaitCursor
                If Node.Tag <> "Root" Then
                    ' A first child without the "dummy" tag means the node was already filled, so
                    ' expanding it again does nothing. A node with no children at all throws here,
                    ' and the Catch below shows the message.
                    If Node.Nodes(0).Tag <> "dummy" Then
                        Exit Sub
                    End If
                    Node.Nodes.Clear()
                    If Node.Tag = "Model" Then
                        Dim objSSet As AcadSelectionSet = Nothing
                        ' The set is deleted on the StopLoad exit, when the Try below fails, and
                        ' after the count is taken, so this time-based name does not stay in the
                        ' document's SelectionSets.
                        objSSet = MyDoc.SelectionSets.Add(TimeOfDay & "Ent")
                        ' DXF filter: group code 0 = "INSERT" keeps only block references, and
                        ' code 67 = 0 keeps only entities in model space.
                        Dim gc(1) As Short
                        gc(0) = 0
                        gc(1) = 67
                        Dim dv(1)
                        dv(0) = "INSERT"
                        dv(1) = 0
                        objSSet.Select(AcSelect.acSelectionSetAll, , , gc, dv)
                        Dim BlkCount As Integer = objSSet.Count
                        ' The maximum counts only model-space inserts, but GetGroups also advances
                        ' the bar once per group; every step is capped below Maximum, so the value
                        ' cannot overflow.
                        ProgressBar1.Maximum = BlkCount
                        ProgressBar1.Step = 1
                        ProgressBar1.Value = 0
                        Dim x As Integer = 0
                        Try
                            'Get All Groups
                            GetGroups(Node)
                            If StopLoad = True Then
                                ProgressBar1.Value = 0
                                objSSet.Delete()
                                Exit Sub
                            End If
                            x = GetContent(Node, objSSet)
                        Catch
                            objSSet.Delete()
                            ' The set is removed first and the error is then rethrown, so the
                            ' outer Catch still shows the message.
                            Throw
                        End Try
                        TotalBlocks = TotalBlocks + x
                        objSSet.Delete()
                        ' Shows the total count of block references and how many of them were
                        ' listed inside groups.
                        Label1.Text = txTotalBlocks + ": " + TotalBlocks.ToString + " (" + txThereOf + ": " + TotalBlkGrp.ToString + " )"
                        Label2.Text = txTotalGrp + ": " + TotalGroups.ToString
                        If StopLoad = True Then
                            ProgressBar1.Value = 0
                            Exit Sub
                        End If
                        TreeViewObjects.Sort()
                    Else
                        'Block reference or block
                        Dim xS As String = Node.Tag
                        ' The tag of a non-root node holds the entity handle that GetContent
                        ' stored. Only block references get children; any other entity ends up
                        ' with no children once the dummy is cleared.
                        Dim entiter As AcadEntity = MyDoc.HandleToObject(xS)
                        If entiter.ObjectName = "AcDbBlockReference" Then
                            Dim blkRef As AcadBlockReference = entiter
                            Dim ablock As AcadBlock = MyDoc.Blocks.Item(blkRef.Name)

                            Dim k As Integer
                            Dim ent As AcadEntity
                            k = 0
                            ' Copies the entities of the block definition into an array one slot
                            ' at a time. GetContent then treats them like the model-space
                            ' selection set, and an empty definition adds nothing.
                            For Each ent In ablock
                                ReDim Preserve ELIST(k)
                                ELIST(k) = ent
                                k += 1
                            Next
                            If ELIST.Count > 0 Then
                                GetContent(Node, ELIST)
                            End If

                        End If

                        TreeViewObjects.Sort()
                    End If
                    Node.Expand()
                    Node.EnsureVisible()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.SystemModal)
            Finally
                Cursor = Cursors.Default
            End Try

        End If
    End Sub

    Private Function FillComboFilter(ByVal Cmb As ComboBox) As Boolean

        Cmb.Items.Clear()
        Dim CurSel As Integer = 0
        ' ComboFilter is filled only by ChangeTreeItem. With fewer than two distinct kinds there
        ' is nothing to choose from, so the combo stays empty and False is returned.
        If ComboFilter.Count > 1 Then
            For x As Integer = 0 To ComboFilter.Count - 1
                Dim strx As String = ComboFilter(x)
                ' Each entry must have the form "imageId;text", for example "9;Glass" gives image
                ' 9 and the text "Glass". An entry with no ";" or no integer before it makes this
                ' line throw.
                Dim imgI As Integer = Convert.ToInt32(strx.Substring(0, strx.IndexOf(";")))
                Dim imgt As String = strx.Substring(strx.IndexOf(";") + 1)
                Dim mci As New MyComboitem(imgI, imgt, Nothing, 0)
                Cmb.Items.Add(mci)
                ' Selects the entry whose image id matches the ImageId member. If none matches,
                ' the first entry is selected.
                If imgI = ImageId Then CurSel = x
            Next
            Cmb.SelectedIndex = CurSel
            Return True
        Else
            MsgBox(txNoObjects, MsgBoxStyle.SystemModal)
            Return False
        End If

    End Function

    ''' <summary>
    ''' ELIST can be anything enumerable as AcadEntity, such as a selection set, a group or an
    ''' object array. First is passed on as ChangeTreeItem's NoCombo, so contents listed with First
    ''' = True add no filter entries.
    ''' </summary>
    Private Function GetContent(ByVal Node As TreeNode, ByVal ELIST As Object, Optional ByVal First As Boolean = False) As Integer
        Dim kd As Object = Nothing

        Dim ent As AcadEntity
        Dim nObjects As Integer = 0
        Dim tex As String = txBlock
        GetContent = 0
        For Each ent In ELIST

            ' EntList holds the handles of group members that are already shown. Because of this,
            ' each entity appears under only the first group that lists it, and not again under
            ' Model.
            If EntList.Contains(ent.Handle) Then
                'An entry with the same key already exists.
                Continue For
            End If

            Dim Newnode As TreeNode

            Newnode = New TreeNode
            Newnode.Text = ent.ObjectName
            Newnode.Tag = ent.Handle
            Node.Nodes.Add(Newnode)
            ' The dummy child makes every entity node expandable, so its own contents load lazily
            ' through TreeViewObjectsExpand.
            AddDummyNode(Newnode)
            Newnode.ImageIndex = 3
            Newnode.SelectedImageIndex = 3

            If ent.ObjectName = "AcDbBlockReference" Then


                Dim blkRef As AcadBlockReference = ent
                'Is it a dynamic block ?
                If blkRef.IsDynamicBlock = True Then
                    tex = txDynBlock
                Else
                    tex = txBlock
                End If
                ' Only block references are counted. Skipped handles and other entities do not add
                ' to the returned total.
                nObjects += 1
                If blkRef.EffectiveName.Contains("Dyn_") Then
                    Debug.Print(blkRef.EffectiveName)
                End If
                Newnode.Text = blkRef.EffectiveName + " (" + tex + ")"
                Newnode.Tag = blkRef.Handle
                ' With no attribute list, ChangeTreeItem writes the plain "name (type)" text and
                ' sets image 16. The checks below can then overwrite it with a more specific kind.
                ChangeTreeItem(Newnode, blkRef.EffectiveName, Nothing, 16, tex, First)

                ' Looks up the definition by Name, not EffectiveName: for a dynamic block Name is
                ' the definition this reference actually uses, while EffectiveName is the original
                ' block's name.
                Dim ablock As AcadBlock = MyDoc.Blocks.Item(blkRef.Name)

                ' The length check keeps Substring(0, 4) from throwing on names shorter than four
                ' characters. The Continue For below also skips the progress step at the end of
                ' the loop.
                If blkRef.EffectiveName.Length > 3 Then
                    If blkRef.EffectiveName.Substring(0, 4) = "SGIR" Then
                        If blkRef.HasAttributes = True Then
                            kd = blkRef.GetAttributes
                            ChangeTreeItem(Newnode, blkRef.EffectiveName, kd, 6, tex, First)
                            Continue For
                        End If
                    End If
                End If

                If blkRef.EffectiveName.Length > 2 Then
                    If blkRef.EffectiveName.Substring(0, 3) = "SC_" Then
                        If blkRef.HasAttributes = True Then
                            kd = blkRef.GetAttributes
                            ' For "SC_" blocks, the text after the name comes from the "Txt"
                            ' attribute instead of "PRF".
                            ChangeTreeItem(Newnode, blkRef.EffectiveName, kd, 13, tex, First, "Txt")
                            Continue For
                        End If
                    End If
                End If

                If blkRef.HasAttributes = True Then
                    kd = blkRef.GetAttributes
                    Dim isKote As Boolean = False
                    ' Any attribute tagged exactly "KOTE" marks the reference as kind 14. The
                    ' nested-block check below is then skipped.
                    For n As Integer = 0 To kd.Length - 1
                        If kd(n).Tagstring = "KOTE" Then

                            ChangeTreeItem(Newnode, blkRef.EffectiveName, kd, 14, tex, First)
                            isKote = True
                            Exit For
                        End If
                    Next
                    If isKote Then Continue For
                End If

                'Sjekker om noen av blokkene inne i denne er blokk referanser

                Dim NoBlocks As Integer = 0
                Dim bEntiter As AcadEntity
                NoBlocks = 0
                ' Counts the block references nested in the definition. A count of 1 changes how a
                ' "GE" NAME is read below.
                For Each bEntiter In ablock
                    If bEntiter.ObjectName = "AcDbBlockReference" Then
                        NoBlocks += 1
                    End If
                Next

                For Each bEntiter In ablock
                    If bEntiter.ObjectName = "AcDbBlockReference" Then
                        Dim abRef As AcadBlockReference = bEntiter
                        ' Upper-cased, so the TELVOVAN_DEF names match in any case.
                        Dim bNavn As String = abRef.Name.ToUpper
                        If bNavn = "TELVOVAN_DEF" _
                            Or bNavn = "TELVOVAN_DEF2" _
                            Or bNavn = "TELVOVAN_DEF3" Then
                            If abRef.HasAttributes = True Then
                                kd = abRef.GetAttributes
                                For n As Integer = 0 To kd.Length - 1
                                    ' Nothing stops after a match. Each matching NAME, in each
                                    ' TELVOVAN_DEF reference, calls ChangeTreeItem again, and the
                                    ' last call decides the text and image.
                                    If kd(n).Tagstring = "NAME" Then

                                        Dim hd As String = kd(n).Textstring
                                        If hd.Length > 1 Then
                                            Dim hd2 = hd.Substring(0, 2)
                                            ' Example: a definition whose only nested reference is
                                            ' a TELVOVAN_DEF with NAME "GE-12" becomes "PR" and
                                            ' gets image 10. With two nested references, "GE"
                                            ' matches no branch and the earlier image stays.
                                            If NoBlocks = 1 And hd2 = "GE" Then hd2 = "PR"
                                            If hd2 = "PR" Then
                                                ChangeTreeItem(Newnode, blkRef.EffectiveName, kd, 10, tex, First)
                                            ElseIf hd2 = "SG" Then
                                                ChangeTreeItem(Newnode, blkRef.EffectiveName, kd, 6, tex, First)
                                            ElseIf hd2 = "BL" Then
                                                ChangeTreeItem(Newnode, blkRef.EffectiveName, kd, 10, tex, First)
                                            ElseIf hd2 = "GL" Then
                                                ChangeTreeItem(Newnode, blkRef.EffectiveName, kd, 9, tex, First)
                                            ElseIf hd2 = "KP" Then
                                                ChangeTreeItem(Newnode, blkRef.EffectiveName, kd, 20, tex, First)
                                            End If
                                        End If
                                    End If
                                Next

                            End If



                        End If

                    End If
                Next

            End If

            ' The bar is advanced here only while ThreadWorking is set. Update and Refresh repaint
            ' it right away, so progress shows even during a long loop.
            If ThreadWorking = True Then
                Dim step1 As Integer = ProgressBar1.Value + 1
                If step1 < ProgressBar1.Maximum Then
                    ProgressBar1.Value = step1
                    ProgressBar1.Update()
                    ProgressBar1.Refresh()
                End If

            End If
        Next

        Return nObjects

    End Function


    ''' <summary>
    ''' Adds one node per group. Name prefixes are checked first: SC_ = 12, SE = 17, SN = 18.
    ''' Otherwise the NAME attribute of a TELVOVAN_DEF block in the group decides the kind, and a
    ''' group with no match becomes 19.
    ''' </summary>
    Private Sub GetGroups(ByVal Node As TreeNode)
        Dim grps As Object = MyDoc.Groups
        Dim kd As Object = Nothing
        ' Groups are read by index from 0 to Count - 1. StopLoad is checked before each group and
        ' before each member, so loading can stop partway through a group.
        Dim nGroups As Integer = grps.Count
        If nGroups > 0 Then

            Dim res As String
            For intCount As Integer = 0 To nGroups - 1

                If StopLoad = True Then Exit Sub
                Dim gr As AcadGroup = grps.Item(intCount)
                kd = Nothing
                Dim Newnode As TreeNode
                Newnode = New TreeNode
                Newnode.Text = gr.Name + " (" + txGroup + ")"
                Newnode.Tag = gr.Handle
                EntList.Add(gr.Handle)
                Node.Nodes.Add(Newnode)
                Newnode.ImageIndex = 3
                Newnode.SelectedImageIndex = 3
                ' AndAlso checks the length first, so Substring cannot throw on short names.
                If gr.Name.Length > 2 AndAlso gr.Name.Substring(0, 3) = "SC_" Then
                    ChangeTreeItem(Newnode, gr.Name, kd, 12, txGroup, False)
                ElseIf gr.Name.Length > 1 AndAlso gr.Name.Substring(0, 2) = "SE" Then
                    ChangeTreeItem(Newnode, gr.Name, kd, 17, txGroup, False)
                ElseIf gr.Name.Length > 1 AndAlso gr.Name.Substring(0, 2) = "SN" Then
                    ChangeTreeItem(Newnode, gr.Name, kd, 18, txGroup, False)
                Else
                    Dim btg As Boolean = False
                    Dim entiter As AcadEntity
                    For Each entiter In gr

                        If StopLoad = True Then Exit Sub
                        If entiter.ObjectName = "AcDbBlockReference" Then

                            Dim blkRef As AcadBlockReference = entiter
                            Dim gbla As String = blkRef.Name.ToUpper
                            If gbla = "TELVOVAN_DEF" _
                                Or gbla = "TELVOVAN_DEF2" _
                                Or gbla = "TELVOVAN_DEF3" Then

                                If blkRef.HasAttributes = True Then
                                    kd = blkRef.GetAttributes
                                    For n As Integer = 0 To kd.Length - 1
                                        If kd(n).Tagstring = "NAME" Then

                                            res = kd(n).Textstring
                                            Newnode.Text = res + " (" + txGroup + ")"
                                            ' A NAME shorter than two characters cannot hold a
                                            ' prefix, so the next attribute is checked.
                                            If res.Length < 2 Then Continue For

                                            If res.Substring(0, 2) = "GE" Then
                                                ChangeTreeItem(Newnode, res, kd, 8, txGroup, False)
                                                btg = True
                                                ' This only leaves the attribute loop. Later
                                                ' TELVOVAN_DEF references in the same group are
                                                ' still checked and may reclassify the node.
                                                Exit For
                                            ElseIf res.Substring(0, 2) = "BL" Then
                                                ChangeTreeItem(Newnode, res, kd, 5, txGroup, False)
                                                btg = True
                                                Exit For
                                            ElseIf res.Substring(0, 2) = "GL" Then
                                                ChangeTreeItem(Newnode, res, kd, 9, txGroup, False)
                                                btg = True
                                                Exit For
                                            ElseIf res.Substring(0, 2) = "TR" Then
                                                ChangeTreeItem(Newnode, res, kd, 4, txGroup, False)
                                                btg = True
                                                Exit For
                                            ElseIf res.Substring(0, 2) = "PR" Then
                                                ChangeTreeItem(Newnode, res, kd, 10, txGroup, False)
                                                btg = True
                                                Exit For

                                            ElseIf res.Substring(0, 2) = "LR" Then
                                                ChangeTreeItem(Newnode, res, kd, 15, txGroup, False)
                                                btg = True
                                                Exit For

                                            ElseIf res.Substring(0, 2) = "FU" Then
                                                ChangeTreeItem(Newnode, res, kd, 11, txGroup, False)
                                                btg = True
                                                Exit For

                                            End If
                                        End If
                                    Next

                                End If


                            End If

                        End If
                    Next

                    ' No recognised NAME prefix was found, so the group gets kind 19. kd still
                    ' holds the last attribute list read, so a PRF value from an unmatched
                    ' TELVOVAN_DEF can still show in the text.
                    If btg = False Then
                        ChangeTreeItem(Newnode, gr.Name, kd, 19, txGroup)
                    End If
                End If
                Dim NumberBlocksInGrp As Integer = 0
                ' Members are listed before their handles go into EntList, so they appear here and
                ' are skipped later under Model and under any later group. First = True keeps them
                ' out of ComboFilter.
                NumberBlocksInGrp = GetContent(Newnode, gr, True)

                TotalBlocks += NumberBlocksInGrp
                TotalBlkGrp += NumberBlocksInGrp
                TotalGroups += 1
                Dim ent As Object
                For Each ent In gr
                    EntList.Add(ent.Handle)
                Next
                ' Unlike the step in GetContent, this step runs whether or not ThreadWorking is
                ' set.
                Dim step1 As Integer = ProgressBar1.Value + 1
                If step1 < ProgressBar1.Maximum Then
                    ProgressBar1.Value = step1
                End If

            Next

        End If

    End Sub
    Private Sub ChangeTreeItem(ByVal tvNode As TreeNode, _
                               ByVal Objname As String, _
                               ByVal Attliste As Object, _
                               ByVal ImageId As Integer, _
                               ByVal Type As String, _
                               Optional ByVal NoCombo As Boolean = False, _
                               Optional ByVal PrfAtt As String = "PRF")

        ' Example: Objname "X1", a "PRF" attribute with the value "P50" and Type "Group" give "X1
        ' - P50 (Group)". Without that attribute the text is "X1 (Group)".
        Dim prf As String = GetPrf(Attliste, PrfAtt)
        If prf <> "" Then
            tvNode.Text = Objname + " - " + prf + " (" + Type + ")"
        Else
            tvNode.Text = Objname + " (" + Type + ")"
        End If
        tvNode.ImageIndex = ImageId
        tvNode.SelectedImageIndex = ImageId

        If NoCombo = False Then
            Dim ItmCombo As String = GetItemName(ImageId)
            ' Builds the entry in the "imageId;text" form that FillComboFilter parses. The
            ' Contains check keeps each kind to a single entry.
            Dim ItemCo As String = ImageId.ToString & ";" & ItmCombo
            If Not ComboFilter.Contains(ItemCo) Then ComboFilter.Add(ItemCo)

        End If

    End Sub
    Private Function GetItemName(ByVal ImageId As Integer) As String
        ' Maps a kind number to its resource text. Any id without a case, such as 3, returns "",
        ' which would give a combo entry like "3;".
        Select Case ImageId
            Case 4
                Return txStair
            Case 5
                Return txSheet
            Case 6
                Return txSheetFlat
            Case 7
                Return txBlktext
            Case 8
                Return txFillprf
            Case 9
                Return txGlass
            Case 10
                Return txProfile
            Case 11
                Return txPut
            Case 12
                Return txScrGrp
            Case 13
                Return txScrew
            Case 14
                Return txQuo
            Case 15
                Return txRow
            Case 16
                Return txBlock
            Case 17
                Return txCut
            Case 18
                Return txLine
            Case 19
                Return txOtherGroup
            Case 20
                Return txPlate

            Case Else
                Return ""
        End Select

    End Function
    ''' <summary>
    ''' Returns the text of the first attribute whose tag equals Str exactly, case included. It
    ''' returns "" when the list is Nothing, empty, or has no such tag.
    ''' </summary>
    Private Function GetPrf(ByVal Attliste As Object, Optional ByVal Str As String = "PRF") As String
        If Not Attliste Is Nothing Then
            If Attliste.Length > 0 Then

                For n As Integer = 0 To Attliste.Length - 1
                    If Attliste(n).Tagstring = Str Then
                        Return Attliste(n).Textstring
                    End If
                Next

            End If

        End If
        Return ""

    End Function


End Class
