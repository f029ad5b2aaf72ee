' Fills and reveals the material rows of the screw designer when a part is inserted from the list
' view. Einf_untenN classifies the focused item with RetRs, or by a four-character slice of
' Dr(0).Item(1). It picks the first free slot of a pair: M_1 before M_2, and S_u1 before S_u2. It
' lists the distinct materials cut from each Dr row's "TextL" field and preselects one taken from
' a neighbouring visible row or the head. Material_M_1N and Material_M_2N only set the shared
' stufe field and hand over to MaterialKopfN(False).
Imports System.Math
Imports VB = Microsoft.VisualBasic

Imports BrxMgd
Imports BrxDb
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices
Imports Teigha.Runtime
Imports BCDB = Bricscad.DatabaseServices
Imports Teigha.DatabaseServices
Imports TGP = Teigha.Geometry
Imports Bricscad.LayerPalette
Imports System
Imports System.Resources
Imports System.Runtime
Imports BmMod
Imports MBS.BmModule
Imports MBS.BmModuleJStyle
Imports LTYPEMODULEnative
Imports LTYPEMODULE
Imports DimTypes
Imports ANTcncMod
Imports BStyle
Imports JstyleNative
Imports BMrx
Imports ANT_ActiveScrew
Imports ANT_CheckReg
Imports MBS
Imports MBS.BmModuleStyle

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Einfügen eines Sachkörpers unter Positionsnummer oder Behandlung
    ''' </summary>
    ''' 
    Public Sub Einf_untenN()
        ' Every branch reads the shared row set Dr and ListView.FocusedItem, so both must be
        ' filled before the call. A slot counts as free while its check box is hidden, and the
        ' check box is made visible when the slot is filled. A second call therefore goes to the
        ' second slot of the pair.
        Dim Kegel
        Dim HoleJob As Boolean = True
        Dim Wert1
        Dim Wert2
        Dim Laenge
        Dim Wahl
        Dim Stahl As String
        Dim Zahl2 As Short
        Dim StahlMerk
        ' Any runtime error jumps to ErrorHandler. Controls already changed in the branch keep
        ' their new state, because nothing is rolled back.
        On Error GoTo ErrorHandler
        Dim dummy
        Dim math
        Dim bsp As String
        Dim st As String
        Dim Zahl As Integer


        ' Only the first M pair is handled here: M_1 is filled while Check_M_1 is hidden,
        ' otherwise M_2 is filled.
        If Not Check_M_1.Visible = True Then
            '' Check_Mutter
            Select Case RetRs(ListView.FocusedItem.Name, ListView.FocusedItem.ImageKey)
                ' A "0003" result fills M_1 and leaves the method through the Exit Sub at the end
                ' of the case, so the S_u section below never runs for it.
                Case "0003"
