' Fills the finish drop-down of one part level of the screw designer after that level's material
' has changed, and then picks a default finish, reading the in-memory "hira" table of CurrentDB.
' The level is chosen by the stufe field: "" for the head, o1/o2/u1/u2, or m1/m2. A first lookup
' on the part's own text takes a four-character segment from the matching row's path and uses it
' to decide whether the head controls or the level's own controls are reset. A second lookup on
' "part, material" lists the finishes into the matching combo. The default is then set while
' AllLoaded2 is held False, and any runtime error ends the routine silently.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' With q True, the reset and the first lookup are skipped and the material is always read from
    ''' MaterialKopf, whatever stufe is; q is never assigned here, so ByRef has no effect on the
    ''' caller.
    ''' </summary>
    Public Sub MaterialKopfN(Optional ByRef q As Boolean = False)
        ' Any failure, such as a Select that matches no row so that Dr(0) throws, jumps to Err_;
        ' the error is cleared there and the routine returns without a message.
        On Error GoTo Err_
        Dim k, ss, Rückgabe
        Dim j As Short
        Dim OrgMaterial As String = ""
        Dim Material As String = ""
        Dim held As String = ""
        Dim Mat As String
        Dim ff, f2, f3 As String
        Dim k1 As Integer
        Dim zz
        ' Unless NewIn is set, DWish takes the nominal-size text of the combo that belongs to the
        ' current level; an unknown stufe leaves DWish unchanged.
        If Not NewIn Then
            Select Case stufe
                Case ""
                    DWish = nenncombo.Text
                Case "o1"
                    DWish = nenncombo_S_o1.Text
                Case "o2"
                    DWish = nenncombo_S_o2.Text
                Case "u1"
                    DWish = nenncombo_S_u1.Text
                Case "u2"
                    DWish = nenncombo_S_u2.Text
                Case "m1"
                    DWish = nenncombo_M_1.Text
                Case "m2"
                    DWish = nenncombo_M_2.Text
            End Select
        End If

        ' The q path leaves the list and insert buttons enabled and the combos untouched, so any
        ' finishes found below are appended to items already present.
        If q = True Then
            Material = MaterialKopf.Text
        Else

            ' These controls are disabled here and nothing in this routine enables them again,
            ' including when the error handler ends it early.
            ListView.Enabled = False
            Einf_Oben.Enabled = False
            Einf_Unten.Enabled = False
            Select Case stufe
                Case ""
                    ' The asterisks make the LIKE filter a contains match; for example, a head
                    ' text "Zylinder" yields "*Zylinder*", which matches any description
                    ' containing that word.
                    OrgMaterial = "*" & Text_Kopf.Text & "*"
                    If nenncombo.Visible Then
                        DWish = nenncombo.Text
                    End If
                Case "o1"
                    OrgMaterial = "*" & Text_S_o1.Text & "*"
                Case "o2"
                    OrgMaterial = "*" & Text_S_o2.Text & "*"
                Case "u1"
                    OrgMaterial = "*" & Text_S_u1.Text & "*"

                Case "u2"
                    OrgMaterial = "*" & Text_S_u2.Text & "*"
                Case "m1"
                    OrgMaterial = "*" & Text_M_1.Text & "*"
                Case "m2"
                    OrgMaterial = "*" & Text_M_2.Text & "*"
            End Select
            ' Only active rows are taken, and only the first match, Dr(0), is used to classify the
            ' part.
            ff = "textl like '" & OrgMaterial & "' and aktiv = true"
            Dr = CurrentDB.Tables("hira").Select(ff)
            ' Takes characters 7 to 10 of the row's second column; for a path
            ' "\0001\0004\0004\0005" that is the second segment, "0004".
            Mat = Mid(Dr(0)(1), 7, 4)
            Select Case Mat
                Case "0002", "0001", "0005", "0009", "0004"
                    ' Even inside this group, the four paths ending in \0004 through \0007 are
                    ' routed to the per-level reset at Stufen1 instead of the head reset.
                    For k = 4 To 7
                        f2 = "\0001\0004\0004\000" & k
                        If Dr(0)("hira") = f2 Then
                            GoTo Stufen1
                        End If
                    Next k
                    ' The head reset: colour back to white, finish and nominal-size combos hidden
                    ' and emptied, their placeholder texts restored, and Laenge hidden.
                    MaterialKopf.BackColor = ColorTranslator.FromOle(Weiss)
                    oberflkopf.Visible = False
                    nenncombo.Visible = False
                    oberflkopf.Items.Clear()
                    ' AllLoaded2 is False only while the placeholder text is written and is
                    ' restored right after; the same bracket surrounds every programmatic Text
                    ' change in this routine.
                    AllLoaded2 = False
                    oberflkopf.Text = "Oberfläche"
                    oberflkopf.BackColor = ColorTranslator.FromOle(Gelb)
                    nenncombo.Items.Clear()
                    nenncombo.Text = "Nennmass"
                    AllLoaded2 = True
                    Laenge.Visible = False
                    Material = MaterialKopf.Text
                ' Stufen1 is also the jump target of the loop above, so the level reset can run
                ' for a path that first landed in the other case.
                Case "0007", "0003"
Stufen1:
                    ' Resets the controls of the active level and records its material (Material)
                    ' and its part text (held) for the second lookup; a stufe of "" matches
                    ' nothing here, so Material stays empty.
                    Select Case stufe
                        Case "m1"
                            Material_M_1.BackColor = ColorTranslator.FromOle(Weiss)
                            oberfl_M_1.Visible = False
                            nenncombo_M_1.Visible = False
                            oberfl_M_1.Items.Clear()
                            AllLoaded2 = False
                            oberfl_M_1.Text = "Oberfläche"
                            oberfl_M_1.BackColor = ColorTranslator.FromOle(Gelb)
                            nenncombo_M_1.Items.Clear()
                            nenncombo_M_1.Text = "Nennmass"
                            AllLoaded2 = True
                            ' held replaces Text_Kopf in the second lookup for every level except
                            ' the head.
                            Material = Material_M_1.Text
                            held = Text_M_1.Text
                        Case "m2"
                            Material_M_2.BackColor = ColorTranslator.FromOle(Weiss)
                            oberfl_M_2.Visible = False
                            nenncombo_M_2.Visible = False
                            oberfl_M_2.Items.Clear()
                            AllLoaded2 = False
                            oberfl_M_2.Text = "Oberfläche"
                            oberfl_M_2.BackColor = ColorTranslator.FromOle(Gelb)
                            nenncombo_M_2.Items.Clear()
                            nenncombo_M_2.Text = "Nennmass"
                            AllLoaded2 = True
                            Material = Material_M_2.Text
                            held = Text_M_2.Text
                        Case "o1"
                            Material_S_o1.BackColor = ColorTranslator.FromOle(Weiss)
                            oberfl_S_o1.Visible = False
                            nenncombo_S_o1.Visible = False
                            oberfl_S_o1.Items.Clear()
                            AllLoaded2 = False
                            oberfl_S_o1.Text = "Oberfläche"
                            oberfl_S_o1.BackColor = ColorTranslator.FromOle(Gelb)
                            nenncombo_S_o1.Items.Clear()
                            nenncombo_S_o1.Text = "Nennmass"
                            AllLoaded2 = True
                            Material = Material_S_o1.Text
                            held = Text_S_o1.Text
                        Case "o2"
                            Material_S_o2.BackColor = ColorTranslator.FromOle(Weiss)
                            oberfl_S_o2.Visible = False
                            nenncombo_S_o2.Visible = False
                            oberfl_S_o2.Items.Clear()
                            AllLoaded2 = False
                            oberfl_S_o2.Text = "Oberfläche"
                            AllLoaded2 = True
                            oberfl_S_o2.BackColor = ColorTranslator.FromOle(Gelb)
                            nenncombo_S_o2.Items.Clear()
                            Material = Material_S_o2.Text
                            held = Text_S_o2.Text
                        Case "u1"
                            Material_S_u1.BackColor = ColorTranslator.FromOle(Weiss)
                            oberfl_S_u1.Visible = False
                            nenncombo_S_u1.Visible = False
                            oberfl_S_u1.Items.Clear()
                            AllLoaded2 = False
                            oberfl_S_u1.Text = "Oberfläche"
                            AllLoaded2 = True
                            oberfl_S_u1.BackColor = ColorTranslator.FromOle(Gelb)
                            nenncombo_S_u1.Items.Clear()
                            Material = Material_S_u1.Text
                            held = Text_S_u1.Text
                        Case "u2"
                            Material_S_u2.BackColor = ColorTranslator.FromOle(Weiss)
                            oberfl_S_u2.Visible = False
                            nenncombo_S_u2.Visible = False
                            oberfl_S_u2.Items.Clear()
                            AllLoaded2 = False
                            oberfl_S_u2.Text = "Oberfläche"
                            AllLoaded2 = True
                            oberfl_S_u2.BackColor = ColorTranslator.FromOle(Gelb)
                            nenncombo_S_u2.Items.Clear()
                            Material = Material_S_u2.Text
                            held = Text_S_u2.Text
                    End Select
            End Select
        End If
        ' Reached with an empty material when the segment matched neither case, or when the chosen
        ' material combo is blank; nothing further is filled in then.
        If Material = "" Then Exit Sub
        ' A material that starts with "Stahl" loses its first six characters when it is longer
        ' than six, so "Stahl 8.8" becomes "8.8" before the search; exactly "Stahl" is kept
        ' unchanged.
        If InStr(1, Material, "Stahl") = 1 Then
            If Len(Material) > 6 Then Material = Mid(Material, 7)
        End If
        ' For the head, the pattern is "*<head text>, <material>*", for example "*Zylinder, 8.8*".
        If stufe = "" Then OrgMaterial = "*" & Text_Kopf.Text & ", " & Material & "*"
        ' For the other levels, the part text saved in held is used instead; on the q path held is
        ' empty, so the pattern starts with "*, ".
        If stufe <> "" Then OrgMaterial = "*" & held & ", " & Material & "*"
        ff = "textl like '" & OrgMaterial & "' and aktiv = true"
        Dr = CurrentDB.Tables("hira").Select(ff)
        ' The same segment test as the first lookup, now applied to the first row of the
        ' part-plus-material search.
        f3 = Mid(Dr(0)(1), 7, 4)
        Select Case f3
            Case "0002", "0001", "0005", "0009", "0004"
                ' The jump to Stufen2 compares column 1 directly, while the first lookup compared
                ' the "hira" column.
                For k = 4 To 7
                    f2 = "\0001\0004\0004\000" & k
                    If Dr(0)(1) = f2 Then
                        GoTo Stufen2
                    End If
                Next k
                ' Every matching row adds one entry, so duplicate finishes in the table show up as
                ' duplicate items.
                For k1 = 0 To Dr.Count - 1
                    Material = Dr(k1)("textl")
                    ' The finish is the text after the second comma, and zz + 2 skips that comma
                    ' and one space; for "Schraube, 8.8, verzinkt" ss is 9, zz is 14 and the
                    ' finish taken is "verzinkt".
                    ss = InStr(1, Material, ",")
                    zz = InStr(ss + 1, Material, ",")
                    If zz > 0 Then
                        Material = Mid(Material, zz + 2)
                    Else
                        ' A description with only one comma, or none, is listed as "ohne
                        ' Behandlung".
                        Material = "ohne Behandlung"
                    End If
                    oberflkopf.Items.Add(Material)
                Next k1
                oberflkopf.Visible = True
            Case "0007", "0003"
Stufen2:
                Select Case stufe
                    Case "m1"
                        ' The m1 and m2 branches search for ", " instead of ","; a comma with no
                        ' following space is therefore not counted as a separator for these
                        ' levels.
                        For k1 = 0 To Dr.Count - 1
                            Material = Dr(k1)("textl")
                            ss = InStr(1, Material, ", ")
                            zz = InStr(ss + 1, Material, ", ")
                            If zz > 0 Then
                                Material = Mid(Material, zz + 2)
                            Else
                                Material = "ohne Behandlung"
                            End If
                            oberfl_M_1.Items.Add(Material)
                        Next k1
                        ' The combo is shown only after all rows are added; if there are no rows,
                        ' it is shown empty.
                        oberfl_M_1.Visible = True
                    Case "m2"
                        For k1 = 0 To Dr.Count - 1
                            Material = Dr(k1)("textl")
                            ss = InStr(1, Material, ", ")
                            zz = InStr(ss + 1, Material, ", ")
                            If zz > 0 Then
                                Material = Mid(Material, zz + 2)
                            Else
                                Material = "ohne Behandlung"
                            End If
                            oberfl_M_2.Items.Add(Material)
                        Next k1
                        oberfl_M_2.Visible = True
                    Case "o1"
                        For k1 = 0 To Dr.Count - 1
                            Material = Dr(k1)("textl")
                            ss = InStr(1, Material, ",")
                            zz = InStr(ss + 1, Material, ",")
                            If zz > 0 Then
                                Material = Mid(Material, zz + 2)
                            Else
                                Material = "ohne Behandlung"
                            End If
                            oberfl_S_o1.Items.Add(Material)
                        Next k1
                        oberfl_S_o1.Visible = True
                    Case "o2"
                        For k1 = 0 To Dr.Count - 1
                            Material = Dr(k1)("textl")
                            ss = InStr(1, Material, ",")
                            zz = InStr(ss + 1, Material, ",")
                            If zz > 0 Then
                                Material = Mid(Material, zz + 2)
                            Else
                                Material = "ohne Behandlung"
                            End If
                            oberfl_S_o2.Items.Add(Material)
                        Next k1
                        oberfl_S_o2.Visible = True
                    Case "u1"
                        For k1 = 0 To Dr.Count - 1
                            Material = Dr(k1)("textl")
                            ss = InStr(1, Material, ",")
                            zz = InStr(ss + 1, Material, ",")
                            If zz > 0 Then
                                Material = Mid(Material, zz + 2)
                            Else
                                Material = "ohne Behandlung"
                            End If
                            oberfl_S_u1.Items.Add(Material)
                        Next k1
                        oberfl_S_u1.Visible = True
                    Case "u2"
                        For k1 = 0 To Dr.Count - 1
                            Material = Dr(k1)("textl")
                            ss = InStr(1, Material, ",")
                            zz = InStr(ss + 1, Material, ",")
                            If zz > 0 Then
                                Material = Mid(Material, zz + 2)
                            Else
                                Material = "ohne Behandlung"
                            End If
                            oberfl_S_u2.Items.Add(Material)
                        Next k1
                        oberfl_S_u2.Visible = True
                End Select
        End Select
        ' Chooses a default finish for the active level: a preferred value f2 is worked out, kept
        ' if the combo lists it, and otherwise passed to Turnier together with the combo.
        Rückgabe = ""
        f2 = ""
        Select Case stufe
            Case ""
                ' "Stahl" gives "verzinkt-blau" and a leading "A" gives "ohne Behandlung"; any
                ' other head material leaves f2 empty.
                If Mid(MaterialKopf.Text, 1, 5) = "Stahl" Then f2 = "verzinkt-blau"
                If Mid(MaterialKopf.Text, 1, 1) = "A" Then f2 = "ohne Behandlung"
                ' The scan does not stop at the first hit, but all hits assign the same value, so
                ' the result is unaffected.
                For j = 0 To oberflkopf.Items.Count - 1
                    If oberflkopf.Items.Item(j).ToString = f2 Then
                        Rückgabe = f2
                    End If
                Next
                ' Whatever Turnier returns becomes the combo text, including when f2 is empty.
                If Rückgabe = "" Then Rückgabe = Turnier(oberflkopf, f2)
                AllLoaded2 = False
                oberflkopf.Text = Rückgabe
                AllLoaded2 = True
                ' Only the head, m1 and m2 call a follow-up routine once the finish is written;
                ' the o and u levels do not.
                oberflkopfN()
            Case "o1"
                ' A level first borrows the finish of its partner level (u1 for o1) when both
                ' materials share a first letter and that finish is visible, then the head's
                ' finish under the same test.
                If Mid(Material_S_o1.Text, 1, 1) = Mid(Material_S_u1.Text, 1, 1) Then If oberfl_S_u1.Visible = True Then f2 = oberfl_S_u1.Text
                If f2 = "" Then If Mid(Material_S_o1.Text, 1, 1) = Mid(MaterialKopf.Text, 1, 1) Then If oberflkopf.Visible = True Then f2 = oberflkopf.Text
                If f2 = "" Then
                    ' Without a neighbour to copy, a material whose first two letters read "ST" in
                    ' any case, such as "Stahl" or "ST 37", gets "verzinkt-blau", and everything
                    ' else gets "ohne Behandlung".
                    f3 = UCase(Mid(Material_S_o1.Text, 1, 2))
                    If f3 = "ST" Then
                        f2 = "verzinkt-blau"
                    Else
                        f2 = "ohne Behandlung"
                    End If
                End If
                For j = 0 To oberfl_S_o1.Items.Count - 1
                    If oberfl_S_o1.Items.Item(j).ToString = f2 Then
                        Rückgabe = f2
                    End If
                Next
                If Rückgabe = "" Then Rückgabe = Turnier(oberfl_S_o1, f2)
                AllLoaded2 = False
                oberfl_S_o1.Text = Rückgabe
                AllLoaded2 = True
            Case "o2"
                If Mid(Material_S_o2.Text, 1, 1) = Mid(Material_S_u2.Text, 1, 1) Then If oberfl_S_u2.Visible = True Then f2 = oberfl_S_u2.Text
                If f2 = "" Then If Mid(Material_S_o2.Text, 1, 1) = Mid(MaterialKopf.Text, 1, 1) Then If oberflkopf.Visible = True Then f2 = oberflkopf.Text
                If f2 = "" Then
                    f3 = UCase(Mid(Material_S_o2.Text, 1, 2))
                    If f3 = "ST" Then
                        f2 = "verzinkt-blau"
                    Else
                        f2 = "ohne Behandlung"
                    End If
                End If
                For j = 0 To oberfl_S_o2.Items.Count - 1
                    If oberfl_S_o2.Items.Item(j).ToString = f2 Then
                        Rückgabe = f2
                    End If
                Next
                If Rückgabe = "" Then Rückgabe = Turnier(oberfl_S_o2, f2)
                AllLoaded2 = False
                oberfl_S_o2.Text = Rückgabe
                AllLoaded2 = True
            Case "u1"
                ' Mirrors o1 with the roles swapped: u1 borrows from o1 first, then from the head.
                If Mid(Material_S_o1.Text, 1, 1) = Mid(Material_S_u1.Text, 1, 1) Then If oberfl_S_o1.Visible = True Then f2 = oberfl_S_o1.Text
                If f2 = "" Then If Mid(Material_S_u1.Text, 1, 1) = Mid(MaterialKopf.Text, 1, 1) Then If oberflkopf.Visible = True Then f2 = oberflkopf.Text
                If f2 = "" Then
                    f3 = UCase(Mid(Material_S_u1.Text, 1, 2))
                    If f3 = "ST" Then
                        f2 = "verzinkt-blau"
                    Else
                        f2 = "ohne Behandlung"
                    End If
                End If
                For j = 0 To oberfl_S_u1.Items.Count - 1
                    If oberfl_S_u1.Items.Item(j).ToString = f2 Then
                        Rückgabe = f2
                    End If
                Next
                If Rückgabe = "" Then Rückgabe = Turnier(oberfl_S_u1, f2)
                AllLoaded2 = False
                oberfl_S_u1.Text = Rückgabe
                AllLoaded2 = True
            Case "u2"
                If Mid(Material_S_o2.Text, 1, 1) = Mid(Material_S_u2.Text, 1, 1) Then If oberfl_S_o2.Visible = True Then f2 = oberfl_S_o2.Text
                If f2 = "" Then If Mid(Material_S_u2.Text, 1, 1) = Mid(MaterialKopf.Text, 1, 1) Then If oberflkopf.Visible = True Then f2 = oberflkopf.Text
                If f2 = "" Then
                    f3 = UCase(Mid(Material_S_u2.Text, 1, 2))
                    If f3 = "ST" Then
                        f2 = "verzinkt-blau"
                    Else
                        f2 = "ohne Behandlung"
                    End If
                End If
                For j = 0 To oberfl_S_u2.Items.Count - 1
                    If oberfl_S_u2.Items.Item(j).ToString = f2 Then
                        Rückgabe = f2
                    End If
                Next
                If Rückgabe = "" Then Rückgabe = Turnier(oberfl_S_u2, f2)
                AllLoaded2 = False
                oberfl_S_u2.Text = Rückgabe
                AllLoaded2 = True
            ' Unlike the o and u levels, both neighbour checks run unconditionally, so when the
            ' head and m2 both match m1's first letter, m2's finish overwrites the head's.
            Case "m1"
                Rückgabe = ""
                f2 = ""
                If Mid(MaterialKopf.Text, 1, 1) = Mid(Material_M_1.Text, 1, 1) Then If oberflkopf.Visible = True Then f2 = oberflkopf.Text
                If Mid(Material_M_2.Text, 1, 1) = Mid(Material_M_1.Text, 1, 1) Then If oberfl_M_2.Visible = True Then f2 = oberfl_M_2.Text
                If f2 = "" Then
                    f3 = UCase(Mid(Material_M_1.Text, 1, 2))
                    If f3 = "ST" Then
                        f2 = "verzinkt-blau"
                    Else
                        f2 = "ohne Behandlung"
                    End If
                End If
                For j = 0 To oberfl_M_1.Items.Count - 1
                    If oberfl_M_1.Items.Item(j).ToString = f2 Then
                        Rückgabe = f2
                    End If
                Next
                If Rückgabe = "" Then Rückgabe = Turnier(oberfl_M_1, f2)
                AllLoaded2 = False
                oberfl_M_1.Text = Rückgabe
                AllLoaded2 = True
                oberfl_M_1N()
            Case "m2"
                Rückgabe = ""
                f2 = ""
                ' The same order holds for m2: a match on m1 wins over a match on the head.
                If Mid(MaterialKopf.Text, 1, 1) = Mid(Material_M_2.Text, 1, 1) Then If oberflkopf.Visible = True Then f2 = oberflkopf.Text
                If Mid(Material_M_1.Text, 1, 1) = Mid(Material_M_2.Text, 1, 1) Then If oberfl_M_1.Visible = True Then f2 = oberfl_M_1.Text
                If f2 = "" Then
                    f3 = UCase(Mid(Material_M_2.Text, 1, 2))
                    If f3 = "ST" Then
                        f2 = "verzinkt-blau"
                    Else
                        f2 = "ohne Behandlung"
                    End If
                End If
                For j = 0 To oberfl_M_2.Items.Count - 1
                    If oberfl_M_2.Items.Item(j).ToString = f2 Then
                        Rückgabe = f2
                    End If
                Next
                If Rückgabe = "" Then Rückgabe = Turnier(oberfl_M_2, f2)
                AllLoaded2 = False
                oberfl_M_2.Text = Rückgabe
                AllLoaded2 = True
                oberfl_M_2N()
        End Select

        ' Keeps a successful run from falling into the handler below.
        Exit Sub
' Clearing the error without resuming ends the routine here, with whatever controls were already
' changed left as they are.
Err_:
        If Err.Number <> 0 Then Err.Clear()
    End Sub
End Class
