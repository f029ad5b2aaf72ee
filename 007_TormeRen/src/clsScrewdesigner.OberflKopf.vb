' Rebuilds the nominal-size choice for one screw component after its surface treatment changes,
' choosing the component by the shared field stufe ("" for the head part, m1/m2, o1/o2, u1/u2).
' oberflkopfN first stashes the current size in DWish, then resets that stage's size combo to the
' placeholder "Nennmass" and builds a text pattern from the part text, material and surface. It
' looks the pattern up in the hira table to find one infoid, loads the matching size table into
' the combo, and restores a sensible size. Finally it clears DWish, resets stufe to "" and, for
' the head and m stages, passes control to the matching combo handler.
Imports BricsCAD.ApplicationServices
Imports BricsCAD.Windows
Imports Teigha.Runtime
Imports BricsCAD.EditorInput
Imports Bricscad.PlottingServices
Imports Teigha.Colors
Imports BricsCAD.Runtime
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports System.Windows
Imports System.Math

Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' q matters only for the head stage: when it is False (the default) the head size combo is
    ''' reset to the placeholder, and when True that reset is skipped, though the combo is still
    ''' cleared and reloaded further down.
    ''' </summary>
    Public Sub oberflkopfN(Optional ByRef q As Boolean = False)
        Dim materialstring As Object
        Dim wdgcombo As String
        Dim ii As Short
        Dim subtext As String
        Dim wert As Object = Nothing
        Dim infoid As String
        Dim thiscombo As String
        Dim notin As String() = Nothing
        Dim i As Integer

        ' Nennmorig holds the size to restore once the combo is reloaded; it starts empty so each
        ' stage's fallback rules can detect that nothing was found.
        Dim Nennmorig As String = ""
        Dim vala As Object
        Dim tstr As String

        ' Any exception in the steps below, such as an empty row array or a missing table, is
        ' caught at the end and shown as a message box, so the method never throws to its caller.
        Try
            ''''''''''''Nennmass zwischenspeichern, wenn Formularwechsel'''''''''
            If Not NewIn Then
                ' DWish keeps the size the user had picked before the combo is cleared below; it
                ' is skipped when NewIn is set or when the combo still shows the placeholder, so
                ' an earlier wish is not overwritten with "Nennmass".
                Select Case stufe
                    Case ""
                        If nenncombo.Text <> "Nennmass" Then DWish = nenncombo.Text
                    Case "o1"

                        If nenncombo_S_o1.Text <> "Nennmass" Then DWish = nenncombo_S_o1.Text
                    Case "o2"
                        If nenncombo_S_o2.Text <> "Nennmass" Then DWish = nenncombo_S_o2.Text
                    Case "u1"

                        If nenncombo_S_u1.Text <> "Nennmass" Then DWish = nenncombo_S_u1.Text
                    Case "u2"

                        If nenncombo_S_u2.Text <> "Nennmass" Then DWish = nenncombo_S_u2.Text
                    Case "m1"

                        If nenncombo_M_1.Text <> "Nennmass" Then DWish = nenncombo_M_1.Text
                    Case "m2"
                        If nenncombo_M_2.Text <> "Nennmass" Then DWish = nenncombo_M_2.Text
                End Select
            End If
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            Select Case stufe

                Case ""
                    Dim AllText As String

                    AllText = oberflkopf.Text
                    ' With no surface chosen there is nothing to look up, so the head stage leaves
                    ' every control untouched and exits before any reset.
                    If AllText = "" Then

                        Exit Sub

                    End If
                    Laenge.Visible = False
                    Katalog.Visible = False

                    ' Comparing the Boolean with the string "False" goes through VB conversion, so
                    ' this branch runs exactly when q is False.
                    If q = "False" Then
                        oberflkopf.BackColor = ColorTranslator.FromOle(Weiss)
                        nenncombo.Items.Clear()
                        AllLoaded2 = False
                        ' AllLoaded2 is False only while Text is set from code, which lets code
                        ' reading the flag tell these changes apart from user input.
                        nenncombo.Text = "Nennmass"
                        AllLoaded2 = True
                        ' Yellow marks a size combo that still shows the placeholder; the stages
                        ' below turn it white once a real size is selected.
                        nenncombo.BackColor = ColorTranslator.FromOle(Gelb)
                        nenncombo.Visible = True
                        nenncombo.BackColor = ColorTranslator.FromOle(Gelb)

                    End If


                    materialstring = MaterialKopf.Text
                    ' A material starting with "Stahl" loses its first six characters, e.g. "Stahl
                    ' 8.8" becomes "8.8"; a bare "Stahl" of length 5 or 6 is kept unchanged
                    ' because of the length test.
                    If InStr(1, materialstring, "Stahl") = 1 Then
                        If Len(materialstring) > 6 Then
                            materialstring = Mid(materialstring, 7)
                        End If
                    End If

                    ' The surface is appended only when it is a real treatment, e.g. "8.8" with
                    ' "verzinkt" gives "8.8, verzinkt", while "ohne Behandlung" leaves the
                    ' material alone.
                    If oberflkopf.Text <> "ohne Behandlung" Then materialstring = materialstring & (", ") & oberflkopf.Text

                    subtext = Text_Kopf.Text

            ' The m1 and m2 stages always reset their size combo, because the q switch applies
            ' only to the head stage.
            Case "m1"

                    oberfl_M_1.BackColor = ColorTranslator.FromOle(Weiss)
                    nenncombo_M_1.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_M_1.Text = "Nennmass"
                    AllLoaded2 = True
                    nenncombo_M_1.Visible = True
                    nenncombo_M_1.BackColor = ColorTranslator.FromOle(Gelb)




                    materialstring = Material_M_1.Text
                    If InStr(1, materialstring, "Stahl") = 1 Then
                        If Len(materialstring) > 6 Then
                            materialstring = Mid(materialstring, 7)
                        End If
                    End If

                    If oberfl_M_1.Text <> "ohne Behandlung" Then materialstring = materialstring & (", ") & oberfl_M_1.Text
                    subtext = Text_M_1.Text

                Case "m2"

                    oberfl_M_2.BackColor = ColorTranslator.FromOle(Weiss)
                    nenncombo_M_2.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_M_2.Text = "Nennmass"
                    AllLoaded2 = True

                    nenncombo_M_2.Visible = True

                    nenncombo_M_2.BackColor = ColorTranslator.FromOle(Gelb)
                    materialstring = Material_M_2.Text
                    If InStr(1, materialstring, "Stahl") = 1 Then
                        If Len(materialstring) > 6 Then
                            materialstring = Mid(materialstring, 7)
                        End If
                    End If

                    If oberfl_M_2.Text <> "ohne Behandlung" Then materialstring = materialstring & (", ") & oberfl_M_2.Text
                    subtext = Text_M_2.Text

                ' The o1, o2, u1 and u2 stages repeat the same pattern on their own controls:
                ' reset the size combo, then build the material-plus-surface text.
                Case "o1"

                    oberfl_S_o1.BackColor = ColorTranslator.FromOle(Weiss)

                    nenncombo_S_o1.Visible = True

                    nenncombo_S_o1.BackColor = ColorTranslator.FromOle(Gelb)
                    nenncombo_S_o1.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_S_o1.Text = "Nennmass"
                    AllLoaded2 = True
                    materialstring = Material_S_o1.Text

                    If InStr(1, materialstring, "Stahl") = 1 Then
                        If Len(materialstring) > 6 Then
                            materialstring = Mid(materialstring, 7)
                        End If
                    End If

                    If oberfl_S_o1.Text <> "ohne Behandlung" Then materialstring = materialstring & (", ") & oberfl_S_o1.Text
                    subtext = Text_S_o1.Text

                Case "o2"
                    oberfl_S_o2.BackColor = ColorTranslator.FromOle(Weiss)
                    nenncombo_S_o2.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_S_o2.Text = "Nennmass"
                    AllLoaded2 = True
                    nenncombo_S_o2.Visible = True
                    nenncombo_S_o2.BackColor = ColorTranslator.FromOle(Gelb)
                    materialstring = Material_S_o2.Text
                    If InStr(1, materialstring, "Stahl") = 1 Then
                        If Len(materialstring) > 6 Then
                            materialstring = Mid(materialstring, 7)
                        End If
                    End If

                    If oberfl_S_o2.Text <> "ohne Behandlung" Then materialstring = materialstring & (", ") & oberfl_S_o2.Text
                    subtext = Text_S_o2.Text

                Case "u1"

                    oberfl_S_u1.BackColor = ColorTranslator.FromOle(Weiss)
                    nenncombo_S_u1.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_S_u1.Text = "Nennmass"
                    AllLoaded2 = True
                    nenncombo_S_u1.Visible = True
                    nenncombo_S_u1.BackColor = ColorTranslator.FromOle(Gelb)
                    materialstring = Material_S_u1.Text
                    If InStr(1, materialstring, "Stahl") = 1 Then
                        If Len(materialstring) > 6 Then
                            materialstring = Mid(materialstring, 7)
                        End If
                    End If

                    If oberfl_S_u1.Text <> "ohne Behandlung" Then materialstring = materialstring & (", ") & oberfl_S_u1.Text
                    subtext = Text_S_u1.Text

                Case "u2"

                    oberfl_S_u2.BackColor = ColorTranslator.FromOle(Weiss)
                    nenncombo_S_u2.Items.Clear()
                    AllLoaded2 = False
                    nenncombo_S_u2.Text = "Nennmass"
                    AllLoaded2 = True
                    nenncombo_S_u2.Visible = True
                    nenncombo_S_u2.BackColor = ColorTranslator.FromOle(Gelb)
                    materialstring = Material_S_u2.Text
                    If InStr(1, materialstring, "Stahl") = 1 Then
                        If Len(materialstring) > 6 Then
                            materialstring = Mid(materialstring, 7)
                        End If
                    End If

                    If oberfl_S_u2.Text <> "ohne Behandlung" Then materialstring = materialstring & (", ") & oberfl_S_u2.Text
                    subtext = Text_S_u2.Text

            End Select



            ' The leading "*" lets the pattern match any prefix, e.g. subtext "Sechskantschraube"
            ' and "8.8, verzinkt" give "*Sechskantschraube, 8.8, verzinkt", which matches every
            ' textl ending in that text.
            wdgcombo = "*" & subtext & ", " & materialstring

            ' Single quotes are doubled so a quote inside a part name cannot end the string
            ' literal in the DataTable filter; only active rows are considered.
            wert = "textl Like '" & Replace(wdgcombo, "'", "''") & "' and aktiv=true"
            Dr = CurrentDB.Tables("hira").Select(wert)

            Dim subn As String = txScrewdesigner
            ' The lookup must find exactly one row: several matches abort with a database error
            ' message, while no match makes Dr(0) below throw into the Catch.
            If Dr.Count > 1 Then
                MsgBox(txErrorDatabase & vbCrLf & txFunctionSurface, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, subn)
                Exit Sub
            End If

            ' infoid is read through Val into a Short, so a value above 32767 raises an overflow
            ' that ends in the Catch handler.
            ii = Val(Dr(0).Item("infoid"))

            ' Numbers below 1000 get one leading zero, e.g. 45 gives "tb045all" and 5 gives
            ' "tb05all", while 1200 gives "tb1200all"; this string names the size table in
            ' CurrentDB.
            If ii < 1000 Then
                infoid = "tb0" & ii & "all"
            Else
                infoid = "tb" & ii & "all"
            End If

            ' Each stage shows infoid in its own tab label and fills its own size combo from rows
            ' with a non-empty #003#48 value; only the sort column differs between head, m and o/u
            ' stages.
            Select Case stufe

                Case ""
                    Tab_SC.Text = infoid

                    ' The head stage sorts by #013#48, and the same size can appear in several
                    ' rows, so duplicates are filtered out below.
                    Dr = CurrentDB.Tables(infoid).Select("[#003#48] <> ''", "[#013#48]")

                    ' notin records the sizes already added; it is recreated here so sizes from an
                    ' earlier call cannot block a fresh load.
                    ReDim notin(0)
                    nenncombo.Items.Clear()


                    For i = 0 To Dr.Count - 1
                        thiscombo = Dr(i).Item("#003#48")


                        ' Only the first row for a given size adds it to the combo, e.g. rows M8,
                        ' M8, M10 give the items M8 and M10.
                        If Not notin.Contains(thiscombo) Then


                            nenncombo.Items.Add(thiscombo)
                            ' The array is resized to index i, not to a running count, so skipped
                            ' rows leave Nothing slots; Contains still finds every stored size.
                            ReDim Preserve notin(i)
                            notin(i) = thiscombo

                        End If

                    Next

                ' The m stages, unlike the head stage, add every row without removing duplicates,
                ' and select the entry equal to the head combo's current text.
                Case "m1"
                    tab_M1.Text = infoid
                    Dr = CurrentDB.Tables(infoid).Select("[#003#48] <> ''", "[#010#48]")
                    nenncombo_M_1.Items.Clear()

                    For Nennm = 0 To Dr.Count - 1
                        Debug.Print(Nennm)

                        Debug.Print(Dr(Nennm).Item("#003#48"))

                        nenncombo_M_1.Items.Add(Dr(Nennm).Item("#003#48"))
                        ' A match with the head size selects it, turns the combo white and enables
                        ' Einf_Oben, Einf_Unten and ListView; without a match these stay as they
                        ' were.
                        If Dr(Nennm).Item("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_M_1.Text = Dr(Nennm).Item("#003#48")
                            AllLoaded2 = True
                            nenncombo_M_1.BackColor = ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True

                            ' Only part texts containing "utmutter" also fill Ueberstand, with a
                            ' second lookup of the selected size in the same table.
                            If InStr(1, Text_M_1.Text, "utmutter") > 0 Then
                                If InStr(1, Text_M_1.Text, "niedrig") > 0 Then
                                    wert = "[#003#48] like '" & Replace(nenncombo_M_1.Text, "'", "''") & "'"
                                Else
                                    wert = "[#003#48] like '" & Replace(nenncombo_M_1.Text, "'", "''") & "'"
                                End If
                                Dim drfreimass() As Data.DataRow
                                drfreimass = CurrentDB.Tables(infoid).Select(wert)
                                AllLoaded2 = False
                                ' The first matching row supplies Ueberstand from column #080#48
                                ' when the text contains "niedrig" and from #015#48 otherwise; no
                                ' matching row makes drfreimass(0) throw into the Catch.
                                If InStr(1, Text_M_1.Text, "niedrig") > 0 Then Ueberstand.Text = drfreimass(0).Item("#080#48") Else Ueberstand.Text = drfreimass(0).Item("#015#48")
                                AllLoaded2 = True
                            End If
                        End If
                    Next
                Case "m2"
                    tab_M2.Text = infoid
                    Dr = CurrentDB.Tables(infoid).Select("[#003#48] <> ''", "[#010#48]")
                    nenncombo_M_2.Items.Clear()

                    For Nennm = 0 To Dr.Count - 1

                        nenncombo_M_2.Items.Add(Dr(Nennm).Item("#003#48"))
                        If Dr(Nennm).Item("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_M_2.Text = Dr(Nennm).Item("#003#48")
                            AllLoaded2 = True
                            nenncombo_M_2.BackColor = ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True

                            If InStr(1, Text_M_2.Text, "utmutter") > 0 Then
                                If InStr(1, Text_M_2.Text, "niedrig") > 0 Then
                                    wert = "[#003#48] like '" & Replace(nenncombo_M_2.Text, "'", "''") & "'"
                                Else
                                    wert = "[#003#48] like '" & Replace(nenncombo_M_2.Text, "'", "''") & "'"
                                End If
                                Dim drfreimass() As Data.DataRow
                                drfreimass = CurrentDB.Tables(infoid).Select(wert)
                                AllLoaded2 = False
                                If InStr(1, Text_M_2.Text, "niedrig") > 0 Then Ueberstand.Text = drfreimass(0).Item("#080#48") Else Ueberstand.Text = drfreimass(0).Item("#015#48")
                                AllLoaded2 = True
                            End If
                        End If
                    Next
                ' The o and u stages sort by #021#48 and, like the m stages, keep duplicate sizes
                ' and select the one equal to the head combo's text.
                Case "o1"

                    tab_So1.Text = infoid


                    Dr = CurrentDB.Tables(infoid).Select("[#003#48] <> ''", "[#021#48]")
                    nenncombo_S_o1.Items.Clear()

                    For Nennm = 0 To Dr.Count - 1
                        nenncombo_S_o1.Items.Add(Dr(Nennm).Item("#003#48"))
                        Debug.Print(Dr(Nennm).Item("#003#48"))
                        ' Only the main head combo nenncombo is compared here, not the facing o or
                        ' u combo; the matching size is picked again in the restore step below.
                        If Dr(Nennm).Item("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_S_o1.Text = Dr(Nennm).Item("#003#48")
                            AllLoaded2 = True
                            nenncombo_S_o1.BackColor = ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True
                        End If
                    Next
                Case "o2"
                    tab_So2.Text = infoid
                    Dr = CurrentDB.Tables(infoid).Select("[#003#48] <> ''", "[#021#48]")
                    nenncombo_S_o2.Items.Clear()

                    For Nennm = 0 To Dr.Count - 1
                        nenncombo_S_o2.Items.Add(Dr(Nennm).Item("#003#48"))
                        If Dr(Nennm).Item("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_S_o2.Text = Dr(Nennm).Item("#003#48")
                            AllLoaded2 = True
                            nenncombo_S_o2.BackColor = ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True
                        End If
                    Next

                Case "u1"
                    tab_Su1.Text = infoid
                    Dr = CurrentDB.Tables(infoid).Select("[#003#48] <> ''", "[#021#48]")
                    nenncombo_S_u1.Items.Clear()

                    For Nennm = 0 To Dr.Count - 1
                        nenncombo_S_u1.Items.Add(Dr(Nennm).Item("#003#48"))
                        If Dr(Nennm).Item("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_S_u1.Text = Dr(Nennm).Item("#003#48")
                            AllLoaded2 = True
                            nenncombo_S_u1.BackColor = ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True
                        End If
                    Next

                Case "u2"
                    tab_Su2.Text = infoid
                    Dr = CurrentDB.Tables(infoid).Select("[#003#48] <> ''", "[#021#48]")
                    nenncombo_S_u2.Items.Clear()

                    For Nennm = 0 To Dr.Count - 1
                        nenncombo_S_u2.Items.Add(Dr(Nennm).Item("#003#48"))
                        If Dr(Nennm).Item("#003#48") = nenncombo.Text Then
                            AllLoaded2 = False
                            nenncombo_S_u2.Text = Dr(Nennm).Item("#003#48")
                            AllLoaded2 = True
                            nenncombo_S_u2.BackColor = ColorTranslator.FromOle(Weiss)
                            Einf_Oben.Enabled = True
                            Einf_Unten.Enabled = True
                            ListView.Enabled = True
                        End If
                    Next


            End Select

            ''Nennmass wieder einsetzen'''''''''''''''''

            Select Case stufe

                ' For the head stage, a visible m1 (or else m2) size wins if the head list has it;
                ' a stored DWish found in the list overrides that, because it is checked
                ' afterwards.
                Case ""
                    Nennmorig = ""

                    If nenncombo_M_1.Visible Or nenncombo_M_2.Visible Then

                        ' m1 takes precedence over m2 when both are visible.
                        If nenncombo_M_1.Visible Then tstr = nenncombo_M_1.Text Else tstr = nenncombo_M_2.Text
                        For ii = 0 To nenncombo.Items.Count - 1

                            If nenncombo.Items(ii).ToString = tstr Then Nennmorig = tstr
                        Next
                    End If

                    If DWish <> "" Then
                        tstr = DWish
                        For ii = 0 To nenncombo.Items.Count - 1

                            If nenncombo.Items(ii).ToString = tstr Then Nennmorig = tstr
                        Next
                    End If

                    ' When neither source fits, "M8" is tried, then "4.8", which replaces "M8" if
                    ' both exist, and finally the first list entry.
                    If Nennmorig = "" Then


                        tstr = "M8"
                        For ii = 0 To nenncombo.Items.Count - 1

                            If nenncombo.Items(ii).ToString = tstr Then Nennmorig = tstr
                        Next

                        tstr = "4.8"
                        For ii = 0 To nenncombo.Items.Count - 1

                            If nenncombo.Items(ii).ToString = tstr Then Nennmorig = tstr
                        Next
                        ' An empty list makes Items(0) throw, and the Catch shows the error.
                        If Nennmorig = "" Then Nennmorig = nenncombo.Items(0).ToString
                    End If

                    ' The chosen size is written with AllLoaded2 off, and DWish is cleared so a
                    ' later call does not reuse it.
                    AllLoaded2 = False

                    nenncombo.Text = Nennmorig
                    AllLoaded2 = True
                    DWish = ""
                    ' Once the head size is set, control passes to nenncomboN.
                    nenncomboN()

                ' For o1 the source order is head combo, then u1 if visible, then "M8", with a
                ' non-empty DWish overriding all of them; e.g. head M10 with u1 hidden and no
                ' DWish gives M10.
                Case "o1"
                    Nennmorig = ""
                    If nenncombo.Visible Then Nennmorig = nenncombo.Text
                    If nenncombo_S_u1.Visible Then Nennmorig = nenncombo_S_u1.Text

                    If Nennmorig = "" Then Nennmorig = "M8"
                    If DWish <> "" Then Nennmorig = DWish
                    AllLoaded2 = False

                    ' The first entry is set as a default first, so the combo never keeps the
                    ' placeholder when the wanted size is missing; an empty list throws here.
                    nenncombo_S_o1.Text = nenncombo_S_o1.Items(0).ToString()
                    AllLoaded2 = True

                    ' The loop replaces the default only when the wanted size is present in the
                    ' list.
                    For ii = 0 To nenncombo_S_o1.Items.Count - 1

                        If nenncombo_S_o1.Items(ii).ToString = Nennmorig Then
                            AllLoaded2 = False
                            nenncombo_S_o1.Text = Nennmorig
                            AllLoaded2 = True
                        End If


                    Next
                    DWish = ""
                ' o2 follows the same order as o1 but takes its partner size from u2.
                Case "o2"
                    Nennmorig = ""
                    If nenncombo.Visible Then Nennmorig = nenncombo.Text
                    If nenncombo_S_u2.Visible Then Nennmorig = nenncombo_S_u2.Text
                    If Nennmorig = "" Then Nennmorig = "M8"
                    If DWish <> "" Then Nennmorig = DWish
                    AllLoaded2 = False

                    nenncombo_S_o2.Text = nenncombo_S_o2.Items(0).ToString()
                    AllLoaded2 = True

                    For ii = 0 To nenncombo_S_o2.Items.Count - 1

                        If nenncombo_S_o2.Items(ii).ToString = Nennmorig Then nenncombo_S_o2.Text = Nennmorig
                    Next
                    DWish = ""
                ' u1 takes its partner size from o1, and u2 below from o2; otherwise both work
                ' like o1.
                Case "u1"
                    Nennmorig = ""
                    If nenncombo.Visible Then Nennmorig = nenncombo.Text
                    If nenncombo_S_o1.Visible Then Nennmorig = nenncombo_S_o1.Text
                    If Nennmorig = "" Then Nennmorig = "M8"
                    If DWish <> "" Then Nennmorig = DWish
                    AllLoaded2 = False

                    nenncombo_S_u1.Text = nenncombo_S_u1.Items(0).ToString()
                    AllLoaded2 = True

                    For ii = 0 To nenncombo_S_u1.Items.Count - 1

                        If nenncombo_S_u1.Items(ii).ToString = Nennmorig Then nenncombo_S_u1.Text = Nennmorig

                    Next
                    DWish = ""

                Case "u2"
                    Nennmorig = ""
                    If nenncombo.Visible Then Nennmorig = nenncombo.Text
                    If nenncombo_S_o2.Visible Then Nennmorig = nenncombo_S_o2.Text
                    If Nennmorig = "" Then Nennmorig = "M8"
                    If DWish <> "" Then Nennmorig = DWish
                    AllLoaded2 = False

                    nenncombo_S_u2.Text = nenncombo_S_u2.Items(0).ToString()
                    AllLoaded2 = True

                    For ii = 0 To nenncombo_S_u2.Items.Count - 1

                        If nenncombo_S_u2.Items(ii).ToString = Nennmorig Then nenncombo_S_u2.Text = Nennmorig

                    Next
                    DWish = ""

                ' For m1 the sources are head combo, then m2 if visible, then "M8", then DWish;
                ' vala stays empty unless the wanted size is in the list.
                Case "m1"
                    Nennmorig = ""
                    vala = ""
                    If nenncombo.Visible Then Nennmorig = nenncombo.Text
                    If nenncombo_M_2.Visible Then Nennmorig = nenncombo_M_2.Text

                    If Nennmorig = "" Then Nennmorig = "M8"
                    If DWish <> "" Then Nennmorig = DWish

                    For ii = 0 To nenncombo_M_1.Items.Count - 1

                        If nenncombo_M_1.Items(ii).ToString = Nennmorig Then vala = Nennmorig

                    Next
                    ' When the exact size is missing, the value from Turnier for this combo and
                    ' size is used.
                    If vala = "" Then vala = Turnier(nenncombo_M_1, Nennmorig)

                    AllLoaded2 = False

                    nenncombo_M_1.Text = vala
                    AllLoaded2 = True
                    DWish = ""
                    ' After the m1 size is written with AllLoaded2 off, control passes to
                    ' nenncombo_M_1N; m2 below does the same with nenncombo_M_2N.
                    nenncombo_M_1N()

                ' m2 mirrors m1 but takes its partner size from m1.
                Case "m2"
                    Nennmorig = ""
                    vala = ""
                    If nenncombo.Visible Then Nennmorig = nenncombo.Text
                    If nenncombo_M_1.Visible Then Nennmorig = nenncombo_M_1.Text

                    If Nennmorig = "" Then Nennmorig = "M8"
                    If DWish <> "" Then Nennmorig = DWish

                    For ii = 0 To nenncombo_M_2.Items.Count - 1

                        If nenncombo_M_2.Items(ii).ToString = Nennmorig Then vala = Nennmorig

                    Next

                    If vala = "" Then vala = Turnier(nenncombo_M_2, Nennmorig)
                    AllLoaded2 = False

                    nenncombo_M_2.Text = vala
                    AllLoaded2 = True
                    DWish = ""
                    nenncombo_M_2N()

            End Select

            ' stufe is reset only after a full run, so the next call handles the head part unless
            ' a caller sets the stage again; an early Exit Sub or an exception leaves it
            ' unchanged.
            stufe = ""
        Catch ex As Exception

            ' The message shows the text of the current VB error, with the tool's name as title.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txScrewdesigner)
        End Try


    End Sub
End Class
