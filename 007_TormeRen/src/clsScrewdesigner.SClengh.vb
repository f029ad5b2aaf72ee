' Picks standard screw lengths from lookup tables in CurrentDB and prepares the CAD layers and
' angles the control draws with. The per-stage nenncombo_S_*N routines copy a value from the table
' row matching the chosen size into D1 to D4, which the length routines then add up. The
' oberfl_S_*N routines set the shared stufe before refreshing through oberflkopfN and their stage.
' SClengh and SC_Nichtmetrisch leave the matched rows in the shared Dr field, show Warnung when no
' row fits, and SClengh can set LengthErr and Schaft. Layer and Winkel work on the active drawing
' through AcDoc.
Imports System.Math
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports BricscadApp
Imports BricscadDb
Imports Teigha.Geometry
Imports Teigha
Imports Teigha.DatabaseServices
Imports MBS = TELVOVAN_Lib.clsStringBuilderSub
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' OLE color passed through ColorTranslator.FromOle to reset control back colors after a value
    ''' is picked.
    ''' </summary>
    Public Const Weiss As Integer = -2147483643

    ''' <summary>
    ''' Its text is the pattern matched against column [#003#48] when the length routines select
    ''' table rows.
    ''' </summary>
    Public WithEvents nenncombo As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Read as VL, the first term of the required length in both length routines.
    ''' </summary>
    Public WithEvents Klemmlänge As System.Windows.Forms.TextBox
    ''' <summary>
    ''' When its first ten characters equal the prefix tested in SClengh, the length comes from
    ''' SC_Nichtmetrisch instead.
    ''' </summary>
    Public WithEvents Hirafeld As System.Windows.Forms.Label
    ''' <summary>
    ''' Holds the name of the CurrentDB table searched by the length routines; "" and "Label2" are
    ''' handled as no table.
    ''' </summary>
    Public WithEvents Tab_SC As System.Windows.Forms.Label

    ''' <summary>
    ''' Copies column #023#48 of the first row whose [#003#48] matches the stage combo into D1, then
    ''' refreshes through nenncomboN and TestN. The o2, u1 and u2 routines do the same for D2, D3
    ''' and D4 with their own table labels.
    ''' </summary>
    Public Sub nenncombo_S_o1N()
        On Error GoTo Fehler1

        Dim Rows() As DataRow
        Dim Table As String
        Dim SpalteName As String
        Dim expression As String

        nenncombo_S_o1.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)

        Table = tab_So1.Text

        ' The combo text goes into a LIKE expression, so wildcard characters in it widen the
        ' match.
        expression = "[#003#48] like '" & nenncombo_S_o1.Text & "'"
        Rows = CurrentDB.Tables(Table).Select(expression)
        ' When no row matches, Rows(0) raises, the handler jumps to Fehler1, and D1, the refresh
        ' calls and the button enabling are all skipped without a message.
        D1.Text = Rows(0)("#023#48")
        nenncomboN()
        TestN()

        ListView.Enabled = True
        Einf_Oben.Enabled = True
        ' For gruppe "0008" and "0009" only the upper insert is enabled; any other group also
        ' enables Einf_Unten.
        Select Case gruppe
            Case "0008"
            Case "0009"
            Case Else
                Einf_Unten.Enabled = True
        End Select

Fehler1:
    End Sub

    Public Sub nenncombo_S_o2N()
        On Error GoTo Fehler1

        Dim Rows() As DataRow
        Dim Table As String
        Dim SpalteName As String
        Dim expression As String

        nenncombo_S_o2.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)

        Table = tab_So2.Text

        expression = "[#003#48] like '" & nenncombo_S_o2.Text & "'"
        Rows = CurrentDB.Tables(Table).Select(expression)
        D2.Text = Rows(0)("#023#48")
        nenncomboN()
        TestN()

        ListView.Enabled = True
        Einf_Oben.Enabled = True
        Select Case gruppe
            Case "0008"
            Case "0009"
            Case Else
                Einf_Unten.Enabled = True
        End Select
