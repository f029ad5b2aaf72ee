' These routines keep a fastener-assembly form in step with the user's choices for a bolt and its
' head, washer and nut slots. A size pick in nenncombo runs nenncomboN, which shows the computed
' length, refreshes the part images and the Draw button through TestN, and re-enables the list and
' insert buttons. nenncombo_Clickn then copies that size into each checked part combo.
' PunkteHolen, Abstand and neudefN pick two points in the active BricsCAD drawing and turn their
' planar distance into the clamping length. AllLoaded and AllLoaded2 are set False while several
' controls change at once, and set True again afterwards.
Imports System.ComponentModel
Imports System.Resources
Imports System.Windows.Forms
Imports Teigha.Geometry
Imports BricscadApp.AcadApplication

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Clears the warning and, for a negative overhang, unchecks the lower washer and nut slots
    ''' before refreshing through nenncomboN.
    ''' </summary>
    Sub UeberstandN()

        On Error GoTo ErrorHandler
        Warnung.Visible = False
        ' Ueberstand.Text is converted implicitly to a number, so non-numeric text raises an error
        ' that lands in ErrorHandler, and nenncomboN is then skipped.
        If Ueberstand.Text < 0 Then
            ' AllLoaded2 is False only while the four check boxes change, and is set True straight
            ' after.
            AllLoaded2 = False
            Check_S_u1.CheckState = CheckState.Unchecked
            Check_S_u2.CheckState = CheckState.Unchecked
            Check_M_1.CheckState = CheckState.Unchecked
            Check_M_2.CheckState = CheckState.Unchecked
            AllLoaded2 = True
        End If

        nenncomboN()

        Exit Sub

ErrorHandler:
        MsgBox(Err.Number & Space(1) & Err.Description, vbSystemModal + vbCritical, txScrewdesigner & " - UeberstandN")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Puts the form back to its start state: hides every part row, unchecks all slots, shows all
    ''' images, zeroes D1 to D6, clears texts and refills the list at level 1.
    ''' </summary>
    Sub ZurückN()

        On Error GoTo ErrorHandler
        ' AllLoaded stays False for the whole reset and becomes True only after ListViewFill; if
        ' any step raises, the handler reports it and AllLoaded stays False.
        AllLoaded = False
        Katalog.Visible = False
        Check_kopf.Visible = False
        Text_Kopf.Visible = False
        MaterialKopf.Visible = False
        oberflkopf.Visible = False
        nenncombo.Items.Clear()
        nenncombo.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)
        nenncombo.Visible = False
        Laenge.Text = ""
        Laenge.Visible = False
        Einf_Oben.BackColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
        Einf_Unten.BackColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
        ButtonDraw.Enabled = False
        Check_S_o1.Visible = False
        Text_S_o1.Visible = False
        Material_S_o1.Visible = False
        oberfl_S_o1.Visible = False
        nenncombo_S_o1.Visible = False
        Check_S_o2.Visible = False
        Text_S_o2.Visible = False
        Material_S_o2.Visible = False
        oberfl_S_o2.Visible = False
        nenncombo_S_o2.Visible = False
        Check_S_u1.Visible = False
        Text_S_u1.Visible = False
        Material_S_u1.Visible = False
        oberfl_S_u1.Visible = False
        nenncombo_S_u1.Visible = False
        Check_S_u2.Visible = False
        Text_S_u2.Visible = False
        Material_S_u2.Visible = False
        oberfl_S_u2.Visible = False
        nenncombo_S_u2.Visible = False
        Check_M_1.Visible = False
        Text_M_1.Visible = False
        Material_M_1.Visible = False
        oberfl_M_1.Visible = False
        nenncombo_M_1.Visible = False
        Check_M_2.Visible = False
        Text_M_2.Visible = False
        Material_M_2.Visible = False
        oberfl_M_2.Visible = False
        nenncombo_M_2.Visible = False
        Check_kopf.Checked = False
        Check_S_o1.Checked = False
        Check_S_o2.Checked = False
        Check_S_u1.Checked = False
        Check_S_u2.Checked = False
        Check_M_1.Checked = False
        Check_M_2.Checked = False
        Image1.Visible = True
        Image2.Visible = True
        Image3.Visible = True
        Image4.Visible = True
        Image5.Visible = True
        Image6.Visible = True
        Image7.Visible = True
        Image8.Visible = True
        D1.Text = "0"
        D2.Text = "0"
        D3.Text = "0"
        D4.Text = "0"
        D5.Text = "0"
        D6.Text = "0"
        Text_Kopf.Text = ""
        Text_M_1.Text = ""
        Text_M_2.Text = ""
        Text_S_o1.Text = ""
        Text_S_o2.Text = ""
        Text_S_u1.Text = ""
        Text_S_u2.Text = ""
        ' The part combos get the literal text "Nothing", a non-empty string, so in TestN only
        ' their hidden state stops them from enabling the Draw button.
        nenncombo_M_1.Text = "Nothing"
        nenncombo_M_2.Text = "Nothing"
        nenncombo_S_o1.Text = "Nothing"
        nenncombo_S_o2.Text = "Nothing"
        nenncombo_S_u1.Text = "Nothing"
        nenncombo_S_u2.Text = "Nothing"
        Hiralevel = 1
        ListViewFill()
        AllLoaded = True

        Exit Sub

