' Lays out spacings for profiles placed along a boundary picked in the CAD drawing, and manages a
' favorites list and the panel layout of the designer control. btnGetPoint2_Click obtains Bound1
' and calls CalculateFields, which measures the boundary's horizontal extent, divides it into
' gaps, stores them in GlbList and shows them in TextBoxDim. ButtonDraw_Click then hands Bound1
' and GlbList to TelvovanFillprf through StartFillprf and clears Bound1, so each drawing needs a
' freshly picked boundary. Favorites are rows of RsXml.Tables(0) keyed by SubCategoryID; each
' change is written to xmlDb and LoadFavorites is called to refresh the list.
Imports System.ComponentModel
Imports GrxCAD.ApplicationServices


Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Recomputes the gap list from Bound1, the distance text and the ComboBox1 mode (0 equal gaps,
    ''' 1 remainder first, 2 remainder last, 3 remainder split over both ends), and enables drawing
    ''' only when the remainder is not negative.
    ''' </summary>
    Private Sub CalculateFields()

        Dim ProfileCount As Integer
        Dim DistCount As Integer
        Dim DistLength As Double = 0.0
        Dim PrfWidth As Double
        Dim PrfLength As Double

        DistLength = 0.0
        ProfileCount = BildIndex()
        PrfLength = Param5
        PrfWidth = Param4
        DistCount = 0
        Dim Rest As Double = 0.0
        Dim i As Integer
        Dim l As Double
        Dim r As Double
        Dim D As Double
        Dim c As Double
        Dim PrfBottom As Double
        Dim PrfTop As Double
        Dim PrfLeft As Double
        Dim PrfRight As Double
        Dim dist As Double

        ' Without a boundary nothing changes; a CAD exception inside the block is swallowed,
        ' leaving GlbList and TextBoxDim as they were.
        If Not IsNothing(Bound1) Then
            Try
                ' Coordinates is read as flat x,y pairs, so the loop below finds the bounding box
                ' of the boundary vertices.
                Dim Coords() As Double = Bound1.Coordinates
                PrfLeft = Coords(0)
                PrfRight = Coords(0)
                PrfBottom = Coords(1)
                PrfTop = Coords(1)
                Dim Length As Integer = CInt(Coords.Length / 2)
                For i = 0 To Length - 1
                    Dim Index As Integer = i * 2
                    If (Coords(Index) < PrfLeft) Then PrfLeft = Coords(Index)
                    If (Coords(Index + 1) < PrfBottom) Then PrfBottom = Coords(Index + 1)
                    If (Coords(Index) > PrfRight) Then PrfRight = Coords(Index)
                    If (Coords(Index + 1) > PrfTop) Then PrfTop = Coords(Index + 1)
                Next
                ' dist is the width added to every gap below; Param4 is used when BildIndex
                ' returns more than 4, otherwise Param5.
                If ProfileCount > 4 Then
                    dist = PrfWidth
                Else
                    dist = PrfLength
                End If

                ' A non-numeric entry leaves DistLength at 0, so every step below is dist alone.
                If IsNumeric(TextBoxDist1.Text) Then
                    DistLength = Convert.ToDouble(TextBoxDist1.Text)
                End If
                l = PrfRight - PrfLeft
                r = l + dist
                D = l
                ' Only the split mode takes one dist off the run, since a remainder sits at each
                ' end.
                If ComboBox1.SelectedIndex = 3 Then D = l - dist

                ' The count is c rounded up: with l=1000, dist=50, DistLength=200, r=1050 and
                ' c=1050/250=4.2, giving DistCount 5.
                c = r / (DistLength + dist)
                Dim Counter As Integer = Math.Floor(c)
                If Counter < c Then
                    DistCount = Counter + 1
                Else
                    DistCount = Counter
                End If

                ReDim GlbList(DistCount - 1)
                Dim AD As Integer = DistCount - 1
                ' Equal gaps: with the numbers above, Rest = 1050/5 - 50 = 160, shown as "5 x
                ' 160". A single gap always takes this branch.
                If (ComboBox1.SelectedIndex = 0) Or (DistCount = 1) Then
                    Rest = r / DistCount - dist
                    For i = 0 To DistCount - 1
                        GlbList(i) = Rest
                    Next
                    TextBoxDim.Text = DistCount.ToString & " x " & Math.Round(Rest, 2).ToString
                ElseIf ComboBox1.SelectedIndex = 1 Then
                    ' The remainder is what is left of D after AD full steps: with l=1100,
                    ' dist=50, DistLength=200, DistCount is 5, AD is 4 and Rest = 1100 - 4*250 =
                    ' 100, shown as "100 + 4 x 200".
                    Rest = D - AD * (DistLength + dist)
                    GlbList(0) = Rest
                    For i = 1 To DistCount - 1
                        GlbList(i) = DistLength
                    Next
                    TextBoxDim.Text = Math.Round(Rest, 2).ToString & " + " & AD.ToString & " x " & Math.Round(DistLength, 2).ToString
                ElseIf ComboBox1.SelectedIndex = 2 Then
                    ' Same remainder as mode 1, but placed in the last slot instead of the first.
                    Rest = D - AD * (DistLength + dist)
                    For i = 0 To DistCount - 2
                        GlbList(i) = DistLength
                    Next
                    GlbList(DistCount - 1) = Rest
                    TextBoxDim.Text = AD.ToString & " x " & Math.Round(DistLength, 2).ToString & " + " & Math.Round(Rest, 2).ToString
                ElseIf ComboBox1.SelectedIndex = 3 Then
                    ' With l=1100, D=1050 and Rest=(1050-1000)/2=25; since (25+50)*2=150 is below
                    ' 200, one step is dropped and Rest becomes (1050-750)/2=150.
                    Rest = (D - AD * (DistLength + dist)) / 2
                    If (Rest + dist) * 2 < DistLength Then
                        DistCount = DistCount - 1
                        AD = AD - 1
                        Rest = (D - AD * (DistLength + dist)) / 2
                    End If
                    ' This mode needs DistCount+1 entries, one remainder at each end, e.g. 150,
                    ' 200, 200, 200, 150.
                    ReDim GlbList(DistCount)
                    GlbList(0) = Rest
                    For i = 1 To DistCount - 1
                        GlbList(i) = DistLength
                    Next
                    GlbList(DistCount) = Rest
                    TextBoxDim.Text = Math.Round(Rest, 2).ToString & " + " & AD.ToString & " x " & Math.Round(DistLength, 2).ToString & " + " & Math.Round(Rest, 2).ToString
                End If
                ' A negative remainder means the steps overrun the boundary, so drawing is blocked
                ' and the result is marked red.
                If Rest < 0 Then
                    ButtonDraw.Enabled = False
                    TextBoxDim.BackColor = Color.Red
                Else
                    ButtonDraw.Enabled = True
                    TextBoxDim.BackColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
                End If

            Catch ex As GrxCAD.Runtime.Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Requires a selected profile node and a numeric distance; afterwards Bound1 is cleared and
    ''' settings and drawing are disabled until a new boundary is picked.
    ''' </summary>
    Private Sub ButtonDraw_Click(sender As Object, e As EventArgs)

        Dim DistEntry As String

        If IsNothing(Me.TreeViewProfile.SelectedNode) Then Exit Sub

        DistEntry = TextBoxDist1.Text

        If Not IsNumeric(DistEntry) Then
            Exit Sub
        End If

        TelvovanProfil.MaxDist = Convert.ToDouble(DistEntry)
        If CheckBox90.Checked Then
            TelvovanProfil.Profile90 = True
        Else
            TelvovanProfil.Profile90 = False
        End If

        StartFillprf()

        Bound1 = Nothing
        GroupBoxSettings.Enabled = False
        ButtonDraw.Enabled = False
    End Sub

    Private Sub StartFillprf()

        Dim DynBlocks As Boolean = False

        If CheckBoxDyn.Checked Then
            DynBlocks = True
        End If

        ' Bound1 and GlbList come straight from the last CalculateFields run, so that run must
        ' match the current boundary and settings.
        TelvovanProfil.TelvovanFillprf(Profile, Param22, Param21,
                    Param5, Param4, Param11, Param10, Param12,
                    BildIndex(), 1, Param1, "0", "0", "0",
                    CInt(Param14), CInt(Param15), CInt(Param16), Param17, Param18,
                    Nothing, DynBlocks, Bound1, GlbList)
    End Sub

    Private Sub ComboBox1_DropDown(sender As Object, e As EventArgs)
        ' While the list is open, psProfile keeps focus whenever its Dock value is not 0, and is
        ' released again in DropDownClosed.
        If Not psProfile.Dock.Equals(0) Then psProfile.KeepFocus = True
    End Sub

    Private Sub ComboBox1_DropDownClosed(sender As Object, e As EventArgs)
        If Not psProfile.Dock.Equals(0) Then psProfile.KeepFocus = False
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' A change of mode recomputes the gaps at once.
        CalculateFields()
    End Sub

    Private Sub TextBoxDist1_Leave(sender As Object, e As EventArgs)
        ' The distance is recomputed on leaving the box, not on every keystroke.
        CalculateFields()
    End Sub

    Private Sub btnGetPoint2_Click(sender As Object, e As EventArgs)

        Dim pt1 As Object = Nothing

        AcInit()
        Acad.Visible = True

        AcadActivate()
        Try
            ' A CAD exception leaves Bound1 with whatever value it held before.
            Bound1 = DrawBoundaryCom()
        Catch ex As GrxCAD.Runtime.Exception
        End Try

        If Not IsNothing(Bound1) Then
            ' The boundary is moved to TELVOVAN_DEF only when CheckLayer reports that layer.
            If CheckLayer("TELVOVAN_DEF", AcDoc, False) Then
                Bound1.Layer = "TELVOVAN_DEF"
            End If
            GroupBoxSettings.Enabled = True
            ButtonDraw.Enabled = True
            ' Settings are enabled before the calculation so its result can immediately enable or
            ' block drawing.
            CalculateFields()
        Else
            MsgBox(txNoBoundary, MsgBoxStyle.Critical)
            GroupBoxSettings.Enabled = False
            ButtonDraw.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Selection-style sort: for each position i, every later node is compared from the end back,
    ''' and a node that sorts before node i is swapped into position i.
    ''' </summary>
    Public Sub SortNodes(ByVal NodesCollection As TreeNodeCollection,
        Optional Ascending As Boolean = True)
        For i As Integer = 0 To NodesCollection.Count
            Dim k As Integer = NodesCollection.Count
            While k > i
                k -= 1
                Dim NodeA As TreeNode = NodesCollection(i)
                Dim NodeB As TreeNode = NodesCollection(k)
                ' String.CompareTo compares using the current culture.
                Dim Compare As Integer = NodeA.Text.CompareTo(NodeB.Text)
                If Ascending And Compare > 0 OrElse
                    Not Ascending And Compare < 0 Then
                    With NodesCollection
                        ' Both nodes are removed before inserting, and since i is below k,
                        ' inserting at i first leaves index k pointing at the right place for
                        ' NodeA.
                        .Remove(NodeA)
                        .Remove(NodeB)
                        .Insert(i, NodeB)
                        .Insert(k, NodeA)
                    End With
                End If
            End While
        Next i
    End Sub

    Private Sub ButtonExpand_Click(sender As Object, e As EventArgs)
        ' Toggles the detail panel and keeps the menu check mark matching it.
        If SplitContainer1.Panel2Collapsed = True Then
            SplitContainer1.Panel2Collapsed = False
            DetailbereichAnzeigenToolStripMenuItem.Checked = True
        Else
            SplitContainer1.Panel2Collapsed = True
            DetailbereichAnzeigenToolStripMenuItem.Checked = False
        End If
    End Sub

    Private Sub DetailbereichAnzeigenToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' ButtonExpand_Click is called only when the check state and the panel disagree, so the
        ' toggle never undoes the user's choice.
        If DetailbereichAnzeigenToolStripMenuItem.Checked And
            SplitContainer1.Panel2Collapsed Then
            ButtonExpand_Click(Nothing, Nothing)
        ElseIf Not DetailbereichAnzeigenToolStripMenuItem.Checked And
            Not SplitContainer1.Panel2Collapsed Then
            ButtonExpand_Click(Nothing, Nothing)
        Else
        End If
    End Sub

    Private Sub VorschauAnzeigenToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' The flag always follows the menu, but it is saved to the registry and the tree refilled
        ' only when a node is selected.
        If VorschauAnzeigenToolStripMenuItem.Checked Then Preview = True Else Preview = False
        If TreeViewProfile.Nodes.Count > 0 Then
            If TreeViewProfile.SelectedNode IsNot Nothing Then
                Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\Preview") = Preview.ToString
                Fill_TreeViewProfile()
            End If
        End If
    End Sub

    Private Sub FavoritenAnzeigenToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' Collapses or shows the favorites panel only when it disagrees with the menu check.
        If FavoritenAnzeigenToolStripMenuItem.Checked And SplitContainerTv2.Panel1Collapsed Then
            SplitContainerTv2.Panel1Collapsed = False
        ElseIf Not FavoritenAnzeigenToolStripMenuItem.Checked And Not SplitContainerTv2.Panel1Collapsed Then
            SplitContainerTv2.Panel1Collapsed = True
        Else
        End If
    End Sub

    Private Sub WerkzeugkästenAnzeigenToolStripMenuItem_Click(sender As Object, e As EventArgs)

        If WerkzeugkästenAnzeigenToolStripMenuItem.Checked = True Then
            ToolStrip1.Visible = True
            ToolStrip2.Visible = True
            ToolStrip3.Visible = True
            ' Toolstrip visibility is stored per user under the Favorites value, and layout is
            ' restored only when showing them.
            Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\Favorites") = "True"
            RestoreToolstrips(ToolStripContainer1)
        Else
            ToolStrip1.Visible = False
            ToolStrip2.Visible = False
            ToolStrip3.Visible = False
            Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\" & ProgName & "\Favorites") = "False"
        End If
    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As Object, e As CancelEventArgs)
        If TreeViewProfile.Nodes.Count > 0 Then
            If TreeViewProfile.SelectedNode IsNot Nothing Then
                ' Only nodes whose Tag holds a "|" can become favorites; with no selection the
                ' item keeps its previous enabled state.
                If InStr(TreeViewProfile.SelectedNode.Tag, "|") > 0 Then
                    ZuFavoritenHinzufügenToolStripMenuItem.Enabled = True
                Else
                    ZuFavoritenHinzufügenToolStripMenuItem.Enabled = False
                End If
            End If
        End If
    End Sub

    Private Sub ZuFavoritenHinzufügenToolStripMenuItem_Click(sender As Object, e As EventArgs)
        If TreeViewProfile.Nodes.Count > 0 Then
            If TreeViewProfile.SelectedNode Is Nothing = False Then
                CNode = TreeViewProfile.SelectedNode.Tag
                If InStr(CNode, "|") > 0 Then
                    ' The text after the first "|" in the Tag is taken as the SubCategoryID.
                    Dim SubCategoryID As Integer = CLng(Mid(CNode, InStr(CNode, "|") + 1))
                    Dim Name As String = TreeViewProfile.SelectedNode.Text
                    Dim rowArray1() As DataRow = RsXml.Tables(0).Select("SubCategoryID=" & SubCategoryID.ToString)
                    ' Each SubCategoryID may appear once; a duplicate is refused with a message.
                    If rowArray1.Count > 0 Then
                        MsgBox(txAlready, MsgBoxStyle.SystemModal, txProfiledesigner)
                        Exit Sub
                    End If
                    Dim NewRow As DataRow = RsXml.Tables(0).NewRow
                    NewRow("SubCategoryID") = SubCategoryID
                    NewRow("Name") = Name
                    NewRow("ChangeDate") = Now()
                    NewRow("Usr") = Environment.UserName
                    RsXml.Tables(0).Rows.Add(NewRow)
                    ' The whole data set is written with its schema, then the list is rebuilt from
                    ' the table.
                    RsXml.WriteXml(xmlDb, XmlWriteMode.WriteSchema)
                    LoadFavorites()
                End If
            End If
        End If
    End Sub

    Private Sub BearbeitenToolStripMenuItem_Click(sender As Object, e As EventArgs)
        If ListViewFavorites.Items.Count > 0 Then
            If ListViewFavorites.SelectedItems.Count > 0 Then
                ' Only the first selected item is edited, matched through the SubCategoryID held
                ' in its Tag.
                Dim SubCategoryID As Integer = ListViewFavorites.SelectedItems(0).Tag
                Dim rowArray1() As DataRow = RsXml.Tables(0).Select("SubCategoryID=" & SubCategoryID.ToString)
                If rowArray1.Count > 0 Then
                    Dim Name As String = rowArray1(0).Item("Name")
                    Dim rInput As String = InputBox(txEditName, txProfiledesigner, Name)
                    ' An empty answer, which InputBox also returns on Cancel, leaves the row
                    ' unchanged.
                    If Not rInput = "" Then
                        rowArray1(0).Item("Name") = rInput
                        rowArray1(0).Item("ChangeDate") = Now()
                        rowArray1(0).Item("Usr") = Environment.UserName
                        RsXml.WriteXml(xmlDb, XmlWriteMode.WriteSchema)
                        LoadFavorites()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub LöschenToolStripMenuItem_Click(sender As Object, e As EventArgs)
        If ListViewFavorites.Items.Count > 0 Then
            If ListViewFavorites.SelectedItems.Count > 0 Then
                If MsgBox(txDelete, MsgBoxStyle.SystemModal Or MsgBoxStyle.YesNo, txProfiledesigner) = MsgBoxResult.Yes Then
                    ' Every selected favorite is deleted after one confirmation; IDs with no row
                    ' are skipped.
                    For i As Integer = 0 To ListViewFavorites.SelectedItems.Count - 1 Step +1
                        Dim SubCategoryID As Integer = ListViewFavorites.SelectedItems(i).Tag
                        Dim rowArray1() As DataRow = RsXml.Tables(0).Select("SubCategoryID=" & SubCategoryID.ToString)
                        If rowArray1.Count > 0 Then
                            rowArray1(0).Delete()
                        End If
                    Next
                    ' The file is written and the list reloaded once, after all deletions.
                    RsXml.WriteXml(xmlDb, XmlWriteMode.WriteSchema)
                    LoadFavorites()
                End If
            End If
        End If
    End Sub

    Private Sub ListViewFavorites_MouseClick(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            If ListViewFavorites.Items.Count > 0 Then
                If ListViewFavorites.SelectedItems.Count > 0 Then
                    ' A left click shows the first selected favorite's SubCategoryID in the label.
                    Dim SubCategoryID As Integer = ListViewFavorites.SelectedItems.Item(0).Tag
                    lblSubCategoryID.Text = SubCategoryID.ToString
                End If
            End If
        End If
    End Sub

    Private Sub ListViewFavorites_SelectedIndexChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub cev_DrawingChanged(sender As Object, e As DocumentCollectionEventArgs)
        ' Forwards the drawing-collection change as the control's own DwgChanged event, without
        ' arguments.
        RaiseEvent DwgChanged()
    End Sub

    Public Delegate Sub DwgChangedEventHandler()
End Class
