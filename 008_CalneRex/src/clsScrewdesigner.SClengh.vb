' Fills part values from data tables and picks a screw length for a drawing control, and creates
' the CAD layers that match a material and a line kind. The nenncombo_S_* subs, started through
' oberfl_S_*, look up the row for the selected combo text and write one value into D1–D4. SClengh
' later adds clamp length, overhang and D1–D6 and returns the first fitting length from the table
' named in Tab_SC, handing special cases to SC_Nichtmetrisch or sclengh_HM. State is shared
' through Dr, stufe, LengthErr, Schaft and the controls' text, so the D fields must hold numbers
' before a length is computed.
Option Strict Off
Option Explicit On

Imports System.Math
Imports GcadVbaLib
Imports System.Runtime.InteropServices

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Passed to ColorTranslator.FromOle to reset the BackColor of combos and material fields each
    ''' time a selection is processed.
    ''' </summary>
    Public Const Weiss As Integer = -2147483643 'do not change becaus it is windows system style

    ''' <summary>
    ''' The length functions read these controls: Klemmlänge and D5/D6 are summands, Tab_SC holds
    ''' the table name, Hirafeld and Text_M_1/Text_M_2 choose special routes, and nenncombo holds
    ''' the key used for the row lookup.
    ''' </summary>
    Public WithEvents nenncombo As ComboBox
    Public WithEvents Klemmlänge As TextBox
    Public WithEvents Hirafeld As Label
    Public WithEvents Text_M_2 As Label
    Public WithEvents D6 As Label
    Public WithEvents Text_M_1 As Label
    Public WithEvents D5 As Label
    Public WithEvents Tab_SC As Label
    '............................................................misc................................................................................

    Sub nenncombo_S_o1N()

        ' Any error ends the sub silently at plausibel1, including an empty match where Dr(0)
        ' fails, so the later enable steps are skipped.
        On Error GoTo plausibel1
        Me.nenncombo_S_o1.BackColor = ColorTranslator.FromOle(Weiss)

        Dim dt As DataTable
        Dim Dr() As DataRow
        Dim Ausdruck As String
        Dim strSQL As String

        strSQL = Me.tab_So1.Text
        ' The filter uses LIKE on the combo text. Dr(0) takes the first matching row, so with
        ' several matches the table order decides which one is used.
        Ausdruck = "[#003#48] like '" & Me.nenncombo_S_o1.Text & "'"

        dt = CurrentDB.Tables(strSQL)
        Dr = dt.Select(Ausdruck)

        ' D1 is one of the six summands that SClengh and SC_Nichtmetrisch add to the clamp length.
        Me.D1.Text = Dr(0).Item("#023#48")

        nenncomboN()
        TestN()
        Me.ListView.Enabled = True
        Me.Einf_Oben.Enabled = True
        ' For gruppe 0008 and 0009 the jump leaves Einf_Unten in its current state, while
        ' Einf_Oben has already been enabled. The lower-part subs have no such check.
        If gruppe = "0008" Then GoTo plausibel1
        If gruppe = "0009" Then GoTo plausibel1
        Me.Einf_Unten.Enabled = True
plausibel1:

    End Sub

    Sub nenncombo_S_o2N()

        ' Same steps as nenncombo_S_o1N, but the value comes from the tab_So2 table and is written
        ' to D2.
        On Error GoTo plausibel1
        Me.nenncombo_S_o2.BackColor = ColorTranslator.FromOle(Weiss)

        Dim dt As DataTable
        Dim Dr() As DataRow
        Dim Ausdruck As String
        Dim strSQL As String

        strSQL = Me.tab_So2.Text
        Ausdruck = "[#003#48] like '" & Me.nenncombo_S_o2.Text & "'"

        dt = CurrentDB.Tables(strSQL)
        Dr = dt.Select(Ausdruck)

        Me.D2.Text = Dr(0).Item("#023#48")

        nenncomboN()
        TestN()
        Me.ListView.Enabled = True
        Me.Einf_Oben.Enabled = True
        If gruppe = "0008" Then GoTo plausibel1
        If gruppe = "0009" Then GoTo plausibel1
        Me.Einf_Unten.Enabled = True
plausibel1:


    End Sub

    Sub nenncombo_S_u1N()

        ' Lower-part variant that reads from the tab_Su1 table and writes to D3. Einf_Unten is
        ' enabled with no gruppe check.
        On Error GoTo plausibel1
        Me.nenncombo_S_u1.BackColor = ColorTranslator.FromOle(Weiss)

        Dim dt As DataTable
        Dim Dr() As DataRow
        Dim Ausdruck As String
        Dim strSQL As String

        strSQL = Me.tab_Su1.Text
        Ausdruck = "[#003#48] like '" & Me.nenncombo_S_u1.Text & "'"

        dt = CurrentDB.Tables(strSQL)
        Dr = dt.Select(Ausdruck)

        Me.D3.Text = Dr(0).Item("#023#48")

        nenncomboN()
        TestN()
        Me.ListView.Enabled = True
        Me.Einf_Oben.Enabled = True
        Me.Einf_Unten.Enabled = True
plausibel1:

    End Sub

    Sub nenncombo_S_u2N()

        ' Lower-part variant that reads from the tab_Su2 table and writes to D4.
        On Error GoTo plausibel1
        Me.nenncombo_S_u2.BackColor = ColorTranslator.FromOle(Weiss)

        Dim dt As DataTable
        Dim Dr() As DataRow
        Dim Ausdruck As String
        Dim strSQL As String

        strSQL = Me.tab_Su2.Text
        Ausdruck = "[#003#48] like '" & Me.nenncombo_S_u2.Text & "'"

        dt = CurrentDB.Tables(strSQL)
        Dr = dt.Select(Ausdruck)

        Me.D4.Text = Dr(0).Item("#023#48")

        nenncomboN()
        TestN()
        Me.ListView.Enabled = True
        Me.Einf_Oben.Enabled = True
        Me.Einf_Unten.Enabled = True
plausibel1:

    End Sub


    ' oberflächenMaterial
    Sub oberfl_S_o1N()

        ' stufe is set before each oberflkopfN call, and both calls run before the row lookup that
        ' fills D1. The control is shown only if none of these steps raised an error.
        On Error GoTo plausibel1
        stufe = "o1"

        Call oberflkopfN(False)
        stufe = "o1"
        Call oberflkopfN(False)
        Call nenncombo_S_o1N()
        Me.oberfl_S_o1.Visible = True
        Me.Material_S_o1.BackColor = ColorTranslator.FromOle(Weiss)
plausibel1:
        If Err.Number = 0 Then Exit Sub
        ' MsgBox style 16 + 4096 is a critical icon with a system-modal box. Err.Clear lets the
        ' caller go on as if the sub had succeeded.
        MsgBox(Err.Number & Space(1) & Err.Description, 16 + 4096 + 0, txScrewdesigner & " - oberfl_S_o1N")
        Err.Clear()
    End Sub

    Sub oberfl_S_o2N()

        ' Same sequence as oberfl_S_o1N for stage o2, ending in nenncombo_S_o2N.
        On Error GoTo plausibel1
        stufe = "o2"
        Call oberflkopfN(False)
        stufe = "o2"
        Call oberflkopfN(False)
        Call nenncombo_S_o2N()
        Me.oberfl_S_o2.Visible = True
        Me.Material_S_o2.BackColor = ColorTranslator.FromOle(Weiss)
plausibel1:
        If Err.Number = 0 Then Exit Sub
        MsgBox(Err.Number & Space(1) & Err.Description, 16 + 4096 + 0, txScrewdesigner & " - oberfl_S_o2N")
        Err.Clear()
    End Sub

    Sub oberfl_S_u1N()

        ' Same sequence for stage u1, ending in nenncombo_S_u1N.
        On Error GoTo plausibel1
        stufe = "u1"

        Call oberflkopfN(False)
        stufe = "u1"
        Call oberflkopfN(False)
        Call nenncombo_S_u1N()
        Me.oberfl_S_u1.Visible = True
        Me.Material_S_u1.BackColor = ColorTranslator.FromOle(Weiss)
plausibel1:
        If Err.Number = 0 Then Exit Sub
        MsgBox(Err.Number & Space(1) & Err.Description, 16 + 4096 + 0, txScrewdesigner & " - oberfl_S_u1N")
        Err.Clear()
    End Sub

    Sub oberfl_S_u2N()

        ' Same sequence for stage u2, ending in nenncombo_S_u2N.
        On Error GoTo plausibel1
        stufe = "u2"

        Call oberflkopfN(False)
        stufe = "u2"
        Call oberflkopfN(False)
        Call nenncombo_S_u2N()
        Me.oberfl_S_u2.Visible = True
        Me.Material_S_u2.BackColor = ColorTranslator.FromOle(Weiss)
plausibel1:
        If Err.Number = 0 Then Exit Sub
        MsgBox(Err.Number & Space(1) & Err.Description, 16 + 4096 + 0, txScrewdesigner & " - oberfl_S_u2N")
        Err.Clear()
    End Sub

    Function Layer(ByRef typ As String, ByRef Strich As String, Optional ByRef Nr As Short = 0) As GcadVbaLib.GcadLayer
        'lamellen farben nicht vergessen-->

        'Farben in VBA
        '                1       Rot
        '                2       Gelb
        '                3       Grün
        '                4       Zyan oder Cyan
        '                5       Blau
        '                6       Magenta
        '                7       Schwarz oder Weiß

        'Strichart 1)
        '(Keine Angabe Kontinuierliche Linie
        'Führungsstrich Folgt dem Material
        'Gestrichelt (von einem kurzen, gestrichelten Strich gefolgt)
        'Strichpunktiert
        '(doppelte Punkte und Einzelpunkte wechseln sich ab)
        'Doppelt-gestrichelt (von einem langen, gestrichelten Strich gefolgt)


        Dim Farbe As Short
        ' Material starts empty, so a typ other than S or C, or an Nr outside 1–6, gives a layer
        ' name that starts with an underscore.
        Dim Material As String
        Dim Layername As String
        Dim Linientyp As String = ""
        Material = ""
        Layername = ""

        On Error GoTo plausibel
        Select Case typ
            Case "S" ' Schraube
                Material = MaterialKopf.Text
            Case "C" 'Klemmteile
                Select Case Nr
                    Case 1
                        Material = Material_S_o1.Text
                    Case 2
                        Material = Material_S_o2.Text
                    Case 3
                        Material = Material_S_u1.Text
                    Case 4
                        Material = Material_S_u2.Text
                    Case 5
                        Material = Material_M_1.Text
                    Case 6
                        Material = Material_M_2.Text
                End Select
        End Select
        ' Material names become short codes. Anything starting with "Sta" counts as steel. Messing
        ' and Kupfer also set Farbe to 241, which later skips the color lookup.
        If Mid(Material, 1, 3) = "Sta" Or Material = "Federstahl" Then Material = "St"
        If Material = "A2" Then Material = "Cn"
        If Material = "A4" Then Material = "Cn"
        If Material = "Aluminium" Then Material = "Al"
        If Material = "Polyamid 6.6" Or Material = "Polyamid" Then Material = "Pl"
        If Material = "Messing" Or Material = "Kupfer" Then Material = "Gm" : Farbe = 241
        If Material = "Presspan" Or Material = "Hartpapier" Then Material = "Wo"
        ' Each line kind adds an offset to Farbe (E 2, HI 4, HA 6, C 0, Ce 8) and picks a layer
        ' suffix and linetype. An unknown Strich leaves Layername as an empty string.
        Select Case Strich
            Case "E" ' Kanten
                Farbe = Farbe + 2
                Layername = Material & "_Sc_EDGE"
                Linientyp = "continuous"
            Case "HI" 'Verdeckte
                Farbe = Farbe + 4
                Layername = Material & "_Sc_HIDD"
                Linientyp = "Hidden"
            Case "HA" 'Schraffur
                Farbe = Farbe + 6
                Layername = Material & "_Sc_HATCH"
                Linientyp = "continuous"
            Case "C" 'Kontur
                Layername = Material & "_Sc_Cont"
                Linientyp = "continuous"
            Case "Ce" 'Kontur
                Farbe = Farbe + 8
                Layername = Material & "_Sc_Cent"
                Linientyp = "center"
        End Select
        On Error Resume Next
        'Farbe fürs Bilden des Layers heraussuchen
        If Farbe < 10 Then
            Dim objl As GcadVbaLib.GcadLayer
            ' The template layer name joins the first three characters with the rest from position
            ' 7. For example, "St_Sc_EDGE" gives "St_" & "EDGE" = "St_EDGE". Its color replaces
            ' the offset color.
            objl = AcDoc.Layers.Item(Mid(Layername, 1, 3) & Mid(Layername, 7))
            Farbe = objl.color
            ' Under Resume Next a missing template leaves objl as Nothing, and the color read is
            ' skipped. Farbe then keeps its offset plus 11. For St with E this is 2 + 11 = 13.
            If objl Is Nothing Then Farbe = Farbe + 11
        End If
        ' A new layer gets the color and linetype only when CheckLayer reports it missing. An
        ' existing layer is returned unchanged.
        If CheckLayer(Layername, AcDoc, False) = False Then 'Layer schon vorhanden?
            Layer = AcDoc.Layers.Add(Layername)
            Layer.color = Farbe
            Layer.Linetype = Linientyp
        End If
        Layer = AcDoc.Layers.Item(Layername)
plausibel:
        ' Err.Number here may come from a step after Resume Next. The two listed codes cause
        ' acadiso.lin linetypes to be loaded, the layer to be added again with the German linetype
        ' names, and that layer to become active. Any other error is cleared, and Layer keeps
        ' whatever was assigned before it.
        Select Case Err.Number
            Case 0
            Case -2145386476, -2147418113
                AcDoc.Linetypes.Load("verdeckt", "acadiso.lin")
                AcDoc.Linetypes.Load("mitte", "acadiso.lin")
                Layer = AcDoc.Layers.Add(Layername)
                Select Case Linientyp
                    Case "Hidden"
                        Linientyp = "verdeckt"
                    Case "center"
                        Linientyp = "mitte"
                End Select

                Layer.color = Farbe
                Layer.Linetype = Linientyp
                AcDoc.ActiveLayer = Layer
                Err.Clear()
            Case Else
                Err.Clear()
        End Select


    End Function

    Function Winkel()
        ' Draws a temporary line from P1 to P2, reads its Angle and deletes it. If an error
        ' occurs, a message is shown and the function has no return value set.
        On Error GoTo plausibelB
        'hier muss in den modelspace geschrieben werden, da die Klemmteile nicht im Block sind

        Dim objX As GcadVbaLib.GcadLine

        objX = AcDoc.ModelSpace.AddLine(P1, P2)
        Winkel = objX.Angle
        objX.Delete()

plausibelB:
        If Err.Number = 0 Then Exit Function
        MsgBox(CStr(Err.Number) & Space(1) & Err.Description, 16 + 4096 + 0, txScrewdesigner & " - Winkel")
        Err.Clear()
    End Function


    ''' <summary>
    ''' Used by SClengh when Hirafeld starts with the given prefix. Dr is not declared here, so the
    ''' row array it writes is class-level state shared with SClengh.
    ''' </summary>
    Public Function SC_Nichtmetrisch() As Double

        Dim Schritt As Boolean
        Dim Flange As Boolean
        Dim eedining As Short
        Dim Wert As Double
        Dim emin1 As Double

        Dim i As Short
        Dim Laenge As Double
        Dim Ueberst As Double
        Dim d(6) As Double
        Dim Summe1 As Double

        Dim strSQL As String

        strSQL = Me.Tab_SC.Text
        Me.Warnung.Visible = False

        'testen ob kein schaft möglich
        If strSQL = "" Or strSQL = "Label2" Then
            SC_Nichtmetrisch = 0
            Exit Function
        End If

        Dim dt As DataTable
        Dim strAusdruck As String

        ' No error handler is active yet, so non-numeric text in these fields raises the error to
        ' the caller.
        Laenge = Convert.ToDouble(Me.Klemmlänge.Text)
        Ueberst = Convert.ToDouble(Me.Ueberstand.Text)
        d(1) = Convert.ToDouble(Me.D1.Text)
        d(2) = Convert.ToDouble(Me.D2.Text)
        d(3) = Convert.ToDouble(Me.D3.Text)
        d(4) = Convert.ToDouble(Me.D4.Text)
        d(5) = Convert.ToDouble(Me.D5.Text)
        d(6) = Convert.ToDouble(Me.D6.Text)

        Summe1 = Laenge + Ueberst + d(1) + d(2) + d(3) + d(4) + d(5) + d(6)

        strAusdruck = "[#003#48] like '" & Me.nenncombo.Text & "'"

        ' Rows for the selected combo text are sorted ascending by [#014#48], so the first row
        ' that fits is the shortest one.
        Dr = CurrentDB.Tables(strSQL).Select(strAusdruck, "[#014#48]")


        dt = CurrentDB.Tables(strSQL)
        ' The presence of columns #049#48 and #235#48 decides how Wert is derived. With neither
        ' column, Wert stays 0.
        For i = 0 To dt.Columns.Count - 1
            If dt.Columns(i).ColumnName = "#049#48" Then
                Schritt = True
            End If
            If dt.Columns(i).ColumnName = "#235#48" Then
                Flange = True
                If Flexodouble Then
                    emin1 = Convert.ToDouble(Me.Ueberstand.Text)
                End If
            End If
        Next
        If Ueberst >= 0 Then

            For j As Integer = 0 To Dr.Count - 1
                If Schritt = True Then
                    Wert = Dr(j).Item("#014#48")
                End If
                If Flange Then
                    ' eedining is never assigned, so it subtracts 0.
                    Wert = Dr(j).Item("#014#48") - Dr(j).Item("#235#48") - eedining

                    ' With Flexodouble the overhang is rewritten for each row as emin1 minus that
                    ' row's #235#48, clamped at 0. AllLoaded2 is cleared before the write and set
                    ' again afterwards.
                    If Flexodouble Then
                        AllLoaded2 = False
                        If emin1 - Dr(j).Item("#235#48") > 0 Then
                            Me.Ueberstand.Text = emin1 - Dr(j).Item("#235#48")
                        Else
                            Me.Ueberstand.Text = 0
                        End If
                        AllLoaded2 = True
                    End If

                End If

                ' Summe1 is recomputed from the rewritten Ueberstand text for each row. For
                ' example, Laenge 20, overhang 5 and all D at 0 give 25. With rows 20, 25 and 30
                ' and only #049#48 present, 25 is the first length where 25 <= Wert, so it is
                ' returned.
                Summe1 = Laenge + CDbl(Me.Ueberstand.Text) + d(1) + d(2) + d(3) + d(4) + d(5) + d(6)

                If Summe1 <= Wert Then 'nach unten auffüllen
                    SC_Nichtmetrisch = Dr(j).Item("#014#48")
                    Exit Function

                End If
            Next
        End If
        On Error GoTo plausibel1
        If Ueberst < 0 Then 'direkt Länge suchen

            ' With a negative overhang the first ascending row not longer than Summe1 is returned,
            ' which is the shortest row whenever it fits.
            For j As Integer = 0 To Dr.Count - 1
                If Summe1 >= Dr(j).Item("#014#48") Then

                    SC_Nichtmetrisch = Dr(j).Item("#014#48")
                    Exit Function
                End If
            Next

        End If
plausibel1:
        ' This is reached when no row fits, or on an error after the handler is set. The function
        ' returns 0 either way, and the warning is shown only while nenncombo is visible.
        If nenncombo.Visible Then
            Warnung.Visible = True
            SC_Nichtmetrisch = 0
        End If


        On Error Resume Next
        Err.Clear()


    End Function

    Public Function SClengh() As Double
        Dim Schritt As Boolean
        Dim Flange As Boolean
        Dim Wert As Double
        Dim dt As DataTable
        Dim strAusdruck As String
        Dim i As Short
        Dim Laenge As Double
        Dim Ueberst As Double
        Dim d(6) As Double
        Dim Summe1 As Double
        Dim Summe2 As Double
        Dim strSQL As String


        If Mid(Hirafeld.Text, 1, 10) = "\0001\0009" Then
            SClengh = SC_Nichtmetrisch
            Exit Function
        End If

        ' LengthErr is set further down when the shank is too long. It stays set until other code
        ' clears it, and until then every call returns 0.
        If LengthErr Then
            SClengh = 0 : Exit Function
        End If
        strSQL = Me.Tab_SC.Text

        'testen ob kein schaft möglich
        If strSQL = "" Then
            SClengh = 0
            Exit Function
        End If
        Me.Warnung.Visible = False 'visible=0
        If strSQL = "Label2" Then
            SClengh = 0
            Exit Function
        End If

        Laenge = Convert.ToDouble(Me.Klemmlänge.Text)
        Ueberst = Convert.ToDouble(Me.Ueberstand.Text)
        d(1) = Convert.ToDouble(Me.D1.Text)
        d(2) = Convert.ToDouble(Me.D2.Text)
        d(3) = Convert.ToDouble(Me.D3.Text)
        d(4) = Convert.ToDouble(Me.D4.Text)
        d(5) = Convert.ToDouble(Me.D5.Text)
        d(6) = Convert.ToDouble(Me.D6.Text)

        ' If either clamp text contains "utmutter", sclengh_HM handles the case with index 5 or 6,
        ' and the normal search is skipped.
        If InStr(1, Text_M_1.Text, "utmutter") Then
            SClengh = sclengh_HM(5)
            Exit Function
        End If
        If InStr(1, Text_M_2.Text, "utmutter") Then
            SClengh = sclengh_HM(6)
            Exit Function
        End If

        Summe1 = Laenge + Ueberst + d(1) + d(2) + d(3) + d(4) + d(5) + d(6)
        ' Summe2 leaves out the overhang and D5/D6. It is the limit used in the shank check below.
        Summe2 = d(1) + d(2) + d(3) + d(4) + Laenge

        strAusdruck = "[#003#48] like '" & Me.nenncombo.Text & "'"

        Dr = CurrentDB.Tables(strSQL).Select(strAusdruck, "[#014#48]")

        dt = CurrentDB.Tables(strSQL)
        For i = 0 To dt.Columns.Count - 1
            If dt.Columns(i).ColumnName = "#049#48" Then
                Schritt = True
            End If
            If dt.Columns(i).ColumnName = "#235#48" Then
                Flange = True
            End If
        Next
        Dim Icw As Short = 0
        ' Icw is 1 when character 4 of the table name is "8", except when characters 3–6 read 8894
        ' or 8897. For example, "T_1850" gives 1 and "T_8894" gives 0. Non-numeric characters
        ' there raise an error to the caller.
        If CDbl(Mid(strSQL, 4, 1)) = 8 Then Icw = 1
        'Warum das?
        If CDbl(Mid(strSQL, 3, 4)) = 8894 Then Icw = 0
        If CDbl(Mid(strSQL, 3, 4)) = 8897 Then Icw = 0

        'Länge suchen
        If Ueberst >= 0 Then
            For j As Integer = 0 To Dr.Count - 1
                If Schritt = True Then

                    ' Wert is the row's #014#48 minus #235#48 when that column exists, otherwise
                    ' minus #049#48. Without #049#48, only Icw is subtracted, even if #235#48
                    ' exists.
                    If Flange Then
                        Wert = Dr(j).Item("#014#48") - Dr(j).Item("#235#48") - Icw
                    Else
                        Wert = Dr(j).Item("#014#48") - Dr(j).Item("#049#48") - Icw
                    End If

                Else
                    Wert = Dr(j).Item("#014#48") - Icw

                End If
                If Summe1 <= Wert Then 'nach unten auffüllen
                    ' The row's #014#48 becomes the result before the shank check. The check only
                    ' shows a message and sets flags, so the length is returned either way.
                    SClengh = Dr(j).Item("#014#48")
                    ' nur ausfuehren, wenn die laenge ein schaft hat 
                    On Error GoTo PL

                    ' The whole table is searched for rows with #015#48 above 0. If this Select
                    ' fails, control jumps to PL and the chosen length is kept.
                    Dim A() As DataRow = CurrentDB.Tables(strSQL).Select("[#015#48] > 0")

                    On Error GoTo 0

                    ' The regex requires the combo text after its first character to be a plain
                    ' number. For example, "M8" gives "8", which is then used as a numeric filter
                    ' value. Errors from here on propagate, because On Error GoTo 0 is in effect.
                    If A.Count > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch(Mid(nenncombo.Text, 2), "^\d+(\.\d+)?$") Then
                        Schaft = True
                        strAusdruck = "[#013#48] = " & Mid(nenncombo.Text, 2)
                        strAusdruck = strAusdruck & " AND [#014#48] = " & SClengh
                        Dim dx() As DataRow = CurrentDB.Tables(strSQL).Select(strAusdruck)

                        If dx.Count > 0 Then
                            ' The shank is reported too long when #014#48 minus #015#48 of the
                            ' matching row exceeds Summe2.
                            If (dx(0).Item("#014#48") - dx(0).Item("#015#48")) > Summe2 Then
                                MsgBox("Der Schaft der gewählten Schraube" & vbLf & "ist zu lang" & vbLf & "Durchmesser ändern", 16 + 4096 + 0, txScrewdesigner)
                                LengthErr = True
                            End If
                        End If
                    End If

PL:
                    Exit Function
                End If
            Next
        End If
        On Error GoTo plausibel1
        If Ueberst < 0 Then 'direkt Länge suchen
            ' Same direct search as in SC_Nichtmetrisch. Because the rows ascend, the shortest row
            ' is returned whenever it is not above Summe1.
            For j As Integer = 0 To Dr.Count - 1
                If Summe1 >= Dr(j).Item("#014#48") Then
                    SClengh = Dr(j).Item("#014#48")
                    Exit Function
                End If
            Next
        End If
plausibel1:
        ' When no row fits, the result is 0. The warning label appears only if nenncombo is
        ' visible.
        If nenncombo.Visible Then
            Warnung.Visible = True
            SClengh = 0
        End If
        On Error Resume Next
        Err.Clear()

    End Function

End Class
