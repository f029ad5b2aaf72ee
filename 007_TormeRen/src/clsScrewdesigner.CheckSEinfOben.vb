' Manages four flange slots on a screw-design control, two upper and two lower, each with a
' checkbox, a text label, material, surface and nominal-size combos, a drawing block and a D
' label. The Check_*N routines empty a slot once its checkbox is cleared or hidden: they delete
' the slot's block, reset its controls, then refresh the list through ListsichtN and rewrite the
' length label. Einf_obenN puts the focused ListView item into the first free upper slot. It
' relies on RetRs both for the returned code and for the rows RetRs leaves in the shared Dr field,
' which fill the material list. AllLoaded2 is set False while controls are changed from code and
' back to True afterwards.
Imports BricscadDb

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' ColorTranslator.FromOle reads this as red in the low byte, then green, then blue, so FF red,
    ''' FF green and 00 blue give yellow; it colours a newly filled material combo.
    ''' </summary>
    Public Const Gelb As Integer = &HFFFF

    ''' <summary>
    ''' Whether this checkbox is visible decides which upper slot Einf_obenN fills: hidden means
    ''' slot 1 is free.
    ''' </summary>
    Public WithEvents Check_S_o1 As System.Windows.Forms.CheckBox
    Public WithEvents Laenge As System.Windows.Forms.TextBox
    Public WithEvents MaterialKopf As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' D1 to D4 belong to upper 1, upper 2, lower 1 and lower 2 in that order; clearing a slot
    ''' writes "0" into its label.
    ''' </summary>
    Public WithEvents D4 As System.Windows.Forms.Label
    Public WithEvents Text_S_u2 As System.Windows.Forms.Label
    Public WithEvents Text_S_u1 As System.Windows.Forms.Label
    Public WithEvents tab_Su1 As System.Windows.Forms.Label
    Public WithEvents tab_So2 As System.Windows.Forms.Label
    Public WithEvents D1 As System.Windows.Forms.Label
    Public WithEvents Text_S_o1 As System.Windows.Forms.Label
    Public WithEvents Text_S_o2 As System.Windows.Forms.Label
    Public WithEvents tab_So1 As System.Windows.Forms.Label
    Public WithEvents D2 As System.Windows.Forms.Label
    Public WithEvents D3 As System.Windows.Forms.Label
    Public WithEvents tab_Su2 As System.Windows.Forms.Label


    ''' <summary>
    ''' Nothing happens while the box is both checked and visible, so calling this after any
    ''' checkbox change is harmless.
    ''' </summary>
    Public Sub Check_S_o1N() 'Flansch Oben

        If Check_S_o1.CheckState = 0 Or Check_S_o1.Visible = False Then
            ' With Resume Next, a failing Delete is skipped and the reference is still set to
            ' Nothing, so the slot never keeps a stale block.
            On Error Resume Next
            If Scheibe1Block IsNot Nothing Then
                Scheibe1Block.Delete()
                Scheibe1Block = Nothing
            End If
            On Error GoTo 0
            ' AllLoaded2 stays False while the slot's controls are reset and is True again before
            ' ListsichtN runs.
            AllLoaded2 = False
            Check_S_o1.Visible = False
            Check_S_o1.CheckState = 0
            Text_S_o1.Visible = False
            Text_S_o1.Text = ""
            Material_S_o1.Visible = False
            oberfl_S_o1.Visible = False
            nenncombo_S_o1.Visible = False
            tab_So1.Text = ""
            D1.Text = "0"
            AllLoaded2 = True
            ListsichtN()
            Dim gesLaenge As Double
            ' When Runedit is not Nothing, SClengh is skipped and the Double keeps its default, so
            ' the label reads "L=0".
            If Runedit = Nothing Then gesLaenge = SClengh()
            Laenge.Text = "L=" & gesLaenge
        End If


    End Sub

    Public Sub Check_S_o2N() 'Flansch Oben

        If Check_S_o2.CheckState = 0 Or Check_S_o2.Visible = False Then
            On Error Resume Next
            If Scheibe2Block IsNot Nothing Then
                Scheibe2Block.Delete()
                Scheibe2Block = Nothing
            End If
            On Error GoTo 0
            AllLoaded2 = False
            Check_S_o2.Visible = False
            Check_S_o2.CheckState = 0
            Text_S_o2.Visible = False
            Text_S_o2.Text = ""
            Material_S_o2.Visible = False
            oberfl_S_o2.Visible = False
            nenncombo_S_o2.Visible = False
            tab_So2.Text = ""
            D2.Text = "0"
            AllLoaded2 = True
            ListsichtN()
            ' Declared as Object here, unlike the other three slots, so with Runedit set it stays
            ' Nothing and the label reads just "L=" rather than "L=0".
            Dim gesLaenge As Object
            If Runedit = Nothing Then gesLaenge = SClengh()
            Laenge.Text = "L=" & gesLaenge
        End If


    End Sub

    Public Sub Check_S_u1N() 'Flansch Unten

        If Check_S_u1.CheckState = 0 Or Check_S_u1.Visible = False Then
            ' No Resume Next is active here, so an error from Delete goes to the caller and the
            ' rest of the reset does not run.
            If Scheibe3Block IsNot Nothing Then
                Scheibe3Block.Delete()
                Scheibe3Block = Nothing
            End If
            On Error GoTo 0
            AllLoaded2 = False
            Check_S_u1.Visible = False
            Check_S_u1.CheckState = 0
            Text_S_u1.Visible = False
            Text_S_u1.Text = ""
            Material_S_u1.Visible = False
            oberfl_S_u1.Visible = False
            nenncombo_S_u1.Visible = False
            tab_Su1.Text = ""
            D3.Text = "0"
            AllLoaded2 = True
        End If
        ' Unlike the upper slots, the list refresh and the length update run even when the slot is
        ' kept.
        ListsichtN()
        Dim gesLaenge As Double
        If Runedit = Nothing Then gesLaenge = SClengh()
        Laenge.Text = "L=" & gesLaenge
    End Sub

    Public Sub Check_S_u2N() 'Flansch Unten

        If Check_S_u2.CheckState = 0 Or Check_S_u2.Visible = False Then
            If Scheibe4Block IsNot Nothing Then
                Scheibe4Block.Delete()
                Scheibe4Block = Nothing
            End If
            On Error GoTo 0
            AllLoaded2 = False
            Check_S_u2.Visible = False
            Check_S_u2.CheckState = 0
            Text_S_u2.Visible = False
            Text_S_u2.Text = ""
            Material_S_u2.Visible = False
            oberfl_S_u2.Visible = False
            nenncombo_S_u2.Visible = False
            tab_Su2.Text = ""
            D4.Text = "0"
            AllLoaded2 = True
        End If
        ListsichtN()
        Dim gesLaenge As Double
        If Runedit = Nothing Then gesLaenge = SClengh()
        Laenge.Text = "L=" & gesLaenge
    End Sub


    ''' <summary>
    ''' Returns characters 7 to 10 of the Hira column of the first match, or "" when none matches.
    ''' As a side effect, Dr receives every active row whose text contains the name, and Einf_obenN
    ''' later reads those rows.
    ''' </summary>
    Public Function RetRs(ByRef name As String, ByRef Bild As String) As String

        Dim Rs = ""
        ' Single quotes are doubled so that names containing an apostrophe do not break the
        ' DataTable filter; the name is matched anywhere in textl, while Bild must match the whole
        ' bild value.
        Dim sSQL As String = "textl like '*" & Replace(name, "'", "''") & "*' and bild like '" & Replace(Bild, "'", "''") & "'"

        Dim foundRows() As DataRow
        foundRows = CurrentDB.Tables("hira").Select(sSQL)
        ' Mid is 1-based, so a Hira value such as "xxxxxx0007yy" yields "0007".
        If foundRows.Count > 0 Then Rs = Mid(foundRows(0).Item("Hira").ToString, 7, 4)

        Dim TND = "*" & Replace(name, "'", "''") & "*"
        Dim SQL = "textl like '" & TND & "'" + " and aktiv = true"

        ' Dr is replaced even when the first query found nothing, and this query ignores bild.
        Dr = CurrentDB.Tables("hira").Select(SQL)

        Return Rs
    End Function

    Public Sub Einf_obenN()

        ' A failure anywhere, including a Nothing FocusedItem, jumps to the handler at the end; a
        ' normal run falls into it with Err.Number 0 and leaves.
        On Error GoTo Error_Handler

        Select Case Check_S_o1.Visible
            Case False
                Dim z1 As String = RetRs(ListView.FocusedItem.Name, ListView.FocusedItem.ImageKey)
                ' Only code "0007" fills a slot; any other value leaves both upper slots
                ' untouched.
                Select Case z1 'Flansch 1

                    Case "0007"    'flasch oberhalb

                        Material_S_o1.Items.Clear()

                        Dim ok1, ok2, posi, werk

                        Dim ze
                        AllLoaded2 = False
                        Material_S_o1.Text = "Material"
                        AllLoaded2 = True
                        ' Each row's TextL supplies one material name, taken from between its
                        ' first and second comma.
                        For zi As Integer = 0 To Dr.Count - 1

                            werk = Dr(zi).Item("TextL")
                            ' For "Scheibe, A2, DIN" the commas are at 8 and 12, so posi is
                            ' 12-8-2=2 and Mid(werk,10,2) gives "A2". The +2 start skips the comma
                            ' and one following character, so a single space after the comma is
                            ' assumed. Without a second comma, up to 10 characters are taken.
                            ok1 = InStr(1, werk, ",")
                            ok2 = InStr(ok1 + 1, werk, ",")
                            If ok2 > 0 Then
                                posi = ok2 - ok1 - 2
                            Else
                                posi = 10
                            End If
                            werk = Mid(werk, ok1 + 2, posi)
                            ' A value that begins with a number, such as "8.8", becomes "Stahl
                            ' 8.8"; "A2" has Val 0 and stays as it is.
                            If Val(werk) > 0 Then werk = "Stahl " & werk
                            ' The duplicate test compares whole names already in the list, so "A2"
                            ' after "A2-70" is still added.
                            If Not Material_S_o1.Items.Contains(werk) Then _
                            Material_S_o1.Items.Add(werk)
                            ze = ze & werk
                        Next
                        Check_S_o1.Visible = True
                        Text_S_o1.Visible = True
                        Material_S_o1.Visible = True
                        oberfl_S_o1.Visible = False
                        nenncombo_S_o1.Visible = False

                        ' The caption and placeholder texts are set with AllLoaded2 False, but the
                        ' final material choice below is assigned after it is True again.
                        AllLoaded2 = False

                        Text_S_o1.Text = ListView.FocusedItem.Name

                        Check_S_o1.CheckState = 1
                        Material_S_o1.BackColor = ColorTranslator.FromOle(Gelb)
                        Material_S_o1.Text = "Material"
                        oberfl_S_o1.Text = "Oberfläche"
                        AllLoaded2 = True
                        ' The default material comes from lower slot 1 if that combo is visible,
                        ' otherwise from the head combo, otherwise it is "A2". A visible combo
                        ' with empty text falls through to the next source.
                        Dim mat As Object, aa As String

                        mat = ""
                        aa = ""
                        If aa = "" Then
                            If Material_S_u1.Visible = True Then
                                aa = Material_S_u1.Text
                            End If
                        End If
                        If aa = "" Then
                            If MaterialKopf.Visible = True Then
                                aa = MaterialKopf.Text
                            End If
                        End If
                        If aa = "" Then
                            aa = "A2"
                        End If
                        ' Only an exact text match in the list is taken as it stands.
                        For j As Int16 = 0 To Material_S_o1.Items.Count - 1
                            If Material_S_o1.Items.Item(j).ToString = aa Then
                                mat = aa
                            End If
                        Next
                        ' Without an exact match the choice is left to Turnier, given the combo
                        ' and the wanted value.
                        If mat = "" Then
                            mat = Turnier(Material_S_o1, aa)
                        End If
                        Material_S_o1.Text = mat
                End Select

            Case True
                Dim z4 As String = RetRs(ListView.FocusedItem.Name, ListView.FocusedItem.ImageKey)
                Select Case z4 'Flansch 1

                    Case "0007"    'flasch oberhalb

                        ' The list is cleared again below before it is filled, so both clears
                        ' leave it empty.
                        Material_S_o2.Items.Clear()

                        oberfl_S_o2.Visible = False
                        Check_S_o2.Visible = True
                        Text_S_o2.Visible = True
                        Material_S_o2.Visible = True
                        nenncombo_S_o2.Visible = False

                        ' Only the caption and the check state are set with AllLoaded2 False here;
                        ' the visibility and colour changes happen outside that span.
                        AllLoaded2 = False
                        Text_S_o2.Text = ListView.FocusedItem.Name
                        Check_S_o2.CheckState = 1
                        AllLoaded2 = True
                        Material_S_o2.BackColor = ColorTranslator.FromOle(Gelb)

                        Material_S_o2.Items.Clear()
                        Dim ok1, ok2, posi, werk
                        Dim ze

                        For zi As Integer = 0 To Dr.Count - 1

                            werk = Dr(zi).Item("TextL")
                            ok1 = InStr(1, werk, ",")
                            ok2 = InStr(ok1 + 1, werk, ",")
                            If ok2 > 0 Then
                                posi = ok2 - ok1 - 2
                            Else
                                posi = 10
                            End If
                            werk = Mid(werk, ok1 + 2, posi)
                            If Val(werk) > 0 Then werk = "Stahl " & werk
                            If Not Material_S_o2.Items.Contains(werk) Then _
                            Material_S_o2.Items.Add(werk)
                            ze = ze & werk
                        Next
                        ' NachVerwantemSuchen runs once the list is filled and before the default
                        ' material is chosen.
                        NachVerwantemSuchen("S", 2)


                        Dim mat As Object, aa As String

                        mat = ""
                        aa = ""
                        If aa = "" Then
                            If Material_S_u2.Visible = True Then
                                aa = Material_S_u2.Text
                            End If
                        End If
                        If aa = "" Then
                            If MaterialKopf.Visible = True Then
                                aa = MaterialKopf.Text
                            End If
                        End If
                        ' With no lower or head material, the value follows the material of upper
                        ' slot 1 when it starts with "A…" or "Stahl…". Any other prefix leaves aa
                        ' empty for the list match.
                        If aa = "" Then
                            If Mid(Material_S_o1.Text, 1, 1) = "A" Then
                                aa = Material_S_o1.Text
                            End If
                            If Mid(Material_S_o1.Text, 1, 5) = "Stahl" Then
                                aa = Material_S_o1.Text
                            End If
                        End If
                        ' Same exact-match and Turnier fallback as slot 1, but an empty aa goes
                        ' into the search because slot 2 has no "A2" default.
                        For j As Int16 = 0 To Material_S_o2.Items.Count - 1
                            If Material_S_o2.Items.Item(j).ToString = aa Then
                                mat = aa
                            End If
                        Next
                        If mat = "" Then
                            mat = Turnier(Material_S_o2, aa)
                        End If
                        Material_S_o2.Text = mat

                End Select
        End Select

' The error text is shown system-modal with the routine's name in the title, then Err is cleared
' and TestN runs before the Sub ends.
Error_Handler:
        If Err.Number = 0 Then Exit Sub
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.SystemModal _
      + MsgBoxStyle.Critical, txScrewdesigner & " - Einf_obenN")
        Err.Clear()
        TestN()
    End Sub

    '############################################################################################



End Class