ErrorHandler:
        MsgBox(Err.Number & Space(1) & Err.Description, vbSystemModal + vbCritical, txScrewdesigner & " - ZurückN")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Syncs the part images with the check boxes, then enables ButtonDraw if any visible size
    ''' combo has text.
    ''' </summary>
    Sub TestN()

        On Error GoTo ErrorHandler

        ' A checked slot hides its image and an unchecked one shows it; Image8 is never changed
        ' here.
        If Check_kopf.CheckState = CheckState.Checked Then
            Image1.Visible = False
        Else
            Image1.Visible = True
        End If
        If Check_M_1.CheckState = CheckState.Checked Then
            Image6.Visible = False
        Else
            Image6.Visible = True
        End If
        If Check_S_o2.CheckState = CheckState.Checked Then
            Image2.Visible = False
        Else
            Image2.Visible = True
        End If
        If Check_S_o1.CheckState = CheckState.Checked Then
            Image3.Visible = False
        Else
            Image3.Visible = True
        End If
        If Check_S_u1.CheckState = CheckState.Checked Then
            Image4.Visible = False
        Else
            Image4.Visible = True
        End If
        If Check_S_u2.CheckState = CheckState.Checked Then
            Image5.Visible = False
        Else
            Image5.Visible = True
        End If
        If Check_M_2.CheckState = CheckState.Checked Then
            Image7.Visible = False
        Else
            Image7.Visible = True
        End If

        ' The combos are tested in a fixed order and the first visible one with text enables the
        ' button and ends the sub. Only when none qualifies does the final line disable it.
        If (nenncombo.Text <> "" And nenncombo.Visible) Then
            ButtonDraw.Enabled = True
            Exit Sub
        End If
        If (nenncombo_S_o1.Text <> "" And nenncombo_S_o1.Visible) Then
            ButtonDraw.Enabled = True
            Exit Sub
        End If
        If (nenncombo_S_o2.Text <> "" And nenncombo_S_o2.Visible) Then
            ButtonDraw.Enabled = True
            Exit Sub
        End If
        If (nenncombo_S_u1.Text <> "" And nenncombo_S_u1.Visible) Then
            ButtonDraw.Enabled = True
            Exit Sub
        End If
        If (nenncombo_S_u2.Text <> "" And nenncombo_S_u2.Visible) Then
            ButtonDraw.Enabled = True
            Exit Sub
        End If
        If (nenncombo_M_1.Text <> "" And nenncombo_M_1.Visible) Then
            ButtonDraw.Enabled = True
            Exit Sub
        End If
        If (nenncombo_M_2.Text <> "" And nenncombo_M_2.Visible) Then
            ButtonDraw.Enabled = True
            Exit Sub
        End If
        ButtonDraw.Enabled = False

        Exit Sub

ErrorHandler:
        MsgBox(Err.Number & Space(1) & Err.Description, vbSystemModal + vbCritical, txScrewdesigner & " - TestN")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Re-enables the list and both insert buttons without the group check that nenncomboN applies
    ''' to Einf_Unten.
    ''' </summary>
    Sub ListsichtN()

        On Error GoTo ErrorHandler
        ListView.Enabled = True
        Einf_Oben.Enabled = True
        Einf_Unten.Enabled = True

        Exit Sub

ErrorHandler:
        MsgBox(Err.Number & Space(1) & Err.Description, vbSystemModal + vbCritical, txScrewdesigner & " - ListsichtN")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Picks two points, writes their planar distance to Klemmlänge and, outside edit mode, shows
    ''' the recomputed length with the "Le=" prefix.
    ''' </summary>
    Sub neudefN()

        On Error GoTo ErrorHandler
        PunkteHolen()
        ' Leaves all fields unchanged when either point came back as Nothing.
        If P1 Is Nothing Or P2 Is Nothing Then
            Exit Sub
        End If
        Klemmlänge.Text = Abstand(P1, P2)
        If Runedit = False Then
            Laenge.Text = "Le=" & SClengh()
        End If

        Exit Sub

