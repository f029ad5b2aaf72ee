' Reacts to changes of the nominal-size selection, resets the part panel and measures a clamping
' length from two points picked in the drawing. nenncomboN is the central step: when the main size
' box is visible and no edit run is active, it asks SClengh for a length, shows it and calls
' TestN, which hides the placeholder image of each checked part and enables drawing once a visible
' size box has text. nenncombo_Clickn builds on it by copying the main size into checked washer
' and nut rows, and HVGarnitur fills a fixed nut-and-washer set before calling it. AllLoaded and
' AllLoaded2 are cleared during bulk control changes and set back to True afterwards. neudefN
' chains PunkteHolen, Abstand and SClengh.
Imports Exception = ZwSoft.ZwCAD.Runtime.Exception
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Runtime
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl
#Region "Sub und Functions New3"
    ''' <summary>
    ''' Unchecks both lower washers and both nuts when the overhang is negative, then reruns
    ''' nenncomboN for a zero or positive overhang as well.
    ''' </summary>
    Sub UeberstandN()
        On Error GoTo Fehler
        Warnung.Visible = False
        ' The text is converted to a number for this comparison, so non-numeric text raises a
        ' conversion error that jumps to Fehler and skips nenncomboN.
        If Ueberstand.Text < 0 Then
            AllLoaded2 = False
            Check_S_u1.CheckState = CheckState.Unchecked
            Check_S_u2.CheckState = CheckState.Unchecked
            Check_M_1.CheckState = CheckState.Unchecked
            Check_M_2.CheckState = CheckState.Unchecked
            AllLoaded2 = True
        End If
        nenncomboN()
        Exit Sub
