' Restores a saved connection into the designer's controls. The name in ToolStripComboBox1 selects
' a row of CurrentDB1.Tables(0). Each section whose check column is True (Kopf, Stutzen o1, o2, u1
' and u2, Manschette 1 and 2) gets its label, Material, oberfl and nenncombo values back from that
' row. Each restored section's Material list is rebuilt from active Hira rows whose TextL contains
' the section's label text, keeping the text between the first and second comma. After its values
' are set, each section's ...N methods run. AllLoaded becomes True only when every step has
' finished without an early exit or error.
Imports BricscadApp = Bricscad.ApplicationServices.Application
Imports BricscadDb = Teigha.DatabaseServices
Imports BricscadGi = Teigha.GraphicsInterface
Imports BricscadGs = Teigha.GraphicsSystem
Imports BricscadGeometry = Teigha.Geometry
Imports Teigha.Runtime
Imports System.Math
Imports System.Data.OleDb
Imports CustomEntityTELVOVAN
Imports Teigha.DatabaseServices
Imports Teigha.GraphicsSystem

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses receive these controls' events; Reload_Saved
    ''' fills and shows them when the saved row has Check_kopf set.
    ''' </summary>
    Public WithEvents oberflkopf As System.Windows.Forms.ComboBox
    Public WithEvents Check_kopf As System.Windows.Forms.CheckBox
    Public WithEvents Text_Kopf As System.Windows.Forms.Label

    ''' <summary>
    ''' Sections are restored in a fixed order, Kopf first and Manschette 2 last, then Check1 and
    ''' Ueberstand; an Exit Sub inside one section leaves every later section untouched.
    ''' </summary>
    Public Sub Reload_Saved()
        Dim Zeile As Integer
        Dim Spalte, Ende, Länge As Short
        Dim Dr() As DataRow
        Dim DrHira() As DataRow
        Dim help As String = ""
        Dim txt As String
        Dim merke As String

        txt = ""
        Dim Acad_Space(6) As BricscadDb.AcadBlockReference
        ' Me.Dr is the class field; the local Dr declared above shadows it for the rest of this
        ' method, so the select result below never reaches the field.
        Me.Dr = Nothing
        AllLoaded = False
        ' Errors raised before this line, in the three steps above, are not routed to
        ' Error_Handler.
        On Error GoTo Error_Handler
        Call ZurückN() 'Kleinste Größe !

        help = Me.ToolStripComboBox1.Text
        ' Only the exact name matches. Single quotes are doubled so a name such as O'Ring still gives
        ' a valid filter. Only the first matching row, Dr(0), is used.
        Dr = Me.CurrentDB1.Tables(0).Select("Verbindungsname = '" & Replace(help, "'", "''") & "'")
        ' With no saved row of that name the controls keep whatever state they had before this
        ' call, and AllLoaded stays False.
        If Dr.Count = 0 Then Exit Sub

        ' The value is compared as an object, so the column is expected to hold a Boolean.
        If Dr(0).Item("Check_kopf") = True Then
            Text_Kopf.Text = Dr(0).Item("Text_Kopf")
            Text_Kopf.Visible = True
            MaterialKopf.Text = Dr(0).Item("MaterialKopf")
            MaterialKopf.Visible = True
            oberflkopf.Visible = True
            nenncombo.Text = Dr(0).Item("nenncombo")
            nenncombo.Visible = True
            oberflkopf.Text = Dr(0).Item("oberflkopf")
            ' oberflkopf and nenncombo already hold the saved text when ListViewFill runs.
            ListViewFill()
            'Material       Kopf
            help = "*" & System.Text.RegularExpressions.Regex.Replace(Dr(0).Item("Text_Kopf") & "", "[\[\]*%]", "[$0]") & "*"
            help = "textl Like '" & Replace(help, "'", "''") & "'"

            ' Rows with aktiv False are never offered as Material choices.
            help = help & " and aktiv=true"
            DrHira = CurrentDB.Tables("Hira").Select(help)
            If DrHira.Count > 0 Then
                For Zeile = 0 To DrHira.Count - 1
                    merke = DrHira(Zeile).Item("TextL")
                    ' Trace for TextL "Flansch, 1.4571, DN50": Spalte = 8 and Ende = 16, so Länge
                    ' = 16 - 8 - 2 = 6. Mid from position 10 gives 1.4571; the +2 and -2 skip the
                    ' space after the first comma.
                    Spalte = InStr(1, merke, ",")
                    Ende = InStr(Spalte + 1, merke, ",")
                    If Ende > 0 Then
                        ' Math.Max keeps Mid from getting a negative length. For "A,,B", Spalte =
                        ' 2 and Ende = 3 give -1, which is clamped to 0 and yields an empty
                        ' string.
                        Länge = Math.Max(Ende - Spalte - 2, 0)
                    Else
                        ' Without a second comma, up to 10 characters after the first comma and
                        ' its space are taken.
                        Länge = 10
                    End If
                    merke = Mid(merke, Spalte + 2, Länge)
                    ' Val reads the leading number, so 1.4571 gives 1.4571 and becomes Stahl
                    ' 1.4571, while text that starts with a letter gives 0 and stays as it is.
                    If Val(merke) > 0 Then merke = "Stahl " & merke
                    ' Duplicates are found by comparing with the items already in the list.
                    If Not MaterialKopf.Items.Contains(merke) Then MaterialKopf.Items.Add(merke)
                    txt = txt & merke
                Next
            Else
                ' No active Hira match ends the whole reload here, so no Stutzen or Manschette
                ' section and no Ueberstand are restored.
                Exit Sub
            End If
            ' These run only after MaterialKopf has been filled and its saved text set.
            MaterialKopfN(True)
            oberflkopfN(True)
            nenncomboN()

            Check_kopf.Visible = True
            Check_kopf.CheckState = CheckState.Checked

            Laenge.Visible = True
            Katalog.Visible = True

            ' SClengh is called after the Kopf combos hold their saved values and their N methods
            ' have run.
            Laenge.Text = "Le=" & SClengh()
        End If

        txt = ""
        'Stutzen o1
        If Dr(0).Item("Check_S_o1") = True Then

            'Material
            Text_S_o1.Text = Dr(0).Item("Text_S_o1")
            Text_S_o1.Visible = True
            Material_S_o1.Text = Dr(0).Item("Material_S_o1")
            Material_S_o1.Visible = True
            ' Same lookup as for Kopf. The Stutzen sections add no Stahl prefix, so a numeric
            ' material stays a bare number in their lists.
            help = "*" & System.Text.RegularExpressions.Regex.Replace(Dr(0).Item("Text_S_o1") & "", "[\[\]*%]", "[$0]") & "*"
            help = "TextL Like '" & Replace(help, "'", "''") & "'"
            help = help & " and aktiv=true"
            DrHira = CurrentDB.Tables("Hira").Select(help)
            If DrHira.Count > 0 Then
                For Zeile = 0 To DrHira.Count - 1
                    merke = DrHira(Zeile).Item("TextL")
                    Spalte = InStr(1, merke, ",")
                    Ende = InStr(Spalte + 1, merke, ",")
                    If Ende > 0 Then
                        Länge = Math.Max(Ende - Spalte - 2, 0)
                    Else
                        Länge = 10
                    End If
                    merke = Mid(merke, Spalte + 2, Länge)
                    ' Contains compares with the items already in the list, so a material repeated
                    ' across Hira rows is added once.
                    If Not Material_S_o1.Items.Contains(merke) Then Material_S_o1.Items.Add(merke)
                    txt = txt & merke
                Next
            Else
                ' As for Kopf, an empty Hira result stops the reload before Stutzen o2 and
                ' everything after it.
                Exit Sub
            End If
            ' In the Stutzen and Manschette sections, oberfl and nenncombo get their saved text
            ' only after the Material N method, not before it as in the Kopf section.
            Material_S_o1N()

            oberfl_S_o1.Text = Dr(0).Item("oberfl_S_o1")
            oberfl_S_o1.Visible = True
            oberfl_S_o1N()

            nenncombo_S_o1.Text = Dr(0).Item("nenncombo_S_o1")
            nenncombo_S_o1.Visible = True
            nenncombo_S_o1N()

            Check_S_o1.Visible = True
            Check_S_o1.CheckState = CheckState.Checked
        End If

        txt = ""
        'Stutzen o2
        If Dr(0).Item("Check_S_o2") = True Then
            'Material
            Text_S_o2.Text = Dr(0).Item("Text_S_o2")
            Text_S_o2.Visible = True
            ' Same steps as Stutzen o1, reading the o2 columns into the o2 controls.
            Material_S_o2.Text = Dr(0).Item("Material_S_o2")
            Material_S_o2.Visible = True
            help = "*" & System.Text.RegularExpressions.Regex.Replace(Dr(0).Item("Text_S_o2") & "", "[\[\]*%]", "[$0]") & "*"
            help = "TextL Like '" & Replace(help, "'", "''") & "'"
            help = help & " and aktiv=true"
            DrHira = CurrentDB.Tables("Hira").Select(help)
            If DrHira.Count > 0 Then
                For Zeile = 0 To DrHira.Count - 1
                    merke = DrHira(Zeile).Item("TextL")
                    Spalte = InStr(1, merke, ",")
                    Ende = InStr(Spalte + 1, merke, ",")
                    If Ende > 0 Then
                        Länge = Math.Max(Ende - Spalte - 2, 0)
                    Else
                        Länge = 10
                    End If
                    merke = Mid(merke, Spalte + 2, Länge)
                    If Not Material_S_o2.Items.Contains(merke) Then Material_S_o2.Items.Add(merke)
                    txt = txt & merke
                Next
            Else
                Exit Sub
            End If
            Material_S_o2N()

            oberfl_S_o2.Text = Dr(0).Item("oberfl_S_o2")
            oberfl_S_o2.Visible = True
            oberfl_S_o2N()

            nenncombo_S_o2.Text = Dr(0).Item("nenncombo_S_o2")
            nenncombo_S_o2.Visible = True
            nenncombo_S_o2N()

            Check_S_o2.Visible = True
            Check_S_o2.CheckState = CheckState.Checked
        End If

        txt = ""
        'Stutzen u1
        If Dr(0).Item("Check_S_u1") = True Then
            'Material
            Text_S_u1.Text = Dr(0).Item("Text_S_u1")
            Text_S_u1.Visible = True
            ' Same steps as Stutzen o1, for the u1 columns and controls.
            Material_S_u1.Text = Dr(0).Item("Material_S_u1")
            Material_S_u1.Visible = True
            help = "*" & System.Text.RegularExpressions.Regex.Replace(Dr(0).Item("Text_S_u1") & "", "[\[\]*%]", "[$0]") & "*"
            help = "TextL Like '" & Replace(help, "'", "''") & "'"
            help = help & " and aktiv=true"
            DrHira = CurrentDB.Tables("Hira").Select(help)
            If DrHira.Count > 0 Then
                For Zeile = 0 To DrHira.Count - 1
                    merke = DrHira(Zeile).Item("TextL")
                    Spalte = InStr(1, merke, ",")
                    Ende = InStr(Spalte + 1, merke, ",")
                    If Ende > 0 Then
                        Länge = Math.Max(Ende - Spalte - 2, 0)
                    Else
                        Länge = 10
                    End If
                    merke = Mid(merke, Spalte + 2, Länge)
                    If Not Material_S_u1.Items.Contains(merke) Then Material_S_u1.Items.Add(merke)
                    txt = txt & merke
                Next
            Else
                Exit Sub
            End If

            Material_S_u1N()

            oberfl_S_u1.Text = Dr(0).Item("oberfl_S_u1")
            oberfl_S_u1.Visible = True
            oberfl_S_u1N()

            nenncombo_S_u1.Text = Dr(0).Item("nenncombo_S_u1")
            nenncombo_S_u1.Visible = True
            nenncombo_S_u1N()

            Check_S_u1.Visible = True
            Check_S_u1.CheckState = CheckState.Checked
        End If

        txt = ""
        'Stutzen u2
        If Dr(0).Item("Check_S_u2") = True Then
            'Material
            Text_S_u2.Text = Dr(0).Item("Text_S_u2")
            Text_S_u2.Visible = True
            ' Same steps as Stutzen o1, for the u2 columns and controls.
            Material_S_u2.Text = Dr(0).Item("Material_S_u2")
            Material_S_u2.Visible = True
            help = "*" & System.Text.RegularExpressions.Regex.Replace(Dr(0).Item("Text_S_u2") & "", "[\[\]*%]", "[$0]") & "*"
            help = "TextL Like '" & Replace(help, "'", "''") & "'"
            help = help & " and aktiv=true"
            DrHira = CurrentDB.Tables("Hira").Select(help)
            If DrHira.Count > 0 Then
                For Zeile = 0 To DrHira.Count - 1
                    merke = DrHira(Zeile).Item("TextL")
                    Spalte = InStr(1, merke, ",")
                    Ende = InStr(Spalte + 1, merke, ",")
                    If Ende > 0 Then
                        Länge = Math.Max(Ende - Spalte - 2, 0)
                    Else
                        Länge = 10
                    End If
                    merke = Mid(merke, Spalte + 2, Länge)
                    If Not Material_S_u2.Items.Contains(merke) Then Material_S_u2.Items.Add(merke)
                    txt = txt & merke
                Next
            Else
                Exit Sub
            End If
            Material_S_u2N()

            oberfl_S_u2.Text = Dr(0).Item("oberfl_S_u2")
            oberfl_S_u2.Visible = True
            oberfl_S_u2N()

            nenncombo_S_u2.Text = Dr(0).Item("nenncombo_S_u2")
            nenncombo_S_u2.Visible = True
            nenncombo_S_u2N()

            Check_S_u2.Visible = True
            Check_S_u2.CheckState = CheckState.Checked
        End If

        txt = ""
        'Manschette 1
        If Dr(0).Item("Check_M_1") = True Then
            'Material
            Text_M_1.Text = Dr(0).Item("Text_M_1")
            Text_M_1.Visible = True
            Material_M_1.Text = Dr(0).Item("Material_M_1")
            Material_M_1.Visible = True
            help = "*" & System.Text.RegularExpressions.Regex.Replace(Dr(0).Item("Text_M_1") & "", "[\[\]*%]", "[$0]") & "*"
            help = "TextL Like '" & Replace(help, "'", "''") & "'"
            help = help & " and aktiv=true"
            DrHira = CurrentDB.Tables("Hira").Select(help)
            If DrHira.Count > 0 Then
                For Zeile = 0 To DrHira.Count - 1
                    merke = DrHira(Zeile).Item("TextL")
                    ' Here the first comma only counts when a space follows it, unlike the plain
                    ' comma search in the Kopf and Stutzen sections.
                    Spalte = InStr(1, merke, ", ")
                    Ende = InStr(Spalte + 1, merke, ",")
                    If Ende > 0 Then
                        ' No clamp here. When ", " is found, the next character is a space, so
                        ' Ende is at least Spalte + 2 and Länge is at least 0. Example: "A, ,B"
                        ' gives Spalte 2, Ende 4 and Länge 0.
                        Länge = Ende - Spalte - 2
                    Else
                        Länge = 10
                    End If
                    merke = Mid(merke, Spalte + 2, Länge)
                    ' Same Stahl rule as for Kopf, so a numeric Manschette material is listed as
                    ' Stahl plus the number.
                    If Val(merke) > 0 Then merke = "Stahl " & merke
                    If Not Material_M_1.Items.Contains(merke) Then Material_M_1.Items.Add(merke)
                    txt = txt & merke
                Next
            Else
                Exit Sub
            End If

            Material_M_1N()

            oberfl_M_1.Text = Dr(0).Item("oberfl_M_1")
            oberfl_M_1.Visible = True
            oberfl_M_1N()

            nenncombo_M_1.Text = Dr(0).Item("nenncombo_M_1")
            nenncombo_M_1.Visible = True
            nenncombo_M_1N()
            ' The checkbox is checked only after the section's N methods have run with the saved
            ' values in place.
            Check_M_1.Visible = True
            Check_M_1.CheckState = CheckState.Checked
        End If

        txt = ""
        'Manschette 2
        If Dr(0).Item("Check_M_2") = True Then
            'Material
            Text_M_2.Text = Dr(0).Item("Text_M_2")
            Text_M_2.Visible = True
            ' Same steps as Manschette 1, for the M_2 columns and controls.
            Material_M_2.Text = Dr(0).Item("Material_M_2")
            Material_M_2.Visible = True
            help = "*" & System.Text.RegularExpressions.Regex.Replace(Dr(0).Item("Text_M_2") & "", "[\[\]*%]", "[$0]") & "*"
            help = "TextL Like '" & Replace(help, "'", "''") & "'"
            help = help & " and aktiv=true"
            DrHira = CurrentDB.Tables("Hira").Select(help)
            If DrHira.Count > 0 Then
                For Zeile = 0 To DrHira.Count - 1
                    merke = DrHira(Zeile).Item("TextL")
                    Spalte = InStr(1, merke, ", ")
                    Ende = InStr(Spalte + 1, merke, ",")
                    If Ende > 0 Then
                        Länge = Ende - Spalte - 2
                    Else
                        Länge = 10
                    End If
                    merke = Mid(merke, Spalte + 2, Länge)
                    If Val(merke) > 0 Then merke = "Stahl " & merke
                    If Not Material_M_2.Items.Contains(merke) Then Material_M_2.Items.Add(merke)
                    txt = txt & merke
                Next
            Else
                Exit Sub
            End If
            Material_M_2N()

            oberfl_M_2.Text = Dr(0).Item("oberfl_M_2")
            oberfl_M_2.Visible = True
            oberfl_M_2N()

            nenncombo_M_2.Text = Dr(0).Item("nenncombo_M_2")
            nenncombo_M_2.Visible = True
            nenncombo_M_2N()
            Check_M_2.Visible = True
            Check_M_2.CheckState = CheckState.Checked
        End If

        'Maß
        If Dr(0).Item("Check1") = True Then Check1.CheckState = CheckState.Checked
        ' AllLoaded2 is False exactly while Ueberstand.Text is assigned, so any code that checks
        ' it during that assignment sees loading as unfinished. If the assignment raises an error,
        ' the flag stays False, because the handler does not reset it.
        AllLoaded2 = False
        Ueberstand.Text = Dr(0).Item("Ueberstand")
        AllLoaded2 = True
        ' Normal flow falls through into Error_Handler from here.
        AllLoaded = True
Error_Handler:
        If Err.Number = 0 Then Exit Sub
        ' The message is system-modal and titled with txScrewdesigner plus the method name. With
        ' no Resume, the method ends after the message, leaving every later section unrestored.
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Reload_Saved")
        Err.Clear()
    End Sub

End Class
