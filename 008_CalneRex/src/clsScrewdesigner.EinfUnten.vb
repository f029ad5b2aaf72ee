' Fills the material combo boxes of the lower nodes from the rows in Dr, and routes the two M
' handlers to MaterialKopfN. Einf_untenN picks the slot from which check boxes are already
' visible: M_1 before M_2, then S_u1 before S_u2, with RetRs on the focused ListView item and the
' path in Dr(0)(1) choosing the branch. Each fill takes one material token per row and drops
' repeats. It then shows the slot's check and text controls and preselects a material that matches
' a neighbouring slot, or else "A2" or a Turnier result. Material_M_1N and Material_M_2N only set
' the shared field stufe and call MaterialKopfN(False).
Imports Microsoft.VisualBasic.PowerPacks
Imports System.ComponentModel
Imports CalneRex.TELVOVAN_Lib

Partial Public Class clsScrewdesigner
    Inherits UserControl

    ''' <summary>
    ''' Sets at most one M combo and then, unless that branch exits early, at most one S combo.
    ''' Visible check boxes mark used slots, so repeated calls fill the next free slot. Any run-time
    ''' error jumps to Fehler.
    ''' </summary>
    Public Sub Einf_untenN()
        '--Dieses Sub schreibt die tieferliegenden Knoten in die Combos (gesucht sind si: Aufbaumöglichkeiten aufgrund "vorgeschalteter" Entscheidungen)
        On Error GoTo Fehler
        ' All five are Object, so InStr, Mid and the arithmetic below run late-bound. Liste starts
        ' as Nothing, which InStr treats as empty, so the first token is always added.
        Dim x, y, T, T1, Liste As Object
        Liste = Nothing
        Dim I As Integer
        Dim J As Short
        Dim Nr As Object
        Dim stRS As String
        ' A visible Check_M_1 means slot 1 is taken, so the ElseIf branch fills Material_M_2
        ' instead.
        If Not Check_M_1.Visible Then
            stRS = RetRs(ListView.FocusedItem.Name, ListView.FocusedItem.ImageKey)
            ' Code 0003 fills the slot directly; code 0004 fills it only for the four paths tested
            ' below.
            If stRS = "0003" Then
                '--material
LB2:
                ' Also reached by GoTo LB2 from the 0004 case. The combo is rebuilt from scratch
                ' on each call.
                Material_M_1.Items.Clear()
                ' AllLoaded2 is False only while code sets the placeholder text, and is set back
                ' to True right after.
                AllLoaded2 = False
                Material_M_1.Text = "Material"
                AllLoaded2 = True
                For I = 0 To Dr.Count - 1
                    x = Dr(I)("TextL")
                    ' Takes the text between the first ", " and the next one. For "Mutter, 8,
                    ' verzinkt": y=7, T=10, T1=10-7-2=1, so Mid from position 9 for 1 character
                    ' gives "8". Without a second separator, up to 10 characters are taken.
                    y = InStr(1, x, ", ")
                    T = InStr(y + 1, x, ", ")
                    If T > 0 Then
                        T1 = T - y - 2
                    Else
                        T1 = 10
                    End If
                    x = Mid(x, y + 2, T1)
                    ' Numeric tokens get the "Stahl " prefix, so "8" becomes "Stahl 8";
                    ' non-numeric tokens such as "A2" stay unchanged.
                    If Val(x) > 0 Then x = "Stahl " & x
                    ' Repeats are filtered by substring search over all tokens seen so far. A
                    ' token that occurs inside an earlier one is therefore skipped too, not only
                    ' exact repeats.
                    If InStr(1, Liste, x) < 1 Then Material_M_1.Items.Add(x)
                    Liste = Liste & x
                Next
                ' This visibility is what the test at the top reads on the next call. oberfl_M_1
                ' and nenncombo_M_1 are hidden while the material combo is shown.
                Check_M_1.Visible = True
                Text_M_1.Visible = True
                Material_M_1.Visible = True
                oberfl_M_1.Visible = False
                nenncombo_M_1.Visible = False
                AllLoaded2 = False
                ' The focused item's name and the checked state are set under the same AllLoaded2
                ' = False guard as the placeholder text.
                Text_M_1.Text = ListView.FocusedItem.Name
                Check_M_1.CheckState = CheckState.Checked
                AllLoaded2 = True
                Material_M_1.BackColor = ColorTranslator.FromOle(Gelb)
                ' Kopf comes from MaterialKopf, is overridden by Material_M_2 when that is
                ' visible, and falls back to "A2". An exact item match is shown as is; otherwise
                ' the result of Turnier(Material_M_1, Kopf) is shown.
                Dim AVM As Object, Kopf As String
                AVM = "" : Kopf = ""
                If MaterialKopf.Visible Then Kopf = MaterialKopf.Text
                If Material_M_2.Visible Then Kopf = Material_M_2.Text
                If Kopf = "" Then Kopf = "A2"
                For J = 0 To Material_M_1.Items.Count - 1
                    If Material_M_1.Items(J).ToString = Kopf Then AVM = Kopf
                Next
                If AVM = "" Then AVM = Turnier(Material_M_1, Kopf)
                Material_M_1.Text = AVM
                ' Returns before the S part, so this call changes no S combo.
                Exit Sub
            ElseIf stRS = "0004" Then
                '--- a&m Paarung, also gleich das passende Material abrufen. Material_M_2 suchen (siehe beim Material_M_2.Text Def oben)
                For Nr = 4 To 7
                    ' Nr runs from 4 to 7, so the paths "\0001\0004\0004" through
                    ' "\0001\0004\0007" jump into the fill above. Any other path falls through to
                    ' the S part.
                    If Dr(0)(1) = "\0001\0004\0004\000" & Nr Then GoTo LB2
                Next
            End If
        ElseIf Check_M_1.Visible Then
            stRS = RetRs(ListView.FocusedItem.Name, ListView.FocusedItem.ImageKey)
            If stRS = "0003" Then
                ' Leaves Material_M_2 untouched when Text_M_1 contains this fragment.
                If InStr(1, Text_M_1.Text, "utmutter") > 0 Then Exit Sub
                Material_M_2.Items.Clear()
                AllLoaded2 = False
                Material_M_2.Text = "Material"
                AllLoaded2 = True
                For I = 0 To Dr.Count - 1
                    x = Dr(I)("TextL")
                    y = InStr(1, x, ", ")
                    T = InStr(y + 1, x, ", ")
                    If T > 0 Then
                        T1 = T - y - 2
                    Else
                        T1 = 10
                    End If
                    x = Mid(x, y + 2, T1)
                    If Val(x) > 0 Then x = "Stahl " & x
                    If InStr(1, Liste, x) < 1 Then Material_M_2.Items.Add(x)
                    Liste = Liste & x
                Next
                Check_M_2.Visible = True
                Text_M_2.Visible = True
                Material_M_2.Visible = True
                oberfl_M_2.Visible = False
                nenncombo_M_2.Visible = False
                AllLoaded2 = False
                Text_M_2.Text = ListView.FocusedItem.Name
                Check_M_2.CheckState = CheckState.Checked
                AllLoaded2 = True
                Material_M_2.BackColor = ColorTranslator.FromOle(Gelb)
                Dim AVM As Object, Kopf As String
                AVM = "" : Kopf = ""
                ' The precedence is mirrored here: Material_M_1 overrides MaterialKopf.
                If MaterialKopf.Visible Then Kopf = MaterialKopf.Text
                If Material_M_1.Visible Then Kopf = Material_M_1.Text
                If Kopf = "" Then Kopf = "A2"
                For J = 0 To Material_M_2.Items.Count - 1
                    If Material_M_2.Items(J).ToString = Kopf Then AVM = Kopf
                Next
                If AVM = "" Then AVM = Turnier(Material_M_2, Kopf)
                Material_M_2.Text = AVM
                Exit Sub
            End If
        End If
        '----
        If Not Check_S_u1.Visible Then
            ' Characters 7 to 10 of the path are its second four-digit segment. For example,
            ' "\0001\0007\0002" yields "0007", and only that value leads to an S fill.
            If Mid(Dr(0)(1), 7, 4) = "0007" Then
                If Not Check_S_o1.Visible Then
                    '---Klemmk
                    Material_S_u1.Items.Clear()
                    AllLoaded2 = False
                    Material_S_u1.Text = "Material"
                    AllLoaded2 = True
                    For I = 0 To Dr.Count - 1
                        x = Dr(I)("TextL")
                        ' Splits on a single comma but still skips two characters (y + 2 and T - y
                        ' - 2), so one character such as a space is expected after each comma.
                        y = InStr(1, x, ",")
                        T = InStr(y + 1, x, ",")
                        If T > 0 Then
                            T1 = T - y - 2
                        Else
                            T1 = 10
                        End If
                        x = Mid(x, y + 2, T1)
                        If Val(x) > 0 Then x = "Stahl " & x
                        If InStr(1, Liste, x) < 1 Then Material_S_u1.Items.Add(x)
                        Liste = Liste & x
                    Next
                    Check_S_u1.Visible = True
                    Text_S_u1.Visible = True
                    Material_S_u1.Visible = True
                    oberfl_S_u1.Visible = False
                    nenncombo_S_u1.Visible = False
                    AllLoaded2 = False
                    Text_S_u1.Text = ListView.FocusedItem.Name
                    Check_S_u1.CheckState = CheckState.Checked
                    AllLoaded2 = True
                    Material_S_u1.BackColor = ColorTranslator.FromOle(Gelb)
                ElseIf Check_S_o1.Visible Then
                    Material_S_u1.Items.Clear()
                    AllLoaded2 = False
                    Material_S_u1.Text = "Material"
                    AllLoaded2 = True
                    For I = 0 To Dr.Count - 1
                        x = Dr(I)("TextL")
                        y = InStr(1, x, ",")
                        T = InStr(y + 1, x, ",")
                        If T > 0 Then
                            T1 = T - y - 2
                        Else
                            T1 = 10
                        End If
                        x = Mid(x, y + 2, T1)
                        If Val(x) > 0 Then x = "Stahl " & x
                        If InStr(1, Liste, x) < 1 Then Material_S_u1.Items.Add(x)
                        Liste = Liste & x
                    Next
                    Check_S_u1.Visible = True
                    Text_S_u1.Visible = True
                    Material_S_u1.Visible = True
                    oberfl_S_u1.Visible = False
                    nenncombo_S_u1.Visible = False
                    AllLoaded2 = False
                    Text_S_u1.Text = ListView.FocusedItem.Name
                    Check_S_u1.CheckState = CheckState.Checked
                    AllLoaded2 = True
                    Material_S_u1.BackColor = ColorTranslator.FromOle(Gelb)
                    ' Only this variant, where Check_S_o1 is already visible, calls
                    ' NachVerwantemSuchen with 3 after the fill.
                    NachVerwantemSuchen("S", 3) '--"Schaft unten-neue Paarung": nachdem daraus ein neues detail wurde, wieder Tiefen-Traversierung bis zur Selbstähnlichkeit formuliert.
                End If
                Dim AVM As Object, Kopf As String
                AVM = "" : Kopf = ""
                ' The first non-empty source wins: Material_S_o1 if visible, then MaterialKopf,
                ' then "A2". An exact item match or Turnier decides the final text as above.
                If Kopf = "" Then If Material_S_o1.Visible Then Kopf = Material_S_o1.Text
                If Kopf = "" Then If MaterialKopf.Visible Then Kopf = MaterialKopf.Text
                If Kopf = "" Then Kopf = "A2"
                For J = 0 To Material_S_u1.Items.Count - 1
                    If Material_S_u1.Items(J).ToString = Kopf Then AVM = Kopf
                Next
                If AVM = "" Then AVM = Turnier(Material_S_u1, Kopf)
                Material_S_u1.Text = AVM
            End If
        ElseIf Check_S_u1.Visible Then
            ' The second S slot is handled when Check_S_u1 is already visible. It applies the same
            ' "0007" path test.
            If Mid(Dr(0)(1), 7, 4) = "0007" Then
                If Not Check_S_u1.Visible Then
                    '---Klemmk
                    Material_S_u2.Items.Clear()
                    AllLoaded2 = False
                    Material_S_u2.Text = "Material"
                    AllLoaded2 = True
                    For I = 0 To Dr.Count - 1
                        x = Dr(I)("TextL")
                        y = InStr(1, x, ",")
                        T = InStr(y + 1, x, ",")
                        If T > 0 Then
                            T1 = T - y - 2
                        Else
                            T1 = 10
                        End If
                        x = Mid(x, y + 2, T1)
                        If Val(x) > 0 Then x = "Stahl " & x
                        If InStr(1, Liste, x) < 1 Then Material_S_u2.Items.Add(x)
                        Liste = Liste & x
                    Next
                    Check_S_u2.Visible = True
                    Text_S_u2.Visible = True
                    Material_S_u2.Visible = True
                    oberfl_S_u2.Visible = False
                    nenncombo_S_u2.Visible = False
                    AllLoaded2 = False
                    Text_S_u2.Text = ListView.FocusedItem.Name
                    Check_S_u2.CheckState = CheckState.Checked
                    AllLoaded2 = True
                    Material_S_u2.BackColor = ColorTranslator.FromOle(Gelb)
                ElseIf Check_S_u1.Visible Then
                    ' Fills Material_S_u2 the same way as S_u1 and then calls NachVerwantemSuchen
                    ' with 4, the counterpart of the 3 used for S_u1.
                    Material_S_u2.Items.Clear()
                    AllLoaded2 = False
                    Material_S_u2.Text = "Material"
                    AllLoaded2 = True
                    For I = 0 To Dr.Count - 1
                        x = Dr(I)("TextL")
                        y = InStr(1, x, ",")
                        T = InStr(y + 1, x, ",")
                        If T > 0 Then
                            T1 = T - y - 2
                        Else
                            T1 = 10
                        End If
                        x = Mid(x, y + 2, T1)
                        If Val(x) > 0 Then x = "Stahl " & x
                        If InStr(1, Liste, x) < 1 Then Material_S_u2.Items.Add(x)
                        Liste = Liste & x
                    Next
                    Check_S_u2.Visible = True
                    Text_S_u2.Visible = True
                    Material_S_u2.Visible = True
                    oberfl_S_u2.Visible = False
                    nenncombo_S_u2.Visible = False
                    AllLoaded2 = False
                    Text_S_u2.Text = ListView.FocusedItem.Name
                    Check_S_u2.CheckState = CheckState.Checked
                    AllLoaded2 = True
                    Material_S_u2.BackColor = ColorTranslator.FromOle(Gelb)
                    NachVerwantemSuchen("S", 4) '--"Schaft unten-neue Paarung": nachdem daraus ein neues detail wurde, wieder Tiefen-Traversierung bis zur Selbstähnlichkeit formuliert.
                End If
                Dim AVM As Object, Kopf As String
                AVM = "" : Kopf = ""
                ' Uses Material_S_o2 first, so S_u1 pairs with S_o1 and S_u2 pairs with S_o2.
                If Kopf = "" Then If Material_S_o2.Visible Then Kopf = Material_S_o2.Text
                If Kopf = "" Then If MaterialKopf.Visible Then Kopf = MaterialKopf.Text
                If Kopf = "" Then Kopf = "A2"
                For J = 0 To Material_S_u2.Items.Count - 1
                    If Material_S_u2.Items(J).ToString = Kopf Then AVM = Kopf
                Next
                If AVM = "" Then AVM = Turnier(Material_S_u2, Kopf)
                Material_S_u2.Text = AVM
            End If
        End If
' Reached both by normal fall-through and through On Error; Err.Number 0 tells the two apart.
Fehler:
        Select Case Err.Number
            Case 0
                Exit Sub
            Case Else
                ' Shows the error number and description in a system-modal box titled with the
                ' method name, clears Err, then calls TestN.
                MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Einf_untenN")
                Err.Clear()
                TestN()
        End Select
    End Sub
    ''' <summary>
    ''' Material_M_1N and Material_M_2N differ only in the value stored in stufe before the same
    ''' MaterialKopfN(False) call.
    ''' </summary>
    Public Sub Material_M_1N()
        '--- Thema: Materialhandling
        'Dieses Sub schreibt einen "Wert", welcher - wenn vorhanden - immer als erster Eintrag den hier gewählten Kopf-Wert aufweist. Die übrigen Combo-Einträge sind default.
        'Dr-Content ist quasi bereits vorsortiert, so daß das Suchen ganz einfach wird, da nur der erste Sortier-Hit den Wert enhält, welchen es zu extrahieren gilt.
        On Error GoTo Fehler
        ' stufe is a shared field and must hold "m1" before MaterialKopfN runs.
        stufe = "m1"
        MaterialKopfN(False)
' Unlike Einf_untenN, this error path only reports and clears the error, and does not call TestN.
Fehler:
        Select Case Err.Number
            Case 0
                Exit Sub
            Case Else
                MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Material_M_1N")
                Err.Clear()
        End Select
    End Sub
    Public Sub Material_M_2N()
        'dito für die zweite Kopfseite
        On Error GoTo Fehler
        ' "m2" in stufe is the only difference from Material_M_1N.
        stufe = "m2"
        MaterialKopfN(False)
Fehler:
        Select Case Err.Number
            Case 0
                Exit Sub
            Case Else
                MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Material_M_2N")
                Err.Clear()
        End Select
    End Sub
End Class
