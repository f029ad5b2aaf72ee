' Fills the material combo box of the next free nut slot or lower washer slot with the materials
' found in the data rows Dr, after the user picks an item in ListView. Einf_untenN reads a
' material from each row's TextL text, shows that slot's check box, text box and material list,
' and hides its surface and size controls. It then preselects a material taken from the head, the
' other slot or the matching upper washer slot, falling back to A2 or to the result of Turnier.
' The slot is chosen by which check boxes are already visible, so slot 1 is filled first and slot
' 2 on a later call. Material_M_1N and Material_M_2N store the changed nut slot in stufe and hand
' over to MaterialKopfN.
Imports Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Runtime.InteropServices.Marshal
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Math

Imports System.Security
Imports System.Security.Principal
Imports Microsoft.Win32.Registry
Imports ZwSoft.ZwCAD
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices
Imports zwApp = ZwSoft.ZwCAD.ApplicationServices.Application
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Colors
Imports ZwSoft.ZwCAD.Windows
Imports ZwSoft.ZwCAD.GraphicsInterface
Imports ZwSoft.ZwCAD.Geometry

Imports System.Windows

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Nut items are recognised by the code RetRs returns for the focused item's name and image
    ''' key. Washer items are recognised by the second segment of the path in the first row's second
    ''' column. A completed nut fill ends with Exit Sub, so one call fills at most one nut slot and
    ''' then skips the washer part.
    ''' </summary>
    Public Sub Einf_untenN()
        ' Any runtime error jumps to Fehler. The washer branches also reach that label when they
        ' finish normally, and there Err.Number is 0, so the routine exits.
        On Error GoTo Fehler
        Dim i As Integer
        Dim Nummer As Object
        Dim Mid2 As Object
        Dim Gefunden2 As Object
        Dim LastPos2 As Object
        Dim length As Object
        Dim j As Short

        ' The first nut slot counts as free while its check box is hidden. Comparing Visible with
        ' 0 relies on loose conversion, with False matching 0.
        If Check_M_1.Visible = 0 Then
            Select Case RetRs(ListView.FocusedItem.Name, ListView.FocusedItem.ImageKey)
                Case "0003"