ErrorHandler:
        MsgBox(Err.Number & Space(1) & Err.Description, vbSystemModal + vbCritical, txScrewdesigner & " - neudefN")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Attaches to the running BricsCAD application, activates it and asks for two points. It
    ''' rounds each coordinate to 4 decimals and stores the points in P1 and P2.
    ''' </summary>
    Sub PunkteHolen()

        AutoCAD = GetObject(, "BricscadApp.AcadApplication")
        AcDoc = AutoCAD.ActiveDocument
        Dim i As New Point3d(0, 0, 0)

        ' Both points start as zero-filled 3-element arrays before any pick.
        ReDim P1(2), P2(2)
        Dim A() As Double
        Dim ex, T As Exception
        Try


            Call AcadActivate()
            Try
                P1 = AcDoc.Utility.GetPoint(, txP1)
                If P1 Is Nothing Then
                    Exit Sub
                End If
                ' A holds P1 translated from world to UCS coordinates and serves as the base point
                ' for the second pick.
                A = AcDoc.Utility.TranslateCoordinates(P1, BricscadDb.AcCoordinateSystem.acWorld, BricscadDb.AcCoordinateSystem.acUCS, 0)
                P1 = AcDoc.Utility.TranslateCoordinates(P1, BricscadDb.AcCoordinateSystem.acUCS, BricscadDb.AcCoordinateSystem.acUCS, 0)
                P2 = AcDoc.Utility.GetPoint(A, txP2)
                P2 = AcDoc.Utility.TranslateCoordinates(P2, BricscadDb.AcCoordinateSystem.acUCS, BricscadDb.AcCoordinateSystem.acUCS, 0)
                If P2 Is Nothing Then
                    Exit Sub
                End If
            Catch ex
                ' A failed pick shows this box and leaves the sub with both points zeroed.
                MsgBox("PunkteHolen", vbCritical + vbSystemModal)
                ReDim P1(2), P2(2)
                Exit Sub
            End Try
            ' Rounding to 4 decimals turns, for example, 12.345678 into 12.3457 before the
            ' distance is computed.
            P1(0) = Math.Round(P1(0), 4)
            P1(1) = Math.Round(P1(1), 4)
            P1(2) = Math.Round(P1(2), 4)
            P2(0) = Math.Round(P2(0), 4)
            P2(1) = Math.Round(P2(1), 4)
            P2(2) = Math.Round(P2(2), 4)
        Catch T
            PSG = False
            MsgBox(Err.Description, vbSystemModal, txScrewdesigner)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the distance between two points in the XY plane only, ignoring Z. For example,
    ''' (0,0,5) and (3,4,0) give Sqrt(9+16) = 5. On an error it shows a message and returns 0.
    ''' </summary>
    Function Abstand(ByRef P1a() As Double, ByRef P2a() As Double) As Double

        On Error GoTo ErrorHandler

        Dim X1, X2, Y1, Y2 As Object

        X1 = P1a(0)
        Y1 = P1a(1)

        X2 = P2a(0)
        Y2 = P2a(1)

        Abstand = Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
        Exit Function

