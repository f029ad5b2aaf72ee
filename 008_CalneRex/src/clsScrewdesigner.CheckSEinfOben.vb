' Removes and adds the washer slots of a screw design control: two upper slots (o1, o2) and two
' lower slots (u1, u2). Each Check_*N routine runs when its slot's check box is unchecked or
' hidden: it deletes the slot's drawing block, resets the slot's controls and its diameter label,
' refreshes the list and recomputes the length label. Einf_obenN adds an upper washer for the
' focused ListView item, filling o1 if it is free and otherwise o2. It first calls RetRs, which
' looks the item up in the "hira" table and, as a side effect, loads the shared Dr rows that
' Einf_obenN then parses into the material list. AllLoaded2 is lowered around groups of control
' changes and raised again afterwards.
Option Explicit On
Partial Public Class clsScrewdesigner
    Inherits UserControl

    ''' <summary>
    ''' OLE colour value that ColorTranslator.FromOle turns into the back colour of a freshly filled
    ''' material combo.
    ''' </summary>
    Public Const Gelb As Integer = &HFFFF

    ''' <summary>
    ''' Per-slot controls: each slot suffix (o1, o2, u1, u2) has a check box, a name label, a tab
    ''' label and a diameter label, D1 to D4 in that order.
    ''' </summary>
    Public WithEvents Check_S_o1 As CheckBox
    Public WithEvents Laenge As TextBox
    Public WithEvents MaterialKopf As ComboBox
    Public WithEvents D4 As Label
    Public WithEvents Text_S_u2 As Label
    Public WithEvents Text_S_u1 As Label
    Public WithEvents tab_Su1 As Label
    Public WithEvents tab_So2 As Label
    Public WithEvents D1 As Label
    Public WithEvents Text_S_o1 As Label
    Public WithEvents Text_S_o2 As Label
    Public WithEvents tab_So1 As Label
    Public WithEvents D2 As Label
    Public WithEvents D3 As Label
    Public WithEvents tab_Su2 As Label

    ''' <summary>
    ''' Clears upper slot 1 when its box is unchecked or hidden; when the box is checked and
    ''' visible, nothing happens, not even a list refresh.
    ''' </summary>
    Sub Check_S_o1N()
        If Check_S_o1.CheckState = CheckState.Unchecked Or Check_S_o1.Visible = False Then
            ' Errors from deleting Scheibe1Block are ignored, so the reference is cleared and the
            ' controls are reset even if the delete fails.
            On Error Resume Next
            If Scheibe1Block Is Nothing = False Then
                Scheibe1Block.Delete()
                Scheibe1Block = Nothing
            End If
            On Error GoTo 0
            AllLoaded2 = False
            Check_S_o1.Visible = False
            Check_S_o1.CheckState = CheckState.Unchecked
            Text_S_o1.Visible = False
            Text_S_o1.Text = ""
            Material_S_o1.Visible = False
            oberfl_S_o1.Visible = False
            nenncombo_S_o1.Visible = False
            tab_So1.Text = ""
            ' Resetting the diameter label to "0" marks the slot as empty for whatever reads D1.
            D1.Text = "0"
            AllLoaded2 = True
            ListsichtN()
            Dim vLeer
            Dim sngLen As Double
            ' vLeer is declared and never assigned, so SClengh runs only when Runedit compares
            ' equal to that unassigned value; otherwise sngLen keeps its Double default and the
            ' label reads "L=0".
            If Runedit = vLeer Then sngLen = SClengh()
            Laenge.Text = "L=" & sngLen
        Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same reset as Check_S_o1N, but for upper slot 2, Scheibe2Block and D2.
    ''' </summary>
    Sub Check_S_o2N()
        If Check_S_o2.CheckState = CheckState.Unchecked Or Check_S_o2.Visible = False Then
            On Error Resume Next
            If Scheibe2Block Is Nothing = False Then
                Scheibe2Block.Delete()
                Scheibe2Block = Nothing
            End If
            On Error GoTo 0
            AllLoaded2 = False
            Check_S_o2.Visible = False
            Check_S_o2.CheckState = CheckState.Unchecked
            Text_S_o2.Visible = False
            Text_S_o2.Text = ""
            Material_S_o2.Visible = False
            oberfl_S_o2.Visible = False
            nenncombo_S_o2.Visible = False
            tab_So2.Text = ""
            D2.Text = "0"
            AllLoaded2 = True
            ListsichtN()
            Dim vLeer
            ' Untyped here, so when SClengh is skipped, "L=" & Nothing yields just "L=" rather
            ' than "L=0".
            Dim sngLen
            If Runedit = vLeer Then sngLen = SClengh()
            Laenge.Text = "L=" & sngLen
        End If
    End Sub

    ''' <summary>
    ''' Lower slot 1 counterpart, working on Scheibe3Block and D3.
    ''' </summary>
    Sub Check_S_u1N()
        Dim vLeer
        If Check_S_u1.CheckState = CheckState.Unchecked Or Check_S_u1.Visible = False Then
            ' Unlike the upper slots, no error suppression surrounds this Delete, so a failure
            ' propagates to the caller.
            If Scheibe3Block Is Nothing = False Then
                Scheibe3Block.Delete()
                Scheibe3Block = Nothing
            End If
            On Error GoTo 0
            AllLoaded2 = False
            Check_S_u1.Visible = False
            Check_S_u1.CheckState = CheckState.Unchecked
            Text_S_u1.Visible = False
            Text_S_u1.Text = ""
            Material_S_u1.Visible = False
            oberfl_S_u1.Visible = False
            nenncombo_S_u1.Visible = False
            tab_Su1.Text = ""
            D3.Text = "0"
            AllLoaded2 = True
        End If
        ' Outside the If, so the list refresh and the length update run even when the slot stays
        ' checked.
        ListsichtN()
        Dim sngLen As Double
        If Runedit = vLeer Then sngLen = SClengh()
        Laenge.Text = "L=" & sngLen
    End Sub

    ''' <summary>
    ''' Lower slot 2 counterpart, working on Scheibe4Block and D4; like Check_S_u1N, it refreshes
    ''' the list and the length on every call.
    ''' </summary>
    Sub Check_S_u2N()
        Dim vLeer
        If Check_S_u2.CheckState = CheckState.Unchecked Or Check_S_u2.Visible = False Then
            If Scheibe4Block Is Nothing = False Then
                Scheibe4Block.Delete()
                Scheibe4Block = Nothing
            End If
            On Error GoTo 0
            AllLoaded2 = False
            Check_S_u2.Visible = False
            Check_S_u2.CheckState = CheckState.Unchecked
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
        Dim sngLen As Double
        If Runedit = vLeer Then sngLen = SClengh()
        Laenge.Text = "L=" & sngLen
    End Sub


    ''' <summary>
    ''' Returns characters 7 to 10 of the Hira column of the first row whose textl contains name and
    ''' whose bild matches Bild; it returns "" if no row matches. For example, a Hira of
    ''' "abcdefghijkl" yields "ghij".
    ''' </summary>
    Function RetRs(ByRef name As String, ByRef Bild As String) As String
        RetRs = ""
        Dim Sqlcomm As String
        Dim Found() As DataRow
        Dim sqlCommand3
        Dim Zeigl
        ' Single quotes are doubled so the names fit inside the DataTable.Select string literals;
        ' the * around name makes it a substring match.
        Sqlcomm = "textl like '*" & Replace(name, "'", "''") & "*' and bild like '" & Replace(Bild, "'", "''") & "'"

        Found = CurrentDB.Tables("hira").Select(Sqlcomm)
        If Found.Count > 0 Then
            RetRs = Mid(Found(0)("Hira").ToString, 7, 4)
        End If
        Zeigl = "*" & Replace(name, "'", "''") & "*"
        sqlCommand3 = "textl like '" & Zeigl & "'" & " and aktiv = true"
        ' Side effect: Dr receives every active row whose textl contains name, whatever its bild,
        ' and Einf_obenN reads these rows right after this call.
        Dr = CurrentDB.Tables("hira").Select(sqlCommand3)
    End Function

    ''' <summary>
    ''' Adds the focused ListView item as an upper washer, but only when RetRs returns "0007" for
    ''' it; any other code leaves the controls unchanged.
    ''' </summary>
    Sub Einf_obenN()
        Dim Zwi
        On Error GoTo Err_Einf_oben
        Dim i As Integer
        Dim k As Short
        Dim Txt1
        Dim p1
        Dim P2
        Dim Txt2
        ' A hidden o1 check box means slot 1 is free; otherwise the item goes into slot 2.
        If Check_S_o1.Visible = False Then
            Select Case RetRs(ListView.FocusedItem.Name, ListView.FocusedItem.ImageKey)
                Case "0007"
                    Material_S_o1.Items.Clear()
                    AllLoaded2 = False
                    Material_S_o1.Text = "Material"
                    AllLoaded2 = True

                    ' Each textl yields one material: the text between the first and second comma,
                    ' skipping the character after the first comma. For example, "Scheibe, A2, 10"
                    ' gives p1=8, P2=12, length 2, and so "A2".
                    For i = 0 To Dr.Count - 1
                        Txt1 = Dr(i)("TextL")
                        p1 = InStr(1, Txt1, ",")
                        P2 = InStr(p1 + 1, Txt1, ",")
                        If P2 > 0 Then
                            Txt2 = P2 - p1 - 2
                        Else
                            ' Without a second comma, up to 10 characters are taken. Without any
                            ' comma, p1 is 0 and the text starts at character 2.
                            Txt2 = 10
                        End If
                        Txt1 = Mid(Txt1, p1 + 2, Txt2)
                        ' Numeric grades such as "8.8" become "Stahl 8.8"; Val of a name like "A2"
                        ' is 0, so it stays as it is.
                        If Val(Txt1) > 0 Then Txt1 = "Stahl " & Txt1
                        ' Duplicates are found by substring search in the running concatenation
                        ' Zwi, so an entry contained in the text of earlier entries is also
                        ' skipped.
                        If InStr(1, Zwi, Txt1) < 1 Then Material_S_o1.Items.Add(Txt1)
                        Zwi = Zwi & Txt1
                    Next

                    Check_S_o1.Visible = True
                    Text_S_o1.Visible = True
                    Material_S_o1.Visible = True
                    oberfl_S_o1.Visible = False
                    nenncombo_S_o1.Visible = False
                    AllLoaded2 = False
                    Text_S_o1.Text = ListView.FocusedItem.Name
                    Check_S_o1.CheckState = CheckState.Checked
                    Material_S_o1.BackColor = ColorTranslator.FromOle(Gelb)
                    Material_S_o1.Text = "Material"
                    oberfl_S_o1.Text = "Oberfläche"
                    AllLoaded2 = True
                    Dim Match
                    Dim Test$
                    Match = ""
                    Test = ""
                    ' Preferred material: lower slot 1 if shown, then the head material, then
                    ' "A2".
                    If Test = "" Then If Material_S_u1.Visible Then Test = Material_S_u1.Text
                    If Test = "" Then If MaterialKopf.Visible Then Test = MaterialKopf.Text
                    If Test = "" Then Test = "A2"

                    For k = 0 To Material_S_o1.Items.Count - 1
                        If Material_S_o1.Items(k).ToString = Test Then
                            Match = Test
                        End If
                    Next
                    ' Only when no list entry equals the wanted text exactly does Turnier supply
                    ' the value from the combo.
                    If Match = "" Then Match = Turnier(Material_S_o1, Test)
                    Material_S_o1.Text = Match
            End Select
        Else
            If Check_S_o1.Visible = True Then
                Select Case RetRs(ListView.FocusedItem.Name, ListView.FocusedItem.ImageKey)
                    Case "0007"
                        Material_S_o2.Items.Clear()
                        oberfl_S_o2.Visible = False
                        Check_S_o2.Visible = True
                        Text_S_o2.Visible = True
                        Material_S_o2.Visible = True
                        nenncombo_S_o2.Visible = False
                        AllLoaded2 = False
                        Text_S_o2.Text = ListView.FocusedItem.Name
                        Check_S_o2.CheckState = CheckState.Checked
                        AllLoaded2 = True
                        Material_S_o2.BackColor = ColorTranslator.FromOle(Gelb)
                        Material_S_o2.Items.Clear()
                        For i = 0 To Dr.Count - 1
                            Txt1 = Dr(i)("TextL")
                            p1 = InStr(1, Txt1, ",")
                            P2 = InStr(p1 + 1, Txt1, ",")
                            If P2 > 0 Then
                                Txt2 = P2 - p1 - 2
                            Else
                                Txt2 = 10
                            End If
                            Txt1 = Mid(Txt1, p1 + 2, Txt2)
                            If Val(Txt1) > 0 Then Txt1 = "Stahl " & Txt1
                            If InStr(1, Zwi, Txt1) < 1 Then Material_S_o2.Items.Add(Txt1)
                            Zwi = Zwi & Txt1
                        Next

                        ' Runs after the slot-2 list is built and before its default material is
                        ' chosen.
                        NachVerwantemSuchen("S", 2)
                        Dim Match
                        Dim Test$
                        Match = ""
                        Test = ""
                        If Test = "" Then If Material_S_u2.Visible Then Test = Material_S_u2.Text
                        If Test = "" Then If MaterialKopf.Visible Then Test = MaterialKopf.Text
                        ' With no lower washer or head material, the material of slot o1 is
                        ' used as the default.
                        If Test = "" Then
                            Test = Material_S_o1.Text
                        End If

                        For k = 0 To Material_S_o2.Items.Count - 1
                            If Material_S_o2.Items(k).ToString = Test Then
                                Match = Test
                            End If
                        Next
                        If Match = "" Then Match = Turnier(Material_S_o2, Test)
                        Material_S_o2.Text = Match
                End Select
            End If
        End If
' Reached on the normal path too; Err.Number 0 means no error occurred, including when FocusedItem
' is Nothing never raised.
Err_Einf_oben:
        If Err.Number = 0 Then Exit Sub
        ' A missing focused item raises an error on .Name that lands here and is reported with the
        ' routine name.
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Einf_obenN")
        Err.Clear()
        ' TestN runs only after an error has been shown and cleared.
        TestN()
    End Sub
End Class
