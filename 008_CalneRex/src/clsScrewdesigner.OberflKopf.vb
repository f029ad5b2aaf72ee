' Rebuilds the nominal-size combo of one screw stage, chosen by stufe ("" for the head, or m1, m2,
' o1, o2, u1, u2), from the stage's current material and surface, then picks a size in it. The
' stage's description text, material and surface are joined into a Like pattern that must match
' exactly one active row of the hira table. That row's infoid names the stage's data table, whose
' column #003#48 supplies the list. A size is then chosen from DWish, a neighbouring stage's combo
' or fixed defaults. State shared with other code is stufe, DWish, AllLoaded2 and Dr, and stufe is
' reset to "" when the routine runs to its end.
Option Explicit On
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl
#Region "Unterprogramme"

    ''' <summary>
    ''' Reads stufe to pick the stage. q matters only for the head stage, where True skips the
    ''' colour and placeholder reset; the head list is cleared and reloaded further down either way.
    ''' </summary>
    Sub oberflkopfN(Optional ByRef q As Boolean = False)
        Try
            ' Unless NewIn is True, the size shown in the stage's combo is remembered in DWish so
            ' the size choice below can prefer it after the list is rebuilt. The placeholder
            ' "Nennmass" is not stored.
            If NewIn = False Then
                Select Case stufe
                    Case "" ' im kopf nennmass gewählt

                        ' Each case reads its own stage's combo: nenncombo for the head,
                        ' nenncombo_M_* for m1 and m2, nenncombo_S_* for the o and u stages.
                        If nenncombo.Text <> "Nennmass" Then DWish = nenncombo.Text
                    Case "o1" ' im kopf nennmass gewählt
                        If nenncombo_S_o1.Text <> "Nennmass" Then DWish = nenncombo_S_o1.Text

                    Case "o2" ' im kopf nennmass gewählt
                        If nenncombo_S_o2.Text <> "Nennmass" Then DWish = nenncombo_S_o2.Text

                    Case "u1" ' im kopf nennmass gewählt

                        If nenncombo_S_u1.Text <> "Nennmass" Then DWish = nenncombo_S_u1.Text
                    Case "u2" ' im kopf nennmass gewählt

                        If nenncombo_S_u2.Text <> "Nennmass" Then DWish = nenncombo_S_u2.Text
                    Case "m1" ' im kopf nennmass gewählt
                        If nenncombo_M_1.Text <> "Nennmass" Then DWish = nenncombo_M_1.Text
                    Case "m2" ' im kopf nennmass gewählt

                        If nenncombo_M_2.Text <> "Nennmass" Then DWish = nenncombo_M_2.Text

                End Select

            End If

            ' stahl collects the material-and-surface part and winkel the description part of the
            ' hira search text. Both stay empty if stufe matches no case.
            Dim stahl As Object = Nothing
            Dim winkel As String = ""

            Select Case stufe
                Case "" ' kopf

                    Dim andere As String

                    andere = oberflkopf.Text
                    ' An empty head surface aborts before anything is reset or looked up.
                    If andere = "" Then Exit Sub

                    Laenge.Visible = False
                    Katalog.Visible = False
                    ' q is compared with the string "False", which VB converts to Boolean, so this
                    ' block runs for the default q = False.
                    If q = "False" Then

                        oberflkopf.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)

                        ' This is the reset pattern every stage repeats: the list is emptied, the
                        ' placeholder is written while AllLoaded2 is False, and the combo gets the
                        ' Gelb background. The list is refilled from the stage table further down.
                        nenncombo.Items.Clear()
                        AllLoaded2 = False
                        nenncombo.Text = "Nennmass"
                        AllLoaded2 = True
                        nenncombo.BackColor = System.Drawing.ColorTranslator.FromOle(Gelb)
                        nenncombo.Visible = True
                        nenncombo.BackColor = System.Drawing.ColorTranslator.FromOle(Gelb)
                    End If


                    stahl = MaterialKopf.Text
                    ' A leading "Stahl" plus one separator character is cut off. For example,
                    ' "Stahl 8.8" (9 characters) becomes Mid from position 7, which is "8.8". A
                    ' material that is just "Stahl" or "Stahl " is left unchanged because its
                    ' length is not over 6.
                    If InStr(1, stahl, "Stahl") = 1 Then
                        If Len(stahl) > 6 Then
                            stahl = Mid(stahl, 7)
                        End If
                    End If
                    ' Any surface other than "ohne Behandlung" is appended, so "8.8" with
                    ' "verzinkt" gives "8.8, verzinkt".
                    If oberflkopf.Text <> "ohne Behandlung" Then stahl = stahl & ", " & oberflkopf.Text

                    ' winkel takes the stage's description text, which forms the front of the hira
                    ' search text.
                    winkel = Text_Kopf.Text

                Case "m1"

                    ' The m1, m2, o1, o2, u1 and u2 cases repeat the head steps for their own
                    ' controls, without the q check and without the empty-surface exit.
                    oberfl_M_1.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)


                    nenncombo_M_1.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_M_1.Text = "Nennmass"
                    AllLoaded2 = True

                    nenncombo_M_1.Visible = True
                    nenncombo_M_1.BackColor = System.Drawing.ColorTranslator.FromOle(Gelb)

                    stahl = Material_M_1.Text
                    If InStr(1, stahl, "Stahl") = 1 Then
                        If Len(stahl) > 6 Then
                            stahl = Mid(stahl, 7)
                        End If
                    End If
                    If oberfl_M_1.Text <> "ohne Behandlung" Then stahl = stahl & ", " & oberfl_M_1.Text

                    winkel = Text_M_1.Text

                Case "m2"

                    oberfl_M_2.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)

                    nenncombo_M_2.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_M_2.Text = "Nennmass"
                    AllLoaded2 = True
                    nenncombo_M_2.Visible = True
                    nenncombo_M_2.BackColor = System.Drawing.ColorTranslator.FromOle(Gelb)

                    stahl = Material_M_2.Text

                    If InStr(1, stahl, "Stahl") = 1 Then
                        If Len(stahl) > 6 Then
                            stahl = Mid(stahl, 7)
                        End If
                    End If

                    If oberfl_M_2.Text <> "ohne Behandlung" Then stahl = stahl & ", " & oberfl_M_2.Text


                    winkel = Text_M_2.Text

                Case "o1"

                    oberfl_S_o1.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)

                    nenncombo_S_o1.Visible = True
                    nenncombo_S_o1.BackColor = System.Drawing.ColorTranslator.FromOle(Gelb)

                    nenncombo_S_o1.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_S_o1.Text = "Nennmass"
                    AllLoaded2 = True

                    stahl = Material_S_o1.Text
                    If InStr(1, stahl, "Stahl") = 1 Then
                        If Len(stahl) > 6 Then
                            stahl = Mid(stahl, 7)
                        End If
                    End If
                    If oberfl_S_o1.Text <> "ohne Behandlung" Then stahl = stahl & ", " & oberfl_S_o1.Text

                    winkel = Text_S_o1.Text

                Case "o2"

                    oberfl_S_o2.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)

                    nenncombo_S_o2.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_S_o2.Text = "Nennmass"
                    AllLoaded2 = True
                    nenncombo_S_o2.Visible = True
                    nenncombo_S_o2.BackColor = System.Drawing.ColorTranslator.FromOle(Gelb)

                    stahl = Material_S_o2.Text

                    If InStr(1, stahl, "Stahl") = 1 Then
                        If Len(stahl) > 6 Then
                            stahl = Mid(stahl, 7)
                        End If
                    End If
                    If oberfl_S_o2.Text <> "ohne Behandlung" Then stahl = stahl & ", " & oberfl_S_o2.Text

                    winkel = Text_S_o2.Text

                Case "u1"
                    oberfl_S_u1.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)

                    nenncombo_S_u1.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_S_u1.Text = "Nennmass"
                    AllLoaded2 = True

                    nenncombo_S_u1.Visible = True
                    nenncombo_S_u1.BackColor = System.Drawing.ColorTranslator.FromOle(Gelb)

                    stahl = Material_S_u1.Text
                    If InStr(1, stahl, "Stahl") = 1 Then
                        If Len(stahl) > 6 Then
                            stahl = Mid(stahl, 7)
                        End If
                    End If
                    If oberfl_S_u1.Text <> "ohne Behandlung" Then stahl = stahl & ", " & oberfl_S_u1.Text

                    winkel = Text_S_u1.Text

                Case "u2"
                    oberfl_S_u2.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)


                    nenncombo_S_u2.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_S_u2.Text = "Nennmass"
                    AllLoaded2 = True
                    nenncombo_S_u2.Visible = True
                    nenncombo_S_u2.BackColor = System.Drawing.ColorTranslator.FromOle(Gelb)

                    stahl = Material_S_u2.Text
                    If InStr(1, stahl, "Stahl") = 1 Then
                        If Len(stahl) > 6 Then
                            stahl = Mid(stahl, 7)
                        End If
                    End If
                    If oberfl_S_u2.Text <> "ohne Behandlung" Then stahl = stahl & ", " & oberfl_S_u2.Text

                    winkel = Text_S_u2.Text


            End Select

            Dim such As String
            Dim verfinfo As String
            ' The leading * makes the pattern match any textl that ends in the description,
            ' material and surface. For example, winkel "Mutter" and stahl "8, verzinkt" give
            ' "*Mutter, 8, verzinkt".
            such = "*" & winkel & ", " & stahl
            ' Single quotes are doubled so that a quote in a control text stays inside the
            ' DataTable filter literal. Only rows with aktiv true are considered.
            verfinfo = "textl Like '" & Replace(such, "'", "''") & "' and aktiv=true"
            Dim test1 As String
            Dim test As String
            ' Dr is a shared row array; it is reused below for the stage table rows.
            Dr = CurrentDB.Tables("hira").Select(verfinfo)
            test1 = txScrewdesigner

            ' Zero matches and several matches are both treated as a database error. The routine
            ' then leaves without reloading the list and without resetting stufe.
            If Dr.Count <> 1 Then
                MsgBox(txErrorDatabase & vbCrLf & txFunctionSurface, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, test1)
                Exit Sub
            End If

            ' infoid is read with Val, so a non-numeric value gives 0, and the result is narrowed
            ' to Short.
            Dim verfid As Short = CShort(Val(Dr(0)("infoid")))
            ' Only values below 1000 get one zero of padding. For example, infoid 123 gives
            ' "tb0123all", 1234 gives "tb1234all", and 45 gives "tb045all".
            If verfid < 1000 Then
                test = "tb0" & verfid & "all"
            Else
                test = "tb" & verfid & "all"
            End If


            Dim String_f As Object
            Select Case stufe

                Case ""

                    ' Each stage records its table name in its own control: Tab_SC, tab_M1,
                    ' tab_M2, tab_So1, tab_So2, tab_Su1 or tab_Su2.
                    Tab_SC.Text = test

                    ' Only rows with a non-empty #003#48 are listed. The head sorts by #013#48,
                    ' the m stages by #010#48, and the o and u stages by #021#48.
                    Dr = CurrentDB.Tables(test).Select("[#003#48] <> ''", "[#013#48]")

                    ' stringarray records the values already added, so the head list holds each
                    ' #003#48 value once.
                    Dim stringarray(0) As String
                    Dim string_a As String

                    nenncombo.Items.Clear()


                    For x As Integer = 0 To Dr.Count - 1
                        string_a = Dr(x)("#003#48")
                        If stringarray.Contains(string_a) = False Then
                            nenncombo.Items.Add(string_a)
                            ' The array is grown to index x, which is the row index rather than a
                            ' count, so slots for skipped duplicates stay Nothing without
                            ' affecting Contains. For example, rows "M6", "M6", "M8" leave the
                            ' array as {"M6", Nothing, "M8"}.
                            ReDim Preserve stringarray(x)
                            stringarray(x) = string_a
                        End If
                    Next

                Case "m1"

                    tab_M1.Text = test
                    Dr = CurrentDB.Tables(test).Select("[#003#48] <> ''", "[#010#48]")
                    nenncombo_M_1.Items.Clear()
                    ' Unlike the head, the m, o and u lists add every row, so a repeated value
                    ' appears more than once.
                    For x As Integer = 0 To Dr.Count - 1
                        Debug.Print(x)
                        Debug.Print(Dr(x)("#003#48"))

                        nenncombo_M_1.Items.Add(Dr(x)("#003#48"))
                        ' A row equal to the head combo's text is selected at once and turned
                        ' Weiss, and Einf_Oben, Einf_Unten and ListView are enabled. The final
                        ' size choice below may still replace this selection.
                        If Dr(x)("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_M_1.Text = Dr(x)("#003#48")
                            AllLoaded2 = True
                            nenncombo_M_1.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True


                            ' For a description containing "utmutter", Ueberstand is filled from
                            ' the row whose #003#48 matches the chosen size. Both branches build
                            ' the same filter and differ only in the column read afterwards.
                            If InStr(1, Text_M_1.Text, "utmutter") > 0 Then

                                If InStr(1, Text_M_1.Text, "niedrig") > 0 Then
                                    String_f = "[#003#48] like '" & Replace(nenncombo_M_1.Text, "'", "''") & "'"
                                Else
                                    String_f = "[#003#48] like '" & Replace(nenncombo_M_1.Text, "'", "''") & "'"
                                End If
                                Dim drueber() As System.Data.DataRow

                                ' For a size without Like wildcards, the row being looped over
                                ' matches itself, so drueber(0) exists.
                                drueber = CurrentDB.Tables(test).Select(String_f)
                                AllLoaded2 = False
                                If InStr(1, Text_M_1.Text, "niedrig") > 0 Then
                                    ' "niedrig" in the description selects column #080#48, and any
                                    ' other text selects #015#48. AllLoaded2 is held False while
                                    ' Ueberstand is written.
                                    Ueberstand.Text = drueber(0)("#080#48")
                                Else
                                    Ueberstand.Text = drueber(0)("#015#48")
                                End If
                                AllLoaded2 = True

                            End If
                        End If
                    Next

                Case "m2"

                    tab_M2.Text = test
                    Dr = CurrentDB.Tables(test).Select("[#003#48] <> ''", "[#010#48]")
                    nenncombo_M_2.Items.Clear()
                    For x As Integer = 0 To Dr.Count - 1

                        nenncombo_M_2.Items.Add(Dr(x)("#003#48"))

                        If Dr(x)("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_M_2.Text = Dr(x)("#003#48")
                            AllLoaded2 = True
                            nenncombo_M_2.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True


                            If InStr(1, Text_M_2.Text, "utmutter") > 0 Then

                                If InStr(1, Text_M_2.Text, "niedrig") > 0 Then
                                    String_f = "[#003#48] like '" & Replace(nenncombo_M_2.Text, "'", "''") & "'"
                                Else
                                    String_f = "[#003#48] like '" & Replace(nenncombo_M_2.Text, "'", "''") & "'"
                                End If
                                Dim drueber() As System.Data.DataRow

                                drueber = CurrentDB.Tables(test).Select(String_f)
                                AllLoaded2 = False
                                If InStr(1, Text_M_2.Text, "niedrig") > 0 Then
                                    Ueberstand.Text = drueber(0)("#080#48")
                                Else
                                    Ueberstand.Text = drueber(0)("#015#48")
                                End If
                                AllLoaded2 = True
                            End If
                        End If
                    Next

                Case "o1"

                    tab_So1.Text = test
                    ' The o and u stages fill and preselect like m1 but without the Ueberstand
                    ' lookup.
                    Dr = CurrentDB.Tables(test).Select("[#003#48] <> ''", "[#021#48]")
                    nenncombo_S_o1.Items.Clear()
                    For x As Integer = 0 To Dr.Count - 1

                        nenncombo_S_o1.Items.Add(Dr(x)("#003#48"))
                        Debug.Print(Dr(x)("#003#48"))
                        ' Preselection in every stage compares with the head combo nenncombo, not
                        ' with a neighbouring stage.
                        If Dr(x)("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_S_o1.Text = Dr(x)("#003#48")
                            AllLoaded2 = True
                            nenncombo_S_o1.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)

                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True

                        End If
                    Next

                Case "o2"

                    tab_So2.Text = test
                    Dr = CurrentDB.Tables(test).Select("[#003#48] <> ''", "[#021#48]")
                    nenncombo_S_o2.Items.Clear()
                    For x As Integer = 0 To Dr.Count - 1

                        nenncombo_S_o2.Items.Add(Dr(x)("#003#48"))
                        If Dr(x)("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_S_o2.Text = Dr(x)("#003#48")
                            AllLoaded2 = True
                            nenncombo_S_o2.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)

                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True

                        End If
                    Next

                Case "u1"

                    tab_Su1.Text = test

                    Dr = CurrentDB.Tables(test).Select("[#003#48] <> ''", "[#021#48]")

                    nenncombo_S_u1.Items.Clear()
                    For x As Integer = 0 To Dr.Count - 1

                        nenncombo_S_u1.Items.Add(Dr(x)("#003#48"))
                        If Dr(x)("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_S_u1.Text = Dr(x)("#003#48")
                            AllLoaded2 = True
                            nenncombo_S_u1.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True

                        End If
                    Next

                Case "u2"

                    tab_Su2.Text = test

                    Dr = CurrentDB.Tables(test).Select("[#003#48] <> ''", "[#021#48]")

                    nenncombo_S_u2.Items.Clear()
                    For x As Integer = 0 To Dr.Count - 1

                        nenncombo_S_u2.Items.Add(Dr(x)("#003#48"))
                        If Dr(x)("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_S_u2.Text = Dr(x)("#003#48")
                            AllLoaded2 = True
                            nenncombo_S_u2.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True

                        End If
                    Next
            End Select

            ' The stage's size is chosen here: a candidate value wert is formed, an exact match in
            ' the list is used, and otherwise a fallback applies.
            Select Case stufe
                Case "" ' Kopfnennmasscombo gewählt

                    Dim trennung As String = ""
                    Dim wert As String
                    Dim i As Short

                    ' For the head, a visible m1 combo takes precedence over m2. Its value is kept
                    ' only if the head list contains it.
                    If nenncombo_M_1.Visible = True Or nenncombo_M_2.Visible = True Then

                        If nenncombo_M_1.Visible = True Then

                            wert = nenncombo_M_1.Text

                        Else

                            wert = nenncombo_M_2.Text

                        End If
                        For i = 0 To nenncombo.Items.Count - 1
                            If nenncombo.Items(i).ToString = wert Then
                                trennung = wert
                            End If
                        Next i
                    End If

                    ' A non-empty DWish that exists in the list overrides the m value. If DWish is
                    ' absent from the list, any m value found above remains.
                    If DWish <> "" Then
                        wert = DWish


                        For i = 0 To nenncombo.Items.Count - 1

                            If nenncombo.Items(i).ToString = wert Then
                                trennung = wert
                            End If
                        Next i
                    End If

                    ' With no match yet, "M8" and then "4.8" are tried. Because "4.8" is checked
                    ' second, it wins when both exist. If neither exists, the first list entry is
                    ' used, which needs a non-empty list.
                    If trennung = "" Then

                        wert = "M8"

                        For i = 0 To nenncombo.Items.Count - 1

                            If nenncombo.Items(i).ToString = wert Then
                                trennung = wert
                            End If
                        Next i


                        wert = "4.8"

                        For i = 0 To nenncombo.Items.Count - 1

                            If nenncombo.Items(i).ToString = wert Then
                                trennung = wert
                            End If
                        Next i

                        If trennung = "" Then
                            trennung = nenncombo.Items(0).ToString
                        End If


                    End If
                    ' The chosen size is written while AllLoaded2 is False. DWish is then
                    ' consumed, and nenncomboN is called explicitly for the head.
                    AllLoaded2 = False
                    nenncombo.Text = trennung
                    AllLoaded2 = True
                    DWish = ""
                    nenncomboN()

                Case "o1"

                    Dim wert As String
                    Dim i As Short

                    wert = ""

                    ' For o1 the candidate comes from the head combo, overridden by u1 when that
                    ' combo is visible. An empty candidate falls back to "M8", and DWish overrides
                    ' everything.
                    If nenncombo.Visible = True Then wert = nenncombo.Text
                    If nenncombo_S_u1.Visible = True Then wert = nenncombo_S_u1.Text

                    If wert = "" Then wert = "M8"
                    If DWish <> "" Then wert = DWish

                    AllLoaded2 = False
                    ' The first entry is shown first so the combo holds a list value even when
                    ' wert is absent. For example, wert "M8" with the list {"M10", "M12"} leaves
                    ' "M10". This needs a non-empty list.
                    nenncombo_S_o1.Text = nenncombo_S_o1.Items(0).ToString
                    AllLoaded2 = True

                    For i = 0 To nenncombo_S_o1.Items.Count - 1

                        If nenncombo_S_o1.Items(i).ToString = wert Then
                            AllLoaded2 = False
                            nenncombo_S_o1.Text = wert
                            AllLoaded2 = True
                        End If
                    Next
                    DWish = ""


                Case "o2"


                    Dim wert As String
                    Dim i As Short

                    wert = ""

                    ' o2 mirrors o1 but pairs with u2. u1 and u2 pair with o1 and o2 in the same
                    ' way.
                    If nenncombo.Visible = True Then wert = nenncombo.Text
                    If nenncombo_S_u2.Visible = True Then wert = nenncombo_S_u2.Text

                    If wert = "" Then wert = "M8"
                    If DWish <> "" Then wert = DWish

                    AllLoaded2 = False
                    nenncombo_S_o2.Text = nenncombo_S_o2.Items(0).ToString
                    AllLoaded2 = True

                    For i = 0 To nenncombo_S_o2.Items.Count - 1

                        If nenncombo_S_o2.Items(i).ToString = wert Then nenncombo_S_o2.Text = wert
                    Next
                    DWish = ""

                Case "u1"


                    Dim wert As String
                    Dim i As Short

                    wert = ""

                    If nenncombo.Visible = True Then wert = nenncombo.Text
                    If nenncombo_S_o1.Visible = True Then wert = nenncombo_S_o1.Text

                    If wert = "" Then wert = "M8"
                    If DWish <> "" Then wert = DWish

                    AllLoaded2 = False
                    nenncombo_S_u1.Text = nenncombo_S_u1.Items(0).ToString
                    AllLoaded2 = True

                    For i = 0 To nenncombo_S_u1.Items.Count - 1

                        If nenncombo_S_u1.Items(i).ToString = wert Then nenncombo_S_u1.Text = wert
                    Next

                    DWish = ""


                Case "u2"


                    Dim wert As String
                    Dim i As Short

                    wert = ""

                    If nenncombo.Visible = True Then wert = nenncombo.Text
                    If nenncombo_S_o2.Visible = True Then wert = nenncombo_S_o2.Text

                    If wert = "" Then wert = "M8"
                    If DWish <> "" Then wert = DWish

                    AllLoaded2 = False
                    nenncombo_S_u2.Text = nenncombo_S_u2.Items(0).ToString
                    AllLoaded2 = True

                    For i = 0 To nenncombo_S_u2.Items.Count - 1

                        If nenncombo_S_u2.Items(i).ToString = wert Then nenncombo_S_u2.Text = wert

                    Next

                    DWish = ""

                Case "m1"


                    Dim trennung As String = ""
                    Dim wert As String
                    Dim i As Short

                    trennung = ""


                    wert = ""

                    ' m1 takes its candidate from the head combo, overridden by m2 when that combo
                    ' is visible; the m2 case does the reverse.
                    If nenncombo.Visible = True Then wert = nenncombo.Text
                    If nenncombo_M_2.Visible = True Then wert = nenncombo_M_2.Text

                    If wert = "" Then wert = "M8"
                    If DWish <> "" Then wert = DWish


                    For i = 0 To nenncombo_M_1.Items.Count - 1

                        If nenncombo_M_1.Items(i).ToString = wert Then
                            trennung = wert

                        End If
                    Next

                    ' Without an exact match, Turnier is called with the m1 combo and wert, and
                    ' its result is used as it stands.
                    If trennung = "" Then
                        trennung = Turnier(nenncombo_M_1, wert)
                    End If

                    AllLoaded2 = False
                    nenncombo_M_1.Text = trennung
                    AllLoaded2 = True
                    DWish = ""
                    ' After the size is written and DWish is consumed, nenncombo_M_1N is called
                    ' explicitly; the m2 case calls nenncombo_M_2N the same way.
                    nenncombo_M_1N()

                Case "m2"


                    Dim trennung As String = ""
                    Dim wert As String
                    Dim i As Short

                    trennung = ""


                    wert = ""

                    If nenncombo.Visible = True Then wert = nenncombo.Text
                    If nenncombo_M_1.Visible = True Then wert = nenncombo_M_1.Text

                    If wert = "" Then wert = "M8"
                    If DWish <> "" Then wert = DWish


                    For i = 0 To nenncombo_M_2.Items.Count - 1

                        If nenncombo_M_2.Items(i).ToString = wert Then

                            trennung = wert

                        End If
                    Next

                    If trennung = "" Then
                        trennung = Turnier(nenncombo_M_2, wert)

                    End If

                    AllLoaded2 = False
                    nenncombo_M_2.Text = trennung
                    AllLoaded2 = True
                    DWish = ""
                    nenncombo_M_2N()


            End Select

            ' Resetting stufe makes the head the default stage for the next call. Both early exits
            ' above skip this reset.
            stufe = ""


        Catch ex As GrxCAD.Runtime.Exception
            ' Only the exception type named in this Catch is handled, by showing Err.Description.
            ' Any other exception propagates to the caller.
            MsgBox(Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal, txScrewdesigner)

        End Try

    End Sub

#End Region ' Unterprogramm

End Class
