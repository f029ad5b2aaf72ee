' Drives a fastener panel inside a user control. It resets the panel, toggles picture overlays and
' the draw button from the checkboxes and size combos, and measures a clamping length from two
' points picked in the running CAD drawing. After a size choice, nenncombo_Clickn calls
' nenncomboN, which writes the length label from SClengh and runs TestN; nenncombo_Clickn then
' copies the main size into each checked part row that offers it. HVGarnitur fills the nut and two
' washer rows and then runs that same path. Several routines clear AllLoaded or AllLoaded2 before
' bulk control changes and set them again afterwards.
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    Public Sub UeberstandN()
        On Error GoTo ErrorHandler
        Warnung.Visible = False

        ' A negative overhang unchecks the lower washers and both nuts, with AllLoaded2 cleared
        ' during the four changes. nenncomboN then runs whatever the sign. Non-numeric text makes
        ' CDbl fail, so ErrorHandler shows the error and nenncomboN is skipped.
        If CDbl(Ueberstand.Text) < 0 Then
            AllLoaded2 = False
            Check_S_u1.CheckState = 0
            Check_S_u2.CheckState = 0
            Check_M_1.CheckState = 0
            Check_M_2.CheckState = 0
            AllLoaded2 = True
        End If
        nenncomboN()
        Exit Sub
ErrorHandler:
        MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - UeberstandN")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Returns the panel to its starting state: hides every part row and unchecks it, shows all
    ''' eight pictures, clears the texts and rereads the list.
    ''' </summary>
    Public Sub ZurückN()
        On Error GoTo ErrorHandler
        ' AllLoaded stays False for the whole reset and is set True only after ListViewFill. An
        ' error jumps past that line, so the flag then stays False.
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
        Einf_Oben.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
        Einf_Unten.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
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
        ' The combos get the literal text "Nothing", not an empty string. TestN checks only for
        ' non-empty text and visibility, so any of these combos counts as filled once it is shown
        ' again.
        nenncombo_M_1.Text = "Nothing"
        nenncombo_M_2.Text = "Nothing"
        nenncombo_S_o1.Text = "Nothing"
        nenncombo_S_o2.Text = "Nothing"
        nenncombo_S_u1.Text = "Nothing"
        nenncombo_S_u2.Text = "Nothing"
        ' Hiralevel is set back to 1 before ListViewFill reads the list.
        Hiralevel = 1
        ListViewFill() 'Die Liste einlesen
        AllLoaded = True
        Exit Sub
