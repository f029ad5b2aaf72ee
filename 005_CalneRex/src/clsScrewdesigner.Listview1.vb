' Event handlers and helpers of the screw-designer user control, tying the category list view, the
' toolbar buttons and the head, upper, lower and middle part combo boxes together. Hiralevel holds
' the depth in the "Hira" table: Start sets it to 1, Back lowers it, and Listview1 raises it below
' level 3, while deeper levels fill the head's material boxes. AllLoaded2 is cleared around
' programmatic text changes and then set back, because handlers such as
' oberflkopf_SelectedIndexChanged run only while AllLoaded and AllLoaded2 are both True.
' Oberflaeche and Material_korrektur map attribute strings, and NachVerwantemSuchen copies one
' part's settings to a matching related part.
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD
Imports System.Data.OleDb

Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Runtime



Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    'Neu 27.02.2015

    Private Sub oberflkopf_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles oberflkopf.SelectedIndexChanged
        Dim i As Object
        stufe = ""
        ' The entry value is saved here so that the loops below can clear AllLoaded2 freely; it is
        ' written back at the end.
        Dim geladen2 As Boolean = AllLoaded2
        ' A programmatic change made while AllLoaded2 is False does nothing here, so setting the
        ' head surface from code does not spread to the parts.
        If AllLoaded And AllLoaded2 Then
            oberflkopfN(False)
            ' Each checked part whose surface list holds the head's surface text takes that text
            ' and runs its own update routine. Unchecked parts and parts without that entry keep
            ' their surface.
            If Check_S_o1.CheckState = CheckState.Checked Then
                For i = 0 To oberfl_S_o1.Items.Count - 1
                    If oberfl_S_o1.Items.Item(i).ToString = oberflkopf.Text Then
                        ' Cleared before Text is assigned so that guarded change handlers skip
                        ' this change; the part's N routine is then called directly.
                        AllLoaded2 = False
                        oberfl_S_o1.Text = oberflkopf.Text
                        oberfl_S_o1N()
                    End If
                Next
            End If
            If Check_S_o2.CheckState = CheckState.Checked Then
                For i = 0 To oberfl_S_o2.Items.Count - 1
                    If oberfl_S_o2.Items.Item(i).ToString = oberflkopf.Text Then
                        AllLoaded2 = False
                        oberfl_S_o2.Text = oberflkopf.Text
                        oberfl_S_o2N()
                    End If
                Next
            End If
            If Check_S_u1.CheckState = CheckState.Checked Then
                For i = 0 To oberfl_S_u1.Items.Count - 1
                    If oberfl_S_u1.Items.Item(i).ToString = oberflkopf.Text Then
                        AllLoaded2 = False
                        oberfl_S_u1.Text = oberflkopf.Text
                        oberfl_S_u1N()
                    End If
                Next
            End If
            If Check_S_u2.CheckState = CheckState.Checked Then
                For i = 0 To oberfl_S_u2.Items.Count - 1
                    If oberfl_S_u2.Items.Item(i).ToString = oberflkopf.Text Then
                        AllLoaded2 = False
                        oberfl_S_u2.Text = oberflkopf.Text
                        oberfl_S_u2N()
                    End If
                Next
            End If
            If Check_M_1.CheckState = CheckState.Checked Then
                For i = 0 To oberfl_M_1.Items.Count - 1
                    If oberfl_M_1.Items.Item(i).ToString = oberflkopf.Text Then
                        AllLoaded2 = False
                        oberfl_M_1.Text = oberflkopf.Text
                        oberfl_M_1N()
                    End If
                Next
            End If
            If Check_M_2.CheckState = CheckState.Checked Then
                For i = 0 To oberfl_M_2.Items.Count - 1
                    If oberfl_M_2.Items.Item(i).ToString = oberflkopf.Text Then
                        AllLoaded2 = False
                        oberfl_M_2.Text = oberflkopf.Text
                        oberfl_M_2N()
                    End If
                Next
            End If

        End If
        ' Restores the value from entry, which undoes every clear made inside the loops.
        AllLoaded2 = geladen2
    End Sub

    Private Sub Ueberstand_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ueberstand.TextChanged
        ' The comparison below turns the text into a number. Empty or non-numeric text raises an
        ' error that jumps to errexit and ends the handler silently.
        On Error GoTo errexit
        If AllLoaded = True Then
            ' A negative overhang, e.g. "-2", unchecks the lower and middle parts. AllLoaded2 is
            ' False while their check states change.
            If Ueberstand.Text < 0 Then
                AllLoaded2 = False
                Check_S_u1.CheckState = CheckState.Unchecked
                Check_S_u2.CheckState = CheckState.Unchecked
                Check_M_1.CheckState = CheckState.Unchecked
                Check_M_2.CheckState = CheckState.Unchecked
                AllLoaded2 = True
            End If
            ' With Flexodouble set, the recompute through the size handler is skipped.
            If Flexodouble = True Then
                Exit Sub
            End If
            ' The size handler is called directly so that the new overhang is applied with the
            ' current size.
            nenncombo_SelectedIndexChanged(nenncombo, New System.EventArgs)
        End If
