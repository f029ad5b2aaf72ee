' Fills the stage thickness fields from the chosen nominal sizes, creates or fetches drawing
' layers named after material and line style, measures an angle with a temporary line, and picks a
' stock screw length from the selected table. Each oberfl_S_* sub sets the shared stufe field,
' calls oberflkopfN, then runs its nenncombo_S_*N. That sub copies a value into one of D1–D4 and
' calls nenncomboN and TestN. SClengh adds clamp length, overhang and D1–D6, searches the table
' rows by length, and hands off to SC_Nichtmetrisch or sclengh_HM in the special cases. Both
' searches share the Dr field and signal failure by showing Warnung and returning 0.
Imports System.Data.OleDb
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Windows
Imports ZWCAD


Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl


#Region "Subs"
    ''' <summary>
    ''' Selects the rows of the table named in tab_So1 whose [#003#48] matches the combo text and
    ''' copies [#023#48] into D1, which SClengh reads as Dicke(1). The text goes unescaped into a
    ''' LIKE filter, so * and ? act as wildcards. If no row matches, Dr1(0) raises and the handler
    ''' exits silently: D1 keeps its old value and nenncomboN, TestN and the enabling are skipped.
    ''' </summary>
    Public Sub nenncombo_S_o1N()
        On Error GoTo Fehler

        nenncombo_S_o1.BackColor = ColorTranslator.FromOle(Weiss)
        Dim Dr1() As DataRow
        Dim i As String, a As String
        i = tab_So1.Text
        a = "[#003#48] like '" & nenncombo_S_o1.Text & "'"
        Dr1 = CurrentDB.Tables(i).Select(a)
        D1.Text = Dr1(0).Item("#023#48")
        nenncomboN()
        TestN()
        ListView.Enabled = True
        Einf_Oben.Enabled = True
        ' For groups 0008 and 0009 Einf_Unten is left as it was, whereas the lower-stage subs
        ' enable it without this check.
        If gruppe <> "0008" Then  ' Klebegelenk nicht vertauschbar
            If gruppe <> "0009" Then  ' zylindrisches Gelenk nicht vertauschbar
                Einf_Unten.Enabled = True
            End If
        End If
        Exit Sub
Fehler:
    End Sub
    ''' <summary>
    ''' Same steps as nenncombo_S_o1N, for tab_So2, nenncombo_S_o2 and D2.
    ''' </summary>
    Public Sub nenncombo_S_o2N()
        On Error GoTo Fehler

        nenncombo_S_o2.BackColor = ColorTranslator.FromOle(Weiss)
        Dim Dr1() As DataRow
        Dim i As String, a As String
        i = tab_So2.Text
        a = "[#003#48] like '" & nenncombo_S_o2.Text & "'"
        Dr1 = CurrentDB.Tables(i).Select(a)
        D2.Text = Dr1(0).Item("#023#48")
        nenncomboN()
        TestN()
        ListView.Enabled = True
        Einf_Oben.Enabled = True
        If gruppe <> "0008" Then  ' Klebegelenk nicht vertauschbar
            If gruppe <> "0009" Then  ' zylindrisches Gelenk nicht vertauschbar
                Einf_Unten.Enabled = True
            End If
        End If
        Exit Sub
Fehler:
    End Sub
    ''' <summary>
    ''' Same lookup for tab_Su1 into D3, except that Einf_Unten is enabled for every group.
    ''' </summary>
    Public Sub nenncombo_S_u1N()
        On Error GoTo Fehler
        nenncombo_S_u1.BackColor = ColorTranslator.FromOle(Weiss)
        Dim Dr1() As DataRow
        Dim i As String, a As String
        i = tab_Su1.Text
        a = "[#003#48] like '" & nenncombo_S_u1.Text & "'"
        Dr1 = CurrentDB.Tables(i).Select(a)
        D3.Text = Dr1(0).Item("#023#48")
        nenncomboN()
        TestN()
        ListView.Enabled = True
        Einf_Oben.Enabled = True
        Einf_Unten.Enabled = True
        Exit Sub
Fehler:
    End Sub
    ''' <summary>
    ''' Same lookup for tab_Su2 into D4, again enabling Einf_Unten for every group.
    ''' </summary>
    Public Sub nenncombo_S_u2N()
        On Error GoTo Fehler
        nenncombo_S_u2.BackColor = ColorTranslator.FromOle(Weiss)
        Dim Dr1() As DataRow
        Dim i As String, a As String
        i = tab_Su2.Text
        a = "[#003#48] like '" & nenncombo_S_u2.Text & "'"
        Dr1 = CurrentDB.Tables(i).Select(a)
        D4.Text = Dr1(0).Item("#023#48")
        nenncomboN()
        TestN()
        ListView.Enabled = True
        Einf_Oben.Enabled = True
        Einf_Unten.Enabled = True
        Exit Sub
Fehler:
    End Sub
    Public Sub oberfl_S_o1N()
        On Error GoTo Fehler

        ' stufe is a shared field. It is assigned again before the second oberflkopfN call, so
        ' that call sees "o1" whatever the first call left there. nenncombo_S_o1N has its own
        ' silent handler, so this message box only shows errors raised here or passed up from
        ' oberflkopfN.
        stufe = "o1"
        oberflkopfN(False)
        stufe = "o1"
        oberflkopfN(False)
        nenncombo_S_o1N()
        oberfl_S_o1.Visible = True
        Material_S_o1.BackColor = ColorTranslator.FromOle(Weiss)

        Exit Sub
Fehler:
        MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - oberfl_S_o1N")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Same sequence with stufe "o2", refreshing D2.
    ''' </summary>
    Public Sub oberfl_S_o2N()
        On Error GoTo Fehler

        stufe = "o2"
        oberflkopfN(False)
        stufe = "o2"
        oberflkopfN(False)
        nenncombo_S_o2N()
        oberfl_S_o2.Visible = True
        Material_S_o2.BackColor = ColorTranslator.FromOle(Weiss)

        Exit Sub
Fehler:
        MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - oberfl_S_o2N")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Same sequence with stufe "u1", refreshing D3.
    ''' </summary>
    Public Sub oberfl_S_u1N()
        On Error GoTo Fehler
        stufe = "u1"
        oberflkopfN(False)
        stufe = "u1"
        oberflkopfN(False)
        nenncombo_S_u1N()
        oberfl_S_u1.Visible = True
        Material_S_u1.BackColor = ColorTranslator.FromOle(Weiss)
        Exit Sub
Fehler:
        MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - oberfl_S_u1N")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Same sequence with stufe "u2", refreshing D4.
    ''' </summary>
    Public Sub oberfl_S_u2N()
        On Error GoTo Fehler
        stufe = "u2"
        oberflkopfN(False)
        stufe = "u2"
        oberflkopfN(False)
        nenncombo_S_u2N()
        oberfl_S_u2.Visible = True
        Material_S_u2.BackColor = ColorTranslator.FromOle(Weiss)
        Exit Sub
Fehler:
        MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - oberfl_S_u2N")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' typ "S" takes the head material, and typ "C" takes one of six stage or nut materials chosen
    ''' by Nr 1–6. Any other Nr leaves the material empty. Strich picks the line style.
    ''' </summary>
    Public Function Layer(ByRef typ As String, ByRef Strich As String, Optional ByRef Nr As Short = 0) As ZcadLayer
        Dim pEntColorIndex As Short
        Dim material As String
        Dim pLayername As String
        Dim pLinetype As String = ""
        material = ""
        pLayername = ""
        On Error GoTo Fehler

        Select Case typ
            Case "S"
                material = MaterialKopf.Text
            Case "C"
                Select Case Nr
                    Case 1
                        material = Material_S_o1.Text
                    Case 2
                        material = Material_S_o2.Text
                    Case 3
                        material = Material_S_u1.Text
                    Case 4
                        material = Material_S_u2.Text
                    Case 5
                        material = Material_M_1.Text
                    Case 6
                        material = Material_M_2.Text
                End Select
        End Select
        ' Material names are reduced to two-letter codes, and anything starting with "Sta" counts
        ' as steel. Messing and Kupfer also start the color index at 241. All other materials
        ' start at 0, and an unlisted name goes into the layer name unchanged.
        If Mid(material, 1, 3) = "Sta" Or material = "Federstahl" Then material = "St"
        If material = "A2" Then material = "Cn"
        If material = "A4" Then material = "Cn"
        If material = "Aluminium" Then material = "Al"
        If material = "Polyamid 6.6" Or material = "Polyamid" Then material = "Pl"
        If material = "Messing" Or material = "Kupfer" Then material = "Gm" : pEntColorIndex = 241
        If material = "Presspan" Or material = "Hartpapier" Then material = "Wo"
        ' Each style adds its own color offset, suffix and linetype. Messing with "E" gives index
        ' 243 and layer Gm_Sc_EDGE, and St with "HI" gives 4 and St_Sc_HIDD.
        Select Case Strich
            Case "E"
                pEntColorIndex += 2
                pLayername = material & "_Sc_EDGE"
                pLinetype = "continuous"
            Case "HI"
                pEntColorIndex += 4
                pLayername = material & "_Sc_HIDD"
                pLinetype = "Hidden"
            Case "HA"
                pEntColorIndex += 6
                pLayername = material & "_Sc_HATCH"
                pLinetype = "continuous"
            Case "C"
                pLayername = material & "_Sc_Cont"
                pLinetype = "continuous"
            Case "Ce"
                pEntColorIndex += 8
                pLayername = material & "_Sc_Cent"
                pLinetype = "center"
        End Select
        On Error Resume Next                                            '//Ausgabe von Fehlermeldung unterbinden
        ' Below 10, that is for every material not starting at 241, the color is copied from a
        ' layer named by the first three characters plus everything from the seventh, so
        ' St_Sc_EDGE looks up St_EDGE. If that layer is missing, pilayer stays Nothing, the color
        ' read is skipped and 11 is added, so St with "E" ends at 13.
        If pEntColorIndex < 10 Then
            Dim pilayer As ZcadLayer = AcDoc.Layers.Item(Mid(pLayername, 1, 3) + Mid(pLayername, 7))
            pEntColorIndex = pilayer.color
            If (pilayer Is Nothing) Then pEntColorIndex += 11
        End If

        ' A new layer gets the computed color and linetype only when CheckLayer reports it absent.
        ' An existing layer keeps its own settings.
        If CheckLayer(pLayername, AcDoc, False) = False Then
            Layer = AcDoc.Layers.Add(pLayername)                 '//anlegen des Layers
            Layer.color = pEntColorIndex                 '//zuweisen der Farbe
            Layer.Linetype = pLinetype

        End If

        ' Both branches fetch the layer by name, so the caller gets the document's layer whether
        ' it was just added or already existed.
        Layer = AcDoc.Layers.Item(pLayername)
        ' The errors let pass above are not handed on: a caller that ends in its own handler would report them.
        Err.Clear()
        Exit Function

Fehler:
        ' For these two error numbers the handler loads verdeckt and mitte from acadiso.lin and
        ' maps Hidden and center to them. It then creates the layer and makes it the active layer,
        ' which the normal path does not do. Any other error is cleared and Nothing is returned.
        Select Case Err.Number
            Case -2145386476, -2147418113
                AcDoc.Linetypes.Load("verdeckt", "acadiso.lin")
                AcDoc.Linetypes.Load("mitte", "acadiso.lin")
                Layer = AcDoc.Layers.Add(pLayername)                 '//anlegen des Layers
                Select Case pLinetype
                    Case "Hidden"
                        pLinetype = "verdeckt"
                    Case "center"
                        pLinetype = "mitte"
                End Select
                Layer.color = pEntColorIndex                 '//zuweisen der Farbe
                Layer.Linetype = pLinetype
                AcDoc.ActiveLayer = Layer
                Err.Clear()
        End Select
        Err.Clear()
    End Function
    ''' <summary>
    ''' Gets the angle from P1 to P2 by adding a line to model space, reading its Angle and deleting
    ''' the line again. The return type is undeclared, so the result is an Object. After an error it
    ''' is Nothing and a message box reports it.
    ''' </summary>
    Public Function Winkel()
        Dim shape As ZcadLine
        On Error GoTo Fehler

        shape = AcDoc.ModelSpace.AddLine(P1, P2)
        Winkel = shape.Angle
        shape.Delete()

        Exit Function
Fehler:
        MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Winkel")
        Err.Clear()
    End Function
    Public Function SC_Nichtmetrisch() As Double

        Dim i As String, AB As String
        Dim Case_klem As Short, Dicke(6) As Double, Klemm_Ueb_max As Double

        i = Tab_SC.Text
        Warnung.Visible = False
        ' An empty table name or the text Label2 returns 0 at once.
        If i = "" Or i = "Label2" Then SC_Nichtmetrisch = 0 : Exit Function
        Dim Klemmlenge As Double = Convert.ToDouble(Klemmlänge.Text)
        Dim SclengeMin As Double, Sclenge As Double, kont As Boolean, Flexo As Boolean
        Dim Ueberstand_text As Double = Convert.ToDouble(Ueberstand.Text)

        Dicke(1) = Convert.ToDouble(D1.Text)
        Dicke(2) = Convert.ToDouble(D2.Text)
        Dicke(3) = Convert.ToDouble(D3.Text)
        Dicke(4) = Convert.ToDouble(D4.Text)
        Dicke(5) = Convert.ToDouble(D5.Text)
        Dicke(6) = Convert.ToDouble(D6.Text)

        ' Example: clamp length 10, overhang 2 and D1 = 3 with the other thicknesses 0 require 15.
        Sclenge = Klemmlenge + Ueberstand_text + Dicke(1) + Dicke(2) + Dicke(3) + Dicke(4) + Dicke(5) + Dicke(6)
        AB = "[#003#48] like '" & nenncombo.Text & "'"
        ' Dr is a class field shared with SClengh. It receives the rows for the chosen nominal
        ' size sorted ascending by [#014#48], and both searches below depend on that order.
        Dr = CurrentDB.Tables(i).Select(AB, "[#014#48]")

        ' Only the presence of columns matters here. #049#48 sets kont, #235#48 sets Flexo, and
        ' with Flexodouble the original overhang is kept in Klemm_Ueb_max.
        With CurrentDB.Tables(i)
            For IK As Short = 0 To .Columns.Count - 1
                If .Columns(IK).ColumnName = "#049#48" Then kont = True
                If .Columns(IK).ColumnName = "#235#48" Then Flexo = True : If Flexodouble Then Klemm_Ueb_max = Convert.ToDouble(Ueberstand.Text)
            Next IK
        End With

        ' The first row in ascending order whose minimum reaches the required length wins. With
        ' rows 12, 16 and 20, no Flexo column and 15 required, 16 is returned.
        If Ueberstand_text >= 0 Then
            For IK As Integer = 0 To Dr.Count - 1
                If kont Or Not Flexo Then
                    SclengeMin = Dr(IK).Item("#014#48")
                End If
                ' When both columns exist, this formula overrides the one above. Case_klem is
                ' never assigned in this function, so it subtracts 0. With Flexodouble each row
                ' rewrites Ueberstand from the original value: overhang 5 with [#235#48] = 3 gives
                ' 2, and with 7 gives 0, never a negative value.
                If Flexo Then
                    SclengeMin = CDbl(Dr(IK).Item("#014#48") - Dr(IK).Item("#235#48") - Case_klem)
                    If Flexodouble Then
                        AllLoaded2 = False
                        If (Klemm_Ueb_max - Dr(IK).Item("#235#48")) > 0 Then
                            Ueberstand.Text = CStr(Klemm_Ueb_max - Dr(IK).Item("#235#48"))
                        Else
                            Ueberstand.Text = CStr(0)
                        End If
                        AllLoaded2 = True
                    End If
                End If
                ' The required length is recomputed for each row from the possibly rewritten
                ' Ueberstand.Text, so with Flexodouble it can change from row to row.
                Sclenge = Klemmlenge + Ueberstand.Text + Dicke(1) + Dicke(2) + Dicke(3) + Dicke(4) + Dicke(5) + Dicke(6)
                If Sclenge <= SclengeMin Then
                    SC_Nichtmetrisch = Dr(IK).Item("#014#48")
                    Exit Function
                End If
            Next IK

        End If
        ' Errors jump to Fehler only from here on. A failing conversion or lookup above propagates
        ' to the caller.
        On Error GoTo Fehler
        If Ueberstand_text < 0 Then
            ' A negative overhang searches from the longest row down.
            For IK As Integer = Dr.Count - 1 To 0 Step -1
                If Sclenge >= Dr(IK).Item("#014#48") Then
                    SC_Nichtmetrisch = Dr(IK).Item("#014#48")
                    Exit Function
                End If

            Next IK

        End If
Fehler:
        ' Reached when no row fits or after an error. The warning appears only while nenncombo is
        ' visible, and 0 is returned either way because the result is not set on this path.
        If nenncombo.Visible = True Then Warnung.Visible = True : SC_Nichtmetrisch = 0
        On Error Resume Next
        Err.Clear()
    End Function
    Public Function SClengh() As Double

        ' Tables whose Hirafeld text starts with \0001\0009 use the non-metric search.
        If Mid(Hirafeld.Text, 1, 10) = "\0001\0009" Then SClengh = SC_Nichtmetrisch() : Exit Function
        ' LengthErr is set below when the shaft is too long, and nothing in this function clears
        ' it. While it is set, every call returns 0.
        If LengthErr Then SClengh = 0 : Exit Function
        Dim i As String, AB As String
        Dim Dr1() As DataRow, Dr2() As DataRow, Case_klem As Short
        Dim Dicke(6) As Double
        Dim Klemmlenge As Double, SclengeMin As Double, Sclenge As Double, klem_nenn As Double, kont As Boolean, Flexo As Boolean
        Dim Ueberstand_text As Double
        i = Tab_SC.Text
        If i = "" Then SClengh = 0 : Exit Function
        Warnung.Visible = False
        If i = "Label2" Then SClengh = 0 : Exit Function

        Klemmlenge = Convert.ToDouble(Klemmlänge.Text)

        Ueberstand_text = Convert.ToDouble(Ueberstand.Text)

        Dicke(1) = Convert.ToDouble(D1.Text)
        Dicke(2) = Convert.ToDouble(D2.Text)
        Dicke(3) = Convert.ToDouble(D3.Text)
        Dicke(4) = Convert.ToDouble(D4.Text)
        Dicke(5) = Convert.ToDouble(D5.Text)
        Dicke(6) = Convert.ToDouble(D6.Text)

        ' If a nut text contains "utmutter", the length comes from sclengh_HM with index 5 or 6,
        ' the same slots as D5 and D6. The first nut is checked first.
        If InStr(1, Text_M_1.Text, "utmutter") Then SClengh = sclengh_HM(5) : Exit Function
        If InStr(1, Text_M_2.Text, "utmutter") Then SClengh = sclengh_HM(6) : Exit Function
        Sclenge = Klemmlenge + Ueberstand_text + Dicke(1) + Dicke(2) + Dicke(3) + Dicke(4) + Dicke(5) + Dicke(6)
        ' klem_nenn counts only D1–D4 and the clamp length, leaving out D5, D6 and the overhang.
        ' The shaft check compares against it.
        klem_nenn = Dicke(1) + Dicke(2) + Dicke(3) + Dicke(4) + Klemmlenge
        AB = "[#003#48] like '" & nenncombo.Text & "'"
        Dr = CurrentDB.Tables(i).Select(AB, "[#014#48]")

        With CurrentDB.Tables(i)
            For IK As Short = 0 To .Columns.Count - 1
                If .Columns(IK).ColumnName = "#049#48" Then kont = True
                If .Columns(IK).ColumnName = "#235#48" Then Flexo = True
            Next IK
        End With
        Case_klem = 0
        ' CDbl raises on a non-numeric part of the table name, and no handler is active yet, so
        ' the error reaches the caller. For a name like AB1820 the fourth character 8 gives 1, and
        ' the digits 1820 are neither 8894 nor 8897, so Case_klem stays 1.
        If CDbl(Mid(i, 4, 1)) = 8 Then Case_klem = 1
        If CDbl(Mid(i, 3, 4)) = 8894 Then Case_klem = 0
        If CDbl(Mid(i, 3, 4)) = 8897 Then Case_klem = 0

        If Ueberstand_text >= 0 Then
            For IK As Integer = 0 To Dr.Count - 1
                ' Example: with no kont column, Case_klem 1, rows 20, 25 and 30 and 24 required,
                ' row 20 gives 19 and row 25 gives 24, so 25 is returned.
                If kont Then
                    If Flexo Then
                        SclengeMin = CDbl(Dr(IK).Item("#014#48") - Dr(IK).Item("#235#48") - Case_klem)
                    Else
                        SclengeMin = CDbl(Dr(IK).Item("#014#48") - Dr(IK).Item("#049#48") - Case_klem)
                    End If
                Else
                    SclengeMin = CDbl(Dr(IK).Item("#014#48") - Case_klem)
                End If
                If Sclenge <= SclengeMin Then
                    SClengh = Dr(IK).Item("#014#48")
                    ' A table without a #015#48 column makes Select raise and jump to Schaftende,
                    ' which returns the length without a shaft check. On Error GoTo 0 then
                    ' switches handling off, so later errors reach the caller.
                    On Error GoTo Schaftende
                    Dr1 = CurrentDB.Tables(i).Select("[#015#48] > 0")
                    On Error GoTo 0
                    ' The combo text after its first character must be a plain decimal because it
                    ' goes unquoted into a numeric filter. M8 with length 25 gives [#013#48] = 8
                    ' AND [#014#48] = 25.
                    If Dr1.Count > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch(Mid(nenncombo.Text, 2), "^\d+(\.\d+)?$") Then
                        Schaft = True
                        AB = "[#013#48] = " & Mid(nenncombo.Text, 2)
                        AB = AB & " AND [#014#48] = " & SClengh
                        Dr2 = CurrentDB.Tables(i).Select(AB)
                        If Dr2.Count > 0 Then
                            ' If the matching row's length minus [#015#48] exceeds klem_nenn, the
                            ' message is shown and LengthErr is set. The found length is still
                            ' returned on this call.
                            If (Dr2(0).Item("#014#48") - Dr2(0).Item("#015#48")) > klem_nenn Then MsgBox("Der Schaft der gewählten Schraube" & ControlChars.Lf & "ist zu lang" & ControlChars.Lf & "Durchmesser ändern", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner) : LengthErr = True
                        End If
                    End If
Schaftende:
                    Exit Function
                End If
            Next IK

        End If
        On Error GoTo Fehler
        ' With a negative overhang, the longest row whose length does not exceed Sclenge is
        ' returned.
        If Ueberstand_text < 0 Then
            For IK As Integer = Dr.Count - 1 To 0 Step -1
                If Sclenge >= Dr(IK).Item("#014#48") Then
                    SClengh = Dr(IK).Item("#014#48")
                    Exit Function
                End If
            Next IK
        End If
Fehler:
        ' Same fallback as in SC_Nichtmetrisch: the warning shows only while nenncombo is visible,
        ' and the result is 0.
        If nenncombo.Visible = True Then Warnung.Visible = True : SClengh = 0
        On Error Resume Next
        Err.Clear()
    End Function
#End Region
End Class