ErrorHandler:
        MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - ZurückN")
        Err.Clear()
    End Sub

    ''' <summary>
    ''' A checked box (CheckState 1) hides its picture, and any other state shows it. The pairing is
    ''' not in name order: Check_S_o2 goes with Image2, Check_S_o1 with Image3, Check_M_1 with
    ''' Image6. Image8 is never changed here.
    ''' </summary>
    Public Sub TestN()
        On Error GoTo ErrorHandler
        If Check_kopf.CheckState = 1 Then
            Image1.Visible = False
        Else
            Image1.Visible = True
        End If
        If Check_M_1.CheckState = 1 Then
            Image6.Visible = False
        Else
            Image6.Visible = True
        End If
        If Check_S_o2.CheckState = 1 Then
            Image2.Visible = False
        Else
            Image2.Visible = True
        End If
        If Check_S_o1.CheckState = 1 Then
            Image3.Visible = False
        Else
            Image3.Visible = True
        End If
        If Check_S_u1.CheckState = 1 Then
            Image4.Visible = False
        Else
            Image4.Visible = True
        End If
        If Check_S_u2.CheckState = 1 Then
            Image5.Visible = False
        Else
            Image5.Visible = True
        End If
        If Check_M_2.CheckState = 1 Then
            Image7.Visible = False
        Else
            Image7.Visible = True
        End If

        ' The draw button is enabled as soon as any size combo is both visible and non-empty. The
        ' branch order only decides which Exit Sub is taken. If no combo qualifies, the button is
        ' disabled.
        If nenncombo.Text <> "" And nenncombo.Visible = True Then
            ButtonDraw.Enabled = True
            Exit Sub
        ElseIf nenncombo_S_o1.Text <> "" And nenncombo_S_o1.Visible = True Then
            ButtonDraw.Enabled = True
            Exit Sub
        ElseIf nenncombo_S_o2.Text <> "" And nenncombo_S_o2.Visible = True Then
            ButtonDraw.Enabled = True
            Exit Sub
        ElseIf nenncombo_S_u1.Text <> "" And nenncombo_S_u1.Visible = True Then
            ButtonDraw.Enabled = True
            Exit Sub
        ElseIf nenncombo_S_u2.Text <> "" And nenncombo_S_u2.Visible = True Then
            ButtonDraw.Enabled = True
            Exit Sub
        ElseIf nenncombo_M_1.Text <> "" And nenncombo_M_1.Visible = True Then
            ButtonDraw.Enabled = True
            Exit Sub
        ElseIf nenncombo_M_2.Text <> "" And nenncombo_M_2.Visible = True Then
            ButtonDraw.Enabled = True
            Exit Sub
        Else
            ButtonDraw.Enabled = False
        End If
        Exit Sub
ErrorHandler:
        MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - TestN")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Re-enables the list and both insert buttons without conditions, unlike nenncomboN, which
    ''' leaves the lower one alone for groups 0008 and 0009.
    ''' </summary>
    Public Sub ListsichtN()
        On Error GoTo ErrorHandler
        ListView.Enabled = True
        Einf_Oben.Enabled = True
        Einf_Unten.Enabled = True

        Exit Sub
ErrorHandler:
        MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - ListsichtN")
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Picks two points, writes their plan distance into Klemmlänge, and rewrites the length label
    ''' with an "Le=" prefix unless Runedit is True. When the pick fails, PunkteHolen leaves both
    ''' points zeroed, so Klemmlänge shows 0.
    ''' </summary>
    Public Sub neudefN()
        On Error GoTo ErrorHandler
        PunkteHolen()
        Klemmlänge.Text = CStr(Abstand(P1, P2))
        If Runedit <> True Then Laenge.Text = "Le=" & SClengh() 'Neu Laenge schreiben
        Exit Sub
