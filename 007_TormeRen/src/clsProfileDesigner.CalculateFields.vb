Option Explicit On
Option Strict Off

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Windows
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

#Disable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Disable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Disable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Disable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Disable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Disable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Disable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Disable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Disable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Disable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl


    ' Polyline of the selected boundary
    ' List of distances for the profiles

    ' Local language-dependent strings

    Private Sub CalculateFields()
        ' Calculate dimension and coordinates for current boundary (without 90 degrees profile)
        ' Bound1 Polyline of Outer Border and List (Space 'Einzug') for round polygon corners
        Dim Idx As Integer ' Image index
        Dim Col As System.Drawing.Color

        Dim Border As Double = 0 ' Last Dimension or seemless dimension
        Dim AnzSp As Double = 0 ' Number of dimensions
        Dim Anz As Integer ' Number of dimensions (Integer)
        Dim Grip As Double ' Length
        Dim Einzug As Double ' Indent at the ends
        Dim Monk1 As Integer = 0
        Dim Monk2 As Double = 0

        Idx = BildIndex()
        Einzug = Param5
        Grip = Param4

        If Not IsNothing(Bound1) Then
            Try
                ' Determine lower left and upper right corner point
                ' Put the coordinate in the Array()
                Dim Arr() As Double = Bound1.Coordinates
                ' Bound1 is an untyped Object, so Coordinates is read late-bound, which needs
                ' Option Strict Off.
                Dim x1 As Double = Arr(0)
                Dim x2 As Double = Arr(0)
                Dim y1 As Double = Arr(1)
                Dim y2 As Double = Arr(1)

                Dim aln As Integer ' Number of points in array
                ' Coordinates holds x,y pairs, so half its length is the vertex count.
                aln = (Arr.Length / 2)
                Dim Idev As Integer ' Counter
                Dim Zbx As Integer ' Subscript in the array
                For Idev = 0 To aln - 1
                    Zbx = Idev * 2 ' Calculate subscript
                    If Arr(Zbx) < x1 Then x1 = Arr(Zbx)
                    If Arr(Zbx + 1) < y1 Then y1 = Arr(Zbx + 1)
                    If Arr(Zbx) > x2 Then x2 = Arr(Zbx)
                    If Arr(Zbx + 1) > y2 Then y2 = Arr(Zbx + 1)
                Next

                ' Set gripleiste
                Dim Dia1 As Double

                ' Dia1 is added once per gap in every formula below. For image indexes above 4 it
                ' is the grip (Param4), otherwise the indent (Param5).
                If Idx > 4 Then ' for corner Einzug + Griffleiste
                    Dia1 = Grip
                Else ' For middle Griffleiste
                    Dia1 = Einzug
                End If

                ' Calculate Abstände and border
                ' TextBoxDist1.Text As variable
                If IsNumeric(TextBoxDist1.Text) Then AnzSp = Convert.ToDouble(TextBoxDist1.Text)

                ' The spacing runs along x only: the width of the bounding box.
                Dim missingDist1 As Double = x2 - x1

                Dim borderDist As Double = missingDist1 + Dia1
                Dim useBorderDist As Double = missingDist1
                ' Mode 0 works on borderDist (width plus one Dia1), modes 1 and 2 on the plain
                ' width, and mode 3 on the width less one Dia1.
                If ComboBox1.SelectedIndex = 3 Then
                    useBorderDist = missingDist1 - Dia1
                End If

                ' Anz is dblX rounded up, so in equal spacing no gap exceeds AnzSp. Example: width
                ' 1000, Dia1 20 and AnzSp 100 give borderDist 1020 and dblX 1020 / 120 = 8.5, so
                ' Anz is 9 and Idx2 is 8.
                Dim dblX As Double = borderDist / (AnzSp + Dia1)
                Dim intX As Integer = System.Math.Floor(dblX)

                If intX < dblX Then
                    Anz = intX + 1
                Else
                    Anz = intX
                End If

                Dim Idx2 As Integer = Anz - 1
                ReDim GlbList(Idx2)

                ' Combobox == 0 gleiche Abstände Jeweils Gripleisten Freie Fläche / Anzahl
                If ComboBox1.SelectedIndex = 0 Or Anz = 1 Then
                    ' Freie Fläche
                    Monk2 = borderDist / Anz - Dia1
                    ' Example: 1020 / 9 - 20 = 93.33 for all 9 gaps. Anz = 1 also lands here
                    ' whatever the mode, so a single gap never uses the fixed-distance formulas.
                    For Monk1 = 0 To Anz - 1
                        GlbList(Monk1) = Monk2
                    Next
                    TextBoxDim.Text = Anz.ToString & " x " & Math.Round(Monk2, 2).ToString()
                ElseIf ComboBox1.SelectedIndex = 1 Then
                    ' Case 1 = First distance variable, others fix
                    Monk2 = useBorderDist - Idx2 * (AnzSp + Dia1)

                    ' In the example Monk2 is 1000 - 8 * 120 = 40, giving 40 + 8 x 100. Mode 2
                    ' puts the same remainder last instead of first.
                    GlbList(0) = Monk2

                    For Monk1 = 1 To Anz - 1
                        GlbList(Monk1) = AnzSp
                    Next
                    TextBoxDim.Text = Math.Round(Monk2, 2).ToString() & " + " & Idx2.ToString & " x " & Math.Round(AnzSp, 2).ToString()

                ElseIf ComboBox1.SelectedIndex = 2 Then
                    ' Case 2 = First distance fix, others variable
                    Monk2 = useBorderDist - Idx2 * (AnzSp + Dia1)
                    For Monk1 = 0 To Anz - 2
                        GlbList(Monk1) = AnzSp
                    Next
                    GlbList(Anz - 1) = Monk2
                    TextBoxDim.Text = Idx2.ToString & " x " & Math.Round(AnzSp, 2).ToString() & " + " & Math.Round(Monk2, 2).ToString()

                ElseIf ComboBox1.SelectedIndex = 3 Then
                    ' Case 3 = First and last Einzug fix
                    ' Gripleiste plus ein Grip zu wenig => deshalb /2 rechnen
                    Monk2 = (useBorderDist - Idx2 * (AnzSp + Dia1)) / 2
                    ' Es passen rechnerisch beim letzten Grip kein AnzSp mehr hinein
                    If (Monk2 + Dia1) * 2 < AnzSp Then
                        ' Example: width 1000, Dia1 20 and AnzSp 100 give useBorderDist 980 and
                        ' Monk2 (980 - 8 * 120) / 2 = 10. Since (10 + 20) * 2 = 60 < 100, one grip
                        ' is dropped and Monk2 becomes (980 - 7 * 120) / 2 = 70, so the list is
                        ' 70, 7 x 100, 70.
                        Anz = Anz - 1   ' Ein Grip weniger
                        Idx2 = Idx2 - 1 ' Ein Abstand weniger
                        Monk2 = (useBorderDist - Idx2 * (AnzSp + Dia1)) / 2
                    End If

                    ' In mode 3 the list gets Anz + 1 entries (indexes 0 to Anz), one more than in
                    ' the other modes, because both ends carry their own gap.
                    ReDim GlbList(Anz)

                    GlbList(0) = Monk2
                    For Monk1 = 1 To Anz - 1
                        GlbList(Monk1) = AnzSp
                    Next
                    GlbList(Anz) = Monk2

                    TextBoxDim.Text = Math.Round(Monk2, 2).ToString() & " + " & Idx2.ToString & " x " & Math.Round(AnzSp, 2).ToString() & " + " & Math.Round(Monk2, 2).ToString()
                End If

                ' Only Monk2 is checked. A negative remainder means the fixed gaps do not fit, so
                ' drawing stays blocked until the input changes.
                If Monk2 < 0 Then
                    ButtonDraw.Enabled = False
                    TextBoxDim.BackColor = System.Drawing.Color.Red
                Else
                    ButtonDraw.Enabled = True
                    TextBoxDim.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
                End If


            Catch ex As System.Exception
                ButtonDraw.Enabled = False
                TextBoxDim.Text = ""
                TextBoxDim.BackColor = System.Drawing.Color.Red
            End Try
        End If

    End Sub

    Private Sub ButtonDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDraw.Click
        If IsNothing(TreeViewProfile.SelectedNode) Then
            Exit Sub
        End If
        ' Pass the maximum distance
        Dim txDist As String = (TextBoxDist1.Text)
        If Not IsNumeric(txDist) Then Exit Sub
        ' MaxDist and Profile90 are set before StartFillprf, so they are in place when it runs.
        MaxDist = Convert.ToDouble(txDist)
        '
        If CheckBox90.Checked Then
            Profile90 = True           ' Flag that pass the info if the profile is at 90 degrees
        Else
            Profile90 = False
        End If
        '
        StartFillprf()
        ' Clearing Bound1 turns CalculateFields into a no-op and forces a new boundary pick before
        ' the next draw. The settings stay disabled until then.
        Bound1 = Nothing    ' The polyline with the outer border is deleted
        GroupBoxSettings.Enabled = False
        ButtonDraw.Enabled = False
    End Sub

    Private Sub StartFillprf()
        Dim Dyn As Boolean = False
        If CheckBoxDyn.Checked = True Then
            Dyn = True
        End If


        ' GlbList is passed as last built by CalculateFields; in mode 3 it holds one more entry
        ' than there are middle gaps plus one.
        TelvovanFillprf(Profile, Param22, Param21, Param5, Param4, Param11, Param10, Param12, BildIndex(), 1, Param1, "0", "0", "0", Param14, Param15, Param16, Param17, Param18, Nothing, Dyn, Bound1, GlbList)
    End Sub
    Private Sub ComboBox1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDown
        ' If docked, enable KeepFocus to avoid losing focus while the list is open
        If Not psProfile.Dock.Equals(DockSides.None) Then
            psProfile.KeepFocus = True
        End If
    End Sub

    Private Sub ComboBox1_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDownClosed
        ' If docked, disable KeepFocus again after the list is closed
        If Not psProfile.Dock.Equals(DockSides.None) Then
            psProfile.KeepFocus = False
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Recalculation runs on a mode change and when focus leaves the distance box, not on every
        ' keystroke.
        CalculateFields()
    End Sub

    Private Sub TextBoxDist1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxDist1.Leave
        CalculateFields()
    End Sub

    Private Sub btnGetPoint2_Click(sender As System.Object, e As System.EventArgs) Handles btnGetPoint2.Click
        ' Initialize CAD
        AcInit()

        'Variable declaration
        Dim uMousePoint1 As Object = Nothing

        Common.Acad.Visible = True
        AcadActivate()

        Try
            ' If DrawBoundaryCom throws, Bound1 is not assigned and keeps whatever it held before.
            Bound1 = DrawBoundaryCom()
        Catch ex As System.Exception
        End Try

        If Not IsNothing(Bound1) Then ' If boundary polyline is present
            If CheckLayer("TELVOVAN_DEF", Common.AcDoc, False) Then ' Checks if TELVOVAN_DEF nel dwg altrimenti lo inserisce
                Bound1.Layer = "TELVOVAN_DEF"
            End If

            GroupBoxSettings.Enabled = True
            ButtonDraw.Enabled = True

            ' Calculate new dimensions
            CalculateFields()
        Else
            ' Without a boundary nothing can be calculated, so the settings and the draw button
            ' are disabled.
            MsgBox(txNoBoundary, MsgBoxStyle.Critical)
            GroupBoxSettings.Enabled = False
            ButtonDraw.Enabled = False
        End If
    End Sub

    '-----------------------------------'

    Public Sub SortNodes(ByVal NodesCollection As System.Windows.Forms.TreeNodeCollection, _
                         Optional ByVal Ascending As Boolean = True)
        ' Ubersetzt von einer VB-Codeseite.

        Dim i As Integer
        Dim j As Integer
        Dim Result As Integer

        Dim NodeFirst As TreeNode
        Dim NodeSecond As TreeNode

        ' i runs up to Count, but then j starts equal to i and the inner loop does not run, so no
        ' index goes past the end.
        For i = 0 To NodesCollection.Count
            j = NodesCollection.Count()
            Do While (j > i)
                j = j - 1
                NodeFirst = NodesCollection(i)
                NodeSecond = NodesCollection(j)
                ' CompareTo compares culture-sensitively. Only this collection level is sorted;
                ' child nodes keep their order.
                Result = NodeFirst.Text.CompareTo(NodeSecond.Text)
                'Einsortieren, je nach Sortierfolge.
                If (Ascending And (Result > 0)) _
                  Or (Not Ascending And (Result < 0)) Then
                    With NodesCollection
                        ' Both nodes are removed before reinserting, and the lower index i is
                        ' filled first, so j points to the right slot afterwards.
                        .Remove(NodeFirst)
                        .Remove(NodeSecond)
                        .Insert(i, NodeSecond)
                        .Insert(j, NodeFirst)
                    End With
                End If
            Loop
        Next

    End Sub

    Private Sub ButtonExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExpand.Click
        ' Collapse/Expand the details pane
        If SplitContainer1.Panel2Collapsed Then
            ' The menu check mark is kept in step with the pane here, because the menu handler
            ' calls this with Nothing arguments.
            SplitContainer1.Panel2Collapsed = False
            DetailbereichAnzeigenToolStripMenuItem.Checked = True
        Else
            SplitContainer1.Panel2Collapsed = True
            DetailbereichAnzeigenToolStripMenuItem.Checked = False
        End If
    End Sub

    Private Sub DetailbereichAnzeigenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetailbereichAnzeigenToolStripMenuItem.CheckedChanged
        ' Show/Hide the details pane
        If DetailbereichAnzeigenToolStripMenuItem.Checked And SplitContainer1.Panel2Collapsed Then
            ' ButtonExpand_Click changes Checked, which raises this handler again. The state then
            ' matches, so the Else branch ends the recursion.
            ButtonExpand_Click(Nothing, Nothing)
        ElseIf DetailbereichAnzeigenToolStripMenuItem.Checked = False And Not SplitContainer1.Panel2Collapsed Then
            ButtonExpand_Click(Nothing, Nothing)
        Else
        End If
    End Sub

    ' Value Preview show / hide
    Private Sub VorschauAnzeigenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VorschauAnzeigenToolStripMenuItem.CheckedChanged
        ' Show/Hide Value Preview
        If VorschauAnzeigenToolStripMenuItem.Checked = True Then
            Preview = True
        Else
            Preview = False
        End If

        ' If profiles found
        If TreeViewProfile.Nodes.Count > 0 Then
            ' The Preview choice is saved and the tree reloaded only when a profile node is
            ' selected; otherwise only the field changes.
            If TreeViewProfile.SelectedNode Is Nothing Then
            Else
                basRegistry.Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\Preview") = Preview.ToString
                ' Load Profile
                Fill_TreeViewProfile()
            End If
        End If
    End Sub

    Private Sub FavoritenAnzeigenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FavoritenAnzeigenToolStripMenuItem.CheckedChanged
        ' Show/Hide Favorites panel
        If FavoritenAnzeigenToolStripMenuItem.Checked And SplitContainerTv2.Panel1Collapsed Then
            SplitContainerTv2.Panel1Collapsed = False
        ElseIf FavoritenAnzeigenToolStripMenuItem.Checked = False And SplitContainerTv2.Panel1Collapsed = False Then
            SplitContainerTv2.Panel1Collapsed = True
        Else
        End If
    End Sub

    Private Sub WerkzeugkästenAnzeigenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WerkzeugkästenAnzeigenToolStripMenuItem.CheckedChanged
        ' Show/Hide toolboxes
        If WerkzeugkästenAnzeigenToolStripMenuItem.Checked = True Then
            ToolStrip1.Visible = True
            ToolStrip2.Visible = True
            ToolStrip3.Visible = True
            ' Visibility of the three tool strips is stored as the text "True" or "False" and read
            ' back as such.
            basRegistry.Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\Favorites") = "True"
            RestoreToolstrips(ToolStripContainer1)
        Else
            ToolStrip1.Visible = False
            ToolStrip2.Visible = False
            ToolStrip3.Visible = False
            basRegistry.Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\Favorites") = "False"
        End If
    End Sub

    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' Right mouse button in the profile tree
        ' If profiles found
        If TreeViewProfile.Nodes.Count > 0 Then
            ' If Profile selected
            If Not TreeViewProfile.SelectedNode Is Nothing Then
                ' Only nodes whose Tag contains "|" can be added to favourites. If no node is
                ' selected, the item keeps its previous Enabled state.
                If InStr(TreeViewProfile.SelectedNode.Tag, "|") > 0 Then
                    ZuFavoritenHinzufügenToolStripMenuItem.Enabled = True
                Else
                    ZuFavoritenHinzufügenToolStripMenuItem.Enabled = False
                End If
            End If
        End If
    End Sub

    Private Sub ZuFavoritenHinzufügenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZuFavoritenHinzufügenToolStripMenuItem.Click
        Dim Rows() As DataRow
        Dim CategoryID As Integer
        Dim ItemName As String
        Dim objNewRow As DataRow

        ' If profiles found
        If TreeViewProfile.Nodes.Count > 0 Then
            ' If Profile is selected
            If Not TreeViewProfile.SelectedNode Is Nothing Then
                CNode = TreeViewProfile.SelectedNode.Tag
                If InStr(CNode, "|") > 0 Then
                    ' The ID is the text after the first "|", so a Tag "A|42" gives 42. A
                    ' non-numeric tail throws here.
                    CategoryID = CLng(Mid(CNode, InStr(CNode, "|") + 1))
                    ItemName = TreeViewProfile.SelectedNode.Text

                    ' Check if the profile already exists
                    Rows = RsXml.Tables(0).Select("SubCategoryID=" & CategoryID.ToString)
                    ' Each SubCategoryID may appear only once in the favourites table; editing and
                    ' deleting rely on this by using Rows(0) only.
                    If Rows.Count > 0 Then
                        MsgBox(txAlready, MsgBoxStyle.SystemModal, txProfiledesigner)
                    Else
                        ' Add a new row in dataset
                        objNewRow = RsXml.Tables(0).NewRow()
                        objNewRow("SubCategoryID") = CategoryID
                        objNewRow("Name") = ItemName
                        objNewRow("ChangeDate") = Now
                        objNewRow("Usr") = Environment.UserName
                        ' The row is added, then the whole table is written with its schema, so
                        ' the column types survive a reload.
                        RsXml.Tables(0).Rows.Add(objNewRow)

                        ' Save XML file and reload favorites
                        RsXml.WriteXml(xmlDb, XmlWriteMode.WriteSchema)
                        LoadFavorites()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub BearbeitenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BearbeitenToolStripMenuItem.Click
        Dim Rows() As DataRow
        Dim CategoryID As Integer
        Dim ItemName As String, NewItemName As String

        ' If favorites found Then
        If ListViewFavorites.Items.Count > 0 Then
            ' If favorites = selected
            ' Get the category id of the selected favorite
            If ListViewFavorites.SelectedItems.Count > 0 Then
                CategoryID = CInt(ListViewFavorites.SelectedItems(0).Tag)

                ' Check if the profile exists
                Rows = RsXml.Tables(0).Select("SubCategoryID=" & CategoryID.ToString)
                If Rows.Count > 0 Then
                    ItemName = Rows(0).Item("Name")
                    NewItemName = InputBox(txEditName, txProfiledesigner, ItemName)
                    ' InputBox returns an empty string on Cancel, so cancelling and clearing the
                    ' name both leave the favourite unchanged.
                    If NewItemName <> "" Then
                        Rows(0).Item("Name") = NewItemName
                        Rows(0).Item("ChangeDate") = Now
                        Rows(0).Item("Usr") = Environment.UserName
                        ' Write XML file and reload favorites
                        RsXml.WriteXml(xmlDb, XmlWriteMode.WriteSchema)
                        LoadFavorites()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub LöschenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LöschenToolStripMenuItem.Click
        Dim Rows() As DataRow
        Dim CategoryID As Integer
        Dim CntLoop As Integer

        ' If Favorites found
        If ListViewFavorites.Items.Count > 0 Then
            ' If Favorites selection made
            If ListViewFavorites.SelectedItems.Count > 0 Then
                ' Ask for confirmation (Yes / No):
                ' Delete selected favorite
                If MsgBox(txDelete, vbSystemModal Or vbYesNo, txProfiledesigner) = vbYes Then
                    ' Loop on multi selections
                    For CntLoop = 0 To ListViewFavorites.SelectedItems.Count - 1
                        ' Get the selected item category id
                        CategoryID = CInt(ListViewFavorites.SelectedItems(CntLoop).Tag)

                        ' Select skips rows already marked deleted, and WriteXml leaves them out.
                        ' LoadFavorites runs only after the loop, so SelectedItems stays stable
                        ' while iterating.
                        Rows = RsXml.Tables(0).Select("SubCategoryID=" & CategoryID.ToString)
                        If Rows.Count > 0 Then
                            Rows(0).Delete()
                        End If
                    Next
                    ' Write XML file and reload Favorites
                    RsXml.WriteXml(xmlDb, XmlWriteMode.WriteSchema)
                    LoadFavorites()
                End If
            End If
        End If
    End Sub

    Private Sub ListViewFavorites_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListViewFavorites.MouseClick
        ' Mouse click of favorites listview
        Dim CategoryID As Integer

        Select Case e.Button
            ' left mouse click
            Case Windows.Forms.MouseButtons.Left
                ' If Favorites Found
                If ListViewFavorites.Items.Count > 0 Then
                    ' If a Favorite is selected
                    If ListViewFavorites.SelectedItems.Count > 0 Then
                        ' Get SubCategoryID and show in Statusbar
                        CategoryID = CInt(ListViewFavorites.SelectedItems(0).Tag)
                        ' Only a left click updates the status bar, and only when a favourite is
                        ' selected.
                        lblSubCategoryID.Text = CategoryID.ToString
                    End If
                End If
        End Select
    End Sub

    Private Sub ListViewFavorites_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewFavorites.SelectedIndexChanged
        ' Select favorites listview
    End Sub

    Private Sub cev_DrawingChanged(sender As Object, e As DocumentCollectionEventArgs) Handles cev.DrawingChanged
        ' The drawing switch is passed on as a parameterless event, so handlers must read the
        ' active document themselves.
        RaiseEvent DwgChanged()
    End Sub

    Public Delegate Sub DwgChangedEventHandler()
End Class
#Enable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Enable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Enable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Enable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Enable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Enable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Enable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Enable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Enable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
#Enable Warning BC42105 ' Funktionsergebnis kann nie verwendet werden, weil die Funktion kein Return-Value hat