Fehler1:
    End Sub
    ''' <summary>
    ''' The lower stages enable Einf_Unten whatever gruppe holds.
    ''' </summary>
    Public Sub nenncombo_S_u1N()
        On Error GoTo Fehler1

        Dim Rows() As DataRow
        Dim Table As String
        Dim SpalteName As String
        Dim expression As String

        nenncombo_S_u1.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)

        Table = tab_Su1.Text

        expression = "[#003#48] like '" & nenncombo_S_u1.Text & "'"
        Rows = CurrentDB.Tables(Table).Select(expression)
        D3.Text = Rows(0)("#023#48")
        nenncomboN()
        TestN()

        ListView.Enabled = True
        Einf_Oben.Enabled = True
        Einf_Unten.Enabled = True


Fehler1:
    End Sub
    Public Sub nenncombo_S_u2N()
        On Error GoTo Fehler1

        Dim Rows() As DataRow
        Dim Table As String
        Dim SpalteName As String
        Dim expression As String

        nenncombo_S_u2.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)

        Table = tab_Su2.Text

        expression = "[#003#48] like '" & nenncombo_S_u2.Text & "'"
        Rows = CurrentDB.Tables(Table).Select(expression)
        D4.Text = Rows(0)("#023#48")
        nenncomboN()
        TestN()

        ListView.Enabled = True
        Einf_Oben.Enabled = True
        Einf_Unten.Enabled = True

Fehler1:
    End Sub
    ''' <summary>
    ''' Refreshes stage o1: oberflkopfN runs twice with stufe "o1", then the stage lookup runs and
    ''' the surface control is shown.
    ''' </summary>
    Public Sub oberfl_S_o1N()
        On Error GoTo L0

        stufe = "o1"
        oberflkopfN(False)
        ' stufe is set again so the second call runs with "o1" whatever the first call left in it.
        stufe = "o1"

        oberflkopfN(False)
        nenncombo_S_o1N()
        oberfl_S_o1.Visible = True
        Material_S_o1.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)
L0:
        ' Any error raised above lands here and is shown with its number and this routine's name
        ' in the title, then cleared.
        Select Case Err.Number
            Case 0
            Case Else
                MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner & " - oberfl_S_o1N")
                Err.Clear()
        End Select
    End Sub
    Public Sub oberfl_S_o2N()
        On Error GoTo L0
        stufe = "o2"
        oberflkopfN(False)
        stufe = "o2"
        oberflkopfN(False)
        nenncombo_S_o2N()
        oberfl_S_o2.Visible = True
        Material_S_o2.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)
L0:
        Select Case Err.Number
            Case 0
            Case Else
                MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner & " - oberfl_S_o2N")
                Err.Clear()
        End Select
    End Sub

    Public Sub oberfl_S_u1N()

        On Error GoTo L0
        stufe = "u1"

        oberflkopfN(False)
        stufe = "u1"
        oberflkopfN(False)
        nenncombo_S_u1N()
        oberfl_S_u1.Visible = True
        Material_S_u1.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)
L0:
        Select Case Err.Number
            Case 0
            Case Else
                MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner & " - oberfl_S_u1N")
                Err.Clear()
        End Select
    End Sub

    Public Sub oberfl_S_u2N()
        On Error GoTo L0

        stufe = "u2"
        oberflkopfN(False)
        stufe = "u2"

        oberflkopfN(False)
        nenncombo_S_u2N()
        oberfl_S_u2.Visible = True
        Material_S_u2.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)
L0:
        Select Case Err.Number
            Case 0
            Case Else
                MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner & " - oberfl_S_u2N")
                Err.Clear()
        End Select
    End Sub

    ''' <summary>
    ''' Returns the layer named from the material short code and the line style, creating it with a
    ''' color and linetype when CheckLayer reports it missing. typ "S" uses MaterialKopf; typ "C"
    ''' uses the material box chosen by Nr 1 to 6, and any other Nr leaves Mat empty.
    ''' </summary>
    Public Function Layer(ByRef typ As String, ByRef Strich As String, Optional ByRef Nr As Short = 0) As AcadLayer
        Dim Farbe As Short
        Dim Mat As String = ""
        Dim Lt As String = ""
        Dim LtT As String = ""
        Dim LayerAlt As AcadLayer

        On Error GoTo L0
        Select Case typ
            Case "S"
                Mat = MaterialKopf.Text
            Case "C"
                Select Case Nr
                    Case 1
                        Mat = Material_S_o1.Text
                    Case 2
                        Mat = Material_S_o2.Text
                    Case 3
                        Mat = Material_S_u1.Text
                    Case 4
                        Mat = Material_S_u2.Text
                    Case 5
                        Mat = Material_M_1.Text
                    Case 6
                        Mat = Material_M_2.Text
                End Select
        End Select
        ' Folds material names into short codes; names not listed keep their full text and become
        ' the layer prefix unchanged.
        If Mid(Mat, 1, 3) = "Sta" Or Mat = "Federstahl" Then Mat = "St"
        If Mat = "A2" Then Mat = "Cn"
        If Mat = "A4" Then Mat = "Cn"
        If Mat = "Aluminium" Then Mat = "Al"
        If Mat = "Polyamid 6.6" Or Mat = "Polyamid" Then Mat = "Pl"
        If Mat = "Messing" Or Mat = "Kupfer" Then
            Mat = "Gm"
            ' Brass and copper start at 241, so their colors land above 10 and skip the lookup of
            ' an older layer below.
            Farbe = 241
        End If
        If Mat = "Presspan" Or Mat = "Hartpapier" Then Mat = "Wo"
        ' Style offsets: E +2, HI +4, HA +6, C +0, Ce +8; for steel and style E this gives layer
        ' "St_Sc_EDGE", linetype continuous, Farbe 2.
        Select Case Strich
            Case "E"
                Farbe = Farbe + 2
                Lt = Mat & "_Sc_EDGE"
                LtT = "continuous"
            Case "HI"
                Farbe = Farbe + 4
                Lt = Mat & "_Sc_HIDD"
                LtT = "Hidden"
            Case "HA"
                Farbe = Farbe + 6
                Lt = Mat & "_Sc_HATCH"
                LtT = "continuous"
            Case "C"
                Lt = Mat & "_Sc_Cont"
                LtT = "continuous"
            Case "Ce"
                Farbe = Farbe + 8
                Lt = Mat & "_Sc_Cent"
                LtT = "center"
        End Select
        On Error Resume Next
        ' For "St_Sc_EDGE", Mid(Lt,1,3) & Mid(Lt,7) gives "St_EDGE"; its color is reused when that
        ' layer exists. Under Resume Next a failed lookup leaves LayerAlt Nothing and Farbe at 2,
        ' which then becomes 13.
        If Farbe < 10 Then
            LayerAlt = AcDoc.Layers.Item(Mid(Lt, 1, 3) & Mid(Lt, 7))
            Farbe = LayerAlt.color
            If LayerAlt Is Nothing Then Farbe = Farbe + 11
        End If

        ' A new layer gets the computed color and linetype; an existing one keeps its own and is
        ' only fetched.
        If Not basLayertools.CheckLayer(Lt, AcDoc, False) Then
            Layer = AcDoc.Layers.Add(Lt)
            Layer.color = Farbe
            Layer.Linetype = LtT
        End If
        Layer = AcDoc.Layers.Item(Lt)

