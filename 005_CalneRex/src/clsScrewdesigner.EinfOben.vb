' Fills the material combo box of an upper screw slot from the rows in Dr when the focused list
' entry resolves to type "0007", then preselects a material. The first slot (the _S_o1 controls)
' is used while its check box is hidden; once that check box is shown, the second slot (_S_o2) is
' filled instead, so successive calls occupy the slots in order. Each material name is cut out of
' the TextL field between the first and second comma, and numeric grades get a "Stahl " prefix.
' The preselection comes from the lower slot, the head material or a fallback, and is passed
' through Turnier when it is not an exact list entry.
Imports System.Linq
Imports System.Windows.Forms
Imports System.Data
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl


    Sub Einf_obenN()
        ' Without an error, execution still falls through to ErrExit, where Err.Number is 0 and
        ' the sub returns quietly.
        On Error GoTo ErrExit
        ' Übernimmt die Grundwerte an die Bereiche bzw Schrauben obenN
        Dim o1, GefText, AlSearch, holt As Object
        Dim i As Short
        Dim iZ As Integer
        Dim TextL As Object
        Dim NbTyp, Erg As String
        Dim Ba As System.Windows.Forms.ComboBox
        ' A hidden check box marks the first slot as unused; making it visible below is what
        ' routes the next call to the second slot.
        If Check_S_o1.Visible = False Then
            'Suche langen Namen 
            NbTyp = RetRs(ListView.FocusedItem.Name, ListView.FocusedItem.ImageKey)
            ' Only type code "0007" is handled; any other code leaves both slots unchanged.
            Select Case NbTyp
                Case "0007"
                    ' Nennbereich füllen
                    Material_S_o1.Items.Clear()
                    AllLoaded2 = False
                    Material_S_o1.Text = "Material"
                    AllLoaded2 = True
                    For iZ = 0 To Dr.Count - 1
                        ' Sprödbruch, Kerbschlagarbeit, Dicken, Material, Streckgrenze
                        TextL = Dr(iZ).Item("TextL")
                        ' Example: for "X, 8.8, Y" the first comma is at 2 and the second at 7, so
                        ' the length is 7-2-2=3 and Mid from position 4 gives "8.8"; the extra 1
                        ' in GefText + 2 skips the space after the comma.
                        GefText = InStr(1, TextL, ",")
                        AlSearch = InStr(GefText + 1, TextL, ",")
                        If AlSearch > 0 Then
                            o1 = AlSearch - GefText - 2
                        Else
                            ' With no second comma, up to ten characters after the first comma are
                            ' taken; with no comma at all GefText is 0 and the cut starts at
                            ' character 2.
                            o1 = 10
                        End If
                        TextL = Mid(TextL, GefText + 2, o1)
                        ' Val reads only a leading number, so "8.8" becomes "Stahl 8.8" while "A2"
                        ' yields 0 and is kept as it is.
                        If Val(TextL) > 0 Then
                            TextL = "Stahl " & TextL
                        End If
                        ' Duplicates are found by exact comparison with the entries already added.
                        If Not Material_S_o1.Items.Contains(TextL) Then
                            Material_S_o1.Items.Add(TextL)
                        End If
                    Next
                    ' Simulibereich
                    Check_S_o1.Visible = True
                    Text_S_o1.Visible = True
                    Material_S_o1.Visible = True
                    oberfl_S_o1.Visible = False
                    nenncombo_S_o1.Visible = False
                    ' AllLoaded2 is held False while the texts and check state are set by code and
                    ' raised again afterwards.
                    AllLoaded2 = False
                    Text_S_o1.Text = ListView.FocusedItem.Name
                    Check_S_o1.CheckState = CheckState.Checked
                    Material_S_o1.BackColor = ColorTranslator.FromOle(Gelb)
                    Material_S_o1.Text = "Material"
                    oberfl_S_o1.Text = "Oberfläche"
                    AllLoaded2 = True
                    holt = ""
                    Erg = ""
                    ' Priority order: the matching lower slot's material if that box is visible,
                    ' else the head material if visible, else "A2"; a visible box with empty text
                    ' passes the choice on to the next source.
                    If Erg = "" Then
                        If Material_S_u1.Visible = True Then
                            Erg = Material_S_u1.Text
                        End If
                    End If
                    If Erg = "" Then
                        If MaterialKopf.Visible = True Then
                            Erg = MaterialKopf.Text
                        End If
                    End If
                    If Erg = "" Then
                        Erg = "A2"
                    End If
                    For i = 0 To Material_S_o1.Items.Count - 1
                        If Material_S_o1.Items(i).ToString = Erg Then
                            holt = Erg
                        End If
                    Next
                    ' When no item equals Erg exactly, Turnier receives the combo box and Erg, and
                    ' its return value becomes the displayed text.
                    If holt = "" Then
                        Ba = Material_S_o1
                        holt = Turnier(Ba, Erg)
                    End If
                    Material_S_o1.Text = holt
                Case Else
            End Select
        Else
            ' Simulibereich oberN
            NbTyp = RetRs(ListView.FocusedItem.Name, ListView.FocusedItem.ImageKey)
            Select Case NbTyp
                Case "0007"
                    ' Nennbereich füllen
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
                    For iZ = 0 To Dr.Count - 1
                        TextL = Dr(iZ).Item("TextL")
                        GefText = InStr(1, TextL, ",")
                        AlSearch = InStr(GefText + 1, TextL, ",")
                        If AlSearch > 0 Then
                            o1 = AlSearch - GefText - 2
                        Else
                            o1 = 10
                        End If
                        TextL = Mid(TextL, GefText + 2, o1)
                        If Val(TextL) > 0 Then
                            TextL = "Stahl " & TextL
                        End If
                        If Not Material_S_o2.Items.Contains(TextL) Then
                            Material_S_o2.Items.Add(TextL)
                        End If
                    Next
                    ' Runs after the list is filled and before the preselection is chosen.
                    NachVerwantemSuchen("S", 2)

                    holt = ""
                    Erg = ""
                    If Erg = "" Then
                        If Material_S_u2.Visible = True Then
                            Erg = Material_S_u2.Text
                        End If
                    End If
                    If Erg = "" Then
                        If MaterialKopf.Visible = True Then
                            Erg = MaterialKopf.Text
                        End If
                    End If
                    ' Here the fallback is the first slot's material, but only if it begins with
                    ' "A" or "Stahl"; otherwise Erg stays empty and Turnier is called with an
                    ' empty string.
                    If Erg = "" Then
                        If Mid(Material_S_o1.Text, 1, 1) = "A" Then
                            Erg = Material_S_o1.Text
                        End If
                        If Mid(Material_S_o1.Text, 1, 5) = "Stahl" Then
                            Erg = Material_S_o1.Text
                        End If
                    End If

                    For i = 0 To Material_S_o2.Items.Count - 1
                        If Material_S_o2.Items(i).ToString = Erg Then
                            holt = Erg
                        End If
                    Next
                    If holt = "" Then
                        Ba = Material_S_o2
                        holt = Turnier(Ba, Erg)
                    End If
                    Material_S_o2.Text = holt
                Case Else
            End Select

        End If

ErrExit:
        ' On an error, the number and description are shown in a system-modal box titled with the
        ' routine name, then the error is cleared.
        If Err.Number = 0 Then Exit Sub
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.SystemModal + MsgBoxStyle.Critical, _
                txScrewdesigner & " - Einf_obenN")
        Err.Clear()
        ' TestN is reached only after an error has been reported.
        Call TestN()
    End Sub
End Class
