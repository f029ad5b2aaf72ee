' Reloads the nominal-size list for one part of the screw assembly after its surface treatment
' changes, then picks a size for that part. The shared field stufe selects the part: empty means
' the head controls, and each other value (m1, m2, o1, o2, u1, u2) has its own set of controls;
' stufe is reset to empty at the end. The part text, material and surface form a LIKE pattern
' against the hira table. Its single active match gives infoid, and infoid names the size table
' that fills the part's combo. The size is then taken from DWish, from the sizes shown on related
' parts, or from fixed fallbacks.
Imports System.Data
Imports System.Data.OleDb
Imports System.Math
Imports System.Globalization.CultureInfo
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry

Partial Public Class clsScrewdesigner
    Inherits UserControl


    ''' <summary>
    ''' q only matters when stufe is empty. When q is True, the head's surface colour, size
    ''' placeholder and visibility reset is skipped, but the head size list is still cleared and
    ''' refilled further down. q is never assigned, so ByRef has no effect on the caller.
    ''' </summary>
    Public Sub oberflkopfN(Optional ByRef q As Boolean = False)
'oberfl.Text oberflkopfN

        Dim Material As Object
        Dim TeilText As String = ""
        ' Strung has no type, so it is Object; it holds the DataTable filter expressions built
        ' below.
        Dim Strung
        Dim Strung2 As String

        Try

            ' Before any list is cleared, the size shown in the part's combo is kept in DWish so
            ' it can be chosen again from the reloaded list. The placeholder "Nennmass" means no
            ' size was chosen and leaves DWish untouched. The whole step is skipped while NewIn is
            ' True.
            If NewIn = False Then

                Select Case stufe

                    Case ""

                        If nenncombo.Text <> "Nennmass" Then
                            DWish = nenncombo.Text
                        End If

                    Case "o1"

                        If nenncombo_S_o1.Text <> "Nennmass" Then
                            DWish = nenncombo_S_o1.Text
                        End If

                    Case "o2"

                        If nenncombo_S_o2.Text <> "Nennmass" Then
                            DWish = nenncombo_S_o2.Text
                        End If

                    Case "u1"

                        If nenncombo_S_u1.Text <> "Nennmass" Then
                            DWish = nenncombo_S_u1.Text
                        End If

                    Case "u2"

                        If nenncombo_S_u2.Text <> "Nennmass" Then
                            DWish = nenncombo_S_u2.Text
                        End If

                    Case "m1"

                        If nenncombo_M_1.Text <> "Nennmass" Then
                            DWish = nenncombo_M_1.Text
                        End If

                    Case "m2"

                        If nenncombo_M_2.Text <> "Nennmass" Then
                            DWish = nenncombo_M_2.Text
                        End If
                End Select
            End If

            ' Each branch resets the part's size combo to the placeholder and builds Material and
            ' TeilText, the two halves of the catalogue pattern used after this Select.
            Select Case stufe

                Case ""

                    Dim Surface As String

                    Surface = oberflkopf.Text

                    ' Only the head branch exits on an empty surface. This exit also skips the
                    ' reset of stufe at the end, so stufe and DWish keep their values.
                    If Surface = "" Then Exit Sub

                    Laenge.Visible = False
                    Katalog.Visible = False

                    ' This test is the same as q = False.
                    If q = CType("False", Boolean) Then

                        oberflkopf.BackColor = ColorTranslator.FromOle(Weiss)
                        nenncombo.Items.Clear()
                        ' Every programmatic Text change in this method is bracketed by AllLoaded2
                        ' = False and AllLoaded2 = True; keep that bracket when adding such
                        ' assignments.
                        AllLoaded2 = False
                        nenncombo.Text = "Nennmass"
                        AllLoaded2 = True
                        nenncombo.BackColor = ColorTranslator.FromOle(Gelb)
                        nenncombo.Visible = True
                        nenncombo.BackColor = ColorTranslator.FromOle(Gelb)
                    End If

                    Material = MaterialKopf.Text

                    ' A material that starts with "Stahl" and is longer than 6 characters loses
                    ' its first 6 characters. For example, "Stahl 8.8" becomes "8.8". A bare
                    ' "Stahl" is kept as it is.
                    If InStr(1, Material, "Stahl") = 1 Then
                        If Len(Material) > 6 Then
                            Material = Mid(Material, 7)
                        End If
                    End If

                    ' Any treatment other than "ohne Behandlung" is appended after a comma, so
                    ' "8.8" with surface S becomes "8.8, S".
                    If oberflkopf.Text <> "ohne Behandlung" Then
                        Material = Material & ", " & oberflkopf.Text
                    End If

                    TeilText = Text_Kopf.Text

                Case "m1"

                    ' This branch repeats the head reset, but it does not depend on q and has no
                    ' exit on an empty surface.
                    oberfl_M_1.BackColor = ColorTranslator.FromOle(Weiss)
                    nenncombo_M_1.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_M_1.Text = "Nennmass"
                    AllLoaded2 = True
                    nenncombo_M_1.Visible = True
                    nenncombo_M_1.BackColor = ColorTranslator.FromOle(Gelb)

                    Material = Material_M_1.Text

                    If InStr(1, Material, "Stahl") = 1 Then
                        If Len(Material) > 6 Then
                            Material = Mid(Material, 7)
                        End If
                    End If

                    If oberfl_M_1.Text <> "ohne Behandlung" Then
                        Material = Material & ", " & oberfl_M_1.Text
                    End If

                    TeilText = Text_M_1.Text


                Case "m2"

                    oberfl_M_2.BackColor = ColorTranslator.FromOle(Weiss)
                    nenncombo_M_2.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_M_2.Text = "Nennmass"
                    AllLoaded2 = True
                    nenncombo_M_2.Visible = True
                    nenncombo_M_2.BackColor = ColorTranslator.FromOle(Gelb)

                    Material = Material_M_2.Text

                    If InStr(1, Material, "Stahl") = 1 Then
                        If Len(Material) > 6 Then
                            Material = Mid(Material, 7)
                        End If
                    End If

                    If oberfl_M_2.Text <> "ohne Behandlung" Then
                        Material = Material & ", " & oberfl_M_2.Text
                    End If

                    TeilText = Text_M_2.Text

                Case "o1"

                    oberfl_S_o1.BackColor = ColorTranslator.FromOle(Weiss)
                    nenncombo_S_o1.Visible = True
                    nenncombo_S_o1.BackColor = ColorTranslator.FromOle(Gelb)
                    nenncombo_S_o1.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_S_o1.Text = "Nennmass"
                    AllLoaded2 = True

                    Material = Material_S_o1.Text

                    If InStr(1, Material, "Stahl") = 1 Then
                        If Len(Material) > 6 Then
                            Material = Mid(Material, 7)
                        End If
                    End If

                    If oberfl_S_o1.Text <> "ohne Behandlung" Then
                        Material = Material & ", " & oberfl_S_o1.Text
                    End If

                    TeilText = Text_S_o1.Text

                Case "o2"

                    oberfl_S_o2.BackColor = ColorTranslator.FromOle(Weiss)
                    nenncombo_S_o2.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_S_o2.Text = "Nennmass"
                    AllLoaded2 = True
                    nenncombo_S_o2.Visible = True
                    nenncombo_S_o2.BackColor = ColorTranslator.FromOle(Gelb)

                    Material = Material_S_o2.Text

                    If InStr(1, Material, "Stahl") = 1 Then
                        If Len(Material) > 6 Then
                            Material = Mid(Material, 7)
                        End If
                    End If

                    If oberfl_S_o2.Text <> "ohne Behandlung" Then
                        Material = Material & ", " & oberfl_S_o2.Text
                    End If

                    TeilText = Text_S_o2.Text

                Case "u1"

                    oberfl_S_u1.BackColor = ColorTranslator.FromOle(Weiss)
                    nenncombo_S_u1.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_S_u1.Text = "Nennmass"
                    AllLoaded2 = True
                    nenncombo_S_u1.Visible = True
                    nenncombo_S_u1.BackColor = ColorTranslator.FromOle(Gelb)

                    Material = Material_S_u1.Text

                    If InStr(1, Material, "Stahl") = 1 Then
                        If Len(Material) > 6 Then
                            Material = Mid(Material, 7)
                        End If
                    End If

                    If oberfl_S_u1.Text <> "ohne Behandlung" Then
                        Material = Material & ", " & oberfl_S_u1.Text
                    End If

                    TeilText = Text_S_u1.Text

                Case "u2"

                    oberfl_S_u2.BackColor = ColorTranslator.FromOle(Weiss)
                    nenncombo_S_u2.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_S_u2.Text = "Nennmass"
                    AllLoaded2 = True
                    nenncombo_S_u2.Visible = True
                    nenncombo_S_u2.BackColor = ColorTranslator.FromOle(Gelb)

                    Material = Material_S_u2.Text

                    If InStr(1, Material, "Stahl") = 1 Then
                        If Len(Material) > 6 Then
                            Material = Mid(Material, 7)
                        End If
                    End If

                    If oberfl_S_u2.Text <> "ohne Behandlung" Then
                        Material = Material & ", " & oberfl_S_u2.Text
                    End If

                    TeilText = Text_S_u2.Text
            End Select


            ' With TeilText "T" and Material "8.8" the pattern is "*T, 8.8". The leading * lets
            ' any prefix come before the part text in textl.
            Strung2 = "*" & TeilText & ", " & Material
            Strung = "textl Like '" & Strung2 & "' and aktiv=true"

            ' Dr is a shared field. It is reused below for the size-table rows.
            Dr = CurrentDB.Tables("hira").Select(Strung)


            Dim Titel As String
            Titel = txScrewdesigner

            ' Exactly one active catalogue row must match. Several matches or no match abort with
            ' a message.
            If Dr.Count <> 1 Then
                MsgBox(txErrorDatabase & vbNewLine & txFunctionSurface, vbCritical + vbSystemModal, Titel)
                Exit Sub
            End If

            Dim DbId As Int16, DBName As String

            ' Val turns a non-numeric infoid into 0. CShort throws for values above 32767, and
            ' that exception is not the ZwCAD type caught at the end.
            DbId = CShort(Val(Dr(0).Item("infoid")))

            ' infoid 245 gives "tb0245all" and 1200 gives "tb1200all". Only one zero is added, so
            ' 45 gives "tb045all".
            If DbId < 1000 Then
                DBName = "tb0" & CStr(DbId) & "all"
            Else
                DBName = "tb" & CStr(DbId) & "all"
            End If

            ' Each branch records the table name in the part's tab field, then fills the part's
            ' size combo from rows that have a non-empty #003#48, sorted by a column chosen per
            ' part.
            Select Case stufe

                Case ""

                    Tab_SC.Text = DBName

                    Dim Name1 As String, field() As String

                    ' The head list is sorted by #013#48, and each #003#48 value is added only
                    ' once.
                    Dr = CurrentDB.Tables(DBName).Select("[#003#48] <> ''", "[#013#48]")

                    ' field grows to index i rather than to its count, so skipped duplicates leave
                    ' Nothing gaps. For rows A, A, B it ends as {A, Nothing, B}, and Contains
                    ' still finds A and B.
                    ReDim field(0)

                    nenncombo.Items.Clear()
                    For i = 0 To Dr.Count - 1
                        Name1 = Dr(i).Item("#003#48")
                        If Not field.Contains(Name1) Then
                            nenncombo.Items.Add(Name1)
                            ReDim Preserve field(i)
                            field(i) = Name1
                        End If
                    Next

                Case "m1"

                    tab_M1.Text = DBName
                    ' Nut-position lists are sorted by #010#48 and are not deduplicated, so every
                    ' row adds an entry.
                    Dr = CurrentDB.Tables(DBName).Select("[#003#48] <> ''", "[#010#48]")

                    nenncombo_M_1.Items.Clear()
                    For ze = 0 To Dr.Count - 1

                        Debug.Print(ze)
                        Debug.Print(Dr(ze).Item("#003#48"))

                        nenncombo_M_1.Items.Add(Dr(ze).Item("#003#48"))

                        ' When a row's size equals the head's current size, that size is
                        ' preselected, the combo turns white and the insert buttons and ListView
                        ' are enabled. The Object-to-String comparison is late-bound.
                        If Dr(ze).Item("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_M_1.Text = Dr(ze).Item("#003#48")
                            AllLoaded2 = True
                            nenncombo_M_1.BackColor = ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True
                            ' For nut texts containing "utmutter", Ueberstand is filled from the
                            ' chosen size row. Texts with "niedrig" read column #080#48, all
                            ' others read #015#48 where the table has it.
                            If InStr(1, Text_M_1.Text, "utmutter") > 0 Then
                                If InStr(1, Text_M_1.Text, "niedrig") > 0 Then
                                    Strung = "[#003#48] like '" & nenncombo_M_1.Text & "'"
                                Else
                                    Strung = "[#003#48] like '" & nenncombo_M_1.Text & "'"
                                End If
                                Dim FA As DataRow()
                                FA = CurrentDB.Tables(DBName).Select(Strung)
                                AllLoaded2 = False
                                If InStr(1, Text_M_1.Text, "niedrig") > 0 Then
                                    Ueberstand.Text = FA(0).Item("#080#48")
                                ElseIf FA(0).Table.Columns.Contains("#015#48") Then
                                    Ueberstand.Text = FA(0).Item("#015#48")
                                End If
                                AllLoaded2 = True
                            End If
                        End If
                    Next

                Case "m2"

                    ' This branch does the same as m1, writing to tab_M2 and nenncombo_M_2.
                    tab_M2.Text = DBName
                    Dr = CurrentDB.Tables(DBName).Select("[#003#48] <> ''", "[#010#48]")

                    nenncombo_M_2.Items.Clear()
                    For ze = 0 To Dr.Count - 1
                        nenncombo_M_2.Items.Add(Dr(ze).Item("#003#48"))
                        If Dr(ze).Item("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_M_2.Text = Dr(ze).Item("#003#48")
                            AllLoaded2 = True
                            nenncombo_M_2.BackColor = ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True
                            ' Same Ueberstand lookup as for m1, read from Text_M_2 and the size
                            ' chosen in nenncombo_M_2.
                            If InStr(1, Text_M_2.Text, "utmutter") > 0 Then
                                If InStr(1, Text_M_2.Text, "niedrig") > 0 Then
                                    Strung = "[#003#48] like '" & nenncombo_M_2.Text & "'"
                                Else
                                    Strung = "[#003#48] like '" & nenncombo_M_2.Text & "'"
                                End If
                                Dim FA As DataRow()
                                FA = CurrentDB.Tables(DBName).Select(Strung)
                                AllLoaded2 = False
                                If InStr(1, Text_M_2.Text, "niedrig") > 0 Then
                                    Ueberstand.Text = FA(0).Item("#080#48")
                                ElseIf FA(0).Table.Columns.Contains("#015#48") Then
                                    Ueberstand.Text = FA(0).Item("#015#48")
                                End If
                                AllLoaded2 = True
                            End If
                        End If
                    Next

                Case "o1"

                    tab_So1.Text = DBName
                    ' Screw-position lists are sorted by #021#48 and follow the same preselect
                    ' rule as the nut positions, without the Ueberstand lookup.
                    Dr = CurrentDB.Tables(DBName).Select("[#003#48] <> ''", "[#021#48]")

                    nenncombo_S_o1.Items.Clear()
                    For ze = 0 To Dr.Count - 1
                        nenncombo_S_o1.Items.Add(Dr(ze).Item("#003#48"))
                        Debug.Print(Dr(ze).Item("#003#48"))
                        ' Screw positions also take the head combo's size as the match, not the
                        ' size of their counterpart position.
                        If Dr(ze).Item("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_S_o1.Text = Dr(ze).Item("#003#48")
                            AllLoaded2 = True
                            nenncombo_S_o1.BackColor = ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True
                        End If
                    Next

                Case "o2"

                    tab_So2.Text = DBName
                    Dr = CurrentDB.Tables(DBName).Select("[#003#48] <> ''", "[#021#48]")

                    nenncombo_S_o2.Items.Clear()
                    For ze = 0 To Dr.Count - 1
                        nenncombo_S_o2.Items.Add(Dr(ze).Item("#003#48"))
                        If Dr(ze).Item("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_S_o2.Text = Dr(ze).Item("#003#48")
                            AllLoaded2 = True
                            nenncombo_S_o2.BackColor = ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True
                        End If
                    Next

                Case "u1"

                    tab_Su1.Text = DBName
                    Dr = CurrentDB.Tables(DBName).Select("[#003#48] <> ''", "[#021#48]")

                    nenncombo_S_u1.Items.Clear()
                    For ze = 0 To Dr.Count - 1
                        nenncombo_S_u1.Items.Add(Dr(ze).Item("#003#48"))
                        If Dr(ze).Item("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_S_u1.Text = Dr(ze).Item("#003#48")
                            AllLoaded2 = True
                            nenncombo_S_u1.BackColor = ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True
                        End If
                    Next

                Case "u2"

                    tab_Su2.Text = DBName
                    Dr = CurrentDB.Tables(DBName).Select("[#003#48] <> ''", "[#021#48]")

                    nenncombo_S_u2.Items.Clear()
                    For ze = 0 To Dr.Count - 1
                        nenncombo_S_u2.Items.Add(Dr(ze).Item("#003#48"))
                        If Dr(ze).Item("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_S_u2.Text = Dr(ze).Item("#003#48")
                            AllLoaded2 = True
                            nenncombo_S_u2.BackColor = ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True
                        End If
                    Next

            End Select

            ' Picks the size for the reloaded part and, for the head and the m parts, runs that
            ' part's size handler afterwards.
            Select Case stufe

                Case ""

                    Dim wert As Object
                    Dim Nenn As String
                    wert = ""

                    ' For the head, the size of a visible nut combo is taken first, with
                    ' nenncombo_M_1 ahead of nenncombo_M_2, but only if the new head list contains
                    ' it.
                    If (nenncombo_M_1.Visible = True) Or (nenncombo_M_2.Visible = True) Then

                        If nenncombo_M_1.Visible = True Then
                            Nenn = nenncombo_M_1.Text
                        Else
                            Nenn = nenncombo_M_2.Text
                        End If

                        For i As Int16 = 0 To nenncombo.Items.Count - 1
                            If nenncombo.Items(i).ToString() = Nenn Then
                                wert = Nenn
                            End If
                        Next
                    End If

                    ' A remembered DWish replaces the nut size, but only when the head list
                    ' contains it.
                    If DWish <> "" Then

                        Nenn = DWish

                        For i As Int16 = 0 To nenncombo.Items.Count - 1
                            If nenncombo.Items(i).ToString() = Nenn Then
                                wert = Nenn
                            End If
                        Next

                    End If

                    ' The fallbacks are "M8", then "4.8". Both loops run, so if the list holds
                    ' both, "4.8" wins. If it holds neither, the first entry is used.
                    If wert = "" Then

                        Nenn = "M8"

                        For i As Int16 = 0 To nenncombo.Items.Count - 1
                            If nenncombo.Items(i).ToString() = Nenn Then
                                wert = Nenn
                            End If
                        Next

                        Nenn = "4.8"

                        For i As Int16 = 0 To nenncombo.Items.Count - 1
                            If nenncombo.Items(i).ToString() = Nenn Then
                                wert = Nenn
                            End If
                        Next

                        If wert = "" Then wert = nenncombo.Items(0).ToString()

                    End If

                    AllLoaded2 = False
                    nenncombo.Text = wert
                    AllLoaded2 = True
                    DWish = ""
                    ' nenncomboN runs after the size is set and AllLoaded2 is True again.
                    nenncomboN()

                Case "o1"

                    Dim wert As String
                    wert = ""

                    ' For o1, the head size is taken if its combo is visible, then nenncombo_S_u1
                    ' if that combo is visible. An empty result becomes "M8", and a non-empty
                    ' DWish overrides all of these.
                    If nenncombo.Visible = True Then wert = nenncombo.Text
                    If nenncombo_S_u1.Visible = True Then wert = nenncombo_S_u1.Text

                    If wert = "" Then wert = "M8"

                    If DWish <> "" Then wert = DWish

                    AllLoaded2 = False
                    ' The first entry is set before the search, so a wanted size that is missing
                    ' from the list leaves the combo on its first entry. For example, wert "M8"
                    ' with no M8 row shows item 0.
                    nenncombo_S_o1.Text = nenncombo_S_o1.Items.Item(0).ToString()
                    AllLoaded2 = True

                    For i As Int16 = 0 To nenncombo_S_o1.Items.Count - 1
                        If nenncombo_S_o1.Items(i).ToString() = wert Then
                            AllLoaded2 = False
                            nenncombo_S_o1.Text = wert
                            AllLoaded2 = True
                        End If
                    Next
                    ' The o and u branches clear DWish but, unlike the head and m branches, call
                    ' no follow-up size method.
                    DWish = ""

                Case "o2"

                    Dim wert As String

                    wert = ""

                    If nenncombo.Visible = True Then wert = nenncombo.Text
                    ' o2 takes its counterpart size from nenncombo_S_u2.
                    If nenncombo_S_u2.Visible = True Then wert = nenncombo_S_u2.Text
                    If wert = "" Then wert = "M8"
                    If DWish <> "" Then wert = DWish

                    AllLoaded2 = False
                    nenncombo_S_o2.Text = nenncombo_S_o2.Items.Item(0).ToString()
                    AllLoaded2 = True

                    For i As Int16 = 0 To nenncombo_S_o2.Items.Count - 1
                        If nenncombo_S_o2.Items(i).ToString() = wert Then
                            AllLoaded2 = False
                            nenncombo_S_o2.Text = wert
                            AllLoaded2 = True
                        End If
                    Next
                    DWish = ""

                Case "u1"

                    Dim wert As String
                    wert = ""

                    If nenncombo.Visible = True Then wert = nenncombo.Text
                    ' u1 takes its counterpart size from nenncombo_S_o1.
                    If nenncombo_S_o1.Visible = True Then wert = nenncombo_S_o1.Text

                    If wert = "" Then wert = "M8"

                    If DWish <> "" Then wert = DWish

                    AllLoaded2 = False
                    nenncombo_S_u1.Text = nenncombo_S_u1.Items.Item(0).ToString()
                    AllLoaded2 = True

                    For i As Int16 = 0 To nenncombo_S_u1.Items.Count - 1
                        If nenncombo_S_u1.Items(i).ToString() = wert Then
                            AllLoaded2 = False
                            nenncombo_S_u1.Text = wert
                            AllLoaded2 = True
                        End If
                    Next
                    DWish = ""

                Case "u2"

                    Dim wert As String
                    wert = ""

                    If nenncombo.Visible = True Then wert = nenncombo.Text
                    ' u2 takes its counterpart size from nenncombo_S_o2.
                    If nenncombo_S_o2.Visible = True Then wert = nenncombo_S_o2.Text

                    If wert = "" Then wert = "M8"

                    If DWish <> "" Then wert = DWish

                    AllLoaded2 = False
                    nenncombo_S_u2.Text = nenncombo_S_u2.Items.Item(0).ToString()
                    AllLoaded2 = True

                    For i As Int16 = 0 To nenncombo_S_u2.Items.Count - 1
                        If nenncombo_S_u2.Items(i).ToString() = wert Then
                            AllLoaded2 = False
                            nenncombo_S_u2.Text = wert
                            AllLoaded2 = True
                        End If
                    Next
                    DWish = ""

                Case "m1"

                    Dim wert As Object
                    Dim Nenn As String
                    wert = ""
                    Nenn = ""

                    ' For m1, Nenn comes from the head, then from nenncombo_M_2 if that combo is
                    ' visible. An empty value becomes "M8", and a non-empty DWish overrides all of
                    ' these.
                    If nenncombo.Visible = True Then Nenn = nenncombo.Text
                    If nenncombo_M_2.Visible = True Then Nenn = nenncombo_M_2.Text

                    If Nenn = "" Then Nenn = "M8"

                    If DWish <> "" Then Nenn = DWish

                    For i As Int16 = 0 To nenncombo_M_1.Items.Count - 1
                        If nenncombo_M_1.Items(i).ToString() = Nenn Then wert = Nenn
                    Next

                    ' A size missing from the list is passed with the combo to Turnier, and its
                    ' result becomes the selection.
                    If wert = "" Then
                        wert = Turnier(nenncombo_M_1, Nenn)
                    End If

                    AllLoaded2 = False
                    nenncombo_M_1.Text = wert
                    AllLoaded2 = True
                    DWish = ""


                    ' The follow-up handler runs with the chosen size in place and AllLoaded2 set
                    ' again.
                    nenncombo_M_1N()

                Case "m2"

                    Dim wert As Object
                    Dim Nenn As String
                    wert = ""
                    Nenn = ""

                    If nenncombo.Visible = True Then Nenn = nenncombo.Text
                    ' m2 mirrors m1 and takes its counterpart size from nenncombo_M_1.
                    If nenncombo_M_1.Visible = True Then Nenn = nenncombo_M_1.Text

                    If Nenn = "" Then Nenn = "M8"

                    If DWish <> "" Then Nenn = DWish

                    For i As Int16 = 0 To nenncombo_M_2.Items.Count - 1
                        If nenncombo_M_2.Items(i).ToString() = Nenn Then wert = Nenn
                    Next

                    If wert = "" Then
                        wert = Turnier(nenncombo_M_2, Nenn)
                    End If

                    AllLoaded2 = False
                    nenncombo_M_2.Text = wert
                    AllLoaded2 = True
                    DWish = ""

                    nenncombo_M_2N()

            End Select

            ' Later calls act on the head unless the caller sets stufe again. The early exits
            ' above skip this reset.
            stufe = ""

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            ' Only ZwCAD runtime exceptions are caught here. Others, such as a missing table, a
            ' missing column or an empty list, reach the caller.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txScrewdesigner)

        End Try

    End Sub


End Class