L0:
        ' Resume Next keeps the last error in Err, so errors raised while adding or setting the
        ' layer still reach this check. For the two listed codes the linetypes are loaded, the
        ' layer is added again with the German linetype names and made the active layer; any other
        ' error is cleared silently.
        Select Case Err.Number
            Case 0
            Case -2145386476, -2147418113
                ' Loads the linetypes from acadiso.lin under the names "verdeckt" and "mitte" that
                ' replace Hidden and center below.
                AcDoc.Linetypes.Load("verdeckt", "acadiso.lin")
                AcDoc.Linetypes.Load("mitte", "acadiso.lin")
                Layer = AcDoc.Layers.Add(Lt)
                Select Case LtT
                    Case "Hidden"
                        LtT = "verdeckt"
                    Case "center"
                        LtT = "mitte"
                End Select
                Layer.color = Farbe
                Layer.Linetype = LtT
                AcDoc.ActiveLayer = Layer
                Err.Clear()
            Case Else
                Err.Clear()
        End Select
    End Function

    ''' <summary>
    ''' Gets the angle from P1 to P2 by adding a temporary line to model space, reading its Angle
    ''' and deleting it again.
    ''' </summary>
    Public Function Winkel()
        On Error GoTo L0
        Dim Lines As AcadLine
        Lines = AcDoc.ModelSpace.AddLine(P1, P2)
        Winkel = Lines.Angle
        Lines.Delete()