errexit:

    End Sub

    Private Sub Ueberstand_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ueberstand.Leave
        UeberstandN()
    End Sub

    ''' <summary>
    ''' Public pass-through so code outside the control can run TestN.
    ''' </summary>
    Public Sub test()
        TestN()

    End Sub

    Public Sub Listsicht()
        ListsichtN()

    End Sub

    ''' <summary>
    ''' ZurückN runs first, then the overhang goes back to 5. Ueberstand_TextChanged tests only
    ''' AllLoaded, so with AllLoaded True it still calls the size handler for 5 unless Flexodouble
    ''' is set.
    ''' </summary>
    Private Sub ToolStripButtonReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonReset.Click
        ZurückN()

        AllLoaded2 = False
        Ueberstand.Text = 5
        AllLoaded2 = True
        LengthErr = False
        ListView.Enabled = True
        Check_alle()


    End Sub

    ''' <summary>
    ''' Start always restarts at level 1 and resets the highlight colours that Listview1 may have
    ''' set on the insert buttons.
    ''' </summary>
    Private Sub ToolStripButtonStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonStart.Click
        Hiralevel = 1
        ListViewFill()
        ToolStripButtonStart.BackColor = Color.FromKnownColor(KnownColor.Control)
        Einf_Oben.BackColor = Color.FromKnownColor(KnownColor.Control)
        Einf_Unten.BackColor = Color.FromKnownColor(KnownColor.Control)
    End Sub

    Private Sub ToolStripButtonBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonBack.Click
        Einf_Oben.BackColor = Color.FromKnownColor(KnownColor.Control)
        Einf_Unten.BackColor = Color.FromKnownColor(KnownColor.Control)
        ' At the top level Back hands over to Katzuruek(False) instead of refilling the list.
        If Hiralevel = 1 Then
            Katzuruek(False)
            Exit Sub
        End If
        Hiralevel = Hiralevel - 1
        ' zurueck is True only while ListViewFill runs, so the fill can tell a backward step from
        ' a forward one.
        zurueck = True
        ListViewFill()
        zurueck = False
    End Sub

    Private Sub ToolStripButtonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles ToolStripButtonDelete.Click
        verbindung_loeschen()
    End Sub

    Private Sub ToolStripButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSave.Click
        Verbindung_Speichern()

    End Sub


    ''' <summary>
    ''' Reacts to the selected list item. At levels 1 and 2 it finds the active "Hira" row whose
    ''' bild equals the item's Name, shows its code, goes one level down, refills and selects the
    ''' first item. Deeper, it takes every active row whose textl contains the Name. Characters 7 to
    ''' 10 of the first row's code then decide whether the head material boxes are filled or the
    ''' insert buttons are highlighted.
    ''' </summary>
    Private Sub Listview1()
        Dim sqlString As String
        Dim i, j As Object

        Dim z1, z2 As Object
        Dim str1, str2, str3 As String
        Dim ab As Int16
        Dim p As Int16
        str3 = ""
        Dim index, index2 As Int32
        Dim str7 As String

        Try
            DWish = ""
            NewIn = True
            If Hiralevel < 3 Then
                If ListView.SelectedItems(0).Text = "Stifte, Keile, Nieten" Then Exit Sub     'wegen Keil e-Symbole
                ' Without wildcards, Like in DataTable.Select matches the whole bild value
                ' exactly.
                sqlString = "bild" & " Like '" & ListView.SelectedItems(0).Name & "'"
                sqlString = sqlString & " and aktiv=true"
                Dr = CurrentDB.Tables("Hira").Select(sqlString)
                If Dr.Count > 0 Then Hirafeld.Text = Dr(0).Item("Hira")


                Hiralevel = Hiralevel + 1
                ListViewFill()
                ListView.Items(0).Selected = True

            ElseIf Hiralevel > 2 Then
                ' The asterisks make Like match any textl that contains the item name.
                str1 = "*" & ListView.SelectedItems(0).Name & "*"

                sqlString = "textl" & " Like '" & str1 & "'"
                sqlString = sqlString & " and aktiv=true"

                Dr = CurrentDB.Tables("Hira").Select(sqlString)
                If Dr.Count > 0 Then Hirafeld.Text = Dr(0).Item("Hira")
                ' Mid is 1-based, so a code such as "\0001\0004\0004\0005" gives "0004", the part
                ' after the second backslash.
                str7 = Mid(Dr(0).Item("Hira"), 7, 4)
                If str7 = "0001" Or str7 = "0002" Or str7 = "0005" Or str7 = "0009" Or str7 = "0004" Then
                    ' i runs from 4 to 7, so z1 becomes "\0001\0004\0004\0004" through
                    ' "\0001\0004\0004\0007". If the first row's code equals any of these, the
                    ' handler returns before the head boxes change.
                    For i = 4 To 7
                        z1 = "\0001\0004\0004\000" & i
                        If Dr(0).Item("Hira") = z1 Then Exit Sub
                    Next i
                    '  nun Herausfinden welche Aktiven Materialien verfügbar sind
                    Text_Kopf.Text = ListView.SelectedItems(0).Name
                    MaterialKopf.Items.Clear()
                    ' The head combos are cleared and given placeholder texts with the guard off.
                    ' Before that, the visible size text is kept in DWish.
                    AllLoaded2 = False
                    MaterialKopf.Text = "Material"
                    oberflkopf.Items.Clear()
                    oberflkopf.Text = "Oberfläche"
                    If nenncombo.Visible Then DWish = nenncombo.Text
                    nenncombo.Items.Clear()
                    nenncombo.Text = "Nennmass"
                    AllLoaded2 = True

                    ' The material is the text between the first and second comma of each TextL.
                    ' For "Schraube, 8.8, verzinkt", index2=9 and z1=14, so ab=3 and Mid from 11
                    ' gives "8.8". Val is 8.8, so "Stahl 8.8" is added. Without a second comma, up
                    ' to 10 characters are taken.
                    For index = 0 To Dr.Count - 1
                        str2 = Dr(index).Item("TextL")       'suchen nach Material
                        index2 = InStr(1, str2, ",", CompareMethod.Binary)
                        z1 = InStr(index2 + 1, str2, ",", CompareMethod.Binary)
                        If z1 > 0 Then
                            ab = z1 - index2 - 2
                        Else
                            ab = 10
                        End If

                        str2 = Mid(str2, index2 + 2, ab)
                        ' Only texts that start with a number get the "Stahl " prefix. "A2" has
                        ' Val 0 and stays as it is.
                        If Val(str2) > 0 Then str2 = "Stahl " & str2
                        ' Duplicates are found by exact comparison with the materials already added.
                        If Not MaterialKopf.Items.Contains(str2) Then MaterialKopf.Items.Add(str2)
                    Next


                    '  nun Anteils-weise Vorbelegen

                    Select Case Mid(Dr(0).Item("Hira"), 7, 4)
                        Case "0001"
                            str3 = "A2"
                        Case "0002"
                            str3 = "Stahl 8.8"
                        Case "0004"
                            str3 = "Stahl 8.8"
                        Case "0005"
                            str3 = "A2"
                        Case "0009"
                            str3 = "A2"
                    End Select

                    str2 = ""
                    For p = 0 To MaterialKopf.Items.Count - 1
                        If (MaterialKopf.Items.Item(CInt(p)).ToString) = str3 Then str2 = str3
                    Next p

                    If str2 = "" Then str2 = Turnier(MaterialKopf, str3)

                    ' The default is set with the guard off, and MaterialKopfN is called
                    ' explicitly below.
                    AllLoaded2 = False
                    MaterialKopf.Text = str2
                    AllLoaded2 = True

                    ' Only the head text and material are shown. Surface, size, length and
                    ' catalogue stay hidden until later steps fill them.
                    Check_kopf.Visible = True
                    Text_Kopf.Visible = True
                    MaterialKopf.Visible = True
                    oberflkopf.Visible = False
                    nenncombo.Visible = False
                    Laenge.Visible = False
                    Katalog.Visible = False

                    Check_kopf.CheckState = CheckState.Checked
                    MaterialKopf.BackColor = ColorTranslator.FromOle(Gelb)

                    ListView.Items(0).Selected = True
                    ' The first item is selected, then MaterialKopfN(False) continues the head
                    ' setup with the chosen material.
                    MaterialKopfN(False)



                Else

                    ' For other codes only the insert buttons are highlighted: "0003" marks the
                    ' lower one, "0007" marks both. Start and Back reset these colours.
                    Select Case Mid(Dr(0).Item("Hira"), 7, 4)
                        Case "0003"
                            Einf_Unten.BackColor = ColorTranslator.FromOle(Gelb)
                        Case "0007"
                            Einf_Unten.BackColor = ColorTranslator.FromOle(Gelb)
                            Einf_Oben.BackColor = ColorTranslator.FromOle(Gelb)
                    End Select

                End If
            End If

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            ' Only ZwCAD runtime exceptions are caught here; the message shows Err's number and
            ' description.
            MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal, txScrewdesigner & " - Listview1")
            Exit Sub
        End Try

    End Sub


    ''' <summary>
    ''' Returns the surface to use for a material. "blank" becomes "ohne Behandlung" for A2, A4 and
    ''' Aluminium, and "ohne Behandlung" becomes "weiss" for Polyamid 6.6. Any other pair returns
    ''' ober_atri unchanged.
    ''' </summary>
    Public Function Oberflaeche(ByRef ober_atri As String, ByRef Material_atri As String)
        On Error GoTo errexit
        If ober_atri = "blank" Then
            If Material_atri = "A2" Or Material_atri = "A4" Or Material_atri = "Aluminium" Then
                Oberflaeche = "ohne Behandlung"
            Else
                Oberflaeche = ober_atri
            End If
        Else
            Oberflaeche = ober_atri
        End If
        ' This tests the input, not the result above, so "blank" with "Polyamid 6.6" returns
        ' "blank".
        If ober_atri = "ohne Behandlung" Then
            If Material_atri = "Polyamid 6.6" Then
                Oberflaeche = "weiss"
            End If

        End If
