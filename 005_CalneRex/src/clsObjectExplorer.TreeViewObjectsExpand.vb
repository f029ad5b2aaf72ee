' Lazily fills a tree of drawing objects for a CAD document: expanding a node replaces its
' placeholder child with real children. Those are either the document's groups plus the
' model-space block references, or the entities inside a referenced block's definition. Groups are
' listed first and their members' handles are recorded in the shared EntList, so the later
' model-space pass skips anything already shown under a group. Each node's image and label come
' from block names and from NAME, PRF, TXT or KOTE attributes. Each image id used is stored in
' ComboFilter as an "id;label" string, which FillComboFilter turns into combo items; shared
' counters, the progress bar and the StopLoad flag tie the steps together.
Imports ZWCAD
Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

#Region "Components"

#Region "Private Functions"

    Private Sub TreeViewObjectsExpand(ByVal xNode As TreeNode)
        ' Tree and control updates must run on the UI thread, so a call from another thread
        ' re-enters this same method through Invoke and blocks until it finishes.
        If Me.InvokeRequired = True Then
            Dim d As New DelgTreeViewObjectsExpand(AddressOf TreeViewObjectsExpand)
            Me.Invoke(d, New Object() {xNode})
        Else

            Dim currentNode As TreeNode = xNode
            Dim ent As ZcadEntity
            Dim Nr As Integer
            Dim kzCount As Integer
            Dim EntityListe(-1) As Object
            Dim cleared As Boolean = False
            ' Counters and the EntList length are captured before any change so the Catch can roll
            ' them back to exactly this state if loading fails after the children were cleared.
            Dim oldTotalBlocks = TotalBlocks
            Dim oldTotalBlkGrp = TotalBlkGrp
            Dim oldTotalGroups = TotalGroups
            Dim oldEntCount As Integer = EntList.Count

            ' The root node has nothing to load; leaving here, before the Try, also leaves the
            ' cursor unchanged.
            If currentNode.Tag = "Root" Then
                Exit Sub
            End If
            Try
                ' Every exit below, including the early Exit Sub statements, passes through the
                ' Finally, which restores the default cursor.
                Cursor = Cursors.WaitCursor

                If currentNode.Tag <> "Root" Then
                    ' A first child tagged "dummy" marks a node that has not been loaded yet. Any
                    ' other first child means it is already filled. A node with no children fails
                    ' here, and the Catch ends the expansion silently.
                    If currentNode.Nodes(0).Tag <> "dummy" Then Exit Sub

                    currentNode.Nodes.Clear()
                    ' From here on a failure must put the placeholder back; otherwise the node
                    ' would look loaded while being empty or partly filled.
                    cleared = True

                    ' The "Model" node lists groups and top-level block references; any other
                    ' node's tag is taken as an entity handle.
                    If currentNode.Tag = "Model" Then

                        Dim selset As ZcadSelectionSet = Nothing
                        ' Building the set name from the time of day gives later expansions a
                        ' different name. The set is deleted on the stop path, the normal path and
                        ' an error.
                        selset = MyDoc.SelectionSets.Add(TimeOfDay & "Ent")
                        ' The filter arrays are paired by index: DXF group code 0 (entity type)
                        ' must equal "INSERT" and code 67 (space flag) must equal 0, so only block
                        ' references in model space are selected.
                        Dim filterList As Object() = {"INSERT", 0}
                        Dim shValue(1) As Short
                        shValue(0) = 0 '"INSERT"
                        shValue(1) = 67 '0 = Model Space, 1 = Paper Space
                        selset.Select(ZcSelect.zcSelectionSetAll, , , shValue, filterList)

                        ' The progress maximum is the number of selected references; GetGroups and
                        ' GetContent both step the bar but never let it reach this maximum.
                        Nr = selset.Count
                        ProgressBar1.Maximum = Nr
                        ProgressBar1.Step = 1
                        ProgressBar1.Value = 0

                        Try
                            ' Groups must be added before GetContent runs. GetGroups records every
                            ' group member's handle in EntList, and GetContent then skips those
                            ' references, so each reference appears once, under its group when it
                            ' has one.
                            GetGroups(currentNode)
                            If StopLoad Then
                                ProgressBar1.Value = 0
                                selset.Delete()
                                Exit Sub
                            End If
                            kzCount = 0
                            kzCount = GetContent(currentNode, selset)
                        Catch
                            selset.Delete()
                            Throw
                        End Try
                        ' kzCount only counts references outside groups; grouped ones were already
                        ' added to TotalBlocks inside GetGroups.
                        TotalBlocks += kzCount

                        selset.Delete()

                        ' Labels are refreshed even when loading was stopped, so they show the
                        ' counts reached so far.
                        Label1.Text = txTotalBlocks & ": " & TotalBlocks.ToString & " (" & txThereOf & ": " & TotalBlkGrp.ToString & " )"
                        Label2.Text = txTotalGrp & ": " & TotalGroups.ToString
                        If StopLoad Then
                            ProgressBar1.Value = 0
                            Exit Sub
                        End If

                        TreeViewObjects.Sort()
                    Else
                        ' Tag holds the handle stored by GetContent; the object is looked up again
                        ' on each expansion rather than kept in the node.
                        Dim strVal As String = currentNode.Tag
                        Dim entx As ZcadEntity = CType(MyDoc.HandleToObject(strVal), ZcadEntity)
                        ' Only block references can be expanded further; for any other entity
                        ' nothing is added and the node ends up with no children.
                        If entx.ObjectName = "AcDbBlockReference" Then
                            Dim MyBlock As ZcadBlockReference = entx
                            Dim ss As ZcadBlock = MyDoc.Blocks.Item(MyBlock.Name)
                            Dim i As Integer = 0

                            ' The block definition's entities are copied into a plain array grown
                            ' one slot at a time, because GetContent enumerates whatever
                            ' collection it is given. For example, a definition with three
                            ' entities yields EntityListe(0) to EntityListe(2).
                            For Each ent In ss
                                ReDim Preserve EntityListe(i)
                                EntityListe(i) = ent
                                i += 1
                            Next
                            ' An empty definition leaves the array at length zero, and GetContent
                            ' is skipped.
                            If EntityListe.Count > 0 Then
                                GetContent(currentNode, EntityListe)
                            End If
                        End If
                        TreeViewObjects.Sort()
                    End If
                    currentNode.Expand()
                    currentNode.EnsureVisible()
                End If
            Catch ex As Exception
                ' When the failure happened before the children were cleared (for example Nodes(0)
                ' on a node without children), nothing changed and the error is swallowed without
                ' a message.
                If cleared Then
                    currentNode.Nodes.Clear()
                    AddDummyNode(currentNode)
                    TotalBlocks = oldTotalBlocks
                    TotalBlkGrp = oldTotalBlkGrp
                    TotalGroups = oldTotalGroups
                    ' EntList only grows during loading, so trimming it back to its old length
                    ' removes exactly the handles added by this expansion.
                    Do While EntList.Count > oldEntCount
                        EntList.RemoveAt(EntList.Count - 1)
                    Loop
                    MsgBox(ex.Message, MsgBoxStyle.SystemModal)
                End If
            Finally
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Turns each ComboFilter entry of the form "id;label" into a combo item, splitting at the
    ''' first semicolon; "10;X" gives an item with id 10 and text "X". The item whose id equals the
    ''' class-level ImageId becomes selected, otherwise the first item. With one entry or none, the
    ''' combo is left empty, a message is shown and False is returned.
    ''' </summary>
    Private Function FillComboFilter(Cmb As ComboBox) As Boolean
        Cmb.Items.Clear()
        Dim ix As Integer
        Dim dx As Integer = 0
        If ComboFilter.Count > 1 Then
            For ix = 0 To ComboFilter.Count - 1 Step 1
                Dim element As String
                element = CType(ComboFilter.Item(ix), String)
                Dim x As Integer = Convert.ToInt32(element.Substring(0, element.IndexOf(";")))
                Dim y As String = element.Substring(element.IndexOf(";") + 1)
                Dim mc As New MyComboitem(x, y, Nothing, 0)
                Cmb.Items.Add(mc)
                If x = ImageId Then
                    dx = ix
                End If
            Next
            Cmb.SelectedIndex = dx
            Return True
        Else
            MsgBox(txNoObjects, MsgBoxStyle.SystemModal)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Adds one child node for each entity in ELIST whose handle is not in EntList, and returns how
    ''' many of those are block references. First is passed to ChangeTreeItem as NoCombo, so group
    ''' members (called with True) add no image ids to ComboFilter. Each new node gets a dummy child
    ''' so it can be expanded later; EntList itself is not updated here.
    ''' </summary>
    Private Function GetContent(ByVal Node As TreeNode, ByVal ELIST As Object, Optional First As Boolean = False) As Integer
        Dim ent As ZcadEntity
        Dim entAtt As Object = Nothing
        Dim ent1 As ZcadEntity
        Dim ADZ As Integer = 0
        Dim SPTXT As String = txBlock
        Dim MyCount As Integer = 0

        For Each ent In ELIST
            If EntList.Contains(ent.Handle) Then
            Else
                Dim myNode As TreeNode = New TreeNode
                myNode.Text = ent.ObjectName
                myNode.Tag = ent.Handle
                Node.Nodes.Add(myNode)
                AddDummyNode(myNode)
                myNode.ImageIndex = 3
                myNode.SelectedImageIndex = 3

                ' A block reference first gets the generic block image 16. The checks below can
                ' override label and image, and since each ChangeTreeItem call replaces the
                ' previous result, the last matching call wins.
                If ent.ObjectName = "AcDbBlockReference" Then
                    Dim objBR As ZcadBlockReference = CType(ent, ZcadBlockReference)
                    SPTXT = txBlock
                    MyCount += 1
                    myNode.Text = objBR.Name & " (" & SPTXT & ")"
                    myNode.Tag = objBR.Handle
                    ChangeTreeItem(myNode, objBR.Name, Nothing, 16, SPTXT, First, "PRF")

                    Dim blkRec As ZcadBlock = MyDoc.Blocks.Item(objBR.Name)

                    ' Name prefixes are tested in the order SGIR, SC_, then any KOTE attribute;
                    ' the length guards keep Substring in range. A match jumps to weiter, which
                    ' also skips the nested scan and the progress step for this entity.
                    If objBR.Name.Length > 3 Then
                        If objBR.Name.Substring(0, 4) = "SGIR" Then
                            If objBR.HasAttributes Then
                                entAtt = objBR.GetAttributes
                                ChangeTreeItem(myNode, objBR.Name, entAtt, 6, SPTXT, First, "PRF")
                                GoTo weiter
                            End If
                        End If
                    End If
                    If objBR.Name.Length > 2 Then
                        If objBR.Name.Substring(0, 3) = "SC_" Then
                            If objBR.HasAttributes Then
                                entAtt = objBR.GetAttributes
                                ' For SC_ blocks the suffix shown comes from the TXT attribute
                                ' instead of PRF.
                                ChangeTreeItem(myNode, objBR.Name, entAtt, 13, SPTXT, First, "TXT")
                                GoTo weiter
                            End If
                        End If
                    End If
                    If objBR.HasAttributes Then
                        entAtt = objBR.GetAttributes
                        For zähl As Integer = 0 To entAtt.Length - 1 Step 1
                            If entAtt(zähl).Tagstring = "KOTE" Then
                                ChangeTreeItem(myNode, objBR.Name, entAtt, 14, SPTXT, First, "PRF")
                                GoTo weiter
                            End If
                        Next
                    End If

                    ' ADZ counts block references nested directly in the definition. It must be
                    ' known before the next loop, because a GE name is treated as PR only when
                    ' exactly one nested reference exists.
                    ADZ = 0
                    For Each ent1 In blkRec
                        If ent1.ObjectName = "AcDbBlockReference" Then
                            ADZ = ADZ + 1
                        End If
                    Next

                    ' Only nested references named TELVOVAN_DEF, TELVOVAN_DEF2 or TELVOVAN_DEF3
                    ' (any case) are used. The first two letters of their NAME attribute choose
                    ' the image, and the PRF suffix is read from that nested reference, while the
                    ' label keeps the outer block name. For example, with ADZ = 1 and NAME "GE12"
                    ' the image is 10, as for PR; with ADZ = 2 nothing changes.
                    For Each ent1 In blkRec
                        If ent1.ObjectName = "AcDbBlockReference" Then
                            Dim objBR1 As ZcadBlockReference = CType(ent1, ZcadBlockReference)
                            Select Case objBR1.Name.ToUpper
                                Case "TELVOVAN_DEF", "TELVOVAN_DEF2", "TELVOVAN_DEF3"
                                    If objBR1.HasAttributes Then
                                        entAtt = objBR1.GetAttributes
                                        For zähl As Integer = 0 To entAtt.Length - 1 Step 1
                                            If entAtt(zähl).Tagstring = "NAME" Then
                                                Dim strVal As String = entAtt(zähl).Textstring
                                                If strVal.Length > 1 Then
                                                    Dim s As String = strVal.Substring(0, 2)
                                                    If (ADZ = 1) And (s = "GE") Then
                                                        s = "PR"
                                                    End If
                                                    If s = "PR" Then
                                                        ChangeTreeItem(myNode, objBR.Name, entAtt, 10, SPTXT, First, "PRF")
                                                    ElseIf s = "SG" Then
                                                        ChangeTreeItem(myNode, objBR.Name, entAtt, 6, SPTXT, First, "PRF")
                                                    ElseIf s = "BL" Then
                                                        ChangeTreeItem(myNode, objBR.Name, entAtt, 10, SPTXT, First, "PRF")
                                                    ElseIf s = "GL" Then
                                                        ChangeTreeItem(myNode, objBR.Name, entAtt, 9, SPTXT, First, "PRF")
                                                    ElseIf s = "KP" Then
                                                        ChangeTreeItem(myNode, objBR.Name, entAtt, 20, SPTXT, First, "PRF")
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                            End Select
                        End If
                    Next
                End If
                ' The bar is stepped only while ThreadWorking is set, and its value never reaches
                ' Maximum even when more items are processed than were selected.
                If ThreadWorking = True Then
                    Dim newval = ProgressBar1.Value + 1
                    If newval < ProgressBar1.Maximum Then
                        ProgressBar1.Value = newval
                        ProgressBar1.Update()
                        ProgressBar1.Refresh()
                    End If
                End If
            End If