L0:
        Select Case Err.Number
            Case 0
            Case Else
                MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner & " - Winkel")
                Err.Clear()
        End Select
    End Function

    ''' <summary>
    ''' Same length search as SClengh, without the shank check. When the table has #235#48 and
    ''' Flexodouble is set, each row's overhang is the entered overhang minus that row's #235#48.
    ''' </summary>
    Public Function SC_Nichtmetrisch() As Double
        Dim VL As Double
        Dim DiffLength As Double
        Dim DiffL As Double
        Dim i As Short
        Dim x As Integer
        Dim D(6) As Double
        Dim Length As Double
        Dim Table As String
        Dim SpalteName As String
        Dim expression As String
        Dim FT As Boolean
        Dim DI As Short
        Dim TFT As Boolean
        Dim TDI As Double

        Table = Tab_SC.Text
        Warnung.Visible = False

        ' If Tab_SC is empty or still reads "Label2", 0 is returned without a warning.
        Select Case Table
            Case "", "Label2"
                SC_Nichtmetrisch = 0
                Exit Function
        End Select

        ' These conversions run before any error handler is set, so non-numeric text reaches the
        ' caller as an exception.
        VL = Convert.ToDouble(Klemmlänge.Text)
        DiffLength = Convert.ToDouble(Ueberstand.Text)

        D(1) = Convert.ToDouble(D1.Text)
        D(2) = Convert.ToDouble(D2.Text)
        D(3) = Convert.ToDouble(D3.Text)
        D(4) = Convert.ToDouble(D4.Text)
        D(5) = Convert.ToDouble(D5.Text)
        D(6) = Convert.ToDouble(D6.Text)

        ' Required length, e.g. VL 20, overhang 3, D1 to D6 summing to 4 gives 27.
        Length = VL + DiffLength + D(1) + D(2) + D(3) + D(4) + D(5) + D(6)

        expression = "[#003#48] like '" & nenncombo.Text & "'"
        ' Rows are sorted ascending by [#014#48] and kept in the shared Dr field.
        Dr = CurrentDB.Tables(Table).Select(expression, "[#014#48]")
        With CurrentDB.Tables(Table)
            For i = 0 To .Columns.Count - 1
                If .Columns(i).ColumnName = "#049#48" Then FT = True
                If .Columns(i).ColumnName = "#235#48" Then
                    TFT = True
                    ' With Flexodouble the entered overhang is kept in TDI, because the loop below
                    ' rewrites the overhang for each row.
                    If Flexodouble Then TDI = Convert.ToDouble(Ueberstand.Text)
                End If
            Next
        End With

        ' Ascending search: with Length 27 and rows of 25, 30 and 35 where only #049#48 exists,
        ' DiffL is the row length itself and 30 is returned.
        If DiffLength >= 0 Then
            For x = 0 To Dr.Count - 1
                If FT = True Then
                    DiffL = Dr(x)("#014#48")
                End If
                If TFT = True Then
                    DiffL = Dr(x)("#014#48") - Dr(x)("#235#48") - DI
                    If Flexodouble Then
                        ' AllLoaded2 is False only while the overhang is recomputed. The
                        ' overhang becomes TDI minus #235#48, floored at 0, and Length is
                        ' recomputed from that value.
                        AllLoaded2 = False
                        If (TDI - Dr(x)("#235#48")) > 0 Then
                            DiffLength = TDI - Dr(x)("#235#48")
                        Else
                            DiffLength = 0
                        End If
                        AllLoaded2 = True
                    End If
                End If
                Length = VL + DiffLength + D(1) + D(2) + D(3) + D(4) + D(5) + D(6)
                If Length <= DiffL Then
                    SC_Nichtmetrisch = Dr(x)("#014#48")
                    Exit Function
                End If
            Next
        End If

        On Error GoTo Fehler
        ' With a negative overhang, the longest row whose length does not exceed Length is
        ' taken.
        If DiffLength < 0 Then
            For x = Dr.Count - 1 To 0 Step -1
                ' E.g. VL 20, overhang -2, all D at 0 gives Length 18; with rows 16 and 20 the
                ' downward scan returns 16.
                If Length >= Dr(x)("#014#48") Then
                    SC_Nichtmetrisch = Dr(x)("#014#48")
                    Exit Function
                End If
            Next
        End If