' The normal path also falls through to this label; with Err.Number 0 nothing is shown.
errexit:
        Select Case Err.Number
            Case 0
            Case Else
                MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal,
                       txScrewdesigner & " - Oberflaeche")
                Err.Clear()
        End Select
    End Function


    ''' <summary>
    ''' Maps short material codes to the names used in the lists, e.g. "PA" to "Polyamid 6.6" and
    ''' "A1" to "A2". Other values, e.g. "A4", come back unchanged. Each test reads the original
    ''' argument, so at most one mapping applies.
    ''' </summary>
    Public Function Material_korrektur(ByRef Material_atri As String)
        Dim str1 As String
        str1 = Material_atri
        If Material_atri = "PA" Then str1 = "Polyamid 6.6"
        If Material_atri = "GTW" Then str1 = "Temperguss"
        If Material_atri = "A1" Then str1 = "A2"

        Return str1
    End Function

    ''' <summary>
    ''' Only typ "S" does anything. Nr picks the target part: 2 copies upper part 1 to upper part 2,
    ''' 3 copies it to lower part 1, and 4 copies lower part 1 to lower part 2. A case acts only
    ''' when the source size combo is visible and both parts' text boxes hold the same text.
    ''' </summary>
    Public Sub NachVerwantemSuchen(ByRef typ As String, ByRef Nr As Int16)
        On Error GoTo Errexit
        Select Case typ
            Case "S"
                Select Case Nr
                    Case 2
                        If Not nenncombo_S_o1.Visible Then Exit Sub
                        ' For Nr 2, material, surface and size are copied to the second upper part
                        ' and its boxes are reset and shown.
                        If Text_S_o1.Text = Text_S_o2.Text Then
                            ' Each text is written with the guard off. The material routine runs
                            ' before the surface is copied, and the surface routine runs after it.
                            AllLoaded2 = False
                            Material_S_o2.Text = Material_S_o1.Text
                            AllLoaded2 = True
                            Material_S_o2.BackColor = Color.White
                            Material_S_o2N()
                            AllLoaded2 = False
                            oberfl_S_o2.Text = oberfl_S_o1.Text
                            AllLoaded2 = True
                            oberfl_S_o2.BackColor = Color.White
                            oberfl_S_o2.Visible = True
                            oberfl_S_o2N()
                            AllLoaded2 = False
                            nenncombo_S_o2.Text = nenncombo_S_o1.Text
                            AllLoaded2 = True
                            nenncombo_S_o2.BackColor = Color.White
                            nenncombo_S_o2.Visible = True
                            Check_S_o2.Checked = True
                            Check_S_o2.Visible = True
                            ListView.Enabled = True
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True

                        End If
                    Case 3
                        If Not nenncombo_S_o1.Visible Then Exit Sub
                        ' Besides material, surface and size, this case also copies tab_So1's text
                        ' and D1's text to lower part 1.
                        If Text_S_o1.Text = Text_S_u1.Text Then
                            AllLoaded2 = False
                            Material_S_u1.Text = Material_S_o1.Text
                            AllLoaded2 = True
                            Material_S_u1.BackColor = Color.White
                            Material_S_u1N()
                            AllLoaded2 = False
                            oberfl_S_u1.Text = oberfl_S_o1.Text
                            AllLoaded2 = True
                            oberfl_S_u1.BackColor = Color.White
                            oberfl_S_u1.Visible = True
                            oberfl_S_u1N()
                            AllLoaded2 = False
                            nenncombo_S_u1.Text = nenncombo_S_o1.Text
                            AllLoaded2 = True
                            nenncombo_S_u1.BackColor = Color.White
                            nenncombo_S_u1.Visible = True
                            Check_S_u1.Checked = True
                            Check_S_u1.Visible = True
                            tab_Su1.Text = tab_So1.Text
                            D3.Text = D1.Text
                            ListView.Enabled = True
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True

                        End If
                    Case 4

                        ' Nothing happens until lower part 1 has a visible size combo.
                        If Not nenncombo_S_u1.Visible Then Exit Sub
                        If Text_S_u1.Text = Text_S_u2.Text Then
                            AllLoaded2 = False
                            Material_S_u2.Text = Material_S_u1.Text
                            ' When the second upper part's material box is visible, its material
                            ' wins over lower part 1's.
                            If Material_S_o2.Visible Then
                                Material_S_u2.Text = Material_S_o2.Text
                            End If
                            AllLoaded2 = True
                            Material_S_u2.BackColor = Color.White
                            Material_S_u2N()
                            AllLoaded2 = False
                            oberfl_S_u2.Text = oberfl_S_u1.Text
                            AllLoaded2 = True
                            oberfl_S_u2.BackColor = Color.White
                            oberfl_S_u2.Visible = True
                            oberfl_S_u2N()
                            AllLoaded2 = False
                            nenncombo_S_u2.Text = nenncombo_S_u1.Text
                            AllLoaded2 = True
                            nenncombo_S_u2.BackColor = Color.White
                            nenncombo_S_u2.Visible = True
                            Check_S_u2.Checked = True
                            Check_S_u2.Visible = True
                            ' The tab and D texts are copied with the guard off, unlike in case 3.
                            AllLoaded2 = False
                            tab_Su2.Text = tab_Su1.Text
                            D4.Text = D3.Text
                            AllLoaded2 = True
                            ListView.Enabled = True
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                        End If

                End Select

        End Select
' Same pattern as in Oberflaeche: reached on every exit through the Select, and a message is shown
' only for a nonzero error number.
errexit:
        Select Case Err.Number
            Case 0
            Case Else
                MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal,
                       txScrewdesigner & " - NachVerwantemSuchen")
                Err.Clear()
        End Select
    End Sub

End Class
