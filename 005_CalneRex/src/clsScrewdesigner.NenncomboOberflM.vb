' Event logic of the control for the two screw positions M 1 and M 2. Each nenncombo routine looks
' up the chosen combo text in the table named by that position's tab, fills a display field and
' sometimes Ueberstand, refreshes the length, then re-enables the list view and insert buttons.
' NavigatorN fills the list view at level 1, then fills level 2 from the active "hira" rows. The
' oberfl routines set the shared stufe before calling oberflkopfN.
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl


    Sub NavigatorN()
        On Error GoTo L0
        Hiralevel = 1
        ListViewFill()
        Const AktivFilter = "aktiv = true"
        ' Dr and Hiralevel are both set before the second ListViewFill, so that call runs at level
        ' 2 with only rows whose aktiv is true.
        Dr = CurrentDB.Tables("hira").Select(AktivFilter)
        Hiralevel = Hiralevel + 1
        ListViewFill()

L0:
        ' A normal run also falls into L0, so the message box appears only when Err.Number is
        ' nonzero.
        If Err.Number <> 0 Then
            MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner & " - NavigatorN")
            Err.Clear()
        End If
    End Sub

    Sub nenncombo_M_1N()
        Dim TempDr() As DataRow
        Dim val As Double
        Dim tb As String

        On Error GoTo L0
        nenncombo_M_1.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss) ' Set to window background
        tb = tab_M1.Text
        Const NennFilter = "[#003#48] like '"
        ' For the text "M 4" the filter reads "[#003#48] like 'M 4'". Only the first match is
        ' used. With no match, TempDr(0) raises and control jumps to L0 with no message, skipping
        ' the remaining updates.
        TempDr = CurrentDB.Tables.Item(tb).Select(NennFilter & nenncombo_M_1.Text & "'")
        ' Tables without column #015#48 fall back to column #041#48.
        If TempDr(0).Table.Columns.Contains("#015#48") Then
            D5.Text = TempDr(0)("#015#48")
        Else
            D5.Text = TempDr(0)("#041#48")
        End If
        If InStr(1, Text_M_1.Text, "utmutter") > 0 AndAlso TempDr(0).Table.Columns.Contains("#015#48") Then
            ' AllLoaded2 stays False only while Ueberstand is written.
            AllLoaded2 = False
            Ueberstand.Text = TempDr(0)("#015#48")
            AllLoaded2 = True
        End If

        ' The length is recomputed only when Runedit is False.
        If Runedit = False Then
            val = SClengh()
            Laenge.Text = "L=" & val
        End If
        TestN()
        ListView.Enabled = True
        Einf_Oben.Enabled = True
        Einf_Unten.Enabled = True
        NewIn = False
L0:
    End Sub

    Sub nenncombo_M_2N()
        Dim TempDr() As DataRow
        Dim wert2 As Double
        Dim tb As String

        ' Same steps as nenncombo_M_1N, using the M 2 controls and D6.
        On Error GoTo L0
        nenncombo_M_2.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss) ' Set to window background
        tb = tab_M2.Text
        Const NennFilter = "[#003#48] like '"
        TempDr = CurrentDB.Tables.Item(tb).Select(NennFilter & nenncombo_M_2.Text & "'")     'Suchstring  "[#003#48] like 'M 4'"'
        If TempDr(0).Table.Columns.Contains("#015#48") Then
            D6.Text = TempDr(0)("#015#48")
        Else
            D6.Text = TempDr(0)("#041#48")
        End If
        If InStr(1, Text_M_2.Text, "utmutter") > 0 AndAlso TempDr(0).Table.Columns.Contains("#015#48") Then
            AllLoaded2 = False
            Ueberstand.Text = TempDr(0)("#015#48")
            AllLoaded2 = True
        End If
        If Runedit = False Then
            wert2 = SClengh()
            Laenge.Text = "L=" & wert2
        End If
        TestN()
        ListView.Enabled = True
        Einf_Oben.Enabled = True
        Einf_Unten.Enabled = True
        NewIn = False
L0:
    End Sub

    Sub oberfl_M_1N()

        On Error GoTo L0
        ' stufe is shared state that oberflkopfN(False) runs with, "m1" here and "m2" in
        ' oberfl_M_2N.
        stufe = "m1"
        oberflkopfN(False)
L0:
        If Err.Number <> 0 Then
            MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner & " - oberfl_M_1N")
            Err.Clear()
        End If
    End Sub

    Sub oberfl_M_2N()

        On Error GoTo L0
        stufe = "m2"
        oberflkopfN(False)
L0:
        If Err.Number <> 0 Then
            MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner & " - oberfl_M_2N")
            Err.Clear()
        End If
    End Sub

End Class