weiter:
        Next

        ' Entities that are not block references still get nodes but are not counted.
        GetContent = MyCount

    End Function

    ''' <summary>
    ''' Adds a node for each document group under Node and classifies it by name or by the
    ''' TELVOVAN_DEF references it contains. It lists the group's members through GetContent and
    ''' records the group's and its members' handles in EntList. StopLoad is checked before each
    ''' group and each scanned member, so a stop can leave the last group node partly filled.
    ''' </summary>
    Private Sub GetGroups(Node As TreeNode)
        'Groups sollen unter dem Node EINGESCHOBEN werden!
        Dim cx As Object = MyDoc.Groups
        Dim strVal As String
        Dim ent As ZcadEntity
        Dim entAtt As Object = Nothing

        ' Groups are read by index through late binding on the collection object.
        Dim AnZGrp As Integer = cx.Count
        Dim kzCount As Integer
        If AnZGrp > 0 Then
            For i = 0 To AnZGrp - 1 Step 1
                If StopLoad Then Exit Sub

                Dim getit As Object = cx.Item(i)
                Dim grp As ZcadGroup = CType(getit, ZcadGroup)
                entAtt = Nothing

                Dim myNode As TreeNode = New TreeNode
                myNode.Text = grp.Name & " (" & txGroup & ")"
                myNode.Tag = grp.Handle
                ' The group's own handle goes into EntList at once, but its members are added only
                ' after GetContent below, so they still appear under this group node.
                EntList.Add(grp.Handle)

                Node.Nodes.Add(myNode)
                myNode.ImageIndex = 3
                myNode.SelectedImageIndex = 3
                ' Name prefixes are checked in the order SC_, SE, SN; only when none matches are
                ' the group's members scanned for a TELVOVAN_DEF reference.
                If grp.Name.StartsWith("SC_", StringComparison.Ordinal) Then
                    ChangeTreeItem(myNode, grp.Name, entAtt, 12, txGroup, False, "PRF")
                Else
                    If grp.Name.StartsWith("SE", StringComparison.Ordinal) Then
                        ChangeTreeItem(myNode, grp.Name, entAtt, 17, txGroup, False, "PRF")
                    ElseIf grp.Name.StartsWith("SN", StringComparison.Ordinal) Then
                        ChangeTreeItem(myNode, grp.Name, entAtt, 18, txGroup, False, "PRF")
                    Else
                        Dim GefundenAtt As Boolean = False
                        For Each ent In grp
                            If StopLoad Then Exit Sub

                            If ent.ObjectName = "AcDbBlockReference" Then
                                Dim objBR As ZcadBlockReference = CType(ent, ZcadBlockReference)
                                Select Case objBR.Name.ToUpper
                                    Case "TELVOVAN_DEF", "TELVOVAN_DEF2", "TELVOVAN_DEF3"
                                        If objBR.HasAttributes Then
                                            entAtt = objBR.GetAttributes
                                            For zähl As Integer = 0 To entAtt.Length - 1 Step 1
                                                If entAtt(zähl).Tagstring = "NAME" Then
                                                    strVal = entAtt(zähl).Textstring
                                                    ' The label takes the NAME value even when its
                                                    ' prefix matches none of the cases below.
                                                    myNode.Text = strVal & " (" & txGroup & ")"

                                                    If strVal.Length > 1 Then
                                                        ' Within one reference, the first NAME attribute
                                                        ' with a known prefix wins. weiter2 only ends that
                                                        ' reference, so a later member with a known prefix
                                                        ' replaces the earlier result. For example, NAME
                                                        ' "TR5" gives image 4.
                                                        If strVal.Substring(0, 2) = "GE" Then
                                                            ChangeTreeItem(myNode, strVal, entAtt, 8, txGroup, False, "PRF")
                                                            GefundenAtt = True
                                                            GoTo weiter2
                                                        ElseIf strVal.Substring(0, 2) = "BL" Then
                                                            ChangeTreeItem(myNode, strVal, entAtt, 5, txGroup, False, "PRF")
                                                            GefundenAtt = True
                                                            GoTo weiter2
                                                        ElseIf strVal.Substring(0, 2) = "GL" Then
                                                            ChangeTreeItem(myNode, strVal, entAtt, 9, txGroup, False, "PRF")
                                                            GefundenAtt = True
                                                            GoTo weiter2
                                                        ElseIf strVal.Substring(0, 2) = "TR" Then
                                                            ChangeTreeItem(myNode, strVal, entAtt, 4, txGroup, False, "PRF")
                                                            GefundenAtt = True
                                                            GoTo weiter2
                                                        ElseIf strVal.Substring(0, 2) = "PR" Then
                                                            ChangeTreeItem(myNode, strVal, entAtt, 10, txGroup, False, "PRF")
                                                            GefundenAtt = True
                                                            GoTo weiter2
                                                        ElseIf strVal.Substring(0, 2) = "LR" Then
                                                            ChangeTreeItem(myNode, strVal, entAtt, 15, txGroup, False, "PRF")
                                                            GefundenAtt = True
                                                            GoTo weiter2
                                                        ElseIf strVal.Substring(0, 2) = "FU" Then
                                                            ChangeTreeItem(myNode, strVal, entAtt, 11, txGroup, False, "PRF")
                                                            GefundenAtt = True
                                                            GoTo weiter2
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
weiter2:
                                End Select
                            End If
                        Next
                        ' With no known prefix the group gets image 19 and its own name. entAtt
                        ' may still hold the attributes of the last TELVOVAN_DEF reference seen,
                        ' so a PRF value can still appear.
                        If GefundenAtt = False Then
                            ChangeTreeItem(myNode, grp.Name, entAtt, 19, txGroup, False, "PRF")
                        End If
                    End If
                End If

                kzCount = 0
                ' First = True keeps member images out of ComboFilter; block references in groups
                ' count toward both TotalBlocks and TotalBlkGrp.
                kzCount = GetContent(myNode, grp, True)
                TotalBlocks += kzCount
                TotalBlkGrp += kzCount
                TotalGroups += 1

                ' Recording every member handle now makes the model-space pass skip these
                ' references. It also makes GetContent skip members of a later group that were
                ' already shown under an earlier group.
                For Each ob As Object In grp
                    EntList.Add(ob.Handle)
                Next
                ' One progress step per group, kept below Maximum.
                Dim newval = ProgressBar1.Value + 1
                If newval < ProgressBar1.Maximum Then
                    ProgressBar1.Value = newval
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Sets the node label to Objname, an optional attribute suffix and Type, for example "B1 - 100
    ''' (T)" when the PrfAtt attribute holds "100", and sets both images to ImageId. Unless NoCombo
    ''' is set, it records "ImageId;label" in ComboFilter once per distinct string, which is the
    ''' format FillComboFilter splits.
    ''' </summary>
    Private Sub ChangeTreeItem(ByVal tvNode As TreeNode, ByVal Objname As String, ByVal Attliste As Object, ByVal ImageId As Integer, Type As String, Optional ByVal NoCombo As Boolean = False, Optional ByVal PrfAtt As String = "PRF")
        Dim strPrf As String = GetPrf(Attliste, PrfAtt)

        If Not strPrf = "" Then
            tvNode.Text = Objname & " - " & strPrf & " (" & Type & ")"
        Else
            tvNode.Text = Objname & " (" & Type & ")"
        End If
        tvNode.ImageIndex = ImageId
        tvNode.SelectedImageIndex = ImageId
        If Not NoCombo Then
            Dim iName As String = GetItemName(ImageId)
            Dim element As String = ImageId.ToString & ";" & iName
            If Not ComboFilter.Contains(element) Then ComboFilter.Add(element)
        End If
    End Sub

    ''' <summary>
    ''' Maps image ids 4 to 20 to the label texts used in the filter combo; any other id, including
    ''' the generic 3, gives an empty string.
    ''' </summary>
    Private Function GetItemName(ImageId As Integer) As String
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
    ''' Returns the TextString of the first attribute whose TagString equals Str exactly, or an
    ''' empty string when the list is Nothing, empty or lacks that tag. The list is accessed
    ''' late-bound, so any array of attribute objects works.
    ''' </summary>
    Private Function GetPrf(Attliste As Object, Optional Str As String = "PRF") As String
        If Attliste Is Nothing Then Return ""
        If Attliste.Length > 0 Then
            For zähl As Integer = 0 To Attliste.Length - 1 Step 1
                If Attliste(zähl).Tagstring = Str Then
                    Return Attliste(zähl).Textstring
                End If
            Next
        End If

        Return ""
    End Function

#End Region

#End Region

End Class