' Reached on an error and also when neither scan finds a row; with nenncombo visible the warning
' is shown and 0 returned.
Fehler:
        If nenncombo.Visible = True Then
            Warnung.Visible = True
            SC_Nichtmetrisch = 0
        End If
        On Error Resume Next
        Err.Clear()

    End Function
    ''' <summary>
    ''' Returns the shortest table length that covers clamp length, overhang and D1 to D6 minus any
    ''' per-row reduction, and then checks whether that screw's shank reaches too far.
    ''' </summary>
    Public Function SClengh() As Double
        Dim DiffL As Double
        Dim i As Short
        Dim D(6) As Double
        Dim Length As Double
        Dim Table As String
        Dim SpalteName As String
        Dim expression As String
        Dim FT As Boolean
        Dim DI As Double
        Dim TFT As Boolean
        Dim TDI As Double
        Dim VL As Double
        Dim DiffLength As Double
        Dim LengthM As Double
        Dim s As Short
        Dim RowsM() As DataRow
        Dim x As Integer
        Dim RowsN() As DataRow

        ' Non-metric sizes are handled entirely by SC_Nichtmetrisch.
        If Mid(Hirafeld.Text, 1, 10) = "\0001\0009" Then SClengh = SC_Nichtmetrisch() : Exit Function

        ' LengthErr is set further down when the shank check fails, so later calls return 0 until
        ' something else clears it.
        If LengthErr Then Return 0


        Table = Tab_SC.Text

        Select Case Table
            Case ""
                ' CDbl("") raises InvalidCastException, so an empty table name reaches the caller
                ' as an exception, not a value.
                Return CDbl("")
        End Select

        Warnung.Visible = False

        Select Case Table
            Case "Label2"
                SClengh = 0
                Exit Function
        End Select

        VL = Convert.ToDouble(Klemmlänge.Text)
        DiffLength = Convert.ToDouble(Ueberstand.Text)

        D(1) = Convert.ToDouble(D1.Text)
        D(2) = Convert.ToDouble(D2.Text)
        D(3) = Convert.ToDouble(D3.Text)
        D(4) = Convert.ToDouble(D4.Text)
        D(5) = Convert.ToDouble(D5.Text)
        D(6) = Convert.ToDouble(D6.Text)

        ' If either M text contains "utmutter", the result comes from sclengh_HM with index 5 or
        ' 6, before any table search.
        If InStr(1, Text_M_1.Text, "utmutter") <> 0 Then
            SClengh = sclengh_HM(5)
            Exit Function
        End If
        If InStr(1, Text_M_2.Text, "utmutter") <> 0 Then
            SClengh = sclengh_HM(6)
            Exit Function
        End If
        Length = VL + DiffLength + D(1) + D(2) + D(3) + D(4) + D(5) + D(6)
        ' Length covered by the stages and the clamp length, without overhang, D5 and D6; the
        ' shank check compares against it.
        LengthM = D(1) + D(2) + D(3) + D(4) + VL

        expression = "[#003#48] like '" & nenncombo.Text & "'"
        Dr = CurrentDB.Tables(Table).Select(expression, "[#014#48]")
        With CurrentDB.Tables(Table)
            For i = 0 To .Columns.Count - 1
                If .Columns(i).ColumnName = "#049#48" Then FT = True
                If .Columns(i).ColumnName = "#235#48" Then TFT = True
            Next
        End With
        s = 0
        ' A table name whose fourth character is 8 lowers every row by 1, except when characters 3
        ' to 6 read 8894 or 8897, which set s back to 0.
        If CDbl(Mid(Table, 4, 1)) = 8 Then s = 1
        If CDbl(Mid(Table, 3, 4)) = 8894 Then s = 0
        If CDbl(Mid(Table, 3, 4)) = 8897 Then s = 0

        If DiffLength >= 0 Then
            For x = 0 To Dr.Count - 1
                ' With both columns the reduction is #235#48, with only #049#48 it is #049#48, and
                ' with neither just s; e.g. length 30, #049#48 of 5 and s 1 give DiffL 24.
                If FT = True Then
                    If TFT = True Then
                        DiffL = Dr(x)("#014#48") - Dr(x)("#235#48") - s
                    Else
                        DiffL = Dr(x)("#014#48") - Dr(x)("#049#48") - s
                    End If
                Else
                    DiffL = Dr(x)("#014#48") - s
                End If
                If Length <= DiffL Then
                    SClengh = Dr(x)("#014#48")
                    On Error GoTo SB2aNo
                    ' The shank check runs only if some row has [#015#48] > 0; if this select
                    ' fails, the check is skipped and the found length is still returned.
                    RowsN = CurrentDB.Tables(Table).Select("[#015#48] > 0")
                    On Error GoTo 0

                    ' Only sizes whose text after the first character is a plain number, such as
                    ' "8" from "M8", get the shank check.
                    If RowsN.Count > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch(Mid(nenncombo.Text, 2), "^\d+(\.\d+)?$") Then
                        Schaft = True
                        expression = "[#013#48] = " & Mid(nenncombo.Text, 2)
                        expression = expression & " AND [#014#48] = " & CStr(SClengh)
                        RowsM = CurrentDB.Tables(Table).Select(expression)
                        If RowsM.Count > 0 Then
                            ' E.g. length 40 with [#015#48] 22 leaves 18; a LengthM of 15 is
                            ' smaller, so the message appears and LengthErr is set.
                            If (RowsM(0)("#014#48") - RowsM(0)("#015#48")) > LengthM Then
                                MsgBox("Der Schaft der gewählten Schraube" & vbLf & "ist zu lang" & vbLf & "Durchmesser ändern", MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner)
                                LengthErr = True
                            End If
                        End If
                    End If

' The found length is returned whether or not the shank check ran.
SB2aNo:

                    Exit Function


                End If
            Next
        End If

        On Error GoTo SBC2
        If DiffLength < 0 Then
            ' Negative overhang: the longest row not exceeding Length is taken, scanning from the
            ' largest down.
            For x = Dr.Count - 1 To 0 Step -1
                If Length >= Dr(x)("#014#48") Then
                    SClengh = Dr(x)("#014#48")
                    Exit Function
                End If
            Next
        End If

' Reached when no row fits or an error occurs below; with nenncombo visible the warning is shown
' and 0 returned.
SBC2:
        If nenncombo.Visible = True Then
            Warnung.Visible = True
            SClengh = 0
        End If
        On Error Resume Next
        Err.Clear()

    End Function

End Class