ErrorHandler:
        MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - neudefN")
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Attaches to the running CAD application and asks for a first point, then a second point with
    ''' the first as base point. Each coordinate is rounded to four decimals.
    ''' </summary>
    Sub PunkteHolen()
        AutoCAD = GetObject(, "GCAD.Application")
        AcDoc = AutoCAD.ActiveDocument
        Dim pStart As New GrxCAD.Geometry.Point3d(0, 0, 0)
        ' Three slots each, so the arrays hold X, Y and Z as zeros before the picks.
        ReDim P1(2) : ReDim P2(2)
        Dim P2m() As Double

        Try
            AcadActivate()
            Try
                'SP-Punkt
                P1 = AcDoc.Utility.GetPoint(, txP1)
                If P1 Is Nothing Then Exit Sub
                ' P2m is the first point converted from world to user coordinates, and it serves
                ' as the base point for the second pick.
                P2m = AcDoc.Utility.TranslateCoordinates(P1, GcadVbaLib.GcCoordinateSystem.gcWorld, GcadVbaLib.GcCoordinateSystem.gcUCS, False)
                P1 = AcDoc.Utility.TranslateCoordinates(P1, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcUCS, False)
                P2 = AcDoc.Utility.GetPoint(P2m, txP2)
                P2 = AcDoc.Utility.TranslateCoordinates(P2, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcUCS, False)
                If P2 Is Nothing Then Exit Sub
            Catch ex As System.Exception
                ' A failed or cancelled pick leaves both points zeroed: no clamping range.
                MsgBox("PunkteHolen", vbCritical + vbSystemModal, vbNullString)
                ReDim P1(2) : ReDim P2(2)
                Exit Sub
            End Try

            ' Rounding to four places turns, for example, 12.345678 into 12.3457. This keeps the
            ' measured distance from carrying pick noise.
            P1(0) = System.Math.Round(P1(0), 4) : P1(1) = System.Math.Round(P1(1), 4) : P1(2) = System.Math.Round(P1(2), 4)
            P2(0) = System.Math.Round(P2(0), 4) : P2(1) = System.Math.Round(P2(1), 4) : P2(2) = System.Math.Round(P2(2), 4)

        Catch ex As GrxCAD.Runtime.Exception
            ' A CAD runtime error clears PSG, shows the message and returns without rounding.
            PSG = False : MsgBox(Err.Description, vbSystemModal, txScrewdesigner) : Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Uses only X and Y, so any height difference is ignored. For example, (0,0,5) and (3,4,0)
    ''' give the square root of 9+16, which is 5. On an error the message is shown and the function
    ''' returns 0.
    ''' </summary>
    Function Abstand(ByRef P1a() As Double, ByRef P2a() As Double) As Double
        'Liefert einen Abstand zurück |P1|P2
        'siehe auch: Der Computer im Ingenieurbau S.189, Kapitel 9.2.1
        On Error GoTo EC_ERR
        Abstand = Math.Sqrt((P2a(0) - P1a(0)) ^ 2 + (P2a(1) - P1a(1)) ^ 2)
        Exit Function
EC_ERR:
        MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Abstand")
        Err.Clear()
    End Function
    ''' <summary>
    ''' Shows an information box only when the overhang text is exactly "99"; any other text does
    ''' nothing.
    ''' </summary>
    Sub eseg()
        'Passwort für Spezielle Osterei.
        If Ueberstand.Text = "99" Then
            MsgBox("Copyright 2010 by Northwind Ltd" & vbLf & "Origin by Max Muster" & vbLf & "Remade by Erika Beispiel" & vbLf & "All Rights reserved", vbInformation, txScrewdesigner)
        End If
    End Sub

    ''' <summary>
    ''' Chooses the item for combo Ritter that best fits the wish DefWish. The wish selects a
    ''' priority list (steel grades, stainless grades or surface finishes). The outer loop runs over
    ''' that list, so list order outranks combo order. For example, with wish "Stahl" and a combo
    ''' holding "Stahl 10.9" then "Stahl 8.8", the result is "Stahl 8.8", because it sits at index 1
    ''' and "Stahl 10.9" at index 3.
    ''' </summary>
    Function Turnier(ByRef Ritter As ComboBox, ByRef DefWish As String) As String
        If DefWish <> "" Then
            Select Case DefWish
                Case "Stahl 8.8", "Stahl"
                    ' Slots 0 to 14 are filled and the loop stops at 14, so slot 15 is never
                    ' compared.
                    Dim array(15) As String : array(0) = "Stahl" : array(1) = "Stahl 8.8" : array(2) = "Stahl 8" : array(3) = "Stahl 10.9" : array(4) = "Stahl 10" : array(5) = "Stahl 12.9" : array(6) = "Stahl 12" : array(7) = "Stahl 6" : array(8) = "Stahl 5.6" : array(9) = "Stahl 5" : array(10) = "Stahl 4.8" : array(11) = "Stahl 4.6" : array(12) = "Stahl 4" : array(13) = "Federstahl" : array(14) = "Automatenstahl"
                    Dim a As Object, i As Short
                    For i = 0 To 14
                        For a = 0 To Ritter.Items.Count - 1
                            If Ritter.Items(a) = array(i) Then
                                Return array(i)
                            End If
                        Next a
                    Next
                Case "A2", "A", "A4", "inox"
                    Dim array(3) As String : array(0) = "A2" : array(1) = "A4" : array(2) = "inox" : array(3) = "inox 1.431"
                    Dim a As Object, i As Short
                    For i = 0 To 3
                        For a = 0 To Ritter.Items.Count - 1
                            If Ritter.Items(a) = array(i) Then
                                Return array(i)
                            End If
                        Next
                    Next
                ' Only the exact wish "verzinkt-blau" reaches this list. Its first entry is
                ' "verzinkt", so a combo offering both returns "verzinkt" rather than the wished
                ' finish.
                Case "verzinkt-blau"
                    Dim array(4) As String : array(0) = "verzinkt" : array(1) = "verzinkt-blau" : array(2) = "feuerverzinkt" : array(3) = "verzinkt-gelb" : array(4) = "schwarz"
                    Dim a As Object, i As Short
                    For i = 0 To 4
                        For a = 0 To Ritter.Items.Count - 1
                            If Ritter.Items(a) = array(i) Then
                                Return array(i)
                            End If
                        Next
                    Next
            End Select
        End If
        ' Reached for an empty wish, an unlisted wish, or when no list entry is in the combo. An
        ' empty combo makes Items(0) fail, and there is no error handler here.
        Turnier = CStr(Ritter.Items(0))
    End Function


    ''' <summary>
    ''' Runs nenncomboN first so the length and draw button are current, then marks the start button
    ''' yellow.
    ''' </summary>
    Sub nenncombo_Clickn()
        'Kommt als erstes
        nenncomboN()
        ToolStripButtonStart.BackColor = Color.Yellow
        'Angleichung aller Materialien an die nenncombo
        Dim a As Object
        ' Each checked part row takes the main size only if that exact text is among its own
        ' items; otherwise it keeps its size. Unchecked rows are never touched.
        If Check_S_o1.CheckState = 1 Then
            For a = 0 To nenncombo_S_o1.Items.Count - 1
                If nenncombo_S_o1.Items(a).ToString = nenncombo.Text Then nenncombo_S_o1.Text = nenncombo.Text
            Next a
        End If
        If Check_S_o2.CheckState = 1 Then
            For a = 0 To nenncombo_S_o2.Items.Count - 1
                If nenncombo_S_o2.Items(a).ToString = nenncombo.Text Then nenncombo_S_o2.Text = nenncombo.Text
            Next a
        End If
        If Check_S_u1.CheckState = 1 Then
            For a = 0 To nenncombo_S_u1.Items.Count - 1
                If nenncombo_S_u1.Items(a).ToString = nenncombo.Text Then nenncombo_S_u1.Text = nenncombo.Text
            Next a
        End If
        If Check_S_u2.CheckState = 1 Then
            For a = 0 To nenncombo_S_u2.Items.Count - 1
                If nenncombo_S_u2.Items(a).ToString = nenncombo.Text Then nenncombo_S_u2.Text = nenncombo.Text
            Next a
        End If
        If Check_M_1.CheckState = 1 Then
            For a = 0 To nenncombo_M_1.Items.Count - 1
                If nenncombo_M_1.Items(a).ToString = nenncombo.Text Then nenncombo_M_1.Text = nenncombo.Text
            Next a
        End If
        If Check_M_2.CheckState = 1 Then
            For a = 0 To nenncombo_M_2.Items.Count - 1
                If nenncombo_M_2.Items(a).ToString = nenncombo.Text Then nenncombo_M_2.Text = nenncombo.Text
            Next a
        End If
    End Sub

    ''' <summary>
    ''' Sets up the nut row M_1 and washer rows S_o1 and S_u1. Each gets the single material "Stahl
    ''' 10.9", a fixed description, visibility and a checked box. The washers also get the finish
    ''' "feuerverzinkt" and a fixed tab text before their material and finish routines run.
    ''' </summary>
    Sub HVGarnitur()
        'Nach DIN 6915 und DIN 6916 bei HV Garnituren
        AllLoaded2 = False
        Material_M_1.Items.Clear() : Material_M_1.Text = "Material" : Material_M_1.Items.Add("Stahl 10.9") : Material_M_1.Text = "Stahl 10.9"
        Check_M_1.Visible = True : Text_M_1.Visible = True : Material_M_1.Visible = True : oberfl_M_1.Visible = True : nenncombo_M_1.Visible = True : Text_M_1.Text = "6Kt-Garnitur-Muttern HV 0,8d nach DIN 6915" : Check_M_1.CheckState = 1 : Material_M_1N()
        ' AllLoaded2 is cleared again before each row, and it is set True only once, after
        ' nenncombo_Clickn.
        AllLoaded2 = False
        Material_S_o1.Items.Clear() : Material_S_o1.Text = "Material" : Material_S_o1.Items.Add("Stahl 10.9") : Material_S_o1.Text = "Stahl 10.9"
        Check_S_o1.Visible = True : Text_S_o1.Visible = True : Material_S_o1.Visible = True : oberfl_S_o1.Visible = True : nenncombo_S_o1.Visible = True : Text_S_o1.Text = "Garnitur-Scheibe HV nach DIN 6916" : Check_S_o1.CheckState = 1
        oberfl_S_o1.Text = "feuerverzinkt" : tab_So1.Text = "ta8899all" : Material_S_o1N() : oberfl_S_o1N()
        AllLoaded2 = False
        Material_S_u1.Items.Clear() : Material_S_u1.Text = "Material" : Material_S_u1.Items.Add("Stahl 10.9") : Material_S_u1.Text = "Stahl 10.9"
        Check_S_u1.Visible = True : Text_S_u1.Visible = True : Material_S_u1.Visible = True : oberfl_S_u1.Visible = True : nenncombo_S_u1.Visible = True : Text_S_u1.Text = "Garnitur-Scheibe HV nach DIN 6916" : Check_S_u1.CheckState = 1
        oberfl_S_u1.Text = "feuerverzinkt" : tab_Su1.Text = "ta8899all" : Material_S_u1N() : oberfl_S_u1N()
        ' Called last so the main size is copied into the three rows just checked.
        nenncombo_Clickn()
        AllLoaded2 = True
    End Sub

    ''' <summary>
    ''' Only a visible main combo outside edit mode gets a new length. The value comes from SClengh
    ''' and is shown with an "L=" prefix, then TestN updates pictures and the draw button.
    ''' </summary>
    Sub nenncomboN()
        'Sprachneutrale Version
        'Kommt als erstes
        On Error GoTo ErrorHandler
        Dim Ber As Object
        If nenncombo.Visible = True Then
            If Runedit = False Then
                Ber = SClengh
                ' When Flexodouble is True after the length calculation, the routine leaves at
                ' once. The label, catalogue, list and insert buttons then keep their previous
                ' state.
                If Flexodouble = True Then Exit Sub
                nenncombo.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)
                Laenge.Text = "L=" & Ber
                Laenge.Visible = True
                Katalog.Visible = True
                TestN()
            End If
        End If
        ListView.Enabled = True
        ' The lower insert button is enabled for every group except "0008" and "0009". It is never
        ' disabled here, so for those two groups it keeps whatever state it had.
        If gruppe <> "0008" _
            AndAlso gruppe <> "0009" Then
            Einf_Unten.Enabled = True
        End If
        Einf_Oben.Enabled = True
        NewIn = False : Ber = False
        Exit Sub
ErrorHandler:
        ' Error 3075 gets a not-available message and unchecks the head box. Every other error
        ' gets the generic message.
        If Err.Number = 3075 Then
            MsgBox("In dieser Version nicht vorhanden!", MsgBoxStyle.Information, txScrewdesigner)
            Err.Clear()
            Check_kopf.CheckState = 0
        Else
            MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - nenncomboN")
            Err.Clear()
        End If
    End Sub
End Class