ErrorHandler:
        MsgBox(Err.Number & Space(1) & Err.Description, vbSystemModal + vbCritical, txScrewdesigner & " - Abstand")
        Err.Clear()
    End Function
    ''' <summary>
    ''' Shows an informational message box only when the overhang text is exactly "99".
    ''' </summary>
    Sub eseg()
        If Ueberstand.Text = "99" Then
            MsgBox("Copyright 2010 by Example AG" & vbLf &
                    "Origin by Jane Sample" & vbLf &
                    "Remade by John Sample" & vbLf &
                    "All Rights reserved", MsgBoxStyle.Information, txScrewdesigner)
        End If
    End Sub
    ''' <summary>
    ''' Picks a default entry for a combo from a preference list chosen by DefWish. It returns the
    ''' first preferred value found among the combo's items, otherwise the first item.
    ''' </summary>
    Function Turnier(ByRef Ritter As System.Windows.Forms.ComboBox, ByRef DefWish As String) As String
        Dim Metric(15) As String ' As Metrischen schrauben liste
        Dim INOX(3) As String ' As Inox list
        Dim HV(4) As String ' As HV list
        Dim i As Short
        Dim j

        ' An empty or unknown DefWish skips the search and falls through to Items(0).
        If DefWish <> "" Then
            Select Case DefWish
                Case "Stahl 8.8", "Stahl"
                    ' Plain "Stahl" is tried first, so for DefWish "Stahl 8.8" and items {"Stahl
                    ' 10.9", "Stahl"} the result is "Stahl", not "Stahl 10.9".
                    Metric(0) = "Stahl"
                    Metric(1) = "Stahl 8.8"
                    Metric(2) = "Stahl 8"
                    Metric(3) = "Stahl 10.9"
                    Metric(4) = "Stahl 10"
                    Metric(5) = "Stahl 12.9"
                    Metric(6) = "Stahl 12"
                    Metric(7) = "Stahl 6"
                    Metric(8) = "Stahl 5.6"
                    Metric(9) = "Stahl 5"
                    Metric(10) = "Stahl 4.8"
                    Metric(11) = "Stahl 4.6"
                    Metric(12) = "Stahl 4"
                    Metric(13) = "Federstahl"
                    Metric(14) = "Automatenstahl"

                    ' The outer loop runs over preferences, so the preference order decides the
                    ' result, not the item order. Items are compared with =, which needs an exact
                    ' text match.
                    For i = 0 To 14
                        For j = 0 To Ritter.Items.Count - 1
                            If Ritter.Items(j) = Metric(i) Then
                                Return Metric(i)

                            End If
                        Next
                    Next
                Case "A2", "A", "A4", "inox"
                    ' For DefWish "A" and items {"A4", "inox"}, "A2" is not found and "A4" is
                    ' returned.
                    INOX(0) = "A2"
                    INOX(1) = "A4"
                    INOX(2) = "inox"
                    INOX(3) = "inox 1.431"

                    For i = 0 To 3
                        For j = 0 To Ritter.Items.Count - 1
                            If Ritter.Items(j) = INOX(i) Then
                                Return INOX(i)

                            End If
                        Next
                    Next
                Case "verzinkt-blau"
                    HV(0) = "verzinkt"
                    HV(1) = "verzinkt-blau"
                    HV(2) = "feuerverzinkt"
                    HV(3) = "verzinkt-gelb"
                    HV(4) = "schwarz"

                    For i = 0 To 4
                        For j = 0 To Ritter.Items.Count - 1
                            If Ritter.Items(j) = HV(i) Then
                                Return HV(i)

                            End If
                        Next
                    Next

            End Select
        End If
        ' If the combo has no items, Items(0) throws, and with no handler here the exception goes
        ' to the caller.
        Return Ritter.Items(0)

    End Function
    ''' <summary>
    ''' Runs nenncomboN, marks the start button yellow and copies the main size to each checked part
    ''' combo that lists it.
    ''' </summary>
    Sub nenncombo_Clickn()
        Dim i

        nenncomboN()

        ToolStripButtonStart.BackColor = Drawing.Color.Yellow

        ' The main size is copied only when it matches an item's text exactly. For example, "M12"
        ' reaches nenncombo_S_o1 only if that combo lists "M12"; otherwise its current text stays.
        If Check_S_o1.CheckState = CheckState.Checked Then
            For i = 0 To nenncombo_S_o1.Items.Count - 1
                If nenncombo_S_o1.Items(i).ToString = nenncombo.Text Then
                    nenncombo_S_o1.Text = nenncombo.Text
                End If
            Next
        End If

        If Check_S_o2.CheckState = CheckState.Checked Then
            For i = 0 To nenncombo_S_o2.Items.Count - 1
                If nenncombo_S_o2.Items(i).ToString = nenncombo.Text Then
                    nenncombo_S_o2.Text = nenncombo.Text
                End If
            Next
        End If

        If Check_S_u1.CheckState = CheckState.Checked Then
            For i = 0 To nenncombo_S_u1.Items.Count - 1
                If nenncombo_S_u1.Items(i).ToString = nenncombo.Text Then
                    nenncombo_S_u1.Text = nenncombo.Text
                End If
            Next
        End If

        If Check_S_u2.CheckState = CheckState.Checked Then
            For i = 0 To nenncombo_S_u2.Items.Count - 1
                If nenncombo_S_u2.Items(i).ToString = nenncombo.Text Then
                    nenncombo_S_u2.Text = nenncombo.Text
                End If
            Next
        End If

        If Check_M_1.CheckState = CheckState.Checked Then
            For i = 0 To nenncombo_M_1.Items.Count - 1
                If nenncombo_M_1.Items(i).ToString = nenncombo.Text Then
                    nenncombo_M_1.Text = nenncombo.Text
                End If
            Next
        End If

        If Check_M_2.CheckState = CheckState.Checked Then
            For i = 0 To nenncombo_M_2.Items.Count - 1
                If nenncombo_M_2.Items(i).ToString = nenncombo.Text Then
                    nenncombo_M_2.Text = nenncombo.Text
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Sets up a nut and two washer slots that all use "Stahl 10.9" as their only material. The
    ''' washers also get "feuerverzinkt" as their surface. Each slot is shown and checked, and its
    ''' material and surface routines are run.
    ''' </summary>
    Sub HVGarnitur()

        AllLoaded2 = False

        Material_M_1.Items.Clear()
        ' The list is cleared before the single material is added, so the slot offers only "Stahl
        ' 10.9".
        Material_M_1.Text = "Material"
        Material_M_1.Items.Add("Stahl 10.9")
        Material_M_1.Text = "Stahl 10.9"
        Check_M_1.Visible = True
        Text_M_1.Visible = True
        Material_M_1.Visible = True
        oberfl_M_1.Visible = True
        nenncombo_M_1.Visible = True
        Text_M_1.Text = "6Kt-Garnitur-Muttern HV 0,8d nach DIN 6915"
        Check_M_1.CheckState = CheckState.Checked
        Material_M_1N()

        ' AllLoaded2 is cleared again before each slot, so each block starts with it False
        ' whatever the previous routine left.
        AllLoaded2 = False

        Material_S_o1.Items.Clear()
        Material_S_o1.Text = "Material"
        Material_S_o1.Items.Add("Stahl 10.9")
        Material_S_o1.Text = "Stahl 10.9"
        Check_S_o1.Visible = True
        Text_S_o1.Visible = True
        Material_S_o1.Visible = True
        oberfl_S_o1.Visible = True
        nenncombo_S_o1.Visible = True
        Text_S_o1.Text = "Garnitur-Scheibe HV nach DIN 6916"
        Check_S_o1.CheckState = CheckState.Checked
        oberfl_S_o1.Text = "feuerverzinkt"
        tab_So1.Text = "ta8899all"
        Material_S_o1N()
        oberfl_S_o1N()

        AllLoaded2 = False

        Material_S_u1.Items.Clear()
        Material_S_u1.Text = "Material"
        Material_S_u1.Items.Add("Stahl 10.9")
        Material_S_u1.Text = "Stahl 10.9"
        Check_S_u1.Visible = True
        Text_S_u1.Visible = True
        Material_S_u1.Visible = True
        oberfl_S_u1.Visible = True
        nenncombo_S_u1.Visible = True
        Text_S_u1.Text = "Garnitur-Scheibe HV nach DIN 6916"
        Check_S_u1.CheckState = CheckState.Checked
        oberfl_S_u1.Text = "feuerverzinkt"
        tab_Su1.Text = "ta8899all"
        Material_S_u1N()
        oberfl_S_u1N()

        ' Runs after all three slots are checked so that the main size is copied into each of
        ' them. AllLoaded2 is set True only after that.
        Call nenncombo_Clickn()

        AllLoaded2 = True

    End Sub
    ''' <summary>
    ''' Refreshes the form after a size choice and re-enables the list and insert buttons.
    ''' </summary>
    Sub nenncomboN()

        On Error GoTo ErrorHandler

        Dim dcheck, Längesave

        If nenncombo.Visible = True Then

            ' The length and catalog are shown only when the size combo is visible and edit mode
            ' is off.
            If Runedit = False Then 'normal neue Schrauben oder drehen
                Längesave = SClengh()
                ' When Flexodouble is True, the sub ends here after the length is computed, so the
                ' list, insert buttons and NewIn are left unchanged.
                If Flexodouble = True Then
                    Exit Sub
                End If
                nenncombo.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)
                Laenge.Text = "L=" & Längesave
                Laenge.Visible = True 'Länge wird angezeigt
                Katalog.Visible = True 'Katalog
                TestN()
            End If
        End If
        ListView.Enabled = True

        ' Einf_Unten is enabled for every group except "0008" and "0009", while Einf_Oben is
        ' always enabled.
        If gruppe <> "0008" Then
            If gruppe <> "0009" Then
                Einf_Unten.Enabled = True
            End If
        End If
        Einf_Oben.Enabled = True
        NewIn = False
        dcheck = False
        Exit Sub
ErrorHandler:
        Select Case Err.Number
            ' Error 3075 shows a short notice and unchecks the head slot; every other error shows
            ' its number and text.
            Case 3075
                MsgBox("In dieser Version nicht vorhanden!", vbInformation, txScrewdesigner)
                Err.Clear()
                Check_kopf.CheckState = CheckState.Unchecked
            Case Else
                MsgBox(Err.Number & Space(1) & Err.Description, vbSystemModal + vbCritical, txScrewdesigner & " - nenncomboN")
                Err.Clear()
        End Select
    End Sub
End Class