' Target of the GoTo in the 0004 case, so those items are filled into the first nut slot exactly
' like 0003 items.
MF:
                    With Material_M_1
                        .Items.Clear()
                        ' AllLoaded2 is cleared around every programmatic change of text or check
                        ' state in this routine and set back to True right after.
                        AllLoaded2 = False
                        .text = "Material"
                        AllLoaded2 = True
                        For i = 0 To Dr.Count - 1
                            Mid2 = Dr(i).Item("TextL")
                            ' The material is the text between the first and the second
                            ' comma-plus-space. For "ISO 4032, A2, M8", Gefunden2 is 9, LastPos2
                            ' is 13 and length is 13-9-2 = 2, so Mid from position 11 gives "A2".
                            Gefunden2 = InStr(1, Mid2, ", ")
                            LastPos2 = InStr(Gefunden2 + 1, Mid2, ", ")
                            If LastPos2 > 0 Then
                                length = LastPos2 - Gefunden2 - 2
                            Else
                                ' Without a second separator, up to 10 characters after the first
                                ' one are taken. With no separator at all, Gefunden2 is 0, so the
                                ' text from its second character is used.
                                length = 10
                            End If
                            Mid2 = Mid(Mid2, Gefunden2 + 2, length)
                            ' A value that starts with a number, such as "8", becomes "Stahl 8".
                            ' Val returns 0 for text like "A2", which is kept as it is.
                            If Val(Mid2) > 0 Then
                                Mid2 = "Stahl " & Mid2
                            End If
                            ' Duplicates are found by exact comparison with the entries already
                            ' added.
                            If Not .Items.Contains(Mid2) Then
                                .Items.Add(Mid2)
                            End If
                        Next

                        ' Assigning 1 makes the controls visible and the box checked. The surface
                        ' and size combos of this slot are hidden.
                        Check_M_1.Visible = 1
                        Text_M_1.Visible = 1
                        Material_M_1.Visible = 1
                        oberfl_M_1.Visible = 0
                        nenncombo_M_1.Visible = 0
                        AllLoaded2 = False
                        Text_M_1.Text = ListView.FocusedItem.Name
                        Check_M_1.CheckState = 1
                        AllLoaded2 = True
                        ' Colours the freshly filled list with the value held in Gelb, converted
                        ' from its OLE form.
                        .BackColor = ColorTranslator.FromOle(Gelb)

                        Dim Merk As Object = ""
                        Dim Kopfsuche As String = ""
                        ' The search value comes from the head material first. The second nut
                        ' material overrides it when that combo is visible, because it is assigned
                        ' later.
                        If MaterialKopf.Visible = True Then
                            Kopfsuche = MaterialKopf.Text
                        End If

                        If Material_M_2.Visible = True Then
                            Kopfsuche = Material_M_2.Text
                        End If

                        ' A2 is searched for when neither source supplies any text.
                        If Kopfsuche = "" Then
                            Kopfsuche = "A2"
                        End If

                        ' An exact, case-sensitive match in the new list is taken as is. The loop
                        ' keeps running after a hit but can only set the same value again.
                        For j = 0 To Material_M_1.Items.Count - 1
                            If Material_M_1.Items(j).ToString = Kopfsuche Then
                                Merk = Kopfsuche
                            End If
                        Next j


                        ' Without an exact match, Turnier is given the list and the search text,
                        ' and its result becomes the combo text.
                        If Merk = "" Then Merk = Turnier(Material_M_1, Kopfsuche)

                        Material_M_1.Text = Merk
                        Exit Sub
                    End With
                ' Items with code 0004 count as nuts only when the first row's second column
                ' equals one of four paths, "\0001\0004\0004\0004" through "\0001\0004\0004\0007",
                ' built by appending Nummer. Otherwise control goes on to the washer check.
                Case "0004"
                    For Nummer = 4 To 7
                        Dim er = "\0001\0004\0004\000" & Nummer
                        If Dr(0).Item(1) = er Then GoTo MF
                    Next

            End Select
        ElseIf Check_M_1.Visible Then
            ' The second nut slot is filled only for 0003 items. A 0004 item arriving while the
            ' first slot is taken goes on to the washer check.
            Select Case RetRs(ListView.FocusedItem.Name, ListView.FocusedItem.ImageKey)
                Case "0003"
                    ' When the first nut slot's text contains "utmutter", nothing is added to the
                    ' second slot and the routine ends.
                    If InStr(1, Text_M_1.Text, "utmutter") > 0 Then Exit Sub
                    With Material_M_2
                        .Items.Clear()
                        AllLoaded2 = False
                        .text = "Material"
                        AllLoaded2 = True
                        For i = 0 To Dr.Count - 1
                            Mid2 = Dr(i).Item("TextL")
                            Gefunden2 = InStr(1, Mid2, ", ")
                            LastPos2 = InStr(Gefunden2 + 1, Mid2, ", ")
                            If LastPos2 > 0 Then
                                length = LastPos2 - Gefunden2 - 2
                            Else
                                length = 10
                            End If
                            Mid2 = Mid(Mid2, Gefunden2 + 2, length)
                            If Val(Mid2) > 0 Then
                                Mid2 = "Stahl " & Mid2
                            End If
                            If Not .Items.Contains(Mid2) Then
                                .Items.Add(Mid2)
                            End If
                        Next

                        Check_M_2.Visible = 1
                        Text_M_2.Visible = 1
                        Material_M_2.Visible = 1
                        oberfl_M_2.Visible = 0
                        nenncombo_M_2.Visible = 0
                        AllLoaded2 = False
                        Text_M_2.Text = ListView.FocusedItem.Name
                        Check_M_2.CheckState = 1
                        AllLoaded2 = True
                        .BackColor = ColorTranslator.FromOle(Gelb)

                        Dim Merk As Object = ""
                        Dim Kopfsuche As String = ""
                        ' The search order mirrors the first slot: the head material first, then
                        ' the first nut's material, which wins when its combo is visible.
                        If MaterialKopf.Visible = True Then
                            Kopfsuche = MaterialKopf.Text
                        End If

                        If Material_M_1.Visible = True Then
                            Kopfsuche = Material_M_1.Text
                        End If

                        If Kopfsuche = "" Then
                            Kopfsuche = "A2"
                        End If

                        For j = 0 To Material_M_2.Items.Count - 1
                            If Material_M_2.Items(j).ToString = Kopfsuche Then
                                Merk = Kopfsuche
                            End If
                        Next j

                        If Merk = "" Then Merk = Turnier(Material_M_2, Kopfsuche)

                        Material_M_2.Text = Merk
                        Exit Sub
                    End With
            End Select
        End If

        ' Lower washer slots follow the same pattern: slot 1 while its check box is hidden,
        ' otherwise slot 2.
        If Check_S_u1.Visible = 0 Then
            ' Characters 7 to 10 of the path form its second segment, so "\0001\0007\..." yields
            ' "0007".
            Select Case Mid(Dr(0).Item(1), 7, 4)
                Case "0007"
                    If Check_S_o1.Visible = 0 Then
                        ' This variant is used while the first upper washer slot is hidden and
                        ' fills the list without calling NachVerwantemSuchen.
                        With Material_S_u1
                            .Items.Clear()
                            AllLoaded2 = False
                            .text = "Material"
                            AllLoaded2 = True
                            For i = 0 To Dr.Count - 1
                                Mid2 = Dr(i).Item("TextL")
                                ' Washer texts are split at a plain comma, while the start still
                                ' skips two characters and the length still subtracts two. For
                                ' "DIN 125, A2, M8", Gefunden2 is 8, LastPos2 is 12 and length is
                                ' 2, so Mid from position 10 gives "A2".
                                Gefunden2 = InStr(1, Mid2, ",")
                                LastPos2 = InStr(Gefunden2 + 1, Mid2, ",")
                                If LastPos2 > 0 Then
                                    length = LastPos2 - Gefunden2 - 2
                                Else
                                    length = 10
                                End If
                                Mid2 = Mid(Mid2, Gefunden2 + 2, length)
                                If Val(Mid2) > 0 Then
                                    Mid2 = "Stahl " & Mid2
                                End If
                                If Not .Items.Contains(Mid2) Then
                                    .Items.Add(Mid2)
                                End If
                            Next


                            Check_S_u1.Visible = 1
                            Text_S_u1.Visible = 1
                            Material_S_u1.Visible = 1
                            oberfl_S_u1.Visible = 0
                            nenncombo_S_u1.Visible = 0
                            AllLoaded2 = False
                            Text_S_u1.Text = ListView.FocusedItem.Name
                            Check_S_u1.CheckState = 1
                            AllLoaded2 = True
                            .BackColor = ColorTranslator.FromOle(Gelb)
                        End With
                    ElseIf Check_S_o1.Visible = True Then
                        With Material_S_u1
                            .Items.Clear()
                            AllLoaded2 = False
                            .text = "Material"
                            AllLoaded2 = True
                            For i = 0 To Dr.Count - 1
                                Mid2 = Dr(i).Item("TextL")
                                Gefunden2 = InStr(1, Mid2, ",")
                                LastPos2 = InStr(Gefunden2 + 1, Mid2, ",")
                                If LastPos2 > 0 Then
                                    length = LastPos2 - Gefunden2 - 2
                                Else
                                    length = 10
                                End If
                                Mid2 = Mid(Mid2, Gefunden2 + 2, length)
                                If Val(Mid2) > 0 Then
                                    Mid2 = "Stahl " & Mid2
                                End If
                                If Not .Items.Contains(Mid2) Then
                                    .Items.Add(Mid2)
                                End If
                            Next
                            Check_S_u1.Visible = 1
                            Text_S_u1.Visible = 1
                            Material_S_u1.Visible = 1
                            oberfl_S_u1.Visible = 0
                            nenncombo_S_u1.Visible = 0
                            AllLoaded2 = False
                            Text_S_u1.Text = ListView.FocusedItem.Name
                            Check_S_u1.CheckState = 1
                            AllLoaded2 = True
                            .BackColor = ColorTranslator.FromOle(Gelb)
                            ' This variant runs when the first upper washer slot is visible. After
                            ' the controls are shown, it calls NachVerwantemSuchen with "S" and 3.
                            NachVerwantemSuchen("S", 3)
                        End With
                    End If
                    ' Unlike the nut slots, the first non-empty source wins here: the first upper
                    ' washer's material, then the head material, then A2.
                    Dim Merk As Object = ""
                    Dim Kopfsuche As String = ""
                    If Kopfsuche = "" Then
                        If Material_S_o1.Visible = True Then
                            Kopfsuche = Material_S_o1.Text
                        End If
                    End If
                    If Kopfsuche = "" Then
                        If MaterialKopf.Visible = True Then
                            Kopfsuche = MaterialKopf.Text
                        End If
                    End If
                    If Kopfsuche = "" Then Kopfsuche = "A2"
                    For j = 0 To Material_S_u1.Items.Count - 1
                        If Material_S_u1.Items(j).ToString = Kopfsuche Then
                            Merk = Kopfsuche
                        End If
                    Next j

                    If Merk = "" Then Merk = Turnier(Material_S_u1, Kopfsuche)

                    ' No Exit Sub follows, so control reaches Fehler with Err.Number 0 and leaves
                    ' there.
                    Material_S_u1.Text = Merk
            End Select
        ElseIf Check_S_u1.Visible Then
            Select Case Mid(Dr(0).Item(1), 7, 4)
                Case "0007"
                    If Check_S_u1.Visible = 0 Then
                        With Material_S_u2
                            .Items.Clear()
                            AllLoaded2 = False
                            .text = "Material"
                            AllLoaded2 = True
                            For i = 0 To Dr.Count - 1
                                Mid2 = Dr(i).Item("TextL")
                                Gefunden2 = InStr(1, Mid2, ",")
                                LastPos2 = InStr(Gefunden2 + 1, Mid2, ",")
                                If LastPos2 > 0 Then
                                    length = LastPos2 - Gefunden2 - 2
                                Else
                                    length = 10
                                End If
                                Mid2 = Mid(Mid2, Gefunden2 + 2, length)
                                If Val(Mid2) > 0 Then
                                    Mid2 = "Stahl " & Mid2
                                End If
                                If Not .Items.Contains(Mid2) Then
                                    .Items.Add(Mid2)
                                End If
                            Next

                            Check_S_u2.Visible = 1
                            Text_S_u2.Visible = 1
                            Material_S_u2.Visible = 1
                            oberfl_S_u2.Visible = 0
                            nenncombo_S_u2.Visible = 0
                            AllLoaded2 = False
                            Text_S_u2.Text = ListView.FocusedItem.Name
                            Check_S_u2.CheckState = 1
                            AllLoaded2 = True
                            .BackColor = ColorTranslator.FromOle(Gelb)
                        End With
                    ElseIf Check_S_u1.Visible = True Then
                        ' Fills the second lower washer list the same way, then calls
                        ' NachVerwantemSuchen with "S" and 4 once the slot's controls are shown.
                        With Material_S_u2
                            .Items.Clear()
                            AllLoaded2 = False
                            .text = "Material"
                            AllLoaded2 = True
                            For i = 0 To Dr.Count - 1
                                Mid2 = Dr(i).Item("TextL")
                                Gefunden2 = InStr(1, Mid2, ",")
                                LastPos2 = InStr(Gefunden2 + 1, Mid2, ",")
                                If LastPos2 > 0 Then
                                    length = LastPos2 - Gefunden2 - 2
                                Else
                                    length = 10
                                End If
                                Mid2 = Mid(Mid2, Gefunden2 + 2, length)
                                If Val(Mid2) > 0 Then
                                    Mid2 = "Stahl " & Mid2
                                End If
                                If Not .Items.Contains(Mid2) Then
                                    .Items.Add(Mid2)
                                End If
                            Next

                            Check_S_u2.Visible = 1
                            Text_S_u2.Visible = 1
                            Material_S_u2.Visible = 1
                            oberfl_S_u2.Visible = 0
                            nenncombo_S_u2.Visible = 0
                            AllLoaded2 = False
                            Text_S_u2.Text = ListView.FocusedItem.Name
                            Check_S_u2.CheckState = 1
                            AllLoaded2 = True
                            .BackColor = ColorTranslator.FromOle(Gelb)
                            NachVerwantemSuchen("S", 4)
                        End With
                    End If
                    ' The second lower washer takes its default from the second upper washer's
                    ' material, then from the head, then A2.
                    Dim Merk As Object = ""
                    Dim Kopfsuche As String = ""
                    If Kopfsuche = "" Then
                        If Material_S_o2.Visible = True Then
                            Kopfsuche = Material_S_o2.Text
                        End If
                    End If
                    If Kopfsuche = "" Then
                        If MaterialKopf.Visible = True Then
                            Kopfsuche = MaterialKopf.Text
                        End If
                    End If
                    If Kopfsuche = "" Then Kopfsuche = "A2"
                    For j = 0 To Material_S_u2.Items.Count - 1
                        If Material_S_u2.Items(j).ToString = Kopfsuche Then
                            Merk = Kopfsuche
                        End If
                    Next j

                    If Merk = "" Then Merk = Turnier(Material_S_u2, Kopfsuche)

                    Material_S_u2.Text = Merk
            End Select
        End If