' This label is also the target of the GoTo in Case "0004". Those items get the same M_1 filling
' as "0003".
Kege1:
                    '''''''''''''''''''''' Material Mutter '''''''''''''''''''''''''''
                    Material_M_1.Items.Clear()
                    ' AllLoaded2 is False only while the placeholder text is written. Code that
                    ' tests it during this assignment sees False, and it is True again before the
                    ' loop.
                    AllLoaded2 = False
                    Material_M_1.Text = "Material"
                    AllLoaded2 = True
                    ' Wählbare Materialien einschreiben
                    For i = 0 To Dr.Count - 1
                        ' Example: for TextL "X, 8.8, Y", Wert1 is 2 and the second search starts
                        ' at 3, so Wert2 is 7. Laenge is then 7 - 2 - 2 = 3, and Mid(dummy, 4, 3)
                        ' gives "8.8".
                        dummy = Dr(i).Item("TextL")
                        Wert1 = InStr(1, dummy, ", ")
                        Wert2 = InStr(Wert1 + 1, dummy, ", ")
                        If Wert2 > 0 Then
                            Laenge = Wert2 - Wert1 - 2
                        Else
                            ' With no second ", " the piece is capped at ten characters after the
                            ' first separator. With no separator at all, Wert1 is 0 and the cut
                            ' starts at character 2.
                            Laenge = 10
                        End If
                        dummy = Mid(dummy, Wert1 + 2, Laenge)
                        ' Val reads a leading number: "8.8" becomes "Stahl 8.8", while "A2" gives
                        ' 0 and stays as it is.
                        If Val(dummy) > 0 Then dummy = "Stahl " & dummy
                        ' Duplicates are found by comparing with the items already in the list.
                        If Not Me.Material_M_1.Items.Contains(dummy) Then
                            Me.Material_M_1.Items.Add(dummy)
                        End If
                        StahlMerk = StahlMerk & dummy
                    Next
                    ' The slot is revealed only after its list is complete. The surface and
                    ' nominal-size combos of the slot stay hidden.
                    Check_M_1.Visible = True
                    Text_M_1.Visible = True
                    Material_M_1.Visible = True
                    oberfl_M_1.Visible = False
                    nenncombo_M_1.Visible = False
                    AllLoaded2 = False
                    Text_M_1.Text = ListView.FocusedItem.Name
                    Check_M_1.CheckState = CheckState.Checked
                    AllLoaded2 = True
                    Material_M_1.BackColor = ColorTranslator.FromOle(Gelb)
                    Wahl = "" : Stahl = ""
                    '' Stahl aus Kopf holen
                    If MaterialKopf.Visible = True Then Stahl = MaterialKopf.Text
                    ' This line runs after the head check, so a visible Material_M_2 wins over
                    ' MaterialKopf. If neither is visible, "A2" is used.
                    If Material_M_2.Visible = True Then Stahl = Material_M_2.Text
                    If Stahl = "" Then Stahl = "A2"
                    ' Wahl takes the preferred material only if the list holds exactly that
                    ' string. On an empty list it stays "".
                    For Zahl2 = 0 To Material_M_1.Items.Count - 1
                        If Material_M_1.Items(Zahl2).ToString = Stahl Then
                            Wahl = Stahl
                        End If
                    Next
                    '' Turnierauswahl
                    If Wahl = "" Then
                        ' If there is no exact match, Turnier chooses the entry from the combo and
                        ' the preferred name.
                        Wahl = Turnier(Material_M_1, Stahl)
                    End If
                    Material_M_1.Text = Wahl
                    ' Leaving here keeps the S_u section from also running for an item already
                    ' placed in an M slot.
                    Exit Sub
                Case "0004"
                    '' Anzahl Kegel pruefen
                    For Kegel = 4 To 7
                        ' Kegel runs from 4 to 7, so the keys tried are "\0001\0004\0004\0004"
                        ' through "\0001\0004\0004\0007". A "0004" item with any other key falls
                        ' through to the S_u section.
                        math = "\0001\0004\0004\000" & Kegel
                        If Dr(0).Item(1) = math Then
                            ' The jump enters the Case "0003" body without re-testing RetRs, so
                            ' these items are placed exactly like "0003" items.
                            GoTo Kege1
                        End If
                    Next
            End Select
        ElseIf Check_M_1.Visible = True Then
            '' Check_Mutter
            Select Case RetRs(ListView.FocusedItem.Name, ListView.FocusedItem.ImageKey)
                Case "0003"
                    '''''''''''''''''''''' Material Mutter-2 '''''''''''''''''''''''''''
                    If InStr(1, Text_M_1.Text, "utmutter") > 0 Then
                        Exit Sub
                    End If
                    Material_M_2.Items.Clear()
                    AllLoaded2 = False
                    Material_M_2.Text = "Material"
                    AllLoaded2 = True
                    ' Wählbare Materialien einschreiben
                    For i = 0 To Dr.Count - 1
                        dummy = Dr(i).Item("TextL")
                        Wert1 = InStr(1, dummy, ", ")
                        Wert2 = InStr(Wert1 + 1, dummy, ", ")
                        If Wert2 > 0 Then
                            Laenge = Wert2 - Wert1 - 2
                        Else
                            Laenge = 10
                        End If
                        dummy = Mid(dummy, Wert1 + 2, Laenge)
                        If Val(dummy) > 0 Then dummy = "Stahl " & dummy
                        If Not Me.Material_M_2.Items.Contains(dummy) Then
                            Me.Material_M_2.Items.Add(dummy)
                        End If
                        StahlMerk = StahlMerk & dummy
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
                    Wahl = "" : Stahl = ""
                    '' Stahl aus Kopf holen
                    If MaterialKopf.Visible = True Then Stahl = MaterialKopf.Text
                    ' Here a visible Material_M_1 overrides the head, so the second M slot follows
                    ' the first by default.
                    If Material_M_1.Visible = True Then Stahl = Material_M_1.Text
                    If Stahl = "" Then Stahl = "A2"
                    For Zahl2 = 0 To Material_M_2.Items.Count - 1
                        If Material_M_2.Items(Zahl2).ToString = Stahl Then
                            Wahl = Stahl
                        End If
                    Next
                    '' Turnierauswahl
                    If Wahl = "" Then
                        Wahl = Turnier(Material_M_2, Stahl)
                    End If
                    Material_M_2.Text = Wahl
                    Exit Sub
            End Select
        End If


        '' ##### sube unten #####
        '' Überprüfung und Beschichtung ob Kopf oder Unterteil
        If Not Check_S_u1.Visible = True Then
            ' Characters 7 to 10 of the key form its second segment: for "\0001\0007..." this is
            ' "0007". Only that value fills an S_u slot, and any other value leaves the control
            ' unchanged.
            bsp = Mid(Dr(0).Item(1), 7, 4)
            Select Case bsp
                Case "0007"
                    ''   Material_S_u_1
                    If Check_S_o1.Visible = False Then
                        Material_S_u1.Items.Clear()
                        AllLoaded2 = False
                        Material_S_u1.Text = "Material"
                        AllLoaded2 = True
                        ' Wählbare Materialien einschreiben
                        For i = 0 To Dr.Count - 1
                            dummy = Dr(i).Item("TextL")
                            ' This loop searches for "," alone. When every comma is followed by a
                            ' space it gives the same result as the M loop: for "X, 8.8, Y" it
                            ' still returns "8.8".
                            Wert1 = InStr(1, dummy, ",")
                            Wert2 = InStr(Wert1 + 1, dummy, ",")
                            If Wert2 > 0 Then
                                Laenge = Wert2 - Wert1 - 2
                            Else
                                Laenge = 10
                            End If
                            dummy = Mid(dummy, Wert1 + 2, Laenge)
                            If Val(dummy) > 0 Then dummy = "Stahl " & dummy
                            If Not Me.Material_S_u1.Items.Contains(dummy) Then
                                Me.Material_S_u1.Items.Add(dummy)
                            End If
                            StahlMerk = StahlMerk & dummy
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
                    ElseIf Check_S_o1.Visible = True Then
                        '' tauschen vom Oberteil(o) zu Unterteil(u)
                        Material_S_u1.Items.Clear()
                        ' AllLoaded2 is cleared around each programmatic write to the slot's text
                        ' or check state, just as in the first branch.
                        AllLoaded2 = False
                        Material_S_u1.Text = "Material"
                        AllLoaded2 = True
                        ' Wählbare Materialien einschreiben
                        For i = 0 To Dr.Count - 1
                            dummy = Dr(i).Item("TextL")
                            Wert1 = InStr(1, dummy, ",")
                            Wert2 = InStr(Wert1 + 1, dummy, ",")
                            If Wert2 > 0 Then
                                Laenge = Wert2 - Wert1 - 2
                            Else
                                Laenge = 10
                            End If
                            dummy = Mid(dummy, Wert1 + 2, Laenge)
                            If Val(dummy) > 0 Then dummy = "Stahl " & dummy
                            If Not Me.Material_S_u1.Items.Contains(dummy) Then
                                Me.Material_S_u1.Items.Add(dummy)
                            End If
                            StahlMerk = StahlMerk & dummy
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
                        ' Verwante suchen 1:oberteil(o), 3:unterteil(u)
                        NachVerwantemSuchen("S", 3)
                    End If
                    ' Precedence differs from the M slots: the matching upper slot S_o1 is tried
                    ' first. The head material is used only if S_o1 gave nothing, and "A2" is used
                    ' last.
                    Wahl = "" : Stahl = ""
                    '' ##### Unten !!! nach oben ziehen #####
                    If Stahl = "" Then If Material_S_o1.Visible = True Then Stahl = Material_S_o1.Text
                    '' Stahl aus Kopf holen
                    If Stahl = "" Then If MaterialKopf.Visible = True Then Stahl = MaterialKopf.Text
                    If Stahl = "" Then Stahl = "A2"
                    For Zahl2 = 0 To Material_S_u1.Items.Count - 1
                        If Material_S_u1.Items(Zahl2).ToString = Stahl Then
                            Wahl = Stahl
                        End If
                    Next
                    '' Turnierauswahl
                    If Wahl = "" Then
                        Wahl = Turnier(Material_S_u1, Stahl)
                    End If
                    Material_S_u1.Text = Wahl
            End Select
        ElseIf Check_S_u1.Visible = True Then
            ' The same "0007" slice sends the item to the second lower slot once S_u1 is in use.
            ' This branch does not exit early, so control reaches the Exit Sub below.
            st = Mid(Dr(0).Item(1), 7, 4)
            Select Case st
                Case "0007"
                    ''   Material_S_u_2
                    If Check_S_u1.Visible = False Then
                        Material_S_u2.Items.Clear()
                        AllLoaded2 = False
                        Material_S_u2.Text = "Material"
                        AllLoaded2 = True
                        ' Wählbare Materialien einschreiben
                        For i = 0 To Dr.Count - 1
                            dummy = Dr(i).Item("TextL")
                            Wert1 = InStr(1, dummy, ",")
                            Wert2 = InStr(Wert1 + 1, dummy, ",")
                            If Wert2 > 0 Then
                                Laenge = Wert2 - Wert1 - 2
                            Else
                                Laenge = 10
                            End If
                            dummy = Mid(dummy, Wert1 + 2, Laenge)
                            If Val(dummy) > 0 Then dummy = "Stahl " & dummy
                            If Not Me.Material_S_u2.Items.Contains(dummy) Then
                                Me.Material_S_u2.Items.Add(dummy)
                            End If
                            StahlMerk = StahlMerk & dummy
                        Next
                        ' The S_u2 rows are revealed and filled the same way as S_u1. The helper
                        ' call that follows uses index 4 instead of 3.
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
                    ElseIf Check_S_u1.Visible = True Then
                        '' tauschen vom Oberteil(o) zu Unterteil(u)
                        Material_S_u2.Items.Clear()
                        AllLoaded2 = False
                        Material_S_u2.Text = "Material"
                        AllLoaded2 = True
                        ' Wählbare Materialien einschreiben
                        For i = 0 To Dr.Count - 1
                            dummy = Dr(i).Item("TextL")
                            Wert1 = InStr(1, dummy, ",")
                            Wert2 = InStr(Wert1 + 1, dummy, ",")
                            If Wert2 > 0 Then
                                Laenge = Wert2 - Wert1 - 2
                            Else
                                Laenge = 10
                            End If
                            dummy = Mid(dummy, Wert1 + 2, Laenge)
                            If Val(dummy) > 0 Then dummy = "Stahl " & dummy
                            If Not Me.Material_S_u2.Items.Contains(dummy) Then
                                Me.Material_S_u2.Items.Add(dummy)
                            End If
                            StahlMerk = StahlMerk & dummy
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
                        ' Verwante suchen 1:oberteil(o), 4:unterteil(u)
                        NachVerwantemSuchen("S", 4)
                    End If
                    Wahl = "" : Stahl = ""
                    '' ##### Unten !!! nach oben ziehen #####
                    If Stahl = "" Then If Material_S_o2.Visible = True Then Stahl = Material_S_o2.Text
                    '' Stahl aus Kopf holen
                    If Stahl = "" Then If MaterialKopf.Visible = True Then Stahl = MaterialKopf.Text
                    ' "A2" is the final default whenever neither S_o2 nor the head supplies a
                    ' material.
                    If Stahl = "" Then Stahl = "A2"
                    For Zahl2 = 0 To Material_S_u2.Items.Count - 1
                        If Material_S_u2.Items(Zahl2).ToString = Stahl Then
                            Wahl = Stahl
                        End If
                    Next
                    '' Turnierauswahl
                    If Wahl = "" Then
                        Wahl = Turnier(Material_S_u2, Stahl)
                    End If
                    ' If neither an exact match nor Turnier gives a value, Wahl can still be "" at
                    ' this point.
                    Material_S_u2.Text = Wahl
            End Select
        End If

        ' This exit keeps a normal pass from running into the error handler below it.
        Exit Sub