Fehler:
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - UeberstandN")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Returns the panel to its starting state: the head and all six part rows are hidden and
    ''' unchecked, their texts are emptied, D1 to D6 become "0", all eight images show again,
    ''' Hiralevel goes back to 1 and the list is refilled. An error jumps past the last assignment,
    ''' so AllLoaded then stays False.
    ''' </summary>
    Sub ZurückN()
        On Error GoTo Fehler
        AllLoaded = False
        Katalog.Visible = False
        Check_kopf.Visible = False
        Text_Kopf.Visible = False
        MaterialKopf.Visible = False
        oberflkopf.Visible = False
        nenncombo.Items.Clear()
        nenncombo.BackColor = ColorTranslator.FromOle(Weiss)
        nenncombo.Visible = False
        Laenge.Text = ""
        Laenge.Visible = False
        Einf_Oben.BackColor = Color.FromKnownColor(KnownColor.Control)
        Einf_Unten.BackColor = Color.FromKnownColor(KnownColor.Control)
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
        ' The size boxes get the literal text "Nothing", not an empty string; since they were
        ' hidden above, TestN ignores them until they are shown again.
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
Fehler:
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - ZurückN")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Image1 to Image7 each belong to one part (Image1 head, Image2 S_o2, Image3 S_o1, Image4
    ''' S_u1, Image5 S_u2, Image6 M_1, Image7 M_2), and a checked part hides its image; Image8 is
    ''' not touched here.
    ''' </summary>
    Sub TestN()
        On Error GoTo Fehler
        If Check_kopf.CheckState = CheckState.Checked Then Image1.Visible = False Else Image1.Visible = True
        If Check_M_1.CheckState = CheckState.Checked Then Image6.Visible = False Else Image6.Visible = True
        If Check_S_o2.CheckState = CheckState.Checked Then Image2.Visible = False Else Image2.Visible = True
        If Check_S_o1.CheckState = CheckState.Checked Then Image3.Visible = False Else Image3.Visible = True
        If Check_S_u1.CheckState = CheckState.Checked Then Image4.Visible = False Else Image4.Visible = True
        If Check_S_u2.CheckState = CheckState.Checked Then Image5.Visible = False Else Image5.Visible = True
        If Check_M_2.CheckState = CheckState.Checked Then Image7.Visible = False Else Image7.Visible = True
        ' The first visible size box with non-empty text enables drawing and leaves; the button is
        ' disabled only when none qualifies.
        If nenncombo.Text <> "" And nenncombo.Visible = True Then ButtonDraw.Enabled = True : Exit Sub
        If nenncombo_S_o1.Text <> "" And nenncombo_S_o1.Visible = True Then ButtonDraw.Enabled = True : Exit Sub
        If nenncombo_S_o2.Text <> "" And nenncombo_S_o2.Visible = True Then ButtonDraw.Enabled = True : Exit Sub
        If nenncombo_S_u1.Text <> "" And nenncombo_S_u1.Visible = True Then ButtonDraw.Enabled = True : Exit Sub
        If nenncombo_S_u2.Text <> "" And nenncombo_S_u2.Visible = True Then ButtonDraw.Enabled = True : Exit Sub
        If nenncombo_M_1.Text <> "" And nenncombo_M_1.Visible = True Then ButtonDraw.Enabled = True : Exit Sub
        If nenncombo_M_2.Text <> "" And nenncombo_M_2.Visible = True Then ButtonDraw.Enabled = True : Exit Sub
        ButtonDraw.Enabled = False
        Exit Sub
Fehler:
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - TestN")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Re-enables the list and both insert buttons without the gruppe test that nenncomboN applies
    ''' to Einf_Unten.
    ''' </summary>
    Sub ListsichtN()
        On Error GoTo Fehler
        ListView.Enabled = True
        Einf_Oben.Enabled = True
        Einf_Unten.Enabled = True
        Exit Sub
Fehler:
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - ListsichtN")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Shows the planar distance of the two picked points as clamping length, and outside an edit
    ''' run the screw length with prefix "Le=", where nenncomboN uses "L=".
    ''' </summary>
    Sub neudefN()
        On Error GoTo Fehler
        PunkteHolen()
        Klemmlänge.Text = Abstand(P1, P2)
        If Not Runedit Then Laenge.Text = "Le=" & SClengh()
        Exit Sub
Fehler:
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - neudefN")
        Err.Clear()
    End Sub
    Sub PunkteHolen()
        ' GetObject runs before either Try block, so if no running ZWCAD instance is found the
        ' error reaches the caller's handler rather than the local catches.
        AutoCAD = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
        AcDoc = AutoCAD.ActiveDocument
        Dim FirstPoint As New ZwSoft.ZwCAD.Geometry.Point3d(0, 0, 0)
        Dim Trans() As Double
        ReDim P1(2), P2(2)
        Try
            AcadActivate()
            Try
                'punkte holen am bildschrim
                P1 = AcDoc.Utility.GetPoint(, txP1)
                If P1 Is Nothing Then Exit Sub
                ' The first point converted from world to UCS is the base point of the second
                ' pick, so the second prompt drags from the first point.
                Trans = AcDoc.Utility.TranslateCoordinates(P1, ZWCAD.ZcCoordinateSystem.zcWorld, ZWCAD.ZcCoordinateSystem.zcUCS, 0)
                P1 = AcDoc.Utility.TranslateCoordinates(P1, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcUCS, 0)
                P2 = AcDoc.Utility.GetPoint(Trans, txP2)
                P2 = AcDoc.Utility.TranslateCoordinates(P2, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcUCS, 0)
                If P2 Is Nothing Then Exit Sub
            Catch ex As System.Exception
                MsgBox("PunkteHolen", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, Nothing)
                ' A failed or cancelled pick leaves both points zeroed: no clamping range.
                ReDim P1(2), P2(2)
                Exit Sub
            End Try
            ' Coordinates are rounded to 4 decimals, e.g. 12.345678 becomes 12.3457.
            P1(0) = Math.Round(P1(0), 4) : P1(1) = Math.Round(P1(1), 4) : P1(2) = Math.Round(P1(2), 4)
            P2(0) = Math.Round(P2(0), 4) : P2(1) = Math.Round(P2(1), 4) : P2(2) = Math.Round(P2(2), 4)
        Catch ex As Exception
            PSG = False
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txScrewdesigner)
        End Try
    End Sub
    ''' <summary>
    ''' Uses only X and Y and ignores Z: P1 (0,0,5) and P2 (3,4,0) give Sqrt(9+16) = 5. On an error
    ''' the message is shown and the function returns 0.
    ''' </summary>
    Function Abstand(ByRef P1a() As Double, ByRef P2a() As Double) As Double
        On Error GoTo Fehler
        Abstand = Math.Sqrt((P2a(0) - P1a(0)) ^ 2 + (P2a(1) - P1a(1)) ^ 2)
        Exit Function
Fehler:
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Abstand")
        Err.Clear()
        Exit Function
    End Function
    Sub eseg()
        ' Shows an information box only when the overhang text is exactly "99"; any other value
        ' does nothing.
        If Ueberstand.Text = "99" Then MsgBox("Copyright 2010 by Sample Company" & vbLf & "Origin by John Sample" & vbLf & "Remade by Jane Example" & vbLf & "All Rights reserved", MsgBoxStyle.Information, txScrewdesigner)
    End Sub
    ''' <summary>
    ''' Picks a default entry from Ritter: for a known DefWish it walks a fixed preference list and
    ''' returns the first entry that exists among the items. The list order decides, not the combo
    ''' order: for "Stahl 8.8" and items "Stahl 10.9" and "Stahl 8.8" the result is "Stahl 8.8",
    ''' because it comes earlier in the list. An empty, unknown or unmatched wish returns the first
    ''' item, and an empty combo raises an error that reaches the caller.
    ''' </summary>
    Public Function Turnier(ByRef Ritter As ComboBox, ByRef DefWish As String) As String 'alle Materialtypen die dem aktuellenen Set entsprechen
        Dim i As Object
        Dim x As Short
        Dim Material(15), MaterialA(3), MaterialV1(4) As String
        ' Parses as (DefWish = "") = False, so the branch runs only for a non-empty wish.
        If DefWish = "" = False Then
            Select Case DefWish
                Case "Stahl 8.8", "Stahl"
                    Material(0) = "Stahl" : Material(1) = "Stahl 8.8" : Material(2) = "Stahl 8" : Material(3) = "Stahl 10.9" : Material(4) = "Stahl 10" : Material(5) = "Stahl 12.9" : Material(6) = "Stahl 12" : Material(7) = "Stahl 6" : Material(8) = "Stahl 5.6" _
                            : Material(9) = "Stahl 5" : Material(10) = "Stahl 4.8" : Material(11) = "Stahl 4.6" : Material(12) = "Stahl 4" : Material(13) = "Federstahl" : Material(14) = "Automatenstahl"
                    For x = 0 To 14
                        For i = 0 To Ritter.Items.Count - 1
                            If Ritter.Items(i) = Material(x) Then Return Material(x)
                        Next
                    Next
                Case "A2", "A4", "A", "inox"
                    MaterialA(0) = "A2" : MaterialA(1) = "A4" : MaterialA(2) = "inox" : MaterialA(3) = "inox 1.431"
                    For x = 0 To 3
                        For i = 0 To Ritter.Items.Count - 1
                            If Ritter.Items(i) = MaterialA(x) Then Return MaterialA(x)
                        Next
                    Next
                Case "verzinkt-blau"
                    ' "verzinkt" comes before "verzinkt-blau", so when both are items the plain
                    ' one wins even though the wish is "verzinkt-blau".
                    MaterialV1(0) = "verzinkt" : MaterialV1(1) = "verzinkt-blau" : MaterialV1(2) = "feuerverzinkt" : MaterialV1(3) = "verzinkt-gelb" : MaterialV1(4) = "schwarz"
                    For x = 0 To 4
                        For i = 0 To Ritter.Items.Count - 1
                            If Ritter.Items.Item(i) = MaterialV1(x) Then Return MaterialV1(x)
                        Next
                    Next
            End Select
        End If
        Return Ritter.Items(0)
    End Function
    ''' <summary>
    ''' After nenncomboN, a checked washer or nut row takes the main size only when its own list
    ''' holds exactly that text. With main size "M12", a row listing "M12" is set, and a row without
    ''' it keeps its previous size. The head row is not synchronised.
    ''' </summary>
    Sub nenncombo_Clickn()
        nenncomboN()
        ToolStripButtonStart.BackColor = Color.Yellow
        Dim item As Object
        If Check_S_o1.CheckState = CheckState.Checked = True Then
            For item = 0 To nenncombo_S_o1.Items.Count - 1
                If nenncombo_S_o1.Items(CInt(item)).ToString = nenncombo.Text Then nenncombo_S_o1.Text = nenncombo.Text
            Next
        End If
        If Check_S_o2.CheckState = CheckState.Checked Then
            For item = 0 To nenncombo_S_o2.Items.Count - 1
                If nenncombo_S_o2.Items(CInt(item)).ToString = nenncombo.Text Then nenncombo_S_o2.Text = nenncombo.Text
            Next
        End If
        If Check_S_u1.CheckState = CheckState.Checked Then
            For item = 0 To nenncombo_S_u1.Items.Count - 1
                If nenncombo_S_u1.Items(CInt(item)).ToString = nenncombo.Text Then nenncombo_S_u1.Text = nenncombo.Text
            Next
        End If
        If Check_S_u2.CheckState = CheckState.Checked Then
            For item = 0 To nenncombo_S_u2.Items.Count - 1
                If nenncombo_S_u2.Items(CInt(item)).ToString = nenncombo.Text Then nenncombo_S_u2.Text = nenncombo.Text
            Next
        End If
        If Check_M_1.CheckState = CheckState.Checked Then
            For item = 0 To nenncombo_M_1.Items.Count - 1
                If nenncombo_M_1.Items(CInt(item)).ToString = nenncombo.Text Then nenncombo_M_1.Text = nenncombo.Text
            Next
        End If
        If Check_M_2.CheckState = CheckState.Checked Then
            For item = 0 To nenncombo_M_2.Items.Count - 1
                If nenncombo_M_2.Items(CInt(item)).ToString = nenncombo.Text Then nenncombo_M_2.Text = nenncombo.Text
            Next
        End If
    End Sub
    ''' <summary>
    ''' Sets up an HV set from three rows: nut M_1 and washers S_o1 and S_u1, each given the single
    ''' material "Stahl 10.9", shown, checked and given its description before its Material routine
    ''' runs. The washers also get the surface "feuerverzinkt" and the tab name before their surface
    ''' routine is called.
    ''' </summary>
    Sub HVGarnitur()
        AllLoaded2 = False
        Material_M_1.Items.Clear()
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
        oberfl_S_o1.Text = "feuerverzinkt" : tab_So1.Text = "ta8899all"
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
        oberfl_S_u1.Text = "feuerverzinkt" : tab_Su1.Text = "ta8899all"
        Material_S_u1N()
        oberfl_S_u1N()
        ' All three rows are already checked here, so the size copy in nenncombo_Clickn reaches
        ' each of them before AllLoaded2 is set back to True.
        nenncombo_Clickn()
        AllLoaded2 = True
    End Sub
    ''' <summary>
    ''' If Flexodouble is True after SClengh, the method leaves before the length is shown and
    ''' before the list and insert buttons are enabled and NewIn is reset.
    ''' </summary>
    Sub nenncomboN()
        On Error GoTo Fehler
        Dim Fertig, Laengenwert As Object
        If nenncombo.Visible Then
            If Not Runedit Then
                Laengenwert = SClengh()
                If Flexodouble Then Exit Sub
                nenncombo.BackColor = ColorTranslator.FromOle(Weiss)
                Laenge.Text = "L=" & Laengenwert
                Laenge.Visible = True
                Katalog.Visible = True
                TestN()
            End If
        End If
        ' Reached also when the size box is hidden or an edit run is active, so the list and
        ' buttons are re-enabled in those cases too.
        ListView.Enabled = True
        ' The lower insert button is enabled for every group except "0008" and "0009"; it is never
        ' disabled here, and the upper one is always enabled.
        If gruppe <> "0008" Then
            If gruppe <> "0009" Then Einf_Unten.Enabled = True
        End If
        Einf_Oben.Enabled = True
        NewIn = False
        Fertig = False
        Exit Sub
Fehler:
        ' Error 3075 counts as a feature that isn't available: the message says so and the head
        ' row is unchecked, while other errors show the generic message.
        If Err.Number = 3075 Then
            MsgBox("In dieser Version nicht vorhanden!", MsgBoxStyle.Information, txScrewdesigner)
            Err.Clear()
            Check_kopf.CheckState = CheckState.Unchecked
        Else
            MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - nenncomboN")
            Err.Clear()
        End If
    End Sub
#End Region

End Class
