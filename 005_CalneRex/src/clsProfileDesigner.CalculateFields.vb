' Splits the horizontal extent of a picked boundary into profile spacings, shows the split as a
' summary string and hands it to the profile filler for drawing. The panel also runs the
' favourites list, which is kept in an XML-backed DataSet, and several view toggles, two of which
' are saved in the current user's registry. Control runs in a fixed order. btnGetPoint2_Click
' stores the boundary in Bound1 and calls CalculateFields, which fills GlbList. CalculateFields
' runs again when the mode or distance changes. ButtonDraw_Click then passes Bound1 and GlbList on
' through StartFillprf and clears Bound1, so a new boundary must be picked before the next draw.
Option Explicit On

Imports System.Drawing.Color
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Environment
Imports System.Math
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.ApplicationServices.Application
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.GraphicsInterface
Imports ZwSoft.ZwCAD.Windows
Imports ZwSoftWrapper.ZwCadWrapper


Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

#Region "EventArgs"

    ''' <summary>
    ''' Signature of the parameterless DwgChanged event that cev_DrawingChanged raises.
    ''' </summary>
    Public Delegate Sub DwgChangedEventHandler()
#End Region

#Region "Controls"
#End Region

#Region "PublicVariables"

#End Region

#Region "Private Variables"

    '----- Variablen Projektdaten

    '----- Variablen Profile-Designer

    '----- Constants
#End Region

#Region "Private Subs"

    ''' <summary>
    ''' Recomputes GlbList and TextBoxDim from Bound1, the profile length and the distance in
    ''' TextBoxDist1. Nothing happens until a boundary exists. ComboBox1.SelectedIndex picks the
    ''' layout: 0 gives equal gaps, 1 puts the remainder first, 2 puts it last, and 3 splits it
    ''' between both ends.
    ''' </summary>
    Private Sub CalculateFields()
        Dim Anzahl As Integer
        Dim ProfilLeange As Double
        ' A BildIndex above 4 selects Param4 as the profile length; otherwise Param5 is used.
        Anzahl = BildIndex()
        Dim Dist1 As Double = 0
        ProfilLeange = 0
        Dim Lp As Double = Param5
        Dim Lu As Double = Param4

        Dim Q As Integer = 0
        Dim Qp As Double = 0

        If Not IsNothing(Bound1) Then

            Try

                'Limit2 Settings berechnen
                Dim Low As Double
                Dim High As Double
                Dim CX As Double
                Dim CY As Double

                ' Coordinates is read as flat x,y pairs. Low and High end up as the x minimum and
                ' maximum. CY ends up as the y minimum and CX as the y maximum, and only Low and
                ' High are used further down.
                Dim OCoords() As Double = Bound1.Coordinates
                Dim intMtoC As Integer
                Low = OCoords(0) : High = OCoords(0) : CX = OCoords(1) : CY = OCoords(1)
                intMtoC = OCoords.Length / 2

                For i = 0 To intMtoC - 1
                    If OCoords(i * 2) < Low Then Low = OCoords(i * 2)
                    If OCoords(i * 2 + 1) < CY Then CY = OCoords(i * 2 + 1)
                    If OCoords(i * 2) > High Then High = OCoords(i * 2)
                    If OCoords(i * 2 + 1) > CX Then CX = OCoords(i * 2 + 1)
                Next

                '----- Länge berechnen
                If Anzahl > 4 Then
                    ProfilLeange = Lu
                Else
                    ProfilLeange = Lp
                End If

                ' A non-numeric distance leaves Dist1 at 0, so the profiles are packed with no set
                ' gap.
                If IsNumeric(TextBoxDist1.Text) Then
                    Dist1 = Convert.ToDouble(TextBoxDist1.Text)
                End If


                ' Example: extent 1000, profile length 50 and Dist1 200 give PlusLast 1050, and
                ' 1050 / 250 = 4.2 is rounded up to Q = 5. Mode 3 lowers MinusLast to 950.
                Dim Strecke As Double = High - Low
                Dim PlusLast As Double = Strecke + ProfilLeange
                Dim MinusLast As Double = Strecke
                If ComboBox1.SelectedIndex = 3 Then
                    MinusLast = Strecke - ProfilLeange
                End If
                Dim PLp As Double = PlusLast / (Dist1 + ProfilLeange) 'Berechnete Aufteilung
                Dim AnzahlRund As Integer = Floor(PLp) 'Rund fliessend auf die nächste ganze Zahl berechnen
                ' This is a ceiling. A fractional PLp adds one more profile, and an exact whole
                ' number is kept as it is.
                If AnzahlRund < PLp Then
                    Q = AnzahlRund + 1
                Else
                    Q = AnzahlRund
                End If

                ' Modes 0 to 2 use Q entries. Mode 3 later resizes the list to Q + 1 entries.
                ReDim GlbList(0 To Q - 1)
                Dim QGesamtNeu As Integer = Q - 1

                ' Equal split, also used whenever only one profile fits. With the example numbers,
                ' 1050 / 5 - 50 = 160 fills all five entries and the text shows "5 x 160".
                If ComboBox1.SelectedIndex = 0 Or Q = 1 Then
                    Qp = PlusLast / Q - ProfilLeange
                    For I0 As Integer = 0 To Q - 1
                        GlbList(I0) = Qp
                    Next
                    TextBoxDim.Text = Q.ToString + " x " & Math.Round(Qp, 2).ToString
                Else
                    If ComboBox1.SelectedIndex = 1 Then
                        ' The remainder is the extent minus Q - 1 full steps of gap plus profile.
                        ' In the example, 1000 - 4 * 250 = 0, so the text shows "0 + 4 x 200".
                        Qp = MinusLast - (QGesamtNeu) * (Dist1 + ProfilLeange)
                        '----- Letztes
                        GlbList(0) = Qp
                        Dim i0 As Integer
                        For i0 = 1 To Q - 1
                            GlbList(i0) = Dist1
                        Next
                        TextBoxDim.Text = Math.Round(Qp, 2).ToString & " + " _
                            & QGesamtNeu.ToString & " x " _
                            & Math.Round(Dist1, 2).ToString
                    Else
                        If ComboBox1.SelectedIndex = 2 Then
                            ' Same remainder as mode 1, but it is placed in the last entry instead
                            ' of the first.
                            Qp = MinusLast - (QGesamtNeu) * (Dist1 + ProfilLeange)
                            For I0 As Integer = 0 To Q - 2
                                GlbList(I0) = Dist1
                            Next
                            GlbList(Q - 1) = Qp
                            TextBoxDim.Text = QGesamtNeu.ToString & " x " & Math.Round(Dist1, 2).ToString & " + " & Math.Round(Qp, 2).ToString
                        Else
                            If ComboBox1.SelectedIndex = 3 Then
                                ' Half the remainder goes to each end. In the example, (950 - 4 *
                                ' 250) / 2 = -25.
                                Qp = (MinusLast - (QGesamtNeu) * (Dist1 + ProfilLeange)) / 2
                                ' If both end gaps plus one profile would be narrower than Dist1,
                                ' one profile is dropped. Example: (-25 + 50) * 2 = 50 < 200, so Q
                                ' becomes 4 and Qp = (950 - 3 * 250) / 2 = 100. Only one profile
                                ' is ever removed.
                                If (Qp + ProfilLeange) * 2 < Dist1 Then
                                    Q -= 1
                                    QGesamtNeu -= 1
                                    Qp = (MinusLast - (QGesamtNeu) * (Dist1 + ProfilLeange)) / 2
                                End If
                                ' Mode 3 holds Q + 1 gaps around Q profiles: 100, then three gaps
                                ' of 200, then 100. The gaps total 800, and with four profiles of
                                ' 50 that is the full extent of 1000.
                                ReDim GlbList(0 To Q)
                                GlbList(0) = Qp
                                For I0 As Integer = 1 To Q - 1
                                    GlbList(I0) = Dist1
                                Next
                                GlbList(Q) = Qp
                                TextBoxDim.Text = Math.Round(Qp, 2).ToString & " + " _
                                    & QGesamtNeu.ToString & " x " _
                                    & Math.Round(Dist1, 2).ToString & " + " _
                                    & Math.Round(Qp, 2).ToString
                            End If
                        End If
                    End If
                End If
                ' A negative remainder means the layout does not fit. Drawing is blocked and the
                ' summary is shown in red until a later recalculation gives a non-negative Qp.
                If Qp < 0 Then
                    ButtonDraw.Enabled = False
                    TextBoxDim.BackColor = Color.Red
                Else
                    ButtonDraw.Enabled = True
                    TextBoxDim.BackColor = Color.FromKnownColor(KnownColor.Control)
                End If

            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                ' Only CAD runtime exceptions are handled here, and they leave the panel unable to
                ' draw.
                ButtonDraw.Enabled = False
                TextBoxDim.Text = ""
                TextBoxDim.BackColor = Color.Red
            End Try
        End If
        '' If insgesamt zu klein ---> Fehlermeldung rot

    End Sub

    ''' <summary>
    ''' Draws only when a profile node is selected and the distance is numeric. Afterwards it clears
    ''' Bound1 and disables the settings and the button, so the next run has to start with a new
    ''' boundary pick.
    ''' </summary>
    Private Sub ButtonDraw_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonDraw.Click

        If IsNothing(TreeViewProfile.SelectedNode) Then Exit Sub
        Dim S1 As String = TextBoxDist1.Text
        If Not IsNumeric(S1) Then Exit Sub
        TelvovanProfil.MaxDist = Convert.ToDouble(S1)
        If CheckBox90.Checked = True Then
            TelvovanProfil.Profile90 = True
        Else
            TelvovanProfil.Profile90 = False
        End If
        StartFillprf()
        Bound1 = Nothing
        GroupBoxSettings.Enabled = False
        ButtonDraw.Enabled = False

    End Sub

    ''' <summary>
    ''' Relies on CalculateFields having already filled GlbList for the current Bound1. The checkbox
    ''' chooses fully dynamic filling, and fixed "0" strings go into three of the parameters.
    ''' </summary>
    Private Sub StartFillprf()
        Dim P2 As Boolean 'Komplett Dynamisch
        P2 = False
        If CheckBoxDyn.Checked Then
            P2 = True
        End If

        TelvovanProfil.TelvovanFillprf(Profile, Param22, Param21, Param5, Param4, Param11, Param10, Param12, BildIndex, 1, Param1, _
             "0", "0", "0", Param14, Param15, Param16, Param17, Param18, Nothing, P2, Bound1, GlbList)
    End Sub