ErrorHandler:
        ' Error-handling routine.
        Zahl = Err.Number
        ' A zero Err.Number means there is no error to report, so nothing is shown.
        If Zahl = 0 Then
        Else

            ' The message shows the error number and description, and the title names this method.
            MsgBox((Err.Number & Space(1) & Err.Description), MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Einf_untenN")
            Err.Clear()
            ' After the error is cleared, TestN is called. Only this method does so, and the two
            ' material handlers below do not.
            TestN()
        End If

    End Sub


    Public Sub Material_M_1N()
        On Error GoTo ErrorHandler
        ' MaterialKopfN is shared by several rows, and stufe is the only thing telling the two
        ' handlers apart. It must be set before the call, and "m1" marks the first M slot.
        stufe = "m1"
        Call MaterialKopfN(False)

Ende:
        Exit Sub
ErrorHandler:
        ' Error-handling routine.
        Dim Zahl As Integer = Err.Number
        If Zahl = 0 Then
        Else

            ' Errors from MaterialKopfN end here. The message is shown under this handler's name,
            ' and stufe keeps the value set above.
            MsgBox((Err.Number & Space(1) & Err.Description), MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Material_M_1N")
            Err.Clear()
        End If
    End Sub
    Public Sub Material_M_2N()
        On Error GoTo ErrorHandler
        ' "m2" marks the second M slot. Apart from this value and the title of the error message,
        ' this handler is the same as Material_M_1N.
        stufe = "m2"
        Call MaterialKopfN(False)

Ende:
        Exit Sub
ErrorHandler:
        ' Error-handling routine.
        Dim Zahl As Integer = Err.Number
        If Zahl = 0 Then
        Else

            ' The error is reported and cleared, but unlike Einf_untenN this handler does not call
            ' TestN.
            MsgBox((Err.Number & Space(1) & Err.Description), MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Material_M_2N")
            Err.Clear()
        End If
    End Sub

End Class
