' Restores a saved screw connection into the designer control. Reload_Saved looks up the row named
' in ToolStripComboBox1 in the first table of CurrentDB1. For the head and for each enabled
' section (S_o1, S_o2, S_u1, S_u2, M_1, M_2), it copies the saved text, material, surface and
' nominal-size values into their controls and refills the material list from active rows of the
' Hira table. The sections run in a fixed order, and an enabled section with no matching Hira row
' ends the reload early. AllLoaded turns True only when every step has finished, and errors jump
' to one handler that shows a message box.
Imports System.Exception
Imports System.Data.OleDb
Imports System.Xml.Serialization
Imports CalneRex.Lib
Imports CalneRex.gmdb
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Head-section controls restored in Reload_Saved: Text_Kopf receives the saved head text,
    ''' oberflkopf its saved surface, and Check_kopf is shown and checked when the head is enabled.
    ''' </summary>
    Public WithEvents oberflkopf As System.Windows.Forms.ComboBox
    Public WithEvents Check_kopf As System.Windows.Forms.CheckBox
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Text_Kopf As System.Windows.Forms.Label


    ''' <summary>
    ''' Each section is handled the same way: if its Check_ flag is True, its saved values go into
    ''' the controls, its material combo gets the materials parsed from matching Hira rows, its own
    ''' N helpers run, and then its checkbox is shown and checked. Sections whose flag is False are
    ''' not touched here.
    ''' </summary>
    Public Sub Reload_Saved()

        Dim Dr0() As DataRow
        Dim Dr1() As DataRow
        Dim Dr2() As DataRow
        Dim Dr3() As DataRow
        Dim Dr4() As DataRow
        Dim Dr5() As DataRow
        Dim Dr6() As DataRow
        Dim x1 As Short
        Dim x2 As Short
        Dim x3 As Short

        Dim tmp As String = ""
        Dim tmpr As String = ""
        Dim myBlocks(6) As GcadVbaLib.GcadBlockReference

        ' AllLoaded stays False from here until the last line of the normal path, so an early Exit
        ' Sub or an error leaves it False.
        Dr = Nothing
        AllLoaded = False
        ' Every runtime error below jumps to L0. The normal path also falls through to L0, where
        ' Err.Number is 0 and nothing is shown.
        On Error GoTo L0

        ZurückN()

        Dim weitView As String = ToolStripComboBox1.Text
        ' Single quotes are doubled so the combo text cannot end the string literal of the
        ' DataTable filter. Only Dr1(0) is used later, so with several matches the first returned
        ' row wins. With none, the reload stops with AllLoaded still False.
        Dr1 = CurrentDB1.Tables(0).Select("Verbindungsname like '" + weitView.Replace("'", "''") + "'")
        If Dr1.Count = 0 Then
            Exit Sub
        End If

        Dim Text As String
        Dim Text1 As String

        Dim i As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim i4 As Integer
        Dim i5 As Integer
        Dim i6 As Integer

        Dim V As Boolean

        ' The saved head values, including oberflkopf.Text, are written before ListViewFill runs
        ' and before the material list is rebuilt.
        If Dr1(0)("Check_kopf") = True Then
            Text_Kopf.Text = Dr1(0)("Text_Kopf")
            Text_Kopf.Visible = True
            MaterialKopf.Text = Dr1(0)("MaterialKopf")
            MaterialKopf.Visible = True
            oberflkopf.Visible = True
            nenncombo.Text = Dr1(0)("nenncombo")
            nenncombo.Visible = True
            oberflkopf.Text = Dr1(0)("oberflkopf")
            ListViewFill()
            ' Appending "" forces a string before LikeText. The surrounding asterisks make the
            ' filter a contains match, and aktiv=true keeps only active Hira rows.
            Text = "*" & LikeText(Dr1(0)("Text_Kopf") & "") & "*"
            tmp = "textl Like '" + Text + "'"
            tmp = tmp & " and aktiv=true"
            Dr0 = CurrentDB.Tables("Hira").Select(tmp)
            If Dr0.Count > 0 Then
                For i = 0 To Dr0.Count - 1
                    Text1 = Dr0(i)("TextL")

                    ' The material is the text after the first comma and one following space, up
                    ' to the next comma. For "Schraube, 8.8, verzinkt": x1 = 9, x2 = 14, x3 = 14 -
                    ' 9 - 2 = 3, and Mid from 11 gives "8.8". With no second comma, up to 10
                    ' characters are taken. With no comma at all, x1 is 0 and the text starts at
                    ' its second character. Math.Max keeps x3 at 0 when two commas are adjacent.
                    x1 = InStr(1, Text1, ",")
                    x2 = InStr(x1 + 1, Text1, ",")
                    If x2 > 0 Then
                        x3 = Math.Max(x2 - x1 - 2, 0)
                    Else
                        x3 = 10
                    End If

                    Text1 = Mid(Text1, x1 + 2, x3)
                    ' Val("8.8") = 8.8 is above 0, so the entry becomes "Stahl 8.8". A name
                    ' starting with a letter has Val 0 and stays unchanged.
                    If Val(Text1) > 0 Then Text1 = "Stahl " & Text1
                    ' Duplicates are filtered against the items already in the list.
                    If Not MaterialKopf.Items.Contains(Text1) Then
                        MaterialKopf.Items.Add(Text1)
                    End If
                    tmpr = tmpr & Text1

                Next i
            Else
                ' A head with no matching active Hira row ends the whole reload here, so no later
                ' section is restored and AllLoaded stays False.
                Exit Sub
            End If
            ' These helpers run only after MaterialKopf has its items and all head texts are set.
            MaterialKopfN(True)
            oberflkopfN(True)
            nenncomboN()

            Check_kopf.Visible = True
            Check_kopf.CheckState = CheckState.Checked
            Laenge.Visible = True
            Katalog.Visible = True
            ' The length label is filled last in the head section, after the helper calls above.
            Laenge.Text = "Le=" & SClengh()
        End If
        tmpr = ""
        ' Section S_o1 repeats the head steps. Its surface and size texts are assigned only after
        ' Material_S_o1N has run, and each assignment is followed by its own N call.
        If Dr1(0)("Check_S_o1") = True Then

            Text_S_o1.Text = Dr1(0)("Text_S_o1")
            Text_S_o1.Visible = True
            Material_S_o1.Text = Dr1(0)("Material_S_o1")
            Material_S_o1.Visible = True

            Text = "*" & LikeText(Dr1(0)("Text_S_o1") & "") & "*"
            tmp = "TextL Like '" + Text + "'"
            tmp = tmp & " and aktiv=true"
            Dr2 = CurrentDB.Tables("Hira").Select(tmp)
            If Dr2.Count > 0 Then
                For i1 = 0 To Dr2.Count - 1

                    Text1 = Dr2(i1)("TextL")
                    ' Same comma parsing as the head section, but numeric materials are added
                    ' without the Stahl prefix.
                    x1 = InStr(1, Text1, ",")
                    x2 = InStr(x1 + 1, Text1, ",")
                    If x2 > 0 Then
                        x3 = Math.Max(x2 - x1 - 2, 0)
                    Else
                        x3 = 10
                    End If
                    Text1 = Mid(Text1, x1 + 2, x3)

                    If Not Material_S_o1.Items.Contains(Text1) Then
                        Material_S_o1.Items.Add(Text1)

                    End If
                    tmpr = tmpr & Text1
                Next i1
            Else
                ' As in the head section, no matching row stops the reload before S_o2 and the
                ' later sections are restored.
                Exit Sub
            End If
            Material_S_o1N()
            oberfl_S_o1.Text = Dr1(0)("oberfl_S_o1")
            oberfl_S_o1.Visible = True
            oberfl_S_o1N()

            nenncombo_S_o1.Text = Dr1(0)("nenncombo_S_o1")
            nenncombo_S_o1.Visible = True
            nenncombo_S_o1N()

            Check_S_o1.Visible = True
            Check_S_o1.CheckState = CheckState.Checked
        End If
        tmpr = ""
        ' S_o2, S_u1 and S_u2 follow the S_o1 steps exactly, each with its own controls, filter
        ' and N helpers.
        If Dr1(0)("Check_S_o2") = True Then

            Text_S_o2.Text = Dr1(0)("Text_S_o2")
            Text_S_o2.Visible = True
            Material_S_o2.Text = Dr1(0)("Material_S_o2")
            Material_S_o2.Visible = True

            Text = "*" & LikeText(Dr1(0)("Text_S_o2") & "") & "*"

            tmp = "TextL Like '" + Text + "'"
            tmp = tmp & " and aktiv=true"

            Dr3 = CurrentDB.Tables("Hira").Select(tmp)
            If Dr3.Count > 0 Then
                For i2 = 0 To Dr3.Count - 1

                    Text1 = Dr3(i2)("TextL")
                    x1 = InStr(1, Text1, ",")
                    x2 = InStr(x1 + 1, Text1, ",")
                    If x2 > 0 Then
                        x3 = Math.Max(x2 - x1 - 2, 0)
                    Else
                        x3 = 10
                    End If
                    Text1 = Mid(Text1, x1 + 2, x3)
                    If Not Material_S_o2.Items.Contains(Text1) Then
                        Material_S_o2.Items.Add(Text1)

                    End If
                    tmpr = tmpr & Text1
                Next i2
            Else
                Exit Sub
            End If
            Material_S_o2N()
            oberfl_S_o2.Text = Dr1(0)("oberfl_S_o2")
            oberfl_S_o2.Visible = True
            oberfl_S_o2N()

            nenncombo_S_o2.Text = Dr1(0)("nenncombo_S_o2")
            nenncombo_S_o2.Visible = True
            nenncombo_S_o2N()

            Check_S_o2.Visible = True
            Check_S_o2.CheckState = CheckState.Checked
        End If
        tmpr = ""
        If Dr1(0)("Check_S_u1") = True Then

            Text_S_u1.Text = Dr1(0)("Text_S_u1")
            Text_S_u1.Visible = True
            Material_S_u1.Text = Dr1(0)("Material_S_u1")
            Material_S_u1.Visible = True

            Text = "*" & LikeText(Dr1(0)("Text_S_u1") & "") & "*"

            tmp = "TextL Like '" + Text + "'"
            tmp = tmp & " and aktiv=true"

            ' Each of these sections keeps its own row array. Only M_1 and M_2 share Dr6.
            Dr4 = CurrentDB.Tables("Hira").Select(tmp)
            If Dr4.Count > 0 Then
                For i3 = 0 To Dr4.Count - 1

                    Text1 = Dr4(i3)("TextL")
                    x1 = InStr(1, Text1, ",")
                    x2 = InStr(x1 + 1, Text1, ",")
                    If x2 > 0 Then
                        x3 = Math.Max(x2 - x1 - 2, 0)
                    Else
                        x3 = 10
                    End If
                    Text1 = Mid(Text1, x1 + 2, x3)
                    If Not Material_S_u1.Items.Contains(Text1) Then
                        Material_S_u1.Items.Add(Text1)

                    End If
                    tmpr = tmpr & Text1
                Next i3
            Else
                Exit Sub
            End If
            Material_S_u1N()
            oberfl_S_u1.Text = Dr1(0)("oberfl_S_u1")
            oberfl_S_u1.Visible = True
            oberfl_S_u1N()

            nenncombo_S_u1.Text = Dr1(0)("nenncombo_S_u1")
            nenncombo_S_u1.Visible = True
            nenncombo_S_u1N()

            Check_S_u1.Visible = True
            Check_S_u1.CheckState = CheckState.Checked
        End If
        tmpr = ""
        If Dr1(0)("Check_S_u2") = True Then

            Text_S_u2.Text = Dr1(0)("Text_S_u2")
            Text_S_u2.Visible = True
            Material_S_u2.Text = Dr1(0)("Material_S_u2")
            Material_S_u2.Visible = True

            Text = "*" & LikeText(Dr1(0)("Text_S_u2") & "") & "*"
            tmp = "TextL Like '" + Text + "'"
            tmp = tmp & " and aktiv=true"

            Dr5 = CurrentDB.Tables("Hira").Select(tmp)
            If Dr5.Count > 0 Then
                For i4 = 0 To Dr5.Count - 1

                    Text1 = Dr5(i4)("TextL")
                    x1 = InStr(1, Text1, ",")
                    x2 = InStr(x1 + 1, Text1, ",")
                    If x2 > 0 Then
                        x3 = Math.Max(x2 - x1 - 2, 0)
                    Else
                        x3 = 10
                    End If
                    Text1 = Mid(Text1, x1 + 2, x3)
                    If Not Material_S_u2.Items.Contains(Text1) Then
                        Material_S_u2.Items.Add(Text1)

                    End If
                    tmpr = tmpr & Text1
                Next i4
            Else
                Exit Sub
            End If
            Material_S_u2N()
            oberfl_S_u2.Text = Dr1(0)("oberfl_S_u2")
            oberfl_S_u2.Visible = True
            oberfl_S_u2N()

            nenncombo_S_u2.Text = Dr1(0)("nenncombo_S_u2")
            nenncombo_S_u2.Visible = True
            nenncombo_S_u2N()

            Check_S_u2.Visible = True
            Check_S_u2.CheckState = CheckState.Checked
        End If

        tmpr = ""
        ' The M_1 and M_2 sections prefix numeric materials with Stahl, as the head does.
        If Dr1(0)("Check_M_1") = True Then

            Text_M_1.Text = Dr1(0)("Text_M_1")
            Text_M_1.Visible = True
            Material_M_1.Text = Dr1(0)("Material_M_1")
            Material_M_1.Visible = True

            Text = "*" & LikeText(Dr1(0)("Text_M_1") & "") & "*"
            tmp = "TextL Like '" + Text + "'"
            tmp = tmp & " and aktiv=true"

            Dr6 = CurrentDB.Tables("Hira").Select(tmp)
            If Dr6.Count > 0 Then
                For i5 = 0 To Dr6.Count - 1
                    Text1 = Dr6(i5)("TextL")
                    ' Here x1 looks for a comma followed by a space, and x3 is not clamped. When
                    ' x1 > 0, the next comma lies at least two positions later, so x3 stays at 0
                    ' or above. For example, "Mutter, 10, blank" gives x1 = 7, x2 = 11, x3 = 2,
                    ' and "10". With no ", " present, x1 is 0 and x3 = x2 - 2. A negative length
                    ' makes Mid raise an error, which lands in the L0 handler.
                    x1 = InStr(1, Text1, ", ")
                    x2 = InStr(x1 + 1, Text1, ",")
                    If x2 > 0 Then
                        x3 = x2 - x1 - 2
                    Else
                        x3 = 10
                    End If
                    Text1 = Mid(Text1, x1 + 2, x3)
                    If Val(Text1) > 0 Then Text1 = "Stahl " & Text1
                    If Not Material_M_1.Items.Contains(Text1) Then
                        Material_M_1.Items.Add(Text1)

                    End If
                    tmpr = tmpr & Text1

                Next i5
            Else
                Exit Sub
            End If
            Material_M_1N()
            oberfl_M_1.Text = Dr1(0)("oberfl_M_1")
            oberfl_M_1.Visible = True
            oberfl_M_1N()

            nenncombo_M_1.Text = Dr1(0)("nenncombo_M_1")
            nenncombo_M_1.Visible = True
            nenncombo_M_1N()

            Check_M_1.Visible = True
            Check_M_1.CheckState = CheckState.Checked

        End If

        tmpr = ""
        If Dr1(0)("Check_M_2") = True Then

            Text_M_2.Text = Dr1(0)("Text_M_2")
            Text_M_2.Visible = True
            Material_M_2.Text = Dr1(0)("Material_M_2")
            Material_M_2.Visible = True

            Text = "*" & LikeText(Dr1(0)("Text_M_2") & "") & "*"
            tmp = "TextL Like '" + Text + "'"
            tmp = tmp & " and aktiv=true"

            ' Dr6 is reused for M_2, since the M_1 rows are no longer read after the M_1 loop.
            Dr6 = CurrentDB.Tables("Hira").Select(tmp)
            If Dr6.Count > 0 Then
                For i6 = 0 To Dr6.Count - 1
                    Text1 = Dr6(i6)("TextL")
                    x1 = InStr(1, Text1, ", ")
                    x2 = InStr(x1 + 1, Text1, ",")
                    If x2 > 0 Then
                        x3 = x2 - x1 - 2
                    Else
                        x3 = 10
                    End If
                    Text1 = Mid(Text1, x1 + 2, x3)
                    If Val(Text1) > 0 Then Text1 = "Stahl " & Text1
                    If Not Material_M_2.Items.Contains(Text1) Then
                        Material_M_2.Items.Add(Text1)

                    End If
                    tmpr = tmpr & Text1

                Next i6
            Else
                Exit Sub
            End If
            Material_M_2N()
            oberfl_M_2.Text = Dr1(0)("oberfl_M_2")
            oberfl_M_2.Visible = True
            oberfl_M_2N()

            nenncombo_M_2.Text = Dr1(0)("nenncombo_M_2")
            nenncombo_M_2.Visible = True
            nenncombo_M_2N()

            Check_M_2.Visible = True
            Check_M_2.CheckState = CheckState.Checked

        End If

        ' Check1 is only ever set to Checked here; a False flag leaves its current state as it is.
        If Dr1(0)("Check1") = True Then
            Check1.CheckState = CheckState.Checked
        End If

        ' AllLoaded2 is False only while Ueberstand.Text is assigned, so any code reading the flag
        ' during this assignment sees it cleared.
        AllLoaded2 = False
        Ueberstand.Text = Dr1(0)("Ueberstand")
        AllLoaded2 = True

        ' Reached only when every enabled section found its Hira rows and no error occurred.
        AllLoaded = True

L0:
        ' Err.Number is nonzero only after a jump from an error. The system-modal message shows
        ' the error number and description with Reload_Saved in its title. Err.Clear then resets
        ' the error state, and AllLoaded stays False.
        If Err.Number Then
            MsgBox(Err.Number & Space(1) & Err.Description, vbSystemModal + vbCritical, txScrewdesigner & " - Reload_Saved")
            Err.Clear()
            Exit Sub
        End If

    End Sub

End Class
