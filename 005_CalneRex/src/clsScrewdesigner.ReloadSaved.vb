' Restores a saved screw connection into the designer's controls. It looks up the record whose
' name matches the toolbar combo text in the first table of CurrentDB1. For the head and for each
' of six further positions whose boolean column is set, the stored text, material, surface and
' nominal size go into that position's controls, and its material combo is refilled from active
' rows of the Hira table in CurrentDB whose text contains the saved label. Each material is cut
' from between the first two commas of a catalog text, and repeats are skipped. AllLoaded turns
' True only when every step finishes; a position with no catalog match stops loading early, and a
' runtime error jumps to a handler that reports it.
Imports System.Data.OleDb
Imports ZwSoft.ZwCAD
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Windows
Imports ZwSoft.ZwCAD.Geometry

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

#Region "Bolzenberechnung"

    ''' <summary>
    ''' Takes its input from ToolStripComboBox1 and the two data sets and returns nothing; the
    ''' outcome is the filled controls plus the AllLoaded and AllLoaded2 flags.
    ''' </summary>
    Sub Reload_Saved()
        ' d and e hold 1-based comma positions from InStr, which are 0 when no comma is found, and
        ' l is the length passed to Mid.
        Dim d As Int16
        Dim e As Int16
        Dim l As Int16
        Dim rows() As DataRow
        Dim hiraRows() As DataRow
        Dim exText As String = ""
        Dim materialList As String = ""
        Dim material As String = ""
        Dim w(6) As ZWCAD.ZcadBlockReference
        ' Dr and AllLoaded are cleared first, so any early exit below leaves AllLoaded False.
        Dr = Nothing
        AllLoaded = False
        ' From here a runtime error jumps to the Fehler label; the normal path also falls into
        ' that label, with Err.Number 0.
        On Error GoTo Fehler
        'Zrücksetzen des DBs
        ZurückN()
        'Auslesen des DB-Kopfes mit dem Verbindungsnamen
        Dim Verbindungsname As String = _
        ToolStripComboBox1.Text
        'Auslesen des Bolzendatensatzes 
        rows = CurrentDB1.Tables(0).Select("Verbindungsname = '" & Replace(Verbindungsname, "'", "''") & "'")
        'Test ob die Verbindung vorhanden ist
        If rows.Count = 0 Then Exit Sub

        ' Only the first matching record is used, and each section below runs only when its own
        ' check column is True.
        If rows(0)("Check_kopf") = True Then
            'übernahme der Beschriftung
            Dim searchText As String
            Me.Text_Kopf.Text = rows(0)("Text_Kopf")
            Me.Text_Kopf.Visible = True
            'übernahme des Materials
            Me.MaterialKopf.Text = rows(0)("MaterialKopf")
            Me.MaterialKopf.Visible = True
            Me.oberflkopf.Visible = True
            Me.nenncombo.Text = rows(0)("nenncombo")
            Me.nenncombo.Visible = True
            Me.oberflkopf.Text = rows(0)("oberflkopf")
            ' ListViewFill runs after the head's text, material, nominal size and surface are
            ' assigned, so it sees the restored values.
            ListViewFill()
            ' The saved label is wrapped in * on both sides, so every catalog text that contains
            ' it matches. Quotes are doubled so the label cannot end the filter literal, and
            ' brackets and wildcards are put in brackets so they match as themselves.
            searchText = "*" & LikeText(CStr(rows(0)("Text_Kopf"))) & "*"
            ' The aktiv=true condition keeps inactive catalog rows from contributing any material.
            exText = "textl Like '" & searchText & "'"
            exText += " and aktiv=true"
            hiraRows = CurrentDB.Tables("Hira").Select(exText)
            If hiraRows.Count > 0 Then
                'Suchschleife der gefundenen Zeilen 
                For i As Integer = 0 To hiraRows.Count - 1
                    material = hiraRows(i)("TextL")
                    'Suche nach den Datentrennzeichen ","
                    d = InStr(1, material, ",")
                    ' Example: for TextL "ABC, 8.8, xyz" d is 4 and e is 9, so l is 9-4-2 = 3 and
                    ' Mid from position 6 gives "8.8"; the +2 skips the comma and the space after
                    ' it. Math.Max keeps l at 0 when two commas are adjacent, and Mid then yields
                    ' "".
                    e = InStr(d + 1, material, ",")
                    If e > 0 Then
                        l = Math.Max(e - d - 2, 0)
                    Else
                        ' With one comma, up to ten characters after ", " are taken, so "ABC, 8.8"
                        ' gives "8.8". With no comma, d is 0 and up to ten characters from the
                        ' second character on are taken.
                        l = 10
                    End If
                    ' Val reads a leading number, so "8.8" becomes "Stahl 8.8", while text that
                    ' starts with a letter, or an empty result (Val gives 0), is kept unchanged.
                    material = Mid(material, d + 2, l)
                    'test ob Zahlen 1. Zeichen ist (4.6, 5.6, 8.8...)
                    If Val(material) > 0 Then material = "Stahl " + material
                    ' A duplicate is found by searching the joined text of all earlier values,
                    ' each enclosed in separators, so only a whole earlier value matches.
                    If InStr(1, materialList, vbNullChar & material & vbNullChar) < 1 Then
                        MaterialKopf.Items.Add(material)
                    End If
                    ' The value is appended even when already present; this string only serves the
                    ' duplicate test and never feeds a control.
                    materialList += vbNullChar & material & vbNullChar
                Next
            Else
                ' No active catalog match ends the whole method here. Later positions, Check1 and
                ' Ueberstand are not restored, AllLoaded stays False, and no message appears
                ' because no error occurred.
                Exit Sub
            End If
            ' These calls run after the material combo holds both the saved text and its refilled
            ' items.
            MaterialKopfN(True)
            oberflkopfN(True)
            nenncomboN()

            'Grundwerte in die Forms einsetzen 
            Check_kopf.Visible = True
            Check_kopf.CheckState = CheckState.Checked
            Laenge.Visible = True
            Katalog.Visible = True
            ' Laenge shows "Le=" followed by the result of SClengh, taken once the head's values
            ' are in place.
            Laenge.Text = "Le=" & SClengh()

        End If
        ' materialList is emptied before every position, so repeats are suppressed only within one
        ' material combo; the same material can still appear in several combos.
        materialList = ""
        ' The four S positions build their material list the same way as the head but never add
        ' the "Stahl " prefix to numeric values.
        If rows(0)("Check_S_o1") = True Then
            Text_S_o1.Text = rows(0)("Text_S_o1")
            Text_S_o1.Visible = True
            Material_S_o1.Text = rows(0)("Material_S_o1")
            Material_S_o1.Visible = True
            Dim searchText As String = "*" & LikeText(CStr(rows(0)("Text_S_o1"))) & "*"
            exText = "TextL Like '" & searchText & "'"
            exText += " and aktiv=true"
            hiraRows = CurrentDB.Tables("Hira").Select(exText)
            If hiraRows.Count > 0 Then
                For i As Integer = 0 To hiraRows.Count - 1
                    material = hiraRows(i)("TextL")
                    d = InStr(1, material, ",")
                    e = InStr(d + 1, material, ",")
                    If e > 0 Then
                        l = Math.Max(e - d - 2, 0)
                    Else
                        l = 10
                    End If
                    material = Mid(material, d + 2, l)
                    If InStr(1, materialList, vbNullChar & material & vbNullChar) < 1 Then
                        Material_S_o1.Items.Add(material)
                    End If
                    materialList += vbNullChar & material & vbNullChar
                Next
            Else
                ' Same early exit as for the head; positions restored before this one keep their
                ' values.
                Exit Sub
            End If
            ' Each ...N call in a section follows the assignment of its own control: material
            ' after its items are filled, surface after its text, and nominal size last.
            Material_S_o1N()
            oberfl_S_o1.Text = rows(0)("oberfl_S_o1")
            oberfl_S_o1.Visible = True
            oberfl_S_o1N()

            nenncombo_S_o1.Text = rows(0)("nenncombo_S_o1")
            nenncombo_S_o1.Visible = True
            nenncombo_S_o1N()
            Check_S_o1.Visible = True
            Check_S_o1.CheckState = CheckState.Checked
        End If

        materialList = ""
        If rows(0)("Check_S_o2") = True Then
            Text_S_o2.Text = rows(0)("Text_S_o2")
            Text_S_o2.Visible = True
            Material_S_o2.Text = rows(0)("Material_S_o2")
            Material_S_o2.Visible = True
            Dim searchText As String = "*" & LikeText(CStr(rows(0)("Text_S_o2"))) & "*"
            exText = "TextL Like '" & searchText & "'"
            exText += " and aktiv=true"
            hiraRows = CurrentDB.Tables("Hira").Select(exText)
            If hiraRows.Count > 0 Then
                For i As Integer = 0 To hiraRows.Count - 1
                    material = hiraRows(i)("TextL")
                    d = InStr(1, material, ",")
                    e = InStr(d + 1, material, ",")
                    If e > 0 Then
                        l = Math.Max(e - d - 2, 0)
                    Else
                        l = 10
                    End If
                    material = Mid(material, d + 2, l)
                    If InStr(1, materialList, vbNullChar & material & vbNullChar) < 1 Then
                        Material_S_o2.Items.Add(material)
                    End If
                    materialList += vbNullChar & material & vbNullChar
                Next
            Else
                Exit Sub
            End If
            Material_S_o2N()
            oberfl_S_o2.Text = rows(0)("oberfl_S_o2")
            oberfl_S_o2.Visible = True
            oberfl_S_o2N()

            nenncombo_S_o2.Text = rows(0)("nenncombo_S_o2")
            nenncombo_S_o2.Visible = True
            nenncombo_S_o2N()
            Check_S_o2.Visible = True
            Check_S_o2.CheckState = CheckState.Checked
        End If
        materialList = ""
        If rows(0)("Check_S_u1") = True Then
            Text_S_u1.Text = rows(0)("Text_S_u1")
            Text_S_u1.Visible = True
            Material_S_u1.Text = rows(0)("Material_S_u1")
            Material_S_u1.Visible = True
            Dim searchText As String = "*" & LikeText(CStr(rows(0)("Text_S_u1"))) & "*"
            exText = "TextL Like '" & searchText & "'"
            exText += " and aktiv=true"
            hiraRows = CurrentDB.Tables("Hira").Select(exText)
            If hiraRows.Count > 0 Then
                For i As Integer = 0 To hiraRows.Count - 1
                    material = hiraRows(i)("TextL")
                    d = InStr(1, material, ",")
                    e = InStr(d + 1, material, ",")
                    If e > 0 Then
                        l = Math.Max(e - d - 2, 0)
                    Else
                        l = 10
                    End If
                    material = Mid(material, d + 2, l)
                    If InStr(1, materialList, vbNullChar & material & vbNullChar) < 1 Then
                        Material_S_u1.Items.Add(material)
                    End If
                    materialList += vbNullChar & material & vbNullChar
                Next
            Else
                Exit Sub
            End If
            Material_S_u1N()
            oberfl_S_u1.Text = rows(0)("oberfl_S_u1")
            oberfl_S_u1.Visible = True
            oberfl_S_u1N()

            nenncombo_S_u1.Text = rows(0)("nenncombo_S_u1")
            nenncombo_S_u1.Visible = True
            nenncombo_S_u1N()
            Check_S_u1.Visible = True
            Check_S_u1.CheckState = CheckState.Checked
        End If
        materialList = ""
        If rows(0)("Check_S_u2") = True Then
            Text_S_u2.Text = rows(0)("Text_S_u2")
            Text_S_u2.Visible = True
            Material_S_u2.Text = rows(0)("Material_S_u2")
            Material_S_u2.Visible = True
            Dim searchText As String = "*" & LikeText(CStr(rows(0)("Text_S_u2"))) & "*"
            exText = "TextL Like '" & searchText & "'"
            exText += " and aktiv=true"
            hiraRows = CurrentDB.Tables("Hira").Select(exText)
            If hiraRows.Count > 0 Then
                For i As Integer = 0 To hiraRows.Count - 1
                    material = hiraRows(i)("TextL")
                    d = InStr(1, material, ",")
                    e = InStr(d + 1, material, ",")
                    If e > 0 Then
                        l = Math.Max(e - d - 2, 0)
                    Else
                        l = 10
                    End If
                    material = Mid(material, d + 2, l)
                    If InStr(1, materialList, vbNullChar & material & vbNullChar) < 1 Then
                        Material_S_u2.Items.Add(material)
                    End If
                    materialList += vbNullChar & material & vbNullChar
                Next
            Else
                Exit Sub
            End If
            Material_S_u2N()
            oberfl_S_u2.Text = rows(0)("oberfl_S_u2")
            oberfl_S_u2.Visible = True
            oberfl_S_u2N()

            nenncombo_S_u2.Text = rows(0)("nenncombo_S_u2")
            nenncombo_S_u2.Visible = True
            nenncombo_S_u2N()
            Check_S_u2.Visible = True
            Check_S_u2.CheckState = CheckState.Checked
        End If

        materialList = ""
        If rows(0)("Check_M_1") = True Then
            Text_M_1.Text = rows(0)("Text_M_1")
            Text_M_1.Visible = True
            Material_M_1.Text = rows(0)("Material_M_1")
            Material_M_1.Visible = True
            Dim searchText As String = "*" & LikeText(CStr(rows(0)("Text_M_1"))) & "*"
            exText = "TextL Like '" & searchText & "'"
            exText += " and aktiv=true"
            hiraRows = CurrentDB.Tables("Hira").Select(exText)
            If hiraRows.Count > 0 Then
                For i As Integer = 0 To hiraRows.Count - 1
                    material = hiraRows(i)("TextL")
                    ' For the M positions, d searches for a comma followed by a space, so a comma
                    ' with no space after it is passed over. When such a pair is found, e starts
                    ' at that space, so the next comma lies at least two positions on and l is not
                    ' negative.
                    d = InStr(1, material, ", ")
                    e = InStr(d + 1, material, ",")
                    If e > 0 Then
                        l = e - d - 2
                    Else
                        l = 10
                    End If
                    material = Mid(material, d + 2, l)
                    'if text starts with number insert Stahl 
                    If Val(material) > 0 Then material = "Stahl " + material
                    If InStr(1, materialList, vbNullChar & material & vbNullChar) < 1 Then
                        Material_M_1.Items.Add(material)
                    End If
                    materialList += vbNullChar & material & vbNullChar
                Next
            Else
                Exit Sub
            End If
            Material_M_1N()
            oberfl_M_1.Text = rows(0)("oberfl_M_1")
            oberfl_M_1.Visible = True
            oberfl_M_1N()

            nenncombo_M_1.Text = rows(0)("nenncombo_M_1")
            nenncombo_M_1.Visible = True
            nenncombo_M_1N()
            Check_M_1.Visible = True
            Check_M_1.CheckState = CheckState.Checked
        End If
        materialList = ""
        If rows(0)("Check_M_2") = True Then
            Text_M_2.Text = rows(0)("Text_M_2")
            Text_M_2.Visible = True
            Material_M_2.Text = rows(0)("Material_M_2")
            Material_M_2.Visible = True
            Dim searchText As String = "*" & LikeText(CStr(rows(0)("Text_M_2"))) & "*"
            exText = "TextL Like '" & searchText & "'"
            exText += " and aktiv=true"
            hiraRows = CurrentDB.Tables("Hira").Select(exText)
            If hiraRows.Count > 0 Then
                For i As Integer = 0 To hiraRows.Count - 1
                    material = hiraRows(i)("TextL")
                    d = InStr(1, material, ", ")
                    e = InStr(d + 1, material, ",")
                    If e > 0 Then
                        l = e - d - 2
                    Else
                        l = 10
                    End If
                    material = Mid(material, d + 2, l)
                    'if text starts with number insert Stahl 
                    If Val(material) > 0 Then material = "Stahl " + material
                    If InStr(1, materialList, vbNullChar & material & vbNullChar) < 1 Then
                        Material_M_2.Items.Add(material)
                    End If
                    materialList += vbNullChar & material & vbNullChar
                Next
            Else
                Exit Sub
            End If
            Material_M_2N()
            oberfl_M_2.Text = rows(0)("oberfl_M_2")
            oberfl_M_2.Visible = True
            oberfl_M_2N()

            nenncombo_M_2.Text = rows(0)("nenncombo_M_2")
            nenncombo_M_2.Visible = True
            nenncombo_M_2N()
            Check_M_2.Visible = True
            Check_M_2.CheckState = CheckState.Checked

        End If
        ' Check1 is only ever checked here; a False flag leaves its current state untouched.
        If rows(0)("Check1") = True Then
            Check1.CheckState = CheckState.Checked
        End If
        ' AllLoaded2 is False only while Ueberstand.Text is assigned, so any change handler raised
        ' by that assignment sees it False.
        AllLoaded2 = False
        Ueberstand.Text = rows(0)("Ueberstand")
        AllLoaded2 = True
        ' AllLoaded becomes True only here, after every enabled position found catalog matches and
        ' no error occurred.
        AllLoaded = True

Fehler:

        ' Normal completion also lands here; Err.Number 0 means no error, so nothing is shown.
        Select Case Err.Number
            Case 0
                'kein Fehler
            Case Else
                ' The message gives the error number and description, is critical and
                ' system-modal, and is titled with txScrewdesigner plus the method name; Err.Clear
                ' then resets the error state before the method ends.
                MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txScrewdesigner & " - Reload_Saved")
                Err.Clear()
        End Select

    End Sub

#End Region

End Class