Fehler:
        ' Reached both on errors and at the end of the washer branches. Only a nonzero Err.Number
        ' lets the routine run past this test.
        If Not Err.Number = 0 Then

            ' The box title joins txScrewdesigner with the routine name, so the message shows
            ' which routine failed.
            MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal, txScrewdesigner & " - Einf_untenN")
            Err.Clear()

        Else
            Exit Sub
        End If
        ' Runs only after an error has been reported and cleared.
        TestN()
    End Sub

    ''' <summary>
    ''' Stores "m1" in stufe before calling MaterialKopfN(False), so stufe already names the changed
    ''' nut slot when that routine runs.
    ''' </summary>
    Public Sub Material_M_1N()
        On Error GoTo Fehler
        stufe = "m1"
        MaterialKopfN(False)
Fehler:


        ' Without an error, the code falls into this label and exits. Otherwise the error is shown
        ' in a system-modal box titled with this routine's name and then cleared.
        If Not Err.Number = 0 Then

            MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal, txScrewdesigner & " - Material_M_1N")
            Err.Clear()

        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Works like Material_M_1N but stores "m2", which names the second nut slot, before calling
    ''' MaterialKopfN(False).
    ''' </summary>
    Public Sub Material_M_2N()
        On Error GoTo Fehler
        stufe = "m2"
        MaterialKopfN(False)
Fehler:


        If Not Err.Number = 0 Then

            MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal, txScrewdesigner & " - Material_M_2N")
            Err.Clear()

        Else
            Exit Sub
        End If

    End Sub
End Class
