' Fills the object explorer tree on demand: expanding the Model node lists the drawing's groups
' and then every model-space block reference not already shown under a group, and expanding a
' block node lists the entities of its block definition. TreeViewObjectsExpand drives the load,
' GetGroups builds one node per group, and GetContent builds one node per entity. Both record
' handles in EntList so an entity already placed is skipped later. ChangeTreeItem sets each node's
' caption and icon from name prefixes and attributes, and adds each category to ComboFilter, which
' FillComboFilter later turns into combo items.
Imports GcadVbaLib

Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

    'nutzt TELVOVAN-Def und KT2-Attribut KOTE

    Private Sub TreeViewObjectsExpand(ByVal xNode As TreeNode)
        ' The expansion can be started from a worker thread, so the call is re-posted to the UI
        ' thread with the same node before any tree or progress bar control is touched.
        If InvokeRequired Then
            'the thread is calling us ;-)
            Invoke(New DelgTreeViewObjectsExpand(AddressOf TreeViewObjectsExpand), xNode)
            Return
        Else

            With xNode
                ' The Root node only holds the Model node and is never loaded lazily.
                If .Tag = "Root" Then Return
                Dim ss As GcadVbaLib.GcadSelectionSet = Nothing
                Try

                    Cursor = Cursors.WaitCursor
                    If .Tag <> "Root" Then
                        ' A node is only loaded while its first child is the "dummy" placeholder;
                        ' once it has been cleared and filled, expanding it again does nothing.
                        If .Nodes(0).Tag <> "dummy" Then Exit Sub
                        .Nodes.Clear()
                        'Root abgearbeitet, alle Gruppen, Blöcke und andere auswerten, die nicht in Gruppen sind (Kopien)
                        If .Tag = "Model" Then
                            ' The selection set name is built from the time of day, and the set is
                            ' deleted on every path below (or in Finally), so repeated expansions
                            ' do not collide on a name that is still in use.
                            ss = MyDoc.SelectionSets.Add(TimeOfDay & "Ent")
                            Dim Filter(1) As Short
                            Dim TextValue(1) As Object
                            ' DXF group code 0 filters on entity type and group code 67 on the
                            ' space flag, where 0 means model space, so the set holds only
                            ' model-space block references.
                            Filter(0) = 0 : TextValue(0) = "INSERT"
                            Filter(1) = 67 : TextValue(1) = 0 'frei
                            ss.Select(GcadVbaLib.GcSelect.gcSelectionSetAll, , , Filter, TextValue)
                            ' The progress bar range is the number of block references found;
                            ' GetGroups and GetContent both step it, and neither lets Value reach
                            ' Maximum.
                            Dim Index As Integer = ss.Count
                            ProgressBar1.Maximum = Index
                            ProgressBar1.Step = 1
                            ProgressBar1.Value = 0
                            ' GetGroups must run first, because it fills EntList with group and
                            ' member handles, and GetContent then skips those entities so blocks
                            ' that belong to a group are not listed twice.
                            GetGroups(xNode)
                            ' A cancelled load deletes the selection set at once and leaves only
                            ' the group nodes built so far.
                            If StopLoad Then
                                ProgressBar1.Value = 0
                                ss.Delete()
                                ss = Nothing
                                Exit Sub
                            End If
                            'Get AufrufBlöcke die noch nicht in einer Gruppe erfaßt wurden
                            '(Kopien+andere)

                            Dim BlockCount As Integer = 0

                            ' The return value counts only block references, so other entity types
                            ' still get nodes but do not raise TotalBlocks.
                            BlockCount = GetContent(xNode, ss)
                            TotalBlocks = TotalBlocks + BlockCount
                            ss.Delete()
                            ss = Nothing
                            ' TotalBlkGrp is the part of TotalBlocks found inside groups, and both
                            ' totals keep growing on each Model expansion because nothing here
                            ' resets them.
                            Label1.Text = txTotalBlocks & ": " & TotalBlocks.ToString & " (" & txThereOf & ": " & _
                            TotalBlkGrp.ToString & " )"
                            Label2.Text = txTotalGrp & ": " & TotalGroups.ToString
                            If StopLoad Then
                                ProgressBar1.Value = 0
                                Exit Sub
                            End If

                            TreeViewObjects.Sort()
                        Else
                            'Blöcke der ersten Ebene andere
                            Dim xtag As String = xNode.Tag
                            ' Every non-root, non-Model node carries an entity handle as its Tag,
                            ' so the handle is turned back into the drawing object here.
                            Dim xentity As GcadEntity = MyDoc.HandleToObject(xtag)
                            If xentity.ObjectName = "AcDbBlockReference" Then
                                Dim MyBlockRef As GcadBlockReference = xentity
                                Dim instBlock As GcadBlock = MyDoc.Blocks.Item(MyBlockRef.Name)
                                Dim currentEntity As GcadEntity
                                ' The block definition's entities are copied into an array so
                                ' GetContent can take the same For Each path it uses for selection
                                ' sets and groups; First stays False, so the categories found here
                                ' are added to the filter list.
                                Dim myEntities() As Object = {}
                                Dim n As Integer = 0
                                For Each currentEntity In instBlock
                                    ReDim Preserve myEntities(n)
                                    myEntities(n) = currentEntity
                                    n = n + 1
                                Next
                                ' An empty block definition leaves the node with no children after
                                ' the placeholder was cleared.
                                If myEntities.Count > 0 Then

                                    GetContent(xNode, myEntities)

                                End If
                            End If

                            TreeViewObjects.Sort()
                        End If


                        ' The node is expanded and scrolled into view only after its children
                        ' exist, so the new entries are shown in the sorted order.
                        .Expand()
                        .EnsureVisible()

                    End If

                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.SystemModal)
                Finally
                    Cursor = Cursors.Default
                    ' This covers an exception thrown after the selection set was created; the
                    ' normal and cancel paths have already set ss to Nothing, so it is not deleted
                    ' twice.
                    If ss IsNot Nothing Then
                        Try
                            ss.Delete()
                        Catch
                        End Try
                    End If
                End Try
            End With
        End If
        Return
    End Sub

    ''' <summary>
    ''' Rebuilds the combo box from the "id;name" strings gathered by ChangeTreeItem and preselects
    ''' the entry whose id matches ImageId. With fewer than two categories it shows txNoObjects and
    ''' returns False.
    ''' </summary>
    Private Function FillComboFilter(ByVal Cmb As ComboBox) As Boolean
        Cmb.Items.Clear()
        Dim Selected As Integer = 0
        Dim i As Integer
        ' A single category is treated like none, because there would be nothing to choose
        ' between.
        If ComboFilter.Count > 1 Then
            Dim Filteritem As MyComboitem
            For i = 0 To ComboFilter.Count - 1
                Dim xItem As String = ComboFilter.Item(i)
                Dim xId As Integer
                ' The id is the text before the first semicolon, so "14;Quo" gives 14. Every entry
                ' written by ChangeTreeItem has that semicolon; an entry without one would make
                ' Substring throw.
                xId = Convert.ToInt32(xItem.Substring(0, xItem.IndexOf(";")))
                Dim xName As String = xItem.Substring(xItem.IndexOf(";") + 1)
                Filteritem = New MyComboitem(xId, xName, Nothing, 0)
                Cmb.Items.Add(Filteritem)
                ' If no entry matches ImageId, Selected stays 0 and the first item is selected.
                If xId = ImageId Then
                    Selected = i
                End If
            Next
            Cmb.SelectedIndex = Selected
            Return True
        Else
            MsgBox(txNoObjects, MsgBoxStyle.SystemModal)
            Return False
        End If
    End Function


    ''' <summary>
    ''' Adds a child node under Node for each entity in ELIST whose handle is not in EntList,
    ''' classifies block references by name and attributes, and returns how many block references it
    ''' added. First is passed on to ChangeTreeItem as NoCombo, so members listed under a group add
    ''' no filter entries.
    ''' </summary>
    Private Function GetContent(ByVal Node As TreeNode, ByVal ELIST As Object, Optional ByVal First As Boolean = False) As Integer
        Dim MyAttlist As Object = Nothing
        Dim ent As GcadEntity
        Dim ObjName As String = txBlock
        Dim n As Integer = 0
        For Each ent In ELIST
            ' EntList grows with each group in GetGroups, so an entity that belongs to two groups
            ' appears only under the first one listed.
            If EntList.Contains(ent.Handle) Then
            Else
                Dim MyNode As New TreeNode
                MyNode.Text = ent.ObjectName
                MyNode.Tag = ent.Handle
                Node.Nodes.Add(MyNode)
                ' Each new node gets a placeholder child, matching the "dummy" check in
                ' TreeViewObjectsExpand, so it can be loaded lazily when the user expands it.
                AddDummyNode(MyNode)
                MyNode.ImageIndex = 3
                MyNode.SelectedImageIndex = 3
                If ent.ObjectName = "AcDbBlockReference" Then

                    Dim myentry As GcadBlockReference = ent
                    ' ObjName holds the caption suffix and is reused for every later
                    ' ChangeTreeItem call on this entity.
                    If myentry.IsDynamicBlock Then
                        ObjName = txDynBlock
                    Else
                        ObjName = txBlock
                    End If
                    ' n is incremented before any category test, so every listed block reference
                    ' counts, including those that leave the loop early through Continue For or
                    ' GoTo.
                    n = n + 1
                    If myentry.EffectiveName.Contains("Dyn_") Then
                        Debug.Print(myentry.EffectiveName)
                    End If

                    MyNode.Text = myentry.EffectiveName & " (" & ObjName & ")"
                    MyNode.Tag = myentry.Handle
                    ' Every block reference first gets the generic Block icon 16; the tests below
                    ' overwrite the caption and icon when a more specific category matches.
                    ChangeTreeItem(MyNode, myentry.EffectiveName, Nothing, 16, ObjName, First)

                    Dim myBlock As GcadBlock = MyDoc.Blocks.Item(myentry.Name)

                    ' The length tests keep Substring in range: a name must have at least 4
                    ' characters for the "SGIR" test and at least 3 for the "SC_" test.
                    If myentry.EffectiveName.Length > 3 Then
                        'Handling Sagen und IRM
                        If myentry.EffectiveName.Substring(0, 4) = "SGIR" Then
                            If myentry.HasAttributes Then
                                MyAttlist = myentry.GetAttributes
                                ChangeTreeItem(MyNode, myentry.EffectiveName, MyAttlist, 6, ObjName, First)
                                Continue For
                            End If
                        End If
                    End If
                    If myentry.EffectiveName.Length > 2 Then
                        'BLom-Handling
                        If myentry.EffectiveName.Substring(0, 3) = "SC_" Then
                            If myentry.HasAttributes Then
                                MyAttlist = myentry.GetAttributes
                                ChangeTreeItem(MyNode, myentry.EffectiveName, MyAttlist, 13, ObjName, First, "Txt")
                                Continue For
                            End If
                        End If
                    End If
                    If myentry.HasAttributes Then
                        MyAttlist = myentry.GetAttributes
                        'Blockattribute auf KOTE prüfen
                        For Z As Integer = 0 To MyAttlist.Length - 1
                            If MyAttlist(Z).Tagstring = "KOTE" Then
                                ChangeTreeItem(MyNode, myentry.EffectiveName, MyAttlist, 14, ObjName, First)
                                GoTo NextEntity
                            End If
                        Next
                    End If

                    '19.02.2014: erst Gruppenmitglieder zählen
                    Dim NumberGroupEntities As Integer = 0
                    ' Only block references inside the definition are counted; the result decides
                    ' whether a "GE" name is treated as a profile below.
                    For Each xEntity As GcadEntity In myBlock
                        If xEntity.ObjectName = "AcDbBlockReference" Then
                            NumberGroupEntities = NumberGroupEntities + 1
                        End If
                    Next

                    ' There is no exit after a match, so when several TELVOVAN blocks are nested
                    ' the last matching NAME sets the category.
                    For Each xEntity As GcadEntity In myBlock
                        If xEntity.ObjectName = "AcDbBlockReference" Then

                            Dim xBlockRef As GcadVbaLib.GcadBlockReference = xEntity

                            Dim CheckBlockName As String = xBlockRef.Name.ToUpper
                            ' The block name is upper-cased before comparing, so TELVOVAN_Def in
                            ' any case matches; the EffectiveName prefix checks above are
                            ' case-sensitive.
                            If _
                                CheckBlockName = "TELVOVAN_DEF" Or CheckBlockName = "TELVOVAN_DEF2" Or _
                                CheckBlockName = "TELVOVAN_DEF3" Then
                                Dim xtext As String

                                If xBlockRef.HasAttributes Then
                                    MyAttlist = xBlockRef.GetAttributes

                                    For z As Integer = 0 To MyAttlist.Length - 1
                                        If MyAttlist(z).Tagstring = "NAME" Then
                                            xtext = MyAttlist(z).Textstring
                                            If xtext.Length > 1 Then
                                                Dim xTextS As String = xtext.Substring(0, 2)
                                                ' A definition with exactly one nested block
                                                ' reference whose NAME starts with "GE" is shown as
                                                ' a profile. For example, NAME "GE120" with one
                                                ' nested block gives icon 10, while the same NAME
                                                ' alongside two nested blocks matches no branch and
                                                ' keeps icon 16.
                                                If NumberGroupEntities = 1 And xTextS = "GE" Then
                                                    xTextS = "PR"
                                                End If
                                                If xTextS = "PR" Then

                                                    ChangeTreeItem(MyNode, myentry.EffectiveName, MyAttlist, 10, ObjName, First)

                                                ElseIf xTextS = "SG" Then

                                                    ChangeTreeItem(MyNode, myentry.EffectiveName, MyAttlist, 6, ObjName, First)

                                                ElseIf xTextS = "BL" Then

                                                    ChangeTreeItem(MyNode, myentry.EffectiveName, MyAttlist, 10, ObjName, First)

                                                ElseIf xTextS = "GL" Then

                                                    ChangeTreeItem(MyNode, myentry.EffectiveName, MyAttlist, 9, ObjName, First)

                                                ElseIf xTextS = "KP" Then

                                                    ChangeTreeItem(MyNode, myentry.EffectiveName, MyAttlist, 20, ObjName, First)

                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Next
                End If

                ' The bar is only stepped while the loader thread runs, and it stops one short of
                ' Maximum, so a value can never be set past the range.
                If ThreadWorking Then
                    Dim ProgressBarValue As Integer = ProgressBar1.Value + 1
                    If ProgressBarValue < ProgressBar1.Maximum Then
                        ProgressBar1.Value = ProgressBarValue
                        ProgressBar1.Update()
                        ProgressBar1.Refresh()
                    End If
                End If
            End If

NextEntity:
        Next
        ' For example, a list of five block references and two lines returns 5, even though seven
        ' nodes are added.
        Return n
    End Function

    ''' <summary>
    ''' Adds one node per drawing group under Node, chooses the group's icon from its name or from a
    ''' nested TELVOVAN_DEF block's NAME attribute, lists the group's members through GetContent,
    ''' and then records all member handles in EntList for the later model-space pass.
    ''' </summary>
    Private Sub GetGroups(ByVal Node As TreeNode)
        'TELVOVAN_Def in Block TELVOVAN_Def oder TELVOVAN_Def2
        Dim NG As Integer
        Dim MyAttlist As Object = Nothing

        NG = MyDoc.Groups.Count
        If NG > 0 Then
            For Idx = 0 To NG - 1
                If StopLoad Then Exit For
                Dim xGroup As GcadGroup
                MyAttlist = Nothing
                xGroup = MyDoc.Groups.Item(Idx)
                Dim NewNode As New TreeNode
                NewNode.Text = xGroup.Name & " (" & txGroup & ")"
                NewNode.Tag = xGroup.Handle
                ' The group's own handle goes into EntList as well, so GetContent never lists the
                ' group object as an entity.
                EntList.Add(xGroup.Handle)
                Node.Nodes.Add(NewNode)
                NewNode.ImageIndex = 3
                NewNode.SelectedImageIndex = 3
                ' Name prefixes are tested before members are scanned: "SC_" gives 12, "SE" gives
                ' 17 and "SN" gives 18, and for these the attributes stay Nothing, so the caption
                ' has no PRF part.
                If xGroup.Name.Length > 2 AndAlso xGroup.Name.Substring(0, 3) = "SC_" Then
                    ChangeTreeItem(NewNode, xGroup.Name, MyAttlist, 12, txGroup)
                Else

                    If xGroup.Name.Length > 1 AndAlso xGroup.Name.Substring(0, 2) = "SE" Then
                        ChangeTreeItem(NewNode, xGroup.Name, MyAttlist, 17, txGroup)

                    ElseIf xGroup.Name.Length > 1 AndAlso xGroup.Name.Substring(0, 2) = "SN" Then
                        ChangeTreeItem(NewNode, xGroup.Name, MyAttlist, 18, txGroup)
                    Else

                        Dim HasAttributes As Boolean = False

                        'kann aus mehreren Blöcken bestehen evtl. zu unterschiedlichen Kategorien
                        '(Plate, Glass); in diesem Fall nur den ersten verfügbaren Block auswerten.

                        For Each xEntity As GcadEntity In xGroup

                            ' Cancelling here leaves the whole method, so this group's node stays
                            ' without members or a final icon and is not counted in the totals.
                            If StopLoad Then Exit Sub

                            If xEntity.ObjectName = "AcDbBlockReference" Then

                                Dim xBlockRef As GcadVbaLib.GcadBlockReference = xEntity

                                Dim CheckBlockName As String = xBlockRef.Name.ToUpper
                                If _
                                    CheckBlockName = "TELVOVAN_DEF" Or CheckBlockName = "TELVOVAN_DEF2" Or _
                                    CheckBlockName = "TELVOVAN_DEF3" Then
                                    Dim xtext As String

                                    If xBlockRef.HasAttributes Then
                                        MyAttlist = xBlockRef.GetAttributes

                                        For z As Integer = 0 To MyAttlist.Length - 1
                                            If MyAttlist(z).Tagstring = "NAME" Then
                                                xtext = MyAttlist(z).Textstring
                                                ' The caption takes the NAME value even when its
                                                ' prefix matches no category, so a group can show
                                                ' that name together with the fallback icon 19.
                                                NewNode.Text = xtext & " (" & txGroup & ")"
                                                If xtext.Length > 1 Then
                                                    If xtext.Substring(0, 2) = "GE" Then

                                                        ChangeTreeItem(NewNode, xtext, MyAttlist, 8, txGroup)
                                                        HasAttributes = True
                                                        ' Exit For leaves only the attribute loop; the loop
                                                        ' over group members keeps running, so a later
                                                        ' TELVOVAN block can call ChangeTreeItem again.
                                                        Exit For

                                                    ElseIf xtext.Substring(0, 2) = "BL" Then

                                                        ChangeTreeItem(NewNode, xtext, MyAttlist, 5, txGroup)
                                                        HasAttributes = True
                                                        Exit For

                                                    ElseIf xtext.Substring(0, 2) = "GL" Then

                                                        ChangeTreeItem(NewNode, xtext, MyAttlist, 9, txGroup)
                                                        HasAttributes = True
                                                        Exit For

                                                    ElseIf xtext.Substring(0, 2) = "TR" Then

                                                        ChangeTreeItem(NewNode, xtext, MyAttlist, 4, txGroup)
                                                        HasAttributes = True
                                                        Exit For

                                                    ElseIf xtext.Substring(0, 2) = "PR" Then
                                                        ChangeTreeItem(NewNode, xtext, MyAttlist, 10, txGroup)
                                                        HasAttributes = True
                                                        Exit For

                                                    ElseIf xtext.Substring(0, 2) = "LR" Then
                                                        ChangeTreeItem(NewNode, xtext, MyAttlist, 15, txGroup)
                                                        HasAttributes = True
                                                        Exit For
                                                    ElseIf xtext.Substring(0, 2) = "FU" Then
                                                        ChangeTreeItem(NewNode, xtext, MyAttlist, 11, txGroup)
                                                        HasAttributes = True
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                End If

                            End If
                        Next
                        ' Fallback for groups where no TELVOVAN NAME prefix matched; MyAttlist may
                        ' still hold the last attribute list read, so a PRF value from it can
                        ' still appear in the caption.
                        If Not HasAttributes Then

                            ChangeTreeItem(NewNode, xGroup.Name, MyAttlist, 19, txGroup)

                        End If
                    End If

                End If
                Dim BlockCount As Integer = 0

                ' First is True here, so the members' categories are not added to the filter combo
                ' list; only the group's own category is.
                BlockCount = GetContent(NewNode, xGroup, True)
                TotalBlocks = TotalBlocks + BlockCount
                TotalBlkGrp = TotalBlkGrp + BlockCount
                TotalGroups = TotalGroups + 1


                ' Member handles are added only after GetContent has run, so the members still
                ' appear under this group but are skipped by every later group and by the
                ' model-space pass.
                For Each itm In xGroup
                    EntList.Add(itm.Handle)
                Next
                ' The bar steps once per group on the same scale as the model-space blocks, and is
                ' again kept below Maximum.
                Dim ProgressBarValue As Integer = ProgressBar1.Value + 1
                If ProgressBarValue < ProgressBar1.Maximum Then
                    ProgressBar1.Value = ProgressBarValue
                End If

            Next

        End If


    End Sub

    ''' <summary>
    ''' Sets the caption as "Objname - PRF (Type)", or "Objname (Type)" when the attribute named by
    ''' PrfAtt is missing or empty, and sets both icon indexes to ImageId. Unless NoCombo is set, it
    ''' adds "ImageId;name" to ComboFilter at most once; for example, ImageId 9 adds "9;" &amp;
    ''' txGlass.
    ''' </summary>
    Private Sub ChangeTreeItem(ByVal tvNode As TreeNode, ByVal Objname As String, ByVal Attliste As Object, _
                               ByVal ImageId As Integer, ByVal Type As String, Optional ByVal NoCombo As Boolean = False, _
                               Optional ByVal PrfAtt As String = "PRF")
        Dim xPRF As String = GetPrf(Attliste, PrfAtt)
        If xPRF <> "" Then
            tvNode.Text = Objname & " - " & xPRF & " (" & Type & ")"
        Else
            tvNode.Text = Objname & " (" & Type & ")"
        End If
        tvNode.ImageIndex = ImageId
        tvNode.SelectedImageIndex = ImageId
        ' The Contains check compares the full "id;name" string, so each category appears only
        ' once however many nodes use it.
        If Not NoCombo Then
            Dim ImageName As String = GetItemName(ImageId)
            Dim xItem As String = ImageId.ToString & ";" & ImageName
            If Not ComboFilter.Contains(xItem) Then
                ComboFilter.Add(xItem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps an icon index to its display text for the filter list; any index not listed, such as 3
    ''' or 16's neighbours outside 4–20, returns an empty string.
    ''' </summary>
    Private Function GetItemName(ByVal ImageId As Integer) As String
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
    ''' Returns the Textstring of the first attribute whose Tagstring equals Str. It returns an
    ''' empty string when the list is Nothing, empty, or has no such tag, which ChangeTreeItem
    ''' treats as no PRF value.
    ''' </summary>
    Private Function GetPrf(ByVal Attliste As Object, Optional Str As String = "PRF") As String
        If Attliste IsNot Nothing Then
            If Attliste.Length > 0 Then
                For Z As Integer = 0 To Attliste.Length - 1
                    If Attliste(Z).Tagstring = Str Then
                        Return Attliste(Z).Textstring
                    End If
                Next
            End If
        End If
        Return ""
    End Function

End Class
