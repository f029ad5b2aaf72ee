' Rebuilds the surface-treatment choices for one screw part after its material changes; stufe
' picks the part, with "" meaning the head and o1, o2, u1, u2, m1 or m2 meaning the other parts.
' MaterialKopfN first filters the hira table by the part's text and, from a code in the first
' matching row, resets either the head controls or that part's own material, surface and
' nominal-size controls. A second filter by part text plus material gives one row per surface
' variant, and those variants fill the part's surface combo. A default surface is then chosen,
' copying a neighbouring part's surface when both materials start with the same letter, and
' written while AllLoaded2 is held False. Any runtime error ends the method quietly through the
' no_oberfl handler.
Imports System.Runtime.InteropServices


Partial Public Class clsScrewdesigner
    Inherits UserControl

    ''' <summary>
    ''' When q is True the first lookup and the control reset are skipped, and the head material
    ''' MaterialKopf.Text is used whatever stufe is; ssort then stays empty, so for a non-empty
    ''' stufe the second pattern starts with "*, ". q is only read here, never assigned.
    ''' </summary>
    Public Sub MaterialKopfN(Optional ByRef q As Boolean = False)
        ' Every runtime error jumps to no_oberfl, which clears it and returns. This covers Dr(0)
        ' on a filter with no matching rows and an Int16 counter overflow. Steps done before the
        ' error, such as disabling ListView, stay in effect.
        On Error GoTo no_oberfl
        Dim a
        Dim index
        Dim o, odez, e, m1
        Dim x As String
        Dim y As Int16
        Dim ssort, s2, s As String
        ' The strings start empty so that the later s = "" test can end the method when no branch
        ' has set a material.
        ssort = ""
        s = ""
        s2 = ""
        'nur wennd die stufe schon aufgelöst ist. Sonst sind die Eingabefelder noch nicht geladen
        If NewIn = False Then
            ' DWish is read from the current part's nominal-size combo, but only when NewIn is
            ' False, because the stage input fields only exist after the stage has been loaded.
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

        If q = True Then
            s = MaterialKopf.Text
        Else
            ' The list and both insert controls are disabled while the choices are rebuilt; this
            ' method does not enable them again.
            ListView.Enabled = False
            Einf_Oben.Enabled = False
            Einf_Unten.Enabled = False
            Select Case stufe
                Case ""
                    ' The part text is wrapped in * wildcards for the LIKE filter below, so any
                    ' textl that contains it matches, for example "*Schraube*".
                    s2 = "*" & Text_Kopf.Text & "*"
                    If nenncombo.Visible = True Then
                        ' Only the head case rereads DWish here, and only while its nominal-size
                        ' combo is visible.
                        DWish = nenncombo.Text
                    End If
                Case "o1"
                    s2 = "*" & Text_S_o1.Text & "*"
                Case "o2"
                    s2 = "*" & Text_S_o2.Text & "*"
                Case "u1"
                    s2 = "*" & Text_S_u1.Text & "*"
                Case "u2"
                    s2 = "*" & Text_S_u2.Text & "*"
                Case "m1"
                    s2 = "*" & Text_M_1.Text & "*"
                Case "m2"
                    s2 = "*" & Text_M_2.Text & "*"

            End Select
            ' The text is placed inside single quotes unescaped, so a quote in the text box makes
            ' the expression invalid and sends control to the error handler.
            m1 = "textl like '" & s2 & "' and aktiv = true"
            Dr = CurrentDB.Tables("hira").Select(m1)
            ' Characters 7 to 10 of column 1 are compared, for example "\0001\0004\0004\0005"
            ' gives "0004". Only the first matching row decides the branch.
            Select Case Mid(Dr(0).Item(1), 7, 4) 'Deklaration
                Case "0002", "0001", "0005", "0009", "0004"
                    'oberflächenbehandlung aus der tabelle entfernen
                    For index = 4 To 7
                        ' The index is appended as text, so index 6 gives "\0001\0004\0004\0006".
                        odez = "\0001\0004\0004\000" & index
                        If Dr(0).Item("hira") = odez Then
                            GoTo gefunden
                        End If
                    Next index
                    ' For this code group the head controls are reset whatever stufe is: the
                    ' surface and nominal-size combos are hidden, emptied and given their
                    ' placeholder texts.
                    MaterialKopf.BackColor = ColorTranslator.FromOle(Weiss)
                    oberflkopf.Visible = False
                    nenncombo.Visible = False

                    oberflkopf.Items.Clear()
                    ' AllLoaded2 stays False while the placeholder texts are written, so code that
                    ' checks the flag sees False during these text changes; it is True again
                    ' before the method goes on.
                    AllLoaded2 = False
                    oberflkopf.Text = "Oberfläche"
                    oberflkopf.BackColor = ColorTranslator.FromOle(Gelb)

                    nenncombo.Items.Clear()
                    nenncombo.Text = "Nennmass"
                    AllLoaded2 = True
                    Laenge.Visible = False
                    ' The head material feeds the second lookup here, even when stufe names
                    ' another part.
                    s = MaterialKopf.Text
                Case "0007", "0003"
' Reached both by codes 0007 and 0003 and by the jump above. With stufe "" no case below matches,
' s stays empty, and the method ends at the s = "" test.
gefunden:
                    ' Each part resets only its own controls, then keeps its material in s and its
                    ' part text in ssort for the second lookup.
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
                            s = Material_M_1.Text
                            ssort = Text_M_1.Text
                        ' m2 mirrors m1 using the M_2 controls.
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
                            s = Material_M_2.Text
                            ssort = Text_M_2.Text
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
                            s = Material_S_o1.Text
                            ssort = Text_S_o1.Text
                        ' Unlike m1 and m2, the o and u parts clear their nominal-size items but
                        ' leave that combo's text unchanged, and they set AllLoaded2 back to True
                        ' before the surface colour is set.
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
                            s = Material_S_o2.Text
                            ssort = Text_S_o2.Text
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
                            s = Material_S_u1.Text
                            ssort = Text_S_u1.Text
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
                            s = Material_S_u2.Text
                            ssort = Text_S_u2.Text
                    End Select
            End Select
        End If
        ' An empty material means there is nothing to search for; the surface combo stays as it
        ' is.
        If s = "" Then
            Exit Sub
        Else
            ' A leading "Stahl" and the one character after it are dropped, so "Stahl 10.9"
            ' becomes "10.9". A text of six characters or fewer, such as "Stahl", is kept whole.
            If InStr(1, s, "Stahl") = 1 Then
                If Len(s) > 6 Then
                    s = Mid(s, 7)
                End If
            End If
            If stufe = "" Then
                ' The head pattern joins part text and material the way textl does, for example
                ' "Schraube" and "8.8" give "*Schraube, 8.8*".
                s2 = "*" & Text_Kopf.Text & ", " & s & "*"
            End If
            If Not stufe = "" Then
                ' Other parts use ssort, which only the stage branch above fills.
                s2 = "*" & ssort & ", " & s & "*"
            End If

            ' Every active row matching part text plus material is one surface variant of that
            ' part.
            m1 = "textl like '" & s2 & "' and aktiv = true"
            Dr = CurrentDB.Tables("hira").Select(m1)
            ' The same code test as in the first lookup, now on the first row of the second
            ' result.
            Select Case Mid(Dr(0).Item(1), 7, 4)
                Case "0002", "0001", "0005", "0009", "0004"
                    For index = 4 To 7
                        odez = "\0001\0004\0004\000" & index
                        ' This pass compares column 1, while the first pass compared the hira
                        ' column.
                        If Dr(0).Item(1) = odez Then
                            GoTo gefunden_
                        End If
                    Next index

                    ' The surface is the text after the second comma, skipping that comma and one
                    ' more character. For "Schraube, 8.8, verzinkt-blau" the commas are at 9 and
                    ' 14, and Mid from 16 gives "verzinkt-blau". A row with fewer than two commas
                    ' adds "ohne Behandlung". Items are appended; they are only cleared in the
                    ' first lookup, which q True skips.
                    For i As Integer = 0 To Dr.Count - 1
                        s = Dr(i).Item("textl")
                        o = InStr(1, s, ",")
                        e = InStr(o + 1, s, ",")
                        If e > 0 Then
                            s = Mid(s, e + 2)
                        Else
                            s = "ohne Behandlung"
                        End If
                        oberflkopf.Items.Add(s)

                    Next
                    oberflkopf.Visible = True
                Case "0007", "0003"
gefunden_:
                    ' The same extraction fills the surface combo of the current part.
                    Select Case stufe
                        Case "m1"

                            For i As Integer = 0 To Dr.Count - 1
                                s = Dr(i).Item("textl")
                                ' m1 and m2 search for comma plus space, so a comma with no space
                                ' after it does not count as a separator here, unlike in the other
                                ' parts.
                                o = InStr(1, s, ", ")
                                e = InStr(o + 1, s, ", ")
                                If e > 0 Then
                                    s = Mid(s, e + 2)
                                Else
                                    s = "ohne Behandlung"
                                End If
                                oberfl_M_1.Items.Add(s)


                            Next
                            oberfl_M_1.Visible = True
                        Case "m2"

                            For i As Integer = 0 To Dr.Count - 1
                                s = Dr(i).Item("textl")
                                o = InStr(1, s, ", ")
                                e = InStr(o + 1, s, ", ")
                                If e > 0 Then
                                    s = Mid(s, e + 2)
                                Else
                                    s = "ohne Behandlung"
                                End If
                                oberfl_M_2.Items.Add(s)

                            Next
                            oberfl_M_2.Visible = True
                        Case "o1"
                            For i As Integer = 0 To Dr.Count - 1
                                s = Dr(i).Item("textl")
                                o = InStr(1, s, ",")
                                e = InStr(o + 1, s, ",")
                                If e > 0 Then
                                    s = Mid(s, e + 2)
                                Else
                                    s = "ohne Behandlung"
                                End If
                                oberfl_S_o1.Items.Add(s)

                            Next
                            oberfl_S_o1.Visible = True
                        Case "o2"
                            For i As Integer = 0 To Dr.Count - 1
                                s = Dr(i).Item("textl")
                                o = InStr(1, s, ",")
                                e = InStr(o + 1, s, ",")
                                If e > 0 Then
                                    s = Mid(s, e + 2)
                                Else
                                    s = "ohne Behandlung"
                                End If
                                oberfl_S_o2.Items.Add(s)

                            Next
                            oberfl_S_o2.Visible = True
                        Case "u1"
                            For i As Integer = 0 To Dr.Count - 1
                                s = Dr(i).Item("textl")
                                o = InStr(1, s, ",")
                                e = InStr(o + 1, s, ",")
                                If e > 0 Then
                                    s = Mid(s, e + 2)
                                Else
                                    s = "ohne Behandlung"
                                End If
                                oberfl_S_u1.Items.Add(s)

                            Next
                            oberfl_S_u1.Visible = True
                        Case "u2"


                            For i As Integer = 0 To Dr.Count - 1
                                s = Dr(i).Item("textl")
                                o = InStr(1, s, ",")
                                e = InStr(o + 1, s, ",")
                                If e > 0 Then
                                    s = Mid(s, e + 2)
                                Else
                                    s = "ohne Behandlung"
                                End If
                                oberfl_S_u2.Items.Add(s)

                            Next
                            oberfl_S_u2.Visible = True
                    End Select
            End Select

            ' x holds the preferred surface and o the one finally written; both start empty for
            ' each call.
            o = ""
            x = ""


            Select Case stufe
                Case ""
                    ' The head default comes from the full MaterialKopf.Text, not the shortened s:
                    ' a "Stahl" prefix gives "verzinkt-blau" and a leading "A" gives "ohne
                    ' Behandlung"; any other material leaves x empty.
                    If Mid(Me.MaterialKopf.Text, 1, 5) = "Stahl" Then x = "verzinkt-blau"
                    If Mid(Me.MaterialKopf.Text, 1, 1) = "A" Then x = "ohne Behandlung"
                    ' o is set only on an exact match with a list item. Otherwise, including when
                    ' x is empty, the value returned by Turnier for this combo and x is used.
                    For y = 0 To oberflkopf.Items.Count - 1
                        If oberflkopf.Items(y).ToString = x Then o = x
                    Next y
                    If o = "" Then
                        o = Turnier(oberflkopf, x)
                    End If
                    ' oberflkopfN runs only after the flag is True again and the head surface has
                    ' been written.
                    AllLoaded2 = False
                    oberflkopf.Text = o
                    AllLoaded2 = True
                    oberflkopfN()
                Case "o1"
                    ' Order of preference for o1: u1's surface when both materials start with the
                    ' same letter and u1's surface is visible, then the head surface under the
                    ' same test, then a default from the material.
                    If Mid(Material_S_o1.Text, 1, 1) = Mid(Material_S_u1.Text, 1, 1) Then
                        If oberfl_S_u1.Visible = True Then x = oberfl_S_u1.Text
                    End If
                    If x = "" Then
                        If Mid(Material_S_o1.Text, 1, 1) = Mid(MaterialKopf.Text, 1, 1) Then
                            If oberflkopf.Visible = True Then x = oberflkopf.Text
                        End If
                    End If
                    If x = "" Then
                        ' The first two characters are compared in upper case, so "Stahl" and
                        ' "st..." both give "verzinkt-blau". Any other material, "A..." included,
                        ' gives "ohne Behandlung".
                        a = UCase(Mid(Material_S_o1.Text, 1, 2))
                        If a = "ST" Then
                            x = "verzinkt-blau"
                        Else
                            x = "ohne Behandlung"
                        End If
                    End If


                    For y = 0 To oberfl_S_o1.Items.Count - 1
                        If oberfl_S_o1.Items(y).ToString = x Then o = x
                    Next y
                    If o = "" Then
                        o = Turnier(oberfl_S_o1, x)

                    End If
                    AllLoaded2 = False
                    oberfl_S_o1.Text = o
                    AllLoaded2 = True
                ' o2 follows the o1 rules with u2 as its neighbour.
                Case "o2"
                    If Mid(Material_S_o2.Text, 1, 1) = Mid(Material_S_u2.Text, 1, 1) Then
                        If oberfl_S_u2.Visible = True Then x = oberfl_S_u2.Text
                    End If
                    If x = "" Then
                        If Mid(Material_S_o2.Text, 1, 1) = Mid(MaterialKopf.Text, 1, 1) Then
                            If oberflkopf.Visible = True Then x = oberflkopf.Text
                        End If
                    End If
                    If x = "" Then
                        a = UCase(Mid(Material_S_o2.Text, 1, 2))
                        If a = "ST" Then
                            x = "verzinkt-blau"
                        Else
                            x = "ohne Behandlung"
                        End If
                    End If


                    For y = 0 To oberfl_S_o2.Items.Count - 1
                        If oberfl_S_o2.Items(y).ToString = x Then o = x
                    Next y
                    If o = "" Then
                        o = Turnier(oberfl_S_o2, x)

                    End If
                    AllLoaded2 = False
                    oberfl_S_o2.Text = o
                    AllLoaded2 = True
                ' u1 looks at o1 first, then the head, then the default.
                Case "u1"
                    If Mid(Material_S_o1.Text, 1, 1) = Mid(Material_S_u1.Text, 1, 1) Then
                        If oberfl_S_o1.Visible = True Then x = oberfl_S_o1.Text
                    End If
                    If x = "" Then
                        If Mid(Material_S_u1.Text, 1, 1) = Mid(MaterialKopf.Text, 1, 1) Then
                            If oberflkopf.Visible = True Then x = oberflkopf.Text
                        End If
                    End If
                    If x = "" Then
                        a = UCase(Mid(Material_S_u1.Text, 1, 2))
                        If a = "ST" Then
                            x = "verzinkt-blau"
                        Else
                            x = "ohne Behandlung"
                        End If
                    End If


                    For y = 0 To oberfl_S_u1.Items.Count - 1
                        If oberfl_S_u1.Items(y).ToString = x Then o = x
                    Next y
                    If o = "" Then
                        o = Turnier(oberfl_S_u1, x)

                    End If
                    AllLoaded2 = False
                    oberfl_S_u1.Text = o
                    AllLoaded2 = True
                ' u2 looks at o2 first, then the head, then the default.
                Case "u2"
                    If Mid(Material_S_o2.Text, 1, 1) = Mid(Material_S_u2.Text, 1, 1) Then
                        If oberfl_S_o2.Visible = True Then x = oberfl_S_o2.Text
                    End If
                    If x = "" Then
                        If Mid(Material_S_u2.Text, 1, 1) = Mid(MaterialKopf.Text, 1, 1) Then
                            If oberflkopf.Visible = True Then x = oberflkopf.Text
                        End If
                    End If
                    If x = "" Then
                        a = UCase(Mid(Material_S_u2.Text, 1, 2))
                        If a = "ST" Then
                            x = "verzinkt-blau"
                        Else
                            x = "ohne Behandlung"
                        End If
                    End If


                    For y = 0 To oberfl_S_u2.Items.Count - 1
                        If oberfl_S_u2.Items(y).ToString = x Then o = x
                    Next y
                    If o = "" Then
                        o = Turnier(oberfl_S_u2, x)

                    End If
                    AllLoaded2 = False
                    oberfl_S_u2.Text = o
                    AllLoaded2 = True
                ' For m1 the head is tested first and m2 second. Because m2 is assigned later, its
                ' surface wins when both have a matching first letter and a visible surface.
                Case "m1"
                    o = ""
                    x = ""
                    If Mid(MaterialKopf.Text, 1, 1) = Mid(Material_M_1.Text, 1, 1) Then
                        If oberflkopf.Visible = True Then x = oberflkopf.Text
                    End If
                    If Mid(Material_M_2.Text, 1, 1) = Mid(Material_M_1.Text, 1, 1) Then
                        If oberfl_M_2.Visible = True Then x = oberfl_M_2.Text
                    End If
                    If x = "" Then
                        a = UCase(Mid(Material_M_1.Text, 1, 2))
                        If a = "ST" Then
                            x = "verzinkt-blau"
                        Else
                            x = "ohne Behandlung"
                        End If

                    End If
                    For y = 0 To oberfl_M_1.Items.Count - 1
                        If oberfl_M_1.Items(y).ToString = x Then o = x
                    Next y
                    If o = "" Then
                        o = Turnier(oberfl_M_1, x)

                    End If

                    AllLoaded2 = False
                    oberfl_M_1.Text = o
                    AllLoaded2 = True
                    ' Only the head and the m parts call a follow-up method after the surface is
                    ' written; o and u parts do not.
                    Me.oberfl_M_1N()

                ' m2 mirrors m1: the head first, then m1, whose surface wins when both match.
                Case "m2"
                    o = ""
                    x = ""
                    If Mid(MaterialKopf.Text, 1, 1) = Mid(Material_M_2.Text, 1, 1) Then
                        If oberflkopf.Visible = True Then x = oberflkopf.Text
                    End If
                    If Mid(Material_M_1.Text, 1, 1) = Mid(Material_M_2.Text, 1, 1) Then
                        If oberfl_M_1.Visible = True Then x = oberfl_M_1.Text
                    End If
                    If x = "" Then
                        a = UCase(Mid(Material_M_2.Text, 1, 2))
                        If a = "ST" Then
                            x = "verzinkt-blau"
                        Else
                            x = "ohne Behandlung"
                        End If
                    End If


                    For y = 0 To oberfl_M_2.Items.Count - 1
                        If oberfl_M_2.Items(y).ToString = x Then o = x
                    Next y
                    If o = "" Then
                        o = Turnier(oberfl_M_2, x)

                    End If
                    AllLoaded2 = False
                    oberfl_M_2.Text = o
                    AllLoaded2 = True
                    Me.oberfl_M_2N()
            End Select
        End If

        ' This keeps the normal path out of the error handler below.
        Exit Sub

no_oberfl:
        ' The error is cleared and the method returns normally, so the caller gets no sign of it
        ' and the controls keep whatever state they had reached.
        If Err.Number <> 0 Then Err.Clear()


    End Sub

End Class