#Region "ComboBox"
    ''' <summary>
    ''' While the panel is docked, KeepFocus stays set for as long as the list is open. It is reset
    ''' when the list closes.
    ''' </summary>
    Private Sub ComboBox1_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox1.DropDown
        If basInit.psProfile.Dock.Equals(DockSides.None) = False Then
            basInit.psProfile.KeepFocus = True
        End If

    End Sub

    Private Sub ComboBox1_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox1.DropDownClosed
        If basInit.psProfile.Dock.Equals(DockSides.None) = False Then
            basInit.psProfile.KeepFocus = False
        End If
    End Sub

    ''' <summary>
    ''' Mode changes and leaving the distance box both recompute the layout immediately.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        CalculateFields()
    End Sub
#End Region

#Region "TextBox"
    Private Sub TextBoxDist1_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxDist1.Leave
        CalculateFields()
    End Sub
#End Region

#Region "Button"

    ''' <summary>
    ''' Starts the CAD session, brings it to the front and asks the user for a boundary. A CAD
    ''' runtime exception during the pick is ignored, and Bound1 then keeps whatever value it had
    ''' before.
    ''' </summary>
    Private Sub btnGetPoint2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetPoint2.Click

        Dim SingleSectionId As Object = Nothing

        basInit.AcInit()
        Common.Acad.Visible = True
        basInit.AcadActivate()

        Try
            Bound1 = Common.DrawBoundaryCom
        Catch Ex As ZwSoft.ZwCAD.Runtime.Exception
        End Try


        If Not IsNothing(Bound1) Then
            ' The boundary moves to TELVOVAN_DEF only when CheckLayer returns True; otherwise it
            ' keeps its layer.
            If basLayertools.CheckLayer("TELVOVAN_DEF", Common.AcDoc, False) = True Then
                Bound1.Layer = "TELVOVAN_DEF"
            End If
            ' With a valid boundary, the settings are unlocked and the layout is computed straight
            ' away, so the summary appears before any draw.
            GroupBoxSettings.Enabled = True
            ButtonDraw.Enabled = True
            CalculateFields()
        Else
            MsgBox(txNoBoundary, MsgBoxStyle.Critical)

            GroupBoxSettings.Enabled = False
            ButtonDraw.Enabled = False
        End If
    End Sub
#End Region

#End Region

#Region "Public Subs"

    ''' <summary>
    ''' Sorts only the given level of nodes by Text, not their children. For each position A, every
    ''' later node is compared from the end back towards A, and any out-of-order pair is swapped.
    ''' NodeA is read again on each pass, so later comparisons use the node that was just swapped
    ''' in.
    ''' </summary>
    Public Sub SortNodes(ByVal NodesCollection As TreeNodeCollection, _
                            Optional ByVal Ascending As Boolean = True)

        Dim TheResult As Integer = 0
        Dim B As Integer
        Dim NodeA, NodeB As TreeNode

        ' The upper bound equals Count. On that last pass B starts equal to A, so the inner loop
        ' does nothing.
        For A As Integer = 0 To NodesCollection.Count
            B = NodesCollection.Count
            Do While B > A
                B -= 1
                NodeA = NodesCollection(A)
                NodeB = NodesCollection(B)

                'Compare the Text Property of both nodes:
                TheResult = NodeA.Text.CompareTo(NodeB.Text)

                If (Ascending = True And TheResult > 0) Or _
                    (Ascending = False And TheResult < 0) Then

                    With NodesCollection

                        'In VB.Net, this is all it takes to swap nodes:
                        .Remove(NodeA)
                        .Remove(NodeB)
                        .Insert(A, NodeB)
                        .Insert(B, NodeA)

                    End With

                End If

            Loop
        Next

    End Sub

    ''' <summary>
    ''' Toggles the detail panel and keeps the menu check in step with it.
    ''' </summary>
    Private Sub ButtonExpand_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonExpand.Click
        If SplitContainer1.Panel2Collapsed Then
            SplitContainer1.Panel2Collapsed = False
            DetailbereichAnzeigenToolStripMenuItem.Checked = True
        Else
            SplitContainer1.Panel2Collapsed = True
            DetailbereichAnzeigenToolStripMenuItem.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the check and the panel state disagree. Setting Checked inside
    ''' ButtonExpand_Click raises this handler again, and at that point the two states agree, so the
    ''' recursion stops.
    ''' </summary>
    Private Sub DetailbereichAnzeigenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailbereichAnzeigenToolStripMenuItem.CheckedChanged
        If DetailbereichAnzeigenToolStripMenuItem.Checked = True And SplitContainer1.Panel2Collapsed = True Then
            ButtonExpand_Click(Nothing, Nothing)
        Else
            If DetailbereichAnzeigenToolStripMenuItem.Checked = False And SplitContainer1.Panel2Collapsed = False Then
                ButtonExpand_Click(Nothing, Nothing)
            Else

            End If
        End If
    End Sub

    ''' <summary>
    ''' Preview is always updated. It is saved to the registry and the tree is refilled only when
    ''' the tree has nodes and one of them is selected.
    ''' </summary>
    Private Sub VorschauAnzeigenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VorschauAnzeigenToolStripMenuItem.CheckedChanged
        If VorschauAnzeigenToolStripMenuItem.Checked = True Then
            Preview = True
        Else
            Preview = False
        End If
        If TreeViewProfile.Nodes.Count > 0 Then
            If TreeViewProfile.SelectedNode Is Nothing Then
                Exit Sub
            End If
            basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & Common.ProgName & "\Preview", Preview.ToString)
            Fill_TreeViewProfile()
        End If
    End Sub

    ''' <summary>
    ''' As with the detail panel, the favourites pane changes only when its collapsed state
    ''' disagrees with the check.
    ''' </summary>
    Private Sub FavoritenAnzeigenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FavoritenAnzeigenToolStripMenuItem.CheckedChanged
        If FavoritenAnzeigenToolStripMenuItem.Checked = True And SplitContainerTv2.Panel1Collapsed = True Then
            SplitContainerTv2.Panel1Collapsed = False
        Else
            If FavoritenAnzeigenToolStripMenuItem.Checked = False And SplitContainerTv2.Panel1Collapsed = False Then
                SplitContainerTv2.Panel1Collapsed = True
            Else

            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides all three tool strips. The choice is saved under the registry value named
    ''' Favorites, and saved strip positions are restored only when the strips are shown.
    ''' </summary>
    Private Sub WerkzeugkästenAnzeigenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WerkzeugkästenAnzeigenToolStripMenuItem.CheckedChanged

        If WerkzeugkästenAnzeigenToolStripMenuItem.Checked Then
            ToolStrip1.Visible = True
            ToolStrip2.Visible = True
            ToolStrip3.Visible = True
            basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & Common.ProgName & "\Favorites", "True")
            Common.RestoreToolstrips(ToolStripContainer1)
        Else
            ToolStrip1.Visible = False
            ToolStrip2.Visible = False
            ToolStrip3.Visible = False
            basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\" & Common.ProgName & "\Favorites", "False")
        End If

    End Sub

    ''' <summary>
    ''' Adding to favourites is allowed only for nodes whose Tag contains "|". With no selection,
    ''' the item keeps its previous enabled state.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening

        If TreeViewProfile.Nodes.Count > 0 Then
            If TreeViewProfile.SelectedNode Is Nothing Then
                Exit Sub
            End If
            If InStr(TreeViewProfile.SelectedNode.Tag, "|") > 0 Then
                ZuFavoritenHinzufügenToolStripMenuItem.Enabled = True
            Else
                ZuFavoritenHinzufügenToolStripMenuItem.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' The text after the first "|" in the Tag is parsed as the sub-category ID, and a node with no
    ''' "|" is ignored. An ID that is already listed produces a message and adds nothing.
    ''' </summary>
    Private Sub ZuFavoritenHinzufügenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZuFavoritenHinzufügenToolStripMenuItem.Click

        If TreeViewProfile.Nodes.Count > 0 Then

            If TreeViewProfile.SelectedNode Is Nothing = False Then

                CNode = TreeViewProfile.SelectedNode.Tag

                If InStr(CNode, "|") > 0 Then
                    Dim cSub As Integer = CLng(Mid(CNode, InStr(CNode, "|") + 1))
                    Dim cName As String = TreeViewProfile.SelectedNode.Text
                    Dim rs1() As DataRow

                    rs1 = RsXml.Tables(0).Select("SubCategoryID=" & cSub.ToString)
                    If rs1.Count > 0 Then
                        MsgBox(txAlready, MsgBoxStyle.SystemModal, txProfiledesigner)
                        Exit Sub
                    End If

                    ' The new row stores the ID, the node text, the current time and the user
                    ' name. Then the whole DataSet is written with its schema, and the favourites
                    ' view is rebuilt from it.
                    Dim newrow As DataRow = RsXml.Tables(0).NewRow()
                    newrow("SubCategoryID") = cSub
                    newrow("Name") = cName
                    newrow("ChangeDate") = Now()
                    newrow("Usr") = UserName
                    RsXml.Tables(0).Rows.Add(newrow)

                    RsXml.WriteXml(xmlDb, XmlWriteMode.WriteSchema)

                    LoadFavorites()


                Else
                    Exit Sub
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Renames the first selected favourite only. An empty InputBox result, which is also what
    ''' Cancel returns, leaves the name unchanged and writes nothing.
    ''' </summary>
    Private Sub BearbeitenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BearbeitenToolStripMenuItem.Click

        If ListViewFavorites.Items.Count > 0 Then
            If ListViewFavorites.SelectedItems.Count > 0 Then
                Dim cSub As Integer = CInt(ListViewFavorites.SelectedItems(0).Tag)
                Dim rs1() As DataRow

                rs1 = RsXml.Tables(0).Select("SubCategoryID=" & cSub.ToString)
                If rs1.Count > 0 Then
                    Dim NewName As String
                    Dim Name1 As String = rs1(0).Item("Name")
                    NewName = InputBox(txEditName, txProfiledesigner, Name1)
                    If NewName <> "" Then
                        rs1(0).Item("Name") = NewName
                        rs1(0).Item("ChangeDate") = Now()
                        rs1(0).Item("Usr") = UserName
                        RsXml.WriteXml(xmlDb, XmlWriteMode.WriteSchema)
                        LoadFavorites()
                    End If


                Else
                    Exit Sub
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' After one confirmation, every selected favourite's row is deleted by its ID. The file is
    ''' written and the list reloaded once at the end, not once per row.
    ''' </summary>
    Private Sub LöschenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LöschenToolStripMenuItem.Click

        If ListViewFavorites.Items.Count > 0 Then
            If ListViewFavorites.SelectedItems.Count > 0 Then
                If MsgBox(txDelete, MsgBoxStyle.SystemModal Or MsgBoxStyle.YesNo, txProfiledesigner) = MsgBoxResult.Yes Then
                    For I0 As Integer = 0 To ListViewFavorites.SelectedItems.Count - 1

                        Dim cSub As Integer = CInt(ListViewFavorites.SelectedItems(I0).Tag)
                        Dim rs() As DataRow
                        rs = RsXml.Tables(0).Select("SubCategoryID=" & cSub.ToString)
                        If rs.Count > 0 Then
                            rs(0).Delete()
                        End If

                    Next
                    RsXml.WriteXml(xmlDb, XmlWriteMode.WriteSchema)

                    LoadFavorites()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' A left click shows the first selected item's sub-category ID in the label.
    ''' </summary>
    Private Sub ListViewFavorites_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListViewFavorites.MouseClick

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If ListViewFavorites.Items.Count > 0 Then
                If ListViewFavorites.SelectedItems.Count > 0 Then
                    Dim cSub As Integer = CInt(ListViewFavorites.SelectedItems(0).Tag)

                    lblSubCategoryID.Text = cSub.ToString
                End If
            End If
        End If

    End Sub


    Private Sub ListViewFavorites_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewFavorites.SelectedIndexChanged

    End Sub

#End Region

#Region "ZwCadEvents"

    ''' <summary>
    ''' Passes the CAD document collection's drawing-changed notification on to this control's
    ''' DwgChanged listeners.
    ''' </summary>
    Private Sub cev_DrawingChanged(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs) Handles cev.DrawingChanged

        RaiseEvent DwgChanged()

    End Sub

#End Region

End Class
